Imports System.Data.SqlClient
Imports SqlParameter = System.Data.SqlClient.SqlParameter
Imports System.IO
Imports zalvilix.sql

''' <summary>
''' Holds customer rows keyed by CustomerID, filled by one of the querying constructors. It also
''' keeps a DataTable copy of the same query's result. Errors are not thrown out of the constructors
''' or functions; they are stored in the Exception field, so callers must check it after
''' constructing or calling.
''' </summary>
Public Class clstblCustomer

    Inherits Dictionary(Of Integer, clstblCustomer_row)
    ''' <summary>
    ''' Filled by DataTable.Load from a second run of the constructor's query, and only when the
    ''' first run returned rows. Otherwise it stays an empty table with no columns.
    ''' </summary>
    Private proDataTable As New DataTable

    ''' <summary>
    ''' Last error seen by a constructor or function. The two functions reset it to Nothing on
    ''' entry. A constructor that fails leaves the instance partly or wholly unfilled with this set.
    ''' </summary>
    Public Exception As Exception

    ''' <summary>
    ''' Leaves both the dictionary and the DataTable empty, without touching the database.
    ''' </summary>
    Public Sub New()
        ' does nothing
    End Sub


    ''' <summary>
    ''' Loads customers by running Stmt as plain SQL text, or a select of every row from the
    ''' customer view when Stmt is empty. Any statement passed in must return every column read
    ''' below by name, because GetOrdinal throws for a missing column and the whole load then stops
    ''' in the catch. A Nothing Stmt fails at the Length check the same way.
    ''' </summary>
    Public Sub New(Stmt As String)

        Dim SenderSQLConnection As SqlConnection = Nothing
        Dim SenderSQLDatareader As SqlDataReader = Nothing
        Dim SenderSQLCommand As SqlCommand = Nothing
        Dim SenderSQLDatareader2 As SqlDataReader = Nothing

        Try
            ' A failure here, or a connection that is not open, ends in the catch below, which
            ' stores the error and returns, leaving this instance empty.
            SenderSQLConnection = Connection.GetSQLClientConnectionToSupport("valnoTroSupport", Exception)
            If SenderSQLConnection.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            ' Read data
            Dim SQLCommand As SqlCommand = SenderSQLConnection.CreateCommand
            ' A second command is prepared up front because the same query is run again later to
            ' fill the DataTable.
            SenderSQLCommand = SenderSQLConnection.CreateCommand
            With SQLCommand
                .CommandTimeout = 120
                ' An empty string selects the default query: Stmt = "" runs the full-view select,
                ' while any other text is sent unchanged.
                If Stmt.Length = 0 Then
                    .CommandText = "SELECT * FROM efv_Customer"
                Else
                    .CommandText = Stmt
                End If
                .CommandType = CommandType.Text
                SenderSQLDatareader = .ExecuteReader
            End With

            ' With no rows, the loop and the second query are both skipped, so the dictionary and
            ' the DataTable stay empty and Exception stays Nothing.
            If SenderSQLDatareader.HasRows Then
                While SenderSQLDatareader.Read()
                    Dim row As New clstblCustomer_row
                    With row
                        ' Each column is assigned only when it is not DBNull, so a null column
                        ' leaves that property at whatever value a new clstblCustomer_row starts
                        ' with. A null CustomerID therefore keys the row under that starting
                        ' value.
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("CustomerID")) Then
                            .CustomerID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("CustomerID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Name")) Then
                            .Name = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Name")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Address1")) Then
                            .Address1 = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Address1")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Address2")) Then
                            .Address2 = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Address2")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Address3")) Then
                            .Address3 = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Address3")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Address4")) Then
                            .Address4 = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Address4")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("City")) Then
                            .City = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("City")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("State")) Then
                            .State = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("State")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ZipCode")) Then
                            .ZipCode = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ZipCode")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsAdvisor")) Then
                            .IsAdvisor = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsAdvisor")), Boolean)
                            ' A snapshot of the loaded value, taken only when the column is not
                            ' null. Only this flag and IsServiceProvider get such a copy.
                            .IsAdvisor_Orig = .IsAdvisor
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsAffiliate")) Then
                            .IsAffiliate = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsAffiliate")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsCustomer")) Then
                            .IsCustomer = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsCustomer")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsHostProvider")) Then
                            .IsHostProvider = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsHostProvider")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsServiceProvider")) Then
                            .IsServiceProvider = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsServiceProvider")), Boolean)
                            ' Same snapshot as IsAdvisor_Orig, for the service provider flag.
                            .IsServiceProvider_Orig = .IsServiceProvider
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsTrial")) Then
                            .IsTrial = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsTrial")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsProspect")) Then
                            .IsProspect = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsProspect")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsDeveloper")) Then
                            .IsDeveloper = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsDeveloper")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsSeminar")) Then
                            .IsSeminar = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsSeminar")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsBetaTester")) Then
                            .IsBetaTester = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsBetaTester")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("HostProviderID")) Then
                            .HostProviderID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("HostProviderID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ServiceProviderID")) Then
                            .ServiceProviderID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ServiceProviderID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("AffiliateID")) Then
                            .AffiliateID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("AffiliateID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("AdvisorID")) Then
                            .AdvisorID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("AdvisorID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Referral")) Then
                            .Referral = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Referral")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("CompanyEIN")) Then
                            .CompanyEIN = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("CompanyEIN")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("PIN")) Then
                            ' The column named PIN is stored in the CustomerPIN property; the
                            ' names differ.
                            .CustomerPIN = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("PIN")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ProductCode")) Then
                            .ProductCode = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ProductCode")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("CreateDate")) Then
                            .CreateDate = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("CreateDate")), DateTime)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ModifiedDate")) Then
                            .ModifiedDate = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ModifiedDate")), DateTime)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ModifiedBy")) Then
                            .ModifiedBy = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ModifiedBy")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("NameKey")) Then
                            .NameKey = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("NameKey")), [String])
                        End If
                    End With

                    ' Called only after every property is set, so whatever change state the
                    ' setters may record is cleared as of the loaded values.
                    row.ResetDirty()
                    ' Add throws ArgumentException when two rows share a CustomerID. That ends the
                    ' load in the catch, keeping the rows added so far and leaving the DataTable
                    ' unloaded.
                    Me.Add(row.CustomerID, row)
                End While

                ' The statement is executed a second time, so the DataTable reflects a separate
                ' read. If the data changes between the two runs, the dictionary and the table can
                ' hold different rows.
                With SenderSQLCommand
                    .CommandTimeout = 120
                    If Stmt.Length = 0 Then
                        .CommandText = "SELECT * FROM efv_Customer"
                    Else
                        .CommandText = Stmt
                    End If
                    .CommandType = CommandType.Text
                    SenderSQLDatareader2 = .ExecuteReader
                End With

                ' Load reads the second reader to its end, and the table takes its columns from
                ' that result.
                Me.proDataTable.Load(SenderSQLDatareader2)
            End If

        Catch ex As Exception
            ' Stored so callers can inspect it; the Return still runs the Finally block before
            ' leaving.
            Exception = ex
            Return
        Finally
            ' Each close sits in its own Try so that a reader never opened (still Nothing) throws
            ' only inside its own block, and the remaining closes still run.
            Try
                SenderSQLDatareader.Close()
            Catch ex As Exception

            End Try
            Try
                SenderSQLDatareader2.Close()
            Catch ex As Exception

            End Try
            Try
                ' The connection is closed last, after both readers.
                SenderSQLConnection.Close()
            Catch ex As Exception

            End Try
        End Try


    End Sub

    ''' <summary>
    ''' Same load as the text constructor, but the caller supplies the command text, command type
    ''' and parameters, e.g. a stored procedure name with CommandType.StoredProcedure. The result
    ''' must still carry every column read below. Parms may be Nothing, in which case no parameters
    ''' are added.
    ''' </summary>
    Public Sub New(Command As String, CommandType As CommandType, ByRef Parms As Parms)

        Dim SenderSQLConnection As SqlConnection = Nothing
        Dim SenderSQLCommand As SqlCommand = Nothing
        Dim SenderSQLDatareader As SqlDataReader = Nothing
        Dim SenderSQLCommand2 As SqlCommand = Nothing
        Dim SenderSQLDatareader2 As SqlDataReader = Nothing

        Dim sqlParameter As SqlParameter = Nothing

        Try
            SenderSQLConnection = Connection.GetSQLClientConnectionToSupport("valnoTroSupport", Exception)
            If SenderSQLConnection.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            ' Read data
            SenderSQLCommand = SenderSQLConnection.CreateCommand
            ' Two commands and two parameter sets are built because an SqlParameter can belong to
            ' only one SqlParameterCollection. Adding the same instance to the second command
            ' would throw ArgumentException.
            SenderSQLCommand2 = SenderSQLConnection.CreateCommand
            If Parms IsNot Nothing Then
                ' Parms is read by zero-based index from 0 to Count - 1, so an empty collection
                ' adds nothing.
                For index As Integer = 0 To Parms.Count - 1
                    sqlParameter = New SqlParameter
                    With sqlParameter
                        .ParameterName = Parms(index).Name
                        .SqlDbType = Parms(index).DataType
                        ' The value is converted to the CLR type matching the declared SqlDbType,
                        ' e.g. DataType Int with Value "15" becomes the Integer 15. A value that
                        ' cannot convert, such as DBNull or non-numeric text, throws
                        ' InvalidCastException and ends the load in the catch. A type named in no
                        ' case leaves Value unassigned.
                        Select Case Parms(index).DataType
                            Case SqlDbType.BigInt
                                .Value = CType(Parms(index).Value, Long)
                            Case SqlDbType.Int, SqlDbType.SmallInt
                                .Value = CType(Parms(index).Value, Integer)
                            Case SqlDbType.Bit
                                .Value = CType(Parms(index).Value, Boolean)
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2
                                .Value = CType(Parms(index).Value, DateTime)
                            Case SqlDbType.Decimal, SqlDbType.Money
                                .Value = CType(Parms(index).Value, [Decimal])
                            Case SqlDbType.Float
                                .Value = CType(Parms(index).Value, [Double])
                            ' These types are assigned as given, leaving any conversion to
                            ' SqlParameter when the command executes.
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar, SqlDbType.Binary, SqlDbType.Char, SqlDbType.Image, SqlDbType.Real, SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, SqlDbType.SmallMoney, SqlDbType.Timestamp, SqlDbType.TinyInt, SqlDbType.VarBinary
                                .Value = Parms(index).Value
                        End Select
                    End With
                    SenderSQLCommand.Parameters.Add(sqlParameter)
                Next
            End If


            ' Identical to the loop above, producing fresh SqlParameter objects for the second
            ' command.
            If Parms IsNot Nothing Then
                For index As Integer = 0 To Parms.Count - 1
                    sqlParameter = New SqlParameter
                    With sqlParameter
                        .ParameterName = Parms(index).Name
                        .SqlDbType = Parms(index).DataType
                        Select Case Parms(index).DataType
                            Case SqlDbType.BigInt
                                .Value = CType(Parms(index).Value, Long)
                            Case SqlDbType.Int, SqlDbType.SmallInt
                                .Value = CType(Parms(index).Value, Integer)
                            Case SqlDbType.Bit
                                .Value = CType(Parms(index).Value, Boolean)
                            Case SqlDbType.Date, SqlDbType.DateTime, SqlDbType.DateTime2
                                .Value = CType(Parms(index).Value, DateTime)
                            Case SqlDbType.Decimal, SqlDbType.Money
                                .Value = CType(Parms(index).Value, [Decimal])
                            Case SqlDbType.Float
                                .Value = CType(Parms(index).Value, [Double])
                            Case SqlDbType.NChar, SqlDbType.NText, SqlDbType.NVarChar, SqlDbType.Text, SqlDbType.VarChar, SqlDbType.Binary, SqlDbType.Char, SqlDbType.Image, SqlDbType.Real, SqlDbType.UniqueIdentifier, SqlDbType.SmallDateTime, SqlDbType.SmallMoney, SqlDbType.Timestamp, SqlDbType.TinyInt, SqlDbType.VarBinary
                                .Value = Parms(index).Value
                        End Select
                    End With
                    SenderSQLCommand2.Parameters.Add(sqlParameter)
                Next
            End If


            With SenderSQLCommand
                .CommandTimeout = 120
                .CommandText = Command
                ' CommandType here is the constructor's argument, which shadows the enum name
                ' inside this method.
                .CommandType = CommandType
                SenderSQLDatareader = .ExecuteReader
            End With

            ' As in the text constructor, no rows means nothing is loaded and the second command
            ' never runs.
            If SenderSQLDatareader.HasRows Then
                While SenderSQLDatareader.Read()
                    Dim row As New clstblCustomer_row
                    With row
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("CustomerID")) Then
                            .CustomerID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("CustomerID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Name")) Then
                            .Name = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Name")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Address1")) Then
                            .Address1 = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Address1")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Address2")) Then
                            .Address2 = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Address2")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Address3")) Then
                            .Address3 = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Address3")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Address4")) Then
                            .Address4 = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Address4")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("City")) Then
                            .City = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("City")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("State")) Then
                            .State = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("State")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ZipCode")) Then
                            .ZipCode = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ZipCode")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsAdvisor")) Then
                            .IsAdvisor = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsAdvisor")), Boolean)
                            .IsAdvisor_Orig = .IsAdvisor
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsAffiliate")) Then
                            .IsAffiliate = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsAffiliate")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsCustomer")) Then
                            .IsCustomer = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsCustomer")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsHostProvider")) Then
                            .IsHostProvider = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsHostProvider")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsServiceProvider")) Then
                            .IsServiceProvider = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsServiceProvider")), Boolean)
                            .IsServiceProvider_Orig = .IsServiceProvider
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsTrial")) Then
                            .IsTrial = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsTrial")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsProspect")) Then
                            .IsProspect = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsProspect")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsDeveloper")) Then
                            .IsDeveloper = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsDeveloper")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsSeminar")) Then
                            .IsSeminar = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsSeminar")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("IsBetaTester")) Then
                            .IsBetaTester = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("IsBetaTester")), Boolean)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("HostProviderID")) Then
                            .HostProviderID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("HostProviderID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ServiceProviderID")) Then
                            .ServiceProviderID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ServiceProviderID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("AffiliateID")) Then
                            .AffiliateID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("AffiliateID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("AdvisorID")) Then
                            .AdvisorID = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("AdvisorID")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("Referral")) Then
                            .Referral = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("Referral")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("CompanyEIN")) Then
                            .CompanyEIN = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("CompanyEIN")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("PIN")) Then
                            .CustomerPIN = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("PIN")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ProductCode")) Then
                            .ProductCode = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ProductCode")), [String])
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("CreateDate")) Then
                            .CreateDate = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("CreateDate")), DateTime)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ModifiedDate")) Then
                            .ModifiedDate = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ModifiedDate")), DateTime)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("ModifiedBy")) Then
                            .ModifiedBy = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("ModifiedBy")), Integer)
                        End If
                        If Not SenderSQLDatareader.IsDBNull(SenderSQLDatareader.GetOrdinal("NameKey")) Then
                            .NameKey = CType(SenderSQLDatareader.Item(SenderSQLDatareader.GetOrdinal("NameKey")), [String])
                        End If
                    End With

                    row.ResetDirty()
                    ' Keyed by CustomerID, so a repeated ID throws here and stops the load with
                    ' the rows added so far.
                    Me.Add(row.CustomerID, row)
                End While

                ' Second execution, carrying the second parameter set, used only to fill the
                ' DataTable.
                With SenderSQLCommand2
                    .CommandTimeout = 120
                    .CommandText = Command
                    .CommandType = CommandType
                    SenderSQLDatareader2 = .ExecuteReader
                End With

                Me.proDataTable.Load(SenderSQLDatareader2)
            End If

        Catch ex As Exception
            ' Stored for the caller; Finally still runs the closes below.
            Exception = ex
            Return
        Finally
            ' Same independent closes as in the text constructor; a Nothing reader or connection
            ' is ignored.
            Try
                SenderSQLDatareader.Close()
            Catch ex As Exception

            End Try
            Try
                SenderSQLDatareader2.Close()
            Catch ex As Exception

            End Try
            Try
                SenderSQLConnection.Close()
            Catch ex As Exception

            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Returns the internal table itself, so changes made through it are seen by every later read
    ''' of this property.
    ''' </summary>
    Public ReadOnly Property DataTable As DataTable
        Get
            Return Me.proDataTable
        End Get
    End Property

    ''' <summary>
    ''' Returns the row at a 1-based position in the order Me.Keys enumerates, found by counting
    ''' through the keys. With keys added as 17, 4, 9, RecordNumber 2 gives the row for key 4. Zero,
    ''' negatives or a number above Count return Nothing. Each call walks from the start, so cost
    ''' grows with the position.
    ''' </summary>
    Public Function GetRecordNumber(RecordNumber As Integer) As clstblCustomer_row
        Dim row As clstblCustomer_row = Nothing
        Dim CurrentIndex As Integer = 0
        For Each key As Integer In Me.Keys
            CurrentIndex += 1
            If CurrentIndex = RecordNumber Then
                row = Item(key)
                Exit For
            End If
        Next
        Return row
    End Function

    ''' <summary>
    ''' Same counting as GetRecordNumber, but returns the key itself: keys 17, 4, 9 and Index 3 give
    ''' 9. Positions out of range return -1.
    ''' </summary>
    Public Function GetCustomerKey(Index As Integer) As Integer
        Dim Key As Integer = -1
        Dim CurrentIndex As Integer = 0

        For Each K As Integer In Me.Keys
            CurrentIndex += 1
            If CurrentIndex = Index Then
                Key = K
                Exit For
            End If
        Next

        Return Key
    End Function

    ''' <summary>
    ''' Asks the stored procedure efs_GetNextHosted for a customer ID and returns the first column
    ''' of its first row. Returns -1 whenever anything fails, with the reason in Exception, so
    ''' callers can test either. Does not read or change the rows held in this dictionary.
    ''' </summary>
    Public Function GetNextHostedCustomerID(Optional WithQuickBooks As Boolean = False) As Integer
        Dim CustomerID As Integer = -1

        Dim SQLConnection As SqlConnection = Nothing
        Dim DataReader As SqlDataReader = Nothing

        ' Cleared first so a leftover error from an earlier call is not mistaken for this call's
        ' failure.
        Exception = Nothing
        Try
            SQLConnection = Connection.GetSQLClientConnectionToSupport("valnoTroSupport", Exception)
            If SQLConnection.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If

            ' Read data
            Dim SQLCommand As SqlCommand = SQLConnection.CreateCommand

            Dim QuickBooksParameter As New SqlParameter
            With QuickBooksParameter
                .ParameterName = "QuickBooks"
                .SqlDbType = SqlDbType.Bit
                ' IIf returns Object, so the Bit is sent as a boxed 1 when the flag is True and 0
                ' otherwise.
                .SqlValue = IIf(WithQuickBooks, 1, 0)
            End With

            With SQLCommand
                .CommandTimeout = 120
                .CommandText = "efs_GetNextHosted"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(QuickBooksParameter)
                DataReader = .ExecuteReader
            End With

            ' Only the first row is read, and any further rows are ignored. An empty result is
            ' turned into an exception so it is reported through Exception, with CustomerID left
            ' at -1.
            If DataReader.HasRows Then
                DataReader.Read()
                ' A DBNull or non-integer first column throws here, which also yields -1.
                CustomerID = CType(DataReader.Item(0), Integer)
            Else
                Throw New Exception("There are no templated customers to choose from.")
            End If

        Catch ex As Exception
            Exception = ex
        Finally
            ' DataReader is Nothing when the failure happened before ExecuteReader; the Try
            ' swallows the resulting error.
            Try
                DataReader.Close()
            Catch ex As Exception

            End Try
            Try
                SQLConnection.Close()
            Catch ex As Exception

            End Try
        End Try
        Return CustomerID
    End Function

    ''' <summary>
    ''' Writes one line per customer that has a primary contact into a fixed text file. Each line is
    ''' built from the template row loaded with 15, with placeholders replaced by customer and
    ''' contact fields. Returns True only when the loop finishes; any failure returns False with the
    ''' reason in Exception. ActionInitiatedBy is passed only to the alert mail.
    ''' </summary>
    Public Function ExportCustomersToStore(ActionInitiatedBy As Integer) As Boolean
        Dim CustomerExportFile As StreamWriter = Nothing
        Dim Result As Boolean = False

        Exception = Nothing
        Try

            ' The template row is loaded once, and its text is copied fresh for every customer.
            Dim tblTemplate As New clstblTemplate_row(15)
            Dim sBody As String
            ' False means the file is overwritten rather than appended, so each export starts from
            ' an empty file. With no customers the file ends up empty and the result is True.
            CustomerExportFile = FileIO.FileSystem.OpenTextFileWriter("C:\webresources\admin\customerexport.txt", False)

            For Each CustomerKey As Integer In Me.Keys
                sBody = tblTemplate.template
                ' Real line breaks in the template are removed so each customer occupies one line.
                ' Breaks wanted in the output come only from the {CRLF} placeholder handled below.
                sBody = sBody.Replace(vbCrLf, "")

                ' Customers whose GetFirstPrimaryContactID is -1 or lower are skipped and produce
                ' no line.
                If Me.Item(CustomerKey).tblContact.GetFirstPrimaryContactID > -1 Then
                    ' The contact name is split on single spaces: "Ann Lee Smith" gives FirstName
                    ' "Ann" and LastName "Lee", with "Smith" dropped. "Ann" alone gives an empty
                    ' LastName.
                    Dim ContactSplit() As String = Me.Item(CustomerKey).tblContact.Item(Me.Item(CustomerKey).tblContact.GetFirstPrimaryContactID).Name.Split(" "c)
                    sBody = sBody.Replace("{FirstName}", ContactSplit(0))
                    If ContactSplit.Length > 1 Then
                        sBody = sBody.Replace("{LastName}", ContactSplit(1))
                    Else
                        sBody = sBody.Replace("{LastName}", "")
                    End If
                    ' Name "Acme" with CustomerID 42 becomes "Acme [42]".
                    sBody = sBody.Replace("{Company}", Me.Item(CustomerKey).Name & " [" & Me.Item(CustomerKey).CustomerID.ToString & "]")
                    sBody = sBody.Replace("{CompanyAddress}", Me.Item(CustomerKey).Address)
                    sBody = sBody.Replace("{City}", Me.Item(CustomerKey).City)
                    sBody = sBody.Replace("{State}", Me.Item(CustomerKey).State)
                    sBody = sBody.Replace("{ZipCode}", Me.Item(CustomerKey).ZipCode)

                    sBody = sBody.Replace("{email}", Me.Item(CustomerKey).tblContact.Item(Me.Item(CustomerKey).tblContact.GetFirstPrimaryContactID).Email)
                    sBody = sBody.Replace("{password}", Me.Item(CustomerKey).tblContact.Item(Me.Item(CustomerKey).tblContact.GetFirstPrimaryContactID).Password)
                    sBody = sBody.Replace("{Office}", Me.Item(CustomerKey).tblContact.Item(Me.Item(CustomerKey).tblContact.GetFirstPrimaryContactID).Office)

                    ' Done after the line-break removal, so the text still stays on one line in
                    ' the file.
                    sBody = sBody.Replace("{CRLF}", "<br />")
                    ' Any "{" left after all replacements, whether from an unknown placeholder or
                    ' from the customer data itself, sends an alert mail with the partly filled
                    ' text and then throws, stopping the export. Lines already written for earlier
                    ' customers remain in the file.
                    If sBody.Contains("{") Then
                        ' alert support
                        Dim EMail As New clsSMTPMail(1025)
                        Dim ToList As New System.Collections.Specialized.StringCollection()
                        ToList.Add("support@vendor.example")
                        EMail.SendMail("Template " & tblTemplate.templatedesc, "The following template has unrecognized variables - " & vbCrLf & vbCrLf & sBody, "", ToList, Nothing, Nothing, Nothing, "", "vendor.example", ActionInitiatedBy, False)
                        ' Thrown after the mail call, so if SendMail throws, its error is what
                        ' ends up in Exception instead of this one.
                        Throw New Exception("Invalid variables in template...")
                    End If
                    CustomerExportFile.WriteLine(sBody)
                End If
            Next
            ' Reached only when every customer was processed without an exception.
            Result = True

        Catch ex As Exception
            Exception = ex
        Finally
            Try
                ' Closing in Finally writes out whatever lines were written, even when the export
                ' stopped early. If the file never opened, the Nothing writer throws inside this
                ' Try and is ignored.
                CustomerExportFile.Close()
            Catch ex As Exception

            End Try
        End Try
        Return Result
    End Function

End Class
