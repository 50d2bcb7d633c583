Imports System.Data.SqlClient
Imports System.Security.Permissions
Imports zalvilix.sql.Connection

''' <summary>
''' A Dictionary keyed by CustomerID whose ActivationCompanyFileItem values are each built from the
''' shared table DT and a row index. Items come from a database command or from Decompress. Failures
''' are kept in Exception instead of being thrown.
''' </summary>
<Serializable()>
Public Class ActivationCompanyFile
    Inherits Dictionary(Of Integer, ActivationCompanyFileItem)
    ''' <summary>
    ''' Nothing means no failure was recorded. Decompress can also set it from text, and then it
    ''' carries only the message, not the original exception type.
    ''' </summary>
    Public Exception As Exception = Nothing
    Private DT As New DataTable
    ''' <summary>
    ''' Only the base dictionary data is restored here, so DT is a new empty table after
    ''' deserialization.
    ''' </summary>
    Protected Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, _
            ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.New(info, context)
    End Sub
    ''' <summary>
    ''' Only the base dictionary is written, so Exception and DT are not part of the serialized
    ''' state.
    ''' </summary>
    <SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(info, context)
    End Sub
    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Opens a connection, binds parms, runs the command and adds one item per returned row. Any
    ''' failure, including a failed connection, is caught into Exception, and the dictionary keeps
    ''' whatever items were added before it.
    ''' </summary>
    Public Sub New(ByVal stored_procedure As String, _
                   ByVal command_type As CommandType, _
                   Optional ByRef parms As zalvilix.sql.Parms = Nothing)
        MyBase.New()
        Exception = Nothing
        Dim cnx As SqlConnection = Nothing
        Dim cmd As SqlCommand
        Dim dr As SqlDataReader = Nothing
        Dim Param As SqlParameter = Nothing

        Try
            ' The helper reports its own error through the ByRef Exception argument, so the
            ' connection state is checked as well before going on.
            cnx = GetSQLClientConnectionToSupport(DatabaseName:="eFAACTSupport", Exception:=Exception)
            If cnx.State <> ConnectionState.Open Then
                If Exception Is Nothing Then
                    ' This is thrown only so that the Catch below records it in Exception.
                    Throw New Exception("Can not connect to the database.")
                Else
                    Throw New Exception("Can not connect to the database - " & Exception.Message)
                End If
            End If

            cmd = cnx.CreateCommand
            If Parms IsNot Nothing Then
                For I As Integer = 0 To Parms.Count - 1
                    Param = New SqlParameter
                    With Param
                        .ParameterName = Parms(I).Name
                        .SqlDbType = Parms(I).DataType
                        ' Parameter values arrive as strings, and the text "null" in any letter
                        ' case, such as "NULL", is sent as DBNull.
                        If Parms(I).Value.ToLower = "null" Then
                            .Value = DBNull.Value
                        Else
                            ' The text is converted by the declared type, so "42" with Int becomes
                            ' 42. Text that cannot convert, such as a bad Guid, throws and is
                            ' stored in Exception. A type not listed here leaves Value unset.
                            Select Case Parms(I).DataType
                                Case SqlDbType.UniqueIdentifier
                                    .Value = New Guid(Parms(I).Value)
                                Case SqlDbType.BigInt, SqlDbType.Int, SqlDbType.SmallInt
                                    .Value = CInt(Parms(I).Value)
                                Case SqlDbType.Bit
                                    .Value = CBool(Parms(I).Value)
                                Case SqlDbType.DateTime, SqlDbType.Date, SqlDbType.DateTime2
                                    .Value = CDate(Parms(I).Value)
                                Case SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Money
                                    .Value = CDbl(Parms(I).Value)
                                Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar
                                    .Value = Parms(I).Value
                            End Select
                        End If
                    End With
                    cmd.Parameters.Add(Param)
                Next
            End If
            cmd.CommandTimeout = 120
            cmd.CommandText = stored_procedure
            cmd.CommandType = command_type
            dr = cmd.ExecuteReader
            ' When no rows come back, DT is left without columns, and NewItem later adds its own
            ' schema.
            If dr.HasRows Then
                DT.Load(dr)
                For I As Integer = 0 To DT.Rows.Count - 1
                    Dim Item As New ActivationCompanyFileItem(DT, I)
                    ' A repeated CustomerID makes Dictionary.Add throw. Control then goes to
                    ' Catch, and rows after that one are not added.
                    MyBase.Add(Item.CustomerID, Item)
                Next
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Each close has its own Try because dr or cnx can still be Nothing after an early
            ' failure. Errors on close are discarded.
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
    ''' The layout is "Exception", Chr(191), the exception text, then Chr(193) plus each item's
    ''' compressed text. With no exception and two items it is "Exception", Chr(191), "", Chr(193),
    ''' item 1, Chr(193), item 2.
    ''' </summary>
    Public Function Compress() As String
        Dim Temp As String = String.Empty
        If Exception IsNot Nothing Then Temp = Exception.ToString
        Dim Result As String = "Exception" & Chr(191) & Temp
        For Each Key As Integer In Keys
            Result &= Chr(193) & Me.Item(Key).Compress
        Next
        Return Result
    End Function
    ''' <summary>
    ''' An empty Value changes nothing. Otherwise part 0 is the header, and each later part becomes
    ''' an item created through NewItem, so it gets its own row in DT before its text is loaded.
    ''' </summary>
    Public Sub Decompress(ByVal Value As String)
        If Value.Length > 0 Then
            Dim VA() As String = Value.Split(Chr(193))
            Dim TempArray() As String = VA(0).Split(Chr(191))
            If TempArray(1).Length > 0 Then Exception = New Exception(TempArray(1))
            For I As Integer = 1 To VA.Length - 1
                Dim Item As ActivationCompanyFileItem = NewItem()
                Item.Decompress(VA(I))
                MyBase.Add(Item.CustomerID, Item)
            Next
        End If
    End Sub
#End Region
#Region "Get and Add Item"
    ''' <summary>
    ''' The property is declared without a type, so callers receive DT as Object.
    ''' </summary>
    Public ReadOnly Property GetDataTable
        Get
            Return DT
        End Get
    End Property
    ''' <summary>
    ''' The schema is added only while DT has no rows, which is the case for a table the constructor
    ''' left empty or before Decompress builds its first item.
    ''' </summary>
    Public Function NewItem() As ActivationCompanyFileItem
        If DT.Rows.Count = 0 Then
            DT.Columns.Add("CustomerID", GetType(Integer))
            DT.Columns.Add("InstanceName", GetType(String))
            DT.Columns.Add("IPAddress", GetType(String))
            DT.Columns.Add("InternalIPV4Addr", GetType(String))
            DT.Columns.Add("ExternalIPV4Addr", GetType(String))
            DT.Columns.Add("PortNumber", GetType(String))
            DT.Columns.Add("ActivatedDate", GetType(Date))
            DT.Columns.Add("ModifiedDate", GetType(Date))
            DT.Columns.Add("ModifiedBy", GetType(Integer))
            DT.Columns.Add("SQLVersion", GetType(String))
            DT.Columns.Add("OSVersion", GetType(String))
            DT.Columns.Add("WebVersion", GetType(String))
            DT.Columns.Add("AgentVersion", GetType(String))
            DT.Columns.Add("SysUserUpdated", GetType(Boolean))
            DT.Columns.Add("eFWorkstationVersion", GetType(String))
            DT.Columns.Add("AgentAlive", GetType(Date))
            DT.Columns.Add("eFAACTVersion", GetType(String))
            DT.Columns.Add("eFAACTSystemVersion", GetType(String))
            DT.Columns.Add("SQLReportsLocation", GetType(String))
            DT.Columns.Add("SQLReportsVerson", GetType(String))
            DT.Columns.Add("LastUsed_SSO", GetType(Date))
            DT.Columns.Add("eFAACTImageVersion", GetType(String))
            DT.Columns.Add("SQLUserName", GetType(String))
            DT.Columns.Add("SQLPassword", GetType(String))
            DT.Columns.Add("ServerID", GetType(Integer))
            DT.Columns.Add("SQLInstanceID", GetType(String))
        End If

        Dim DR As DataRow = DT.NewRow
        ' Defaults are set by column type, so Int32 columns such as CustomerID start at -1, dates
        ' at 1/1/1990, strings at "" and Booleans at False.
        For J As Integer = 0 To DT.Columns.Count - 1
            Select Case DT.Columns(J).DataType.Name
                Case "Int32"
                    DR(J) = -1
                Case "DateTime"
                    DR(J) = #1/1/1990#
                Case "String"
                    DR(J) = ""
                Case "Boolean"
                    DR(J) = False
            End Select
        Next

        ' NewItem only adds a row to DT; the caller still has to call Add to put the item in the
        ' dictionary.
        DT.Rows.Add(DR)
        Return New ActivationCompanyFileItem(DT, DT.Rows.Count - 1)
    End Function
    Public Overloads Sub Add(ByRef Item As ActivationCompanyFileItem)
        ' The key is the CustomerID at the moment of the call, and a key already present makes
        ' Dictionary.Add throw to the caller.
        MyBase.Add(Item.CustomerID, Item)
    End Sub
    ''' <summary>
    ''' Index counts from 1 in dictionary enumeration order; anything outside 1..Count gives -1.
    ''' </summary>
    Public Function GetKey(ByVal Index As Integer) As Integer
        ' The keys are walked on every call, so with three keys an Index of 2 returns the second
        ' key after two steps.
        Dim I As Integer = 0
        For Each Key As Integer In Me.Keys
            I += 1
            If I = Index Then Return Key
        Next
        Return -1
    End Function
#End Region
End Class
