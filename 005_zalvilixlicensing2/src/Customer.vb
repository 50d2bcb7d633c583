' Holds customer records keyed by CustomerID, loaded by running a SQL command (usually a stored
' procedure) over the support connection. Load turns each string-valued Parm into a typed
' SqlParameter, reads the result into the shared DataTable DT and wraps each row in a
' CustomerItem. After a load that returns rows, the collection is flattened by Compress and passed
' through clsEncryptedQueryString, and the result is exposed as LicensingFile. Decompress rebuilds
' items from the Compress format, using NewItem to add a default-filled row to DT for each one.
' Failures are not thrown to callers; they are stored in the public Exception field.
Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports System.Data.SqlTypes
Imports zalvilix.sql
Imports zalvilix.security
Imports System.Runtime.Serialization
Imports System.Security.Permissions

<Serializable()> Public Class Customer
    Inherits Dictionary(Of Integer, CustomerItem)

    ''' <summary>
    ''' Only this class can assign this field, and nothing here does, so Licensing_DataSource always
    ''' reports File.
    ''' </summary>
    Private proDataSource As LicensingDataSource = LicensingDataSource.File
    ''' <summary>
    ''' Set only by the constructor that also takes a product code.
    ''' </summary>
    Private proCustomerID As Integer = -1
    ''' <summary>
    ''' Stays empty unless a load returns rows and WriteLicenseFile completes.
    ''' </summary>
    Private proLicensingFile As String = String.Empty
    ''' <summary>
    ''' Shared by Load and NewItem; each CustomerItem is given this table plus a row index, so items
    ''' and rows must stay in step.
    ''' </summary>
    Dim DT As New DataTable
    ''' <summary>
    ''' Holds the last error from Load or WriteLicenseFile, or the text restored by Decompress.
    ''' Callers must check it after constructing, because Load catches everything.
    ''' </summary>
    Public Exception As Exception = Nothing

    'Deserialization constructor.
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Only the dictionary entries come from info. Field initializers still run, so a
        ' deserialized instance has a new empty DT, an empty LicensingFile and no Exception.
        MyBase.New(info, context)
    End Sub

    ' This method is called to serialize data for this class.
    <SecurityPermission(SecurityAction.Demand, _
       SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        ' Writes only the dictionary entries; DT, Exception and the licensing text are not
        ' serialized.
        MyBase.GetObjectData(info, context)
        ' No additional work required for this derived class.
    End Sub

    Public ReadOnly Property LicensingFile() As String
        Get
            Return proLicensingFile
        End Get
    End Property

    ''' <summary>
    ''' Leaves the collection empty, for use with Decompress, NewItem or Add.
    ''' </summary>
    Public Sub New()
    End Sub
    ''' <summary>
    ''' The ID is sent as text and converted back by CInt in Load. A connection or query failure
    ''' shows up only in Exception.
    ''' </summary>
    Public Sub New(ByVal CustomerID As Integer, ByVal ClientComputerName As String)
        Dim Parms As New Parms
        Dim P As New Parm
        P.Name = "CustomerID"
        P.DataType = SqlDbType.Int
        P.Value = CustomerID.ToString
        Parms.Add(P)
        PreLoad("efs_GetCustomersByCustomerID", CommandType.StoredProcedure, Parms)
    End Sub
    Public Sub New(ByVal CustomerID As Integer, ByVal ProductCode As String, ByVal ClientComputerName As String)
        ' Recorded before loading so it is set even if the load fails.
        proCustomerID = CustomerID
        Dim Parms As New Parms
        Dim P As New Parm
        P.Name = "CustomerID"
        P.DataType = SqlDbType.Int
        P.Value = CustomerID.ToString
        Parms.Add(P)

        P = New Parm
        P.Name = "ProductCode"
        ' Sent as NVarChar, so Load passes the string through unchanged unless it reads "null".
        P.DataType = SqlDbType.NVarChar
        P.Value = ProductCode
        Parms.Add(P)

        PreLoad("efs_GetCustomersByCustomerIDProductCode", CommandType.StoredProcedure, Parms)
    End Sub
    ''' <summary>
    ''' If Parms is Nothing, the command runs with no parameters.
    ''' </summary>
    Public Sub New(ByVal CommandText As String,
                   ByVal CommandType As CommandType,
                   Optional ByRef Parms As Parms = Nothing)
        PreLoad(CommandText, CommandType, Parms)
    End Sub

    Private Sub PreLoad(ByVal CommandText As String,
                    ByVal CommandType As CommandType,
                    Optional ByRef Parms As Parms = Nothing)

        Load(CommandText, CommandType, Parms)
    End Sub

    Private Sub Load(ByVal CommandText As String,
                     ByVal CommandType As CommandType,
                     Optional ByRef Parms As Parms = Nothing)
        ' Cleared so that an error from an earlier call does not survive into this load or into
        ' the Compress text.
        Exception = Nothing
        Dim Conn As SqlConnection = Nothing
        Dim Cmd As SqlCommand = Nothing
        Dim DR As SqlDataReader = Nothing
        Dim SqlParam As SqlParameter = Nothing

        Try
            Conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A closed connection becomes a thrown exception, which the Catch below stores in
            ' Exception. The message includes the text of Exception when it is set.
            If Conn.State <> ConnectionState.Open Then
                If Exception Is Nothing Then
                    Throw New Exception("Can't connect to the database.")
                Else
                    Throw New Exception("Can't connect to the database - " & Exception.Message)
                End If
            End If

            Cmd = Conn.CreateCommand
            ' Each Parm value is a string converted according to DataType. The literal "null", in
            ' any case, becomes DBNull for the handled types. For example, Name "CustomerID", Int,
            ' "42" becomes an Int parameter with value 42. BigInt goes through CInt, so values
            ' outside the Int32 range throw and end up in Exception. Decimal and Money values go
            ' through CDbl.
            If Parms IsNot Nothing Then
                For I = 0 To Parms.Count - 1
                    SqlParam = New SqlParameter
                    With SqlParam
                        .ParameterName = Parms(I).Name
                        .SqlDbType = Parms(I).DataType
                        Select Case Parms(I).DataType
                            Case SqlDbType.UniqueIdentifier
                                If Parms(I).Value.ToLower() = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = New Guid(Parms(I).Value)
                                End If
                            Case SqlDbType.BigInt, SqlDbType.Int, SqlDbType.SmallInt
                                If Parms(I).Value.ToLower() = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CInt(Parms(I).Value)
                                End If
                            Case SqlDbType.Bit
                                If Parms(I).Value.ToLower() = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CBool(Parms(I).Value)
                                End If
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2
                                If Parms(I).Value.ToLower() = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CDate(Parms(I).Value)
                                End If
                            Case SqlDbType.Decimal, SqlDbType.Float, SqlDbType.Money
                                If Parms(I).Value.ToLower() = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = CDbl(Parms(I).Value)
                                End If
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar
                                If Parms(I).Value.ToLower() = "null" Then
                                    .Value = DBNull.Value
                                Else
                                    .Value = Parms(I).Value
                                End If
                            ' For these types no Value is assigned, so the parameter is added
                            ' without one.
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
                    Cmd.Parameters.Add(SqlParam)
                Next
            End If
            ' 120 seconds.
            Cmd.CommandTimeout = 120
            Cmd.CommandText = CommandText
            Cmd.CommandType = CommandType
            DR = Cmd.ExecuteReader()
            ' With no rows, the dictionary stays empty and no licensing text is written.
            If DR.HasRows Then
                DT.Load(DR)
                For I = 0 To DT.Rows.Count - 1
                    Dim Item As New CustomerItem(DT, I, True)
                    ' A duplicate CustomerID makes Dictionary.Add throw. The remaining rows are
                    ' then skipped, WriteLicenseFile is not called, and the error lands in
                    ' Exception.
                    MyBase.Add(Item.CustomerID, Item)
                Next
                WriteLicenseFile(Compress())
            End If
        Catch ex As Exception
            ' Recorded rather than rethrown, so constructors always return normally.
            Exception = ex
        Finally
            ' DR or Conn may still be Nothing if an earlier step failed; the empty Catch blocks
            ' absorb the resulting exception.
            Try
                DR.Close()
            Catch ex As Exception
            End Try
            Try
                Conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    Public Function Compress() As String
        Dim ExceptionText As String = String.Empty
        If Exception IsNot Nothing Then ExceptionText = Exception.ToString
        ' Format: "Exception", then Chr(191) and the exception text, then Chr(194) and each item's
        ' own Compress output. For example, with no error and items A and B, the result is
        ' "Exception" & Chr(191) & Chr(194) & A & Chr(194) & B.
        Dim Retval As String = "Exception" & Chr(191) & ExceptionText
        For Each Key As Integer In Keys
            Retval &= Chr(194) & Item(Key).Compress
        Next

        Return Retval
    End Function
    Public Sub Decompress(ByVal Value As String)
        ' An empty string leaves the collection unchanged. Neither the exception text nor any
        ' item's compressed form may contain Chr(194), or the split misaligns.
        If Value.Length > 0 Then
            Dim Rows() As String = Value.Split(Chr(194))
            Dim ExceptionRow() As String = Rows(0).Split(Chr(191))
            ' Only the message survives; the result is a plain Exception.
            If ExceptionRow(1).Length > 0 Then Exception = New Exception(ExceptionRow(1))
            If Rows.Length > 1 Then
                For I = 1 To Rows.Length - 1
                    ' NewItem appends a default row to DT, which the item's Decompress then fills.
                    Dim Item As CustomerItem = NewItem()
                    Item.Decompress(Rows(I))
                    MyBase.Add(Item.CustomerID, Item)
                Next
            End If
        End If
    End Sub

    ' DeepCopy a Customer object by serializing it to a 
    ' MemoryStream object, and then deserializing it to 
    ' produce a new Customer object.
    Public Function Clone() As Customer
        ' Every CustomerItem must be serializable or Serialize throws. As the deserialization
        ' constructor shows, the copy carries only the entries.
        Dim ms As New IO.MemoryStream()
        Dim bf As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
        bf.Serialize(ms, Me)
        ms.Position = 0
        Return bf.Deserialize(ms)
    End Function

    Public ReadOnly Property GetDataTable()
        Get
            ' Typed as Object because the property declares no type.
            Return DT
        End Get
    End Property
    Public Function NewItem() As CustomerItem
        ' The schema is built here only while the table has no rows. After a Load, the reader's
        ' columns are reused instead.
        If DT.Rows.Count = 0 Then
            DT.Columns.Add("CustomerID", GetType(Int32))
            DT.Columns.Add("Name", GetType(String))
            DT.Columns.Add("Address1", GetType(String))
            DT.Columns.Add("Address2", GetType(String))
            DT.Columns.Add("Address3", GetType(String))
            DT.Columns.Add("Address4", GetType(String))
            DT.Columns.Add("City", GetType(String))
            DT.Columns.Add("State", GetType(String))
            DT.Columns.Add("ZipCode", GetType(String))
            DT.Columns.Add("IsAdvisor", GetType(Boolean))
            DT.Columns.Add("IsAffiliate", GetType(Boolean))
            DT.Columns.Add("IsCustomer", GetType(Boolean))
            DT.Columns.Add("IsHostProvider", GetType(Boolean))
            DT.Columns.Add("IsServiceProvider", GetType(Boolean))
            DT.Columns.Add("IsTrial", GetType(Boolean))
            DT.Columns.Add("IsProspect", GetType(Boolean))
            DT.Columns.Add("IsDeveloper", GetType(Boolean))
            DT.Columns.Add("IsSeminar", GetType(Boolean))
            DT.Columns.Add("HostProviderID", GetType(Int32))
            DT.Columns.Add("ServiceProviderID", GetType(Int32))
            DT.Columns.Add("AffiliateID", GetType(Int32))
            DT.Columns.Add("AdvisorID", GetType(Int32))
            DT.Columns.Add("Referral", GetType(String))
            DT.Columns.Add("CompanyEIN", GetType(String))
            DT.Columns.Add("CreateDate", GetType(DateTime))
            DT.Columns.Add("ModifiedDate", GetType(DateTime))
            DT.Columns.Add("ModifiedBy", GetType(Int32))
            DT.Columns.Add("NameKey", GetType(String))
            DT.Columns.Add("IsBetaTester", GetType(Boolean))
            DT.Columns.Add("DisplayGetDeviceInfo", GetType(Boolean))
            DT.Columns.Add("ActiveEmployeeCount", GetType(Integer))
            DT.Columns.Add("LastASessionEndDate", GetType(DateTime))
            DT.Columns.Add("PIN", GetType(String))
        End If
        Dim row As DataRow = DT.NewRow
        ' Defaults depend on the column's type name: integers and floating types get -1, dates get
        ' 1/1/1990, strings get "", booleans get False. Any type not listed keeps the row's DBNull
        ' default.
        For I = 0 To DT.Columns.Count - 1
            Select Case DT.Columns(I).DataType.Name
                Case "Int16", "Int32", "Int64"
                    row(I) = -1
                Case "Double", "Single", "Decimal"
                    row(I) = -1
                Case "DateTime", "Date", "DateTimeOffset"
                    row(I) = #1/1/1990#
                Case "String"
                    row(I) = ""
                Case "Boolean", "Bit"
                    row(I) = False
                Case "Object"
                    row(I) = Nothing
                Case "Guid"
                    row(I) = Guid.Empty
                Case "SqlHierarchyId", "SqlGeography", "SqlGeometry"
                    row(I) = DBNull.Value
                Case "Byte[]"
                    Dim buf(10) As Byte
                    row(I) = buf
                Case "TimeSpan"
                    row(I) = TimeSpan.Zero
                Case "Byte"
                    row(I) = 0
            End Select
        Next
        DT.Rows.Add(row)
        ' The index is the row just appended.
        Return New CustomerItem(DT, DT.Rows.Count - 1, False)
    End Function
    Public Overloads Sub Add(ByRef Item As CustomerItem)
        ' Keyed by the item's CustomerID; a duplicate makes Dictionary.Add throw
        ' ArgumentException.
        MyBase.Add(Item.CustomerID, Item)
    End Sub
    ''' <summary>
    ''' The index is 1-based and follows enumeration order. With keys {7, 3}, GetKey(1) returns 7,
    ''' GetKey(2) returns 3, and GetKey(0) or GetKey(5) returns -1.
    ''' </summary>
    Public Function GetKey(ByVal Index As Integer) As Integer
        Dim Retval As Integer = -1
        Dim Count As Integer = 0
        For Each Key As Integer In Keys
            Count += 1
            If Count = Index Then
                Retval = Key
                Exit For
            End If
        Next
        Return Retval
    End Function

    Public ReadOnly Property Licensing_DataSource() As LicensingDataSource
        Get
            Return proDataSource
        End Get
    End Property

    Public Enum LicensingDataSource
        File
        Support
    End Enum

    Public ReadOnly Property ActivatedInstances As Integer
        Get
            Dim Retval As Integer
            For Each Key As Integer In Keys
                ' For each customer this takes the first eFAACT purchase, then that purchase's
                ' first ActivationCompanyFile, each found through the key returned by the nested
                ' collection's GetKey(1).
                Dim cpi As CustomerPurchasesItem = Me(Key).eFAACT(Me(Key).eFAACT.GetKey(1))
                ' A customer counts as activated when that file's InternalIPV4Addr is non-empty.
                If cpi.ActivationCompanyFile(cpi.ActivationCompanyFile.GetKey(1)).InternalIPV4Addr.Length > 0 Then
                    Retval += 1
                End If
            Next
            Return Retval
        End Get
    End Property

    Private Function WriteLicenseFile(ByVal Text As String) As Boolean
        ' Returns True on every path. A failure is only recorded in Exception, and
        ' proLicensingFile keeps its earlier value.
        Dim Retval As Boolean = True
        Try
            Dim Encrypted As New clsEncryptedQueryString
            ' The whole Compress string is stored under the key "licensing", and the object's
            ' ToString result becomes LicensingFile.
            Encrypted.Add("licensing", Text)
            proLicensingFile = Encrypted.ToString
        Catch ex As Exception
            Exception = ex
        End Try
        Return Retval
    End Function
End Class
