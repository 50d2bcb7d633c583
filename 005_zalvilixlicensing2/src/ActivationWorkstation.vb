' Reads workstation activation records from a licensing database into a dictionary keyed by each
' record's unique_id, and registers new activations. The query constructor binds string parameters
' to typed SQL values, loads the result into the private DataTable and wraps each row in an
' ActivationWorkstationItem that refers to that table by row index. Errors are not thrown to
' callers; they are caught and stored in the public Exception field, so callers must check it
' after constructing or calling ActivateProduct. Compress and Decompress turn the whole collection
' into a delimited string and back.
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports System.Security.Permissions
Imports zalvilix.sql.Connection
Imports zalvilix.sql

''' <summary>
''' Serializable so that Clone can round-trip the collection through BinaryFormatter.
''' </summary>
<Serializable()>
Public Class ActivationWorkstation
    Inherits Dictionary(Of Guid, ActivationWorkstationItem)
    ''' <summary>
    ''' Holds the last caught error; Nothing means the last constructor, Decompress or
    ''' ActivateProduct call finished without one.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Backing table shared by every item; items address it by row position, so rows must not be
    ''' removed or reordered while items are in use.
    ''' </summary>
    Private DT As New DataTable
    ''' <summary>
    ''' Set only by the query constructor when a loaded row's ComputerName matches this machine's
    ''' name.
    ''' </summary>
    Private proActivated As Boolean = False
    ''' <summary>
    ''' Only the base dictionary's entries are read back here; the fields above keep their
    ''' initializer values in a deserialized copy.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    ''' <summary>
    ''' Only the base dictionary data is written, so Exception, DT and proActivated are not carried
    ''' through serialization or Clone.
    ''' </summary>
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Runs CommandText and fills the collection from its rows; nothing is thrown, and any failure
    ''' ends up in Exception with the collection left empty or partly filled.
    ''' </summary>
    Public Sub New(ByVal CommandText As String, _
                   ByVal CommandType As CommandType, _
                   Optional ByRef Parms As zalvilix.sql.Parms = Nothing)
        MyBase.New()
        Exception = Nothing
        Dim cnx As SqlConnection = Nothing
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader
        Dim Param As SqlParameter = Nothing

        Try
            cnx = GetSQLClientConnectionToSupport(DatabaseName:="eFAACTSupport", Exception:=Exception)
            ' Comparison is left to right, so this reads as (State = Open) = False, meaning the
            ' connection is not open.
            If cnx.State = ConnectionState.Open = False Then
                ' The connection helper is also handed Exception, so its error message, when
                ' present, is appended to the thrown message.
                If Exception Is Nothing Then
                    Throw New Exception("Can not connect to the database.")
                Else
                    Throw New Exception("Can not connect to the database - " & Exception.Message)
                End If
            End If

            cmd = cnx.CreateCommand
            ' Each Parms entry carries its value as a string; the case below converts it to the
            ' CLR type matching its SqlDbType.
            If Parms IsNot Nothing Then
                Dim I As Int32 = 0
                For I = 0 To Parms.Count - 1
                    Param = New SqlParameter
                    With Param
                        .ParameterName = Parms(I).Name
                        .SqlDbType = Parms(I).DataType
                        Select Case Parms(I).DataType
                            Case SqlDbType.UniqueIdentifier
                                ' The text "null" in any letter case, such as "NULL", sends DBNull
                                ' instead of a converted value; the same rule applies to each
                                ' typed case below.
                                If Parms(I).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = New Guid(Parms(I).Value)
                                End If
                            Case SqlDbType.BigInt, SqlDbType.Int, SqlDbType.SmallInt
                                If Parms(I).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    ' BigInt is also converted with CInt, so a value outside the
                                    ' Int32 range raises OverflowException, which is caught and
                                    ' stored in Exception.
                                    .Value = CInt(Parms(I).Value)
                                End If
                            Case SqlDbType.Bit
                                If Parms(I).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CBool(Parms(I).Value)
                                End If
                            Case SqlDbType.DateTime, SqlDbType.Date, SqlDbType.DateTime2
                                If Parms(I).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CDate(Parms(I).Value)
                                End If
                            Case SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Money
                                If Parms(I).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CDbl(Parms(I).Value)
                                End If
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar
                                If Parms(I).Value.ToLower = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = Parms(I).Value
                                End If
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
                    cmd.Parameters.Add(Param)
                Next
            End If
            ' Allows the command up to 120 seconds before timing out.
            cmd.CommandTimeout = 120
            cmd.CommandText = CommandText
            cmd.CommandType = CommandType
            dr = cmd.ExecuteReader
            ' DT.Load runs only when rows came back, so after an empty result DT has no columns
            ' yet and NewItem will create them.
            If dr.HasRows Then
                DT.Load(dr)
                For I As Integer = 0 To DT.Rows.Count - 1
                    Dim Item As New ActivationWorkstationItem(DT, I)
                    ' Case-insensitive match, so "ws01" in the data marks "WS01" as activated.
                    If Item.ComputerName.ToLower = My.Computer.Name.ToLower Then proActivated = True
                    ' Keyed by unique_id; a duplicate id in the result throws from Dictionary.Add
                    ' and stops loading at that row.
                    MyBase.Add(Item.unique_id, Item)
                Next

            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Each close is wrapped separately so a failure closing the reader still lets the
            ' connection close.
            Try
                dr.Close()
            Catch ex As Exception
            End Try
            Try
                cnx.Close()
            Catch ex As Exception
            End Try
        End Try


    End Sub
#Region "Compress - Decompress"
    ''' <summary>
    ''' Builds "Exception", Chr(191) and the error text, then appends Chr(198) plus each item's own
    ''' compressed form; with no error and two items the result is the header followed by two
    ''' Chr(198)-prefixed segments.
    ''' </summary>
    Public Function Compress() As String
        Dim Temp As String = String.Empty
        If Exception IsNot Nothing Then Temp = Exception.ToString
        Dim Result As String = "Exception" & Chr(191) & Temp
        For Each Key As Guid In Keys
            Result &= Chr(198) & Me.Item(Key).Compress
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Reverses Compress: segment 0 carries the error text and each later segment becomes a new
    ''' item.
    ''' </summary>
    Public Sub Decompress(ByVal Value As String)
        If Value.Length > 0 Then
            Dim VA() As String = Value.Split(Chr(198))
            Dim TempArray() As String = VA(0).Split(Chr(191))
            ' Rebuilds the error only as a plain Exception whose message is the stored ToString
            ' text; the original exception type is not restored.
            If TempArray(1).Length > 0 Then Exception = New Exception(TempArray(1))
            If VA.Length > 1 Then
                For I As Integer = 1 To VA.Length - 1
                    ' NewItem appends a row to DT, so each decompressed item gets its own backing
                    ' row before its values are filled in.
                    Dim Item As ActivationWorkstationItem = NewItem()
                    Item.Decompress(VA(I))
                    MyBase.Add(Item.unique_id, Item)
                Next
            End If
        End If
    End Sub
#End Region
#Region "Clone - Added 20111021 - Duplicates Object"
    ''' <summary>
    ''' Deep copy through an in-memory binary round trip; the copy holds the dictionary entries
    ''' only, with a fresh empty DT and Activated False.
    ''' </summary>
    Public Function Clone() As ActivationWorkstation
        Dim Source As New IO.MemoryStream()
        Dim B As New Runtime.Serialization.Formatters.Binary.BinaryFormatter
        B.Serialize(Source, Me)
        Source.Position = 0
        Return B.Deserialize(Source)
    End Function
#End Region
#Region "Get and Add Item"
    Public ReadOnly Property GetDataTable
        Get
            Return DT
        End Get
    End Property
    ''' <summary>
    ''' Appends a default-filled row to DT and returns an item bound to it; the item is not added to
    ''' the dictionary.
    ''' </summary>
    Public Function NewItem() As ActivationWorkstationItem
        Dim DR As DataRow
        ' Creates the schema when the table is empty, giving the same columns the item reads from
        ' query results.
        If DT.Rows.Count = 0 Then
            DT.Columns.Add("CustomerID", GetType(Integer))
            DT.Columns.Add("ComputerName", GetType(String))
            DT.Columns.Add("UserName", GetType(String))
            DT.Columns.Add("ActivationDate", GetType(Date))
            DT.Columns.Add("eFQBInteropVersion", GetType(String))
            DT.Columns.Add("unique_id", GetType(Guid))
        End If

        DR = DT.NewRow
        For J As Integer = 0 To DT.Columns.Count - 1
            Select Case DT.Columns(J).DataType.Name
                Case "Int16", "Int32", "Int64", "Double", "Single", "Decimal"
                    ' Numeric columns start at -1, so a new item's CustomerID is -1 until
                    ' assigned.
                    DR(J) = -1  'default value -1
                Case "DateTime", "Date", "DateTimeOffset"
                    DR(J) = #1/1/1990#
                Case "String"
                    DR(J) = ""
                Case "Boolean", "Bit"
                    DR(J) = False
                Case "Object"
                    DR(J) = Nothing
                Case "Guid"
                    DR(J) = Guid.Empty
                Case "SqlHierarchyId", "SqlGeography", "SqlGeometry"
                    DR(J) = DBNull.Value
                Case "Byte[]"
                    DR(J) = New Byte(10) {}
                Case "TimeSpan"
                    DR(J) = TimeSpan.Zero
                Case "Byte" 'Tinyint
                    DR(J) = 0
            End Select
        Next

        DT.Rows.Add(DR)
        ' The new row is the last one, so its index is Rows.Count - 1.
        Dim Item As New ActivationWorkstationItem(DT, DT.Rows.Count - 1)
        Return Item
    End Function
    ''' <summary>
    ''' Uses the item's current unique_id as the key, so it should be set before adding.
    ''' </summary>
    Public Overloads Sub Add(ByRef Item As ActivationWorkstationItem)
        MyBase.Add(Item.unique_id, Item)
    End Sub
    ''' <summary>
    ''' Index is one-based over the enumeration order: Index 1 returns the first key, while 0, a
    ''' negative number or a value past Count returns Guid.Empty.
    ''' </summary>
    Public Function GetKey(ByVal Index As Integer) As Guid
        Dim I As Integer = 0
        Dim Result As Guid = Guid.Empty
        For Each Key As Guid In Me.Keys
            I += 1
            If I = Index Then
                Result = Key
                Exit For
            End If
        Next
        Return Result
    End Function
    ''' <summary>
    ''' Returns the first key whose item matches both names case-insensitively, or Guid.Empty when
    ''' none does.
    ''' </summary>
    Public Function GetKey(ByVal UserName As String, ByVal ComputerName As String) As Guid
        Dim I As Integer = 0
        Dim Result As Guid = Guid.Empty
        For Each Key As Guid In Me.Keys
            I += 1
            If Me.Item(Key).UserName.ToLower = UserName.ToLower = True And Me.Item(Key).ComputerName.ToLower = ComputerName.ToLower = True Then
                Result = Key
                Exit For
            End If
        Next
        Return Result
    End Function
#End Region
    Public ReadOnly Property Activated() As Boolean
        Get
            Return proActivated
        End Get
    End Property
    ''' <summary>
    ''' Calls the efs_ActivateWorkstation stored procedure, then records the activation in a new DT
    ''' row through NewItem and UpdateSource; the row is not added to the dictionary and Activated
    ''' is not changed.
    ''' </summary>
    Public Sub ActivateProduct(ByVal CustomerID As Integer, ByVal eUserID As String, ByVal ComputerName As String)
        Dim Param As SqlParameter = Nothing
        Dim cnx As SqlConnection = Nothing
        Exception = Nothing
        Try
            cnx = GetSQLClientConnectionToSupport(DatabaseName:="eFAACTSupport", Exception:=Exception)
            ' Any failure, including an unopened connection, is caught below and stored in
            ' Exception instead of being thrown.
            If cnx.State = ConnectionState.Open = False Then
                Throw New Exception("Can't connect to the licensing server...")
            End If
            Dim cmd As SqlCommand = cnx.CreateCommand
            Param = New SqlParameter
            With Param
                .ParameterName = "CustomerID"
                .SqlDbType = SqlDbType.Int
                .SqlValue = CustomerID
            End With
            cmd.Parameters.Add(Param)
            Param = New SqlParameter
            With Param
                .ParameterName = "ComputerName"
                .SqlDbType = SqlDbType.VarChar
                .SqlValue = ComputerName
            End With
            cmd.Parameters.Add(Param)
            Param = New SqlParameter
            With Param
                .ParameterName = "UserName"
                .SqlDbType = SqlDbType.VarChar
                .SqlValue = eUserID
            End With
            cmd.Parameters.Add(Param)
            cmd.CommandText = "efs_ActivateWorkstation"
            cmd.CommandType = CommandType.StoredProcedure
            cmd.ExecuteNonQuery()
            ' Runs only after the stored procedure succeeded, since an error there jumps to the
            ' Catch.
            Dim Item As ActivationWorkstationItem = NewItem()
            Item.ComputerName = ComputerName
            Item.CustomerID = CustomerID
            Item.UserName = eUserID
            Item.UpdateSource()

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                cnx.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub
End Class
