' Loads a customer's purchase rows from SQL Server into a dictionary of CustomerPurchasesItem
' keyed by ProductID, and turns that dictionary to and from a delimited string. The loading
' constructor fills the private DataTable DT, and each item is built over one row of it. NewItem
' also adds rows to that same table, so DT and the items share their storage. Errors from loading
' are kept in the public Exception field rather than thrown, and Compress and Decompress carry
' that field's text along with the items.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization.Formatters
Imports System.Security.Permissions

<Serializable()> Public Class CustomerPurchases
    Inherits System.Collections.Generic.Dictionary(Of Integer, CustomerPurchasesItem)

    ''' <summary>
    ''' Callers must check this after the loading constructor, because load failures are stored here
    ''' instead of being raised.
    ''' </summary>
    Public Exception As Exception = Nothing 'for compress/decompress
    Private DT As New DataTable

    ''' <summary>
    ''' Only the dictionary's entries are restored. DT and Exception are not written by the base
    ''' GetObjectData, so a deserialized instance starts with a fresh empty DT and no Exception.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    <System.Security.Permissions.SecurityPermission(System.Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
    Public Sub New()
    End Sub
    'loaded
    Public Sub New(ByVal CommandText As String, ByVal CommandType As CommandType, Optional ByRef Parms As zalvilix.sql.Parms = Nothing)
        Exception = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim cmd As SqlClient.SqlCommand = Nothing
        Dim rd As SqlClient.SqlDataReader = Nothing
        Dim pmx As SqlClient.SqlParameter = Nothing
        Try
            cn = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' If the helper also set Exception, its message is added to the connection error.
            If cn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then
                    Throw New Exception("Can not connect to the database.")
                Else
                    Throw New Exception("Can not connect to the database - " & Exception.Message)
                End If
            End If
            cmd = cn.CreateCommand()
            ' Each Parms entry holds its value as text and is converted according to its DataType.
            ' For example, an Int entry "42" becomes 42 through CInt, while "NULL" in any letter
            ' case becomes DBNull.
            If Parms IsNot Nothing Then
                For i As Integer = 0 To Parms.Count - 1
                    pmx = New SqlClient.SqlParameter
                    With pmx
                        .ParameterName = Parms.Item(i).Name
                        .SqlDbType = Parms.Item(i).DataType
                        Select Case Parms.Item(i).DataType
                            Case SqlDbType.UniqueIdentifier
                                If Parms.Item(i).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = New System.Guid(Parms.Item(i).Value)
                                End If
                            Case SqlDbType.BigInt, SqlDbType.Int, SqlDbType.SmallInt
                                If Parms.Item(i).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CInt(Parms.Item(i).Value)
                                End If
                            Case SqlDbType.Bit
                                If Parms.Item(i).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CBool(Parms.Item(i).Value)
                                End If
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2
                                If Parms.Item(i).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CDate(Parms.Item(i).Value)
                                End If
                            Case SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Money
                                If Parms.Item(i).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CDbl(Parms.Item(i).Value)
                                End If
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar
                                If Parms.Item(i).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = Parms.Item(i).Value
                                End If
                            ' For the types from here down, no case sets a Value, so the parameter
                            ' is added with only its name and type.
                            Case SqlDbType.Binary
                            Case SqlDbType.Char
                            Case SqlDbType.Image
                            Case SqlDbType.Real
                            Case SqlDbType.SmallDateTime
                            Case SqlDbType.SmallMoney
                            Case SqlDbType.Timestamp
                            Case SqlDbType.TinyInt
                            Case SqlDbType.VarBinary
                        End Select
                    End With
                    cmd.Parameters.Add(pmx)
                Next
            End If
            ' Allows 120 seconds, instead of the default, for the command to finish.
            cmd.CommandTimeout = 120
            cmd.CommandText = CommandText
            cmd.CommandType = CommandType
            rd = cmd.ExecuteReader
            ' DT.Load runs only when rows came back. After an empty result, DT has no columns, and
            ' NewItem then builds its own schema.
            If rd.HasRows Then
                DT.Load(rd)
                For i As Integer = 0 To DT.Rows.Count - 1
                    Dim Item As New CustomerPurchasesItem(DT, i, True)
                    ' A ProductID that appears twice makes Dictionary.Add throw. That error is
                    ' caught below, and the remaining rows are not added.
                    Me.Add(Item.ProductID, Item)
                Next
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Each close has its own empty Catch, so a reader or connection left as Nothing by an
            ' earlier failure does not throw again.
            Try : rd.Close() : Catch ex As Exception : End Try
            Try : cn.Close() : Catch ex As Exception : End Try
        End Try
    End Sub

    ''' <summary>
    ''' Builds "Exception", then Chr(191), then the error text, followed by Chr(196) and each item's
    ''' own Compress output, in key order. With no error and two items, the result is "Exception¿" +
    ''' Chr(196) + item1 + Chr(196) + item2.
    ''' </summary>
    Public Function Compress() As String
        Dim ErrorText As String = String.Empty
        If Exception IsNot Nothing Then
            ErrorText = Exception.ToString
        End If
        Dim ReturnValue As String = "Exception" & Chr(191) & ErrorText
        For Each k As Integer In Me.Keys
            ReturnValue &= Chr(196) & Me(k).Compress
        Next
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Reverses Compress: piece 0 of the Chr(196) split is the header, and each later piece becomes
    ''' one item through NewItem. An empty string changes nothing.
    ''' </summary>
    Public Sub Decompress(ByVal Value As String)
        If Value.Length > 0 Then
            Dim MainSplit() As String = Value.Split(Chr(196))
            'first one will be the ExceptionText
            Dim HeaderSplit() As String = MainSplit(0).Split(Chr(191))
            ' A non-empty error text is rebuilt as a new Exception whose message is the full
            ' ToString text of the original.
            If HeaderSplit(1).Length > 0 Then Exception = New Exception(HeaderSplit(1))
            If MainSplit.Length > 1 Then
                For i As Integer = 1 To MainSplit.Length - 1
                    Dim Item As CustomerPurchasesItem = Me.NewItem
                    Item.Decompress(MainSplit(i))
                    Me.Add(Item.ProductID, Item)
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Copies the object by round-tripping it through BinaryFormatter. As the serialization
    ''' constructor shows, the copy keeps the items but has an empty DT and no Exception.
    ''' </summary>
    Public Function Clone() As CustomerPurchases
        Dim ms As New MemoryStream
        Dim bf As New BinaryFormatter
        bf.Serialize(ms, Me)
        ms.Position = 0
        Return bf.Deserialize(ms)
    End Function

    Public ReadOnly Property GetDataTable() As Object
        Get
            Return DT
        End Get
    End Property
    ''' <summary>
    ''' Creates a row of default values in DT and wraps it in a new item. The caller must still add
    ''' that item to the dictionary.
    ''' </summary>
    Public Function NewItem() As CustomerPurchasesItem
        ' The fixed column schema is added only while DT has no rows. A DT filled by the loading
        ' constructor keeps the schema it loaded.
        If DT.Rows.Count = 0 Then
            DT.Columns.Add("CustomerID", GetType(Integer))
            DT.Columns.Add("ProductID", GetType(Integer))
            DT.Columns.Add("PurchaseDate", GetType(Date))
            DT.Columns.Add("MaintPaidDate", GetType(Date))
            DT.Columns.Add("MaintPaidThruDate", GetType(Date))
            DT.Columns.Add("Licenses", GetType(Integer))
            DT.Columns.Add("TrialExpirationDate", GetType(Date))
            DT.Columns.Add("LicensingAcceptedDate", GetType(Date))
            DT.Columns.Add("LicensingAcceptedBy", GetType(Integer))
            DT.Columns.Add("EID", GetType(Integer))
            DT.Columns.Add("CouponCode", GetType(String))
            DT.Columns.Add("OrderNumber", GetType(Integer))
            DT.Columns.Add("Quantity", GetType(Integer))
            DT.Columns.Add("AdditionalParticipant", GetType(Integer))
            DT.Columns.Add("Subscription", GetType(String))
        End If
        Dim NewDataRow As DataRow = DT.NewRow
        ' Sets defaults by column type: numbers get -1, dates get 1 Jan 1990, and strings get "".
        ' For example, Licenses starts as -1 and PurchaseDate as 1/1/1990.
        For ColumnX As Integer = 0 To DT.Columns.Count - 1
            Select Case DT.Columns(ColumnX).DataType.Name
                Case "Int16", "Int32", "Int64", "Double", "Single", "Decimal"
                    NewDataRow(ColumnX) = -1
                Case "DateTime", "Date", "DateTimeOffset"
                    NewDataRow(ColumnX) = #1-1-1990#
                Case "String"
                    NewDataRow(ColumnX) = ""
                Case "Boolean", "Bit"
                    NewDataRow(ColumnX) = False
                Case "Object"
                    NewDataRow(ColumnX) = Nothing
                Case "Guid"
                    NewDataRow(ColumnX) = Guid.Empty
                Case "SqlHierarchyId", "SqlGeography", "SqlGeometry"
                    NewDataRow(ColumnX) = DBNull.Value
                Case "Byte[]"
                    Dim NullImage(10) As Byte
                    NewDataRow(ColumnX) = NullImage
                Case "TimeSpan"
                    NewDataRow(ColumnX) = TimeSpan.Zero
                Case "Byte"
                    NewDataRow(ColumnX) = 0
            End Select
        Next
        DT.Rows.Add(NewDataRow)
        ' The item points at the row just added, which is the last index. It passes False where
        ' the loading constructor passes True.
        Return New CustomerPurchasesItem(DT, DT.Rows.Count - 1, False)
    End Function
    ''' <summary>
    ''' Keys by ProductID, as the loading constructor and Decompress do.
    ''' </summary>
    Public Overloads Sub Add(ByRef Item As CustomerPurchasesItem)
        MyBase.Add(Item.ProductID, Item)
    End Sub
    ''' <summary>
    ''' Counts from 1 in the dictionary's key order. Index 1 returns the first key, and 0, a
    ''' negative value or a value past Count returns -1.
    ''' </summary>
    Public Function GetKey(ByVal Index As Integer) As Integer
        Dim ReturnValue As Integer = -1
        Dim i As Integer = 0
        For Each k As Integer In Me.Keys
            i += 1
            If i = Index Then
                ReturnValue = k
                Exit For
            End If
        Next
        Return ReturnValue
    End Function
End Class
