Imports System.Data.SqlClient
''' <summary>
''' Looks up or registers a user's record in the support database and exposes what it finds through
''' read-only properties. The two LoadUser overloads run a stored procedure on the support
''' connection and copy the first returned row into the private fields. CreateUser checks a
''' username, password and tax ID against the customer's own database, then calls CreateCookie to
''' add a row to tblCustomerCookie in the support database. Each method sets the public Exception
''' field to Nothing on entry and stores any error there instead of throwing, so callers must
''' inspect Exception after every call. Fields keep values from earlier calls, since only the tax-ID
''' mismatch path clears one.
''' </summary>
Public Class clsUser

    Private proEmployeeListID As String = String.Empty
    ''' <summary>
    ''' Stays -1 until a successful lookup assigns it; CreateCookie reads this value, so it must be
    ''' set before that call.
    ''' </summary>
    Private proCustomerID As Integer = -1
    Private proCookieExists As Boolean = False
    Private proRedirectUrl As String = String.Empty
    Private proUsername As String = String.Empty
    Private proPassword As String = String.Empty
    Private proEmail As String = String.Empty
    Private proSQLReportsLocation As String = String.Empty

    Public Exception As Exception = Nothing

    Public ReadOnly Property Email() As String
        Get
            Return proEmail
        End Get
    End Property
    Public ReadOnly Property EmployeeListID() As String
        Get
            Return proEmployeeListID
        End Get
    End Property
    Public ReadOnly Property CustomerID() As Integer
        Get
            Return proCustomerID
        End Get
    End Property
    Public ReadOnly Property CookieExists() As Boolean
        Get
            Return proCookieExists
        End Get
    End Property
    Public ReadOnly Property RedirectUrl() As String
        Get
            Return proRedirectUrl
        End Get
    End Property
    Public ReadOnly Property Username() As String
        Get
            Return proUsername
        End Get
    End Property
    Public ReadOnly Property Password() As String
        Get
            Return proPassword
        End Get
    End Property
    Public ReadOnly Property SQLReportsLocation() As String
        Get
            Return proSQLReportsLocation
        End Get
    End Property

    Public Sub LoadUser(ByVal Username As String, ByVal Password As String, ByVal Pin As String)
        Dim cn As SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing
        Dim prm As SqlParameter = Nothing
        Dim rd As SqlDataReader = Nothing
        Exception = Nothing


        Try
            cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' If cn comes back as Nothing, reading State raises a NullReferenceException, which
            ' the Catch stores like any other failure.
            If cn.State <> ConnectionState.Open Then Throw New Exception("@Could not open connection to database...")

            cmd = cn.CreateCommand

            prm = New SqlParameter
            prm.ParameterName = "Username"
            prm.SqlDbType = SqlDbType.NVarChar
            prm.SqlValue = Username
            cmd.Parameters.Add(prm)

            prm = New SqlParameter
            prm.ParameterName = "Password"
            prm.SqlDbType = SqlDbType.NVarChar
            prm.SqlValue = Password
            cmd.Parameters.Add(prm)

            prm = New SqlParameter
            prm.ParameterName = "Pin"
            prm.SqlDbType = SqlDbType.Char
            prm.SqlValue = Pin
            cmd.Parameters.Add(prm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GetUserCookie"
            cmd.CommandType = CommandType.StoredProcedure

            rd = cmd.ExecuteReader

            ' Only the first row is read, and any further rows are ignored; no rows at all is
            ' treated as a failed login.
            If rd.HasRows Then
                rd.Read()
                ' CookieExists is set before the columns are read, so a DBNull or cast failure in
                ' the lines below leaves it True while Exception is set.
                proCookieExists = True
                ' These assignments rely on implicit conversion from Object, so a NULL
                ' EmployeeListID or CustomerID throws InvalidCastException into the Catch.
                proEmployeeListID = rd.Item(rd.GetOrdinal("EmployeeListID"))
                proCustomerID = rd.Item(rd.GetOrdinal("CustomerID"))
                proRedirectUrl = "https://" & CStr(rd.Item(rd.GetOrdinal("DomainName"))) & "/application/main.aspx"
                proUsername = Username
                proPassword = Password
                If rd.IsDBNull(rd.GetOrdinal("SQLReportsLocation")) Then
                    ' With no stored location, the path is built from the customer number, so
                    ' CustomerID 42 gives "/42/".
                    proSQLReportsLocation = "/" & proCustomerID.ToString & "/"
                Else
                    proSQLReportsLocation = rd.Item(rd.GetOrdinal("SQLReportsLocation"))
                End If
            Else
                Throw New Exception("@Login Failed...")
            End If
        Catch ex As Exception
            Exception = ex

        Finally
            ' rd or cn may still be Nothing if an earlier step failed; each Close has its own
            ' empty Catch so one failure cannot skip the other close.
            Try
                rd.Close()
            Catch ex As Exception
            End Try
            Try
                cn.Close()
            Catch ex As Exception
            End Try

        End Try
    End Sub
    ''' <summary>
    ''' Looks a user up by email instead of username and PIN; Username comes from the returned row,
    ''' while RedirectUrl and SQLReportsLocation are left unchanged.
    ''' </summary>
    Public Sub LoadUser(ByVal Email As String, ByVal Password As String)
        Dim cn As SqlConnection = Nothing
        Dim cmd As SqlCommand = Nothing
        Dim prm As SqlParameter = Nothing
        Dim rd As SqlDataReader = Nothing
        Exception = Nothing


        Try
            cn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then Throw New Exception("@Could not open connection to database...")

            cmd = cn.CreateCommand

            prm = New SqlParameter
            prm.ParameterName = "Email"
            prm.SqlDbType = SqlDbType.NVarChar
            prm.SqlValue = Email
            cmd.Parameters.Add(prm)

            prm = New SqlParameter
            prm.ParameterName = "Password"
            prm.SqlDbType = SqlDbType.NVarChar
            prm.SqlValue = Password
            cmd.Parameters.Add(prm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GetUserCookie1"
            cmd.CommandType = CommandType.StoredProcedure

            rd = cmd.ExecuteReader

            If rd.HasRows Then
                rd.Read()
                proCookieExists = True
                proEmployeeListID = rd.Item(rd.GetOrdinal("EmployeeListID"))
                proCustomerID = rd.Item(rd.GetOrdinal("CustomerID"))
                proUsername = rd.Item(rd.GetOrdinal("Username"))
                proEmail = Email
                proPassword = Password
            Else
                Throw New Exception("@Login Failed...")
            End If
        Catch ex As Exception
            Exception = ex

        Finally
            Try
                rd.Close()
            Catch ex As Exception
            End Try
            Try
                cn.Close()
            Catch ex As Exception
            End Try

        End Try
    End Sub
    ''' <summary>
    ''' Validation needs three checks to pass in order: the support database knows the customer, the
    ''' live database accepts the username and password, and the stored TaxpayerID matches TaxID.
    ''' </summary>
    Public Sub CreateUser(ByVal CustomerID As Integer, ByVal TaxID As String, ByVal Username As String, ByVal Password As String)
        Dim cnSupport As SqlConnection = Nothing
        Dim cmdSupport As SqlCommand = Nothing
        Dim prmSupport As SqlParameter = Nothing
        Dim rdSupport As SqlDataReader = Nothing

        Dim cnLive As SqlConnection = Nothing
        Dim cmdLive As SqlCommand = Nothing
        Dim rdLive As SqlDataReader = Nothing
        Dim prmLive As SqlParameter = Nothing
        Exception = Nothing

        Try
            cnSupport = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cnSupport.State <> ConnectionState.Open Then Throw New Exception("@Could not open connection to database...")

            cmdSupport = cnSupport.CreateCommand
            prmSupport = New SqlParameter
            prmSupport.ParameterName = "CustomerID"
            prmSupport.SqlDbType = SqlDbType.Int
            prmSupport.SqlValue = CustomerID
            cmdSupport.Parameters.Add(prmSupport)
            cmdSupport.CommandTimeout = 120
            cmdSupport.CommandText = "efs_GetConnectionProperties_eFAACT_ByCustomerID"
            cmdSupport.CommandType = CommandType.StoredProcedure
            ' This reader serves only as an existence check, and none of its columns are read; it
            ' stays open until the Finally block.
            rdSupport = cmdSupport.ExecuteReader

            If rdSupport.HasRows Then
                rdSupport.Read()
                ' The customer's own database is reached by CustomerID, which is separate from the
                ' support connection.
                cnLive = sql.Connection.GetSQLClientConnection(CustomerID, "eFAACT", Exception)
                If cnLive.State <> ConnectionState.Open Then Throw New Exception("@Could not connect to the assigned datasource...")
                cmdLive = cnLive.CreateCommand
                prmLive = New SqlParameter
                prmLive.ParameterName = "eUserID"
                prmLive.SqlDbType = SqlDbType.NVarChar
                prmLive.SqlValue = Username
                cmdLive.Parameters.Add(prmLive)
                prmLive = New SqlParameter
                prmLive.ParameterName = "ePasswordClear"
                prmLive.SqlDbType = SqlDbType.NVarChar
                prmLive.SqlValue = Password
                cmdLive.Parameters.Add(prmLive)
                ' No CommandTimeout is set here, so the SqlCommand default of 30 seconds applies.
                cmdLive.CommandText = "efs_GetUserFromUserNameAndPassword"
                cmdLive.CommandType = CommandType.StoredProcedure
                rdLive = cmdLive.ExecuteReader

                If rdLive.HasRows Then
                    rdLive.Read()
                    proEmployeeListID = rdLive.Item(rdLive.GetOrdinal("EmployeeListID"))
                    ' The reader must be closed and the parameters cleared before the same command
                    ' can be reused for the plain-text query on this connection.
                    rdLive.Close()
                    cmdLive.Parameters.Clear()

                    ' Only the first tblSystem row of type TaxpayerID is compared.
                    cmdLive.CommandText = "SELECT VALUE FROM tblSystem WHERE [Type] = 'TaxpayerID'"
                    cmdLive.CommandType = CommandType.Text
                    rdLive = cmdLive.ExecuteReader
                    If rdLive.HasRows Then
                        rdLive.Read()
                        If rdLive.IsDBNull(rdLive.GetOrdinal("Value")) Then
                            Throw New Exception("@One or more of the values you entered could not be validated...")
                        End If
                        ' The comparison ignores case, so a stored "ab-12" matches an entered
                        ' "AB-12"; a Nothing TaxID throws a NullReferenceException, which the
                        ' Catch stores.
                        If CStr(rdLive.Item(rdLive.GetOrdinal("Value"))).ToUpper = TaxID.ToUpper Then
                            proCustomerID = CustomerID
                            ' proCustomerID and proEmployeeListID are both set at this point, and
                            ' CreateCookie uses them as query parameters.
                            CreateCookie(Username, Password)
                            ' CreateCookie reports failure only through Exception, so rethrowing
                            ' it sends the error through this method's Catch.
                            If Exception IsNot Nothing Then Throw Exception
                        Else
                            ' Clearing this stops a failed tax-ID check from leaving the looked-up
                            ' employee ID visible through the property.
                            proEmployeeListID = String.Empty
                            Throw New Exception("@One or more of the values you entered could not be validated...")
                        End If
                    Else
                        Throw New Exception("@One or more of the values you entered could not be validated...")
                    End If

                Else
                    Throw New Exception("@One or more of the values you entered could not be validated...")
                End If
            Else
                Throw New Exception("@Could not get the connection information...")
            End If

        Catch ex As Exception
            Exception = ex

        Finally
            Try
                ' The four closes mirror the open order; any of these objects may be Nothing,
                ' depending on where the Try stopped.
                rdSupport.Close()
            Catch ex As Exception
            End Try
            Try
                cnSupport.Close()
            Catch ex As Exception
            End Try
            Try
                rdLive.Close()
            Catch ex As Exception
            End Try
            Try
                cnLive.Close()
            Catch ex As Exception
            End Try

        End Try

    End Sub

    ''' <summary>
    ''' Precondition: proCustomerID and proEmployeeListID must already hold the validated user's
    ''' values, because the insert writes them unchanged.
    ''' </summary>
    Private Sub CreateCookie(ByVal Username As String, ByVal Password As String)

        Dim cnSupport As SqlConnection = Nothing
        Dim cmdSupport As SqlCommand = Nothing
        Dim rdSupport As SqlDataReader = Nothing
        Exception = Nothing

        Try
            cnSupport = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cnSupport.State <> ConnectionState.Open Then Throw New Exception("@Could not open connection to database...")

            cmdSupport = cnSupport.CreateCommand
            With cmdSupport
                ' AddWithValue infers each SQL type from the .NET value, and the same four
                ' parameters serve both the SELECT and the INSERT.
                .Parameters.AddWithValue("@CustomerID", proCustomerID)
                .Parameters.AddWithValue("@EmployeeListID", proEmployeeListID)
                .Parameters.AddWithValue("@Username", Username)
                .Parameters.AddWithValue("@Password", Password)
                .CommandTimeout = 120
                ' A row counts as a duplicate only if all four columns match exactly.
                .CommandText = "SELECT * FROM tblCustomerCookie WHERE CustomerID = @CustomerID AND EmployeeListID = @EmployeeListID AND Username = @Username AND Password = @Password"
                .CommandType = CommandType.Text
                rdSupport = .ExecuteReader
            End With
            If rdSupport.HasRows Then
                ' For a duplicate, CookieExists is left unchanged and the insert is skipped.
                Throw New Exception("@User's profile already exists...")
            Else
                ' The open reader must be closed before ExecuteNonQuery can run on this
                ' connection.
                rdSupport.Close()
                With cmdSupport
                    .CommandTimeout = 120
                    .CommandText = "INSERT INTO tblCustomerCookie(CustomerID, EmployeeListID, Username, Password) VALUES(@CustomerID, @EmployeeListID, @Username, @Password)"
                    .CommandType = CommandType.Text
                    .ExecuteNonQuery()
                End With
            End If
            ' Reached only after the INSERT completes without error.
            proCookieExists = True

        Catch ex As Exception
            Exception = ex

        Finally
            Try
                rdSupport.Close()
            Catch ex As Exception
            End Try
            Try
                cnSupport.Close()
            Catch ex As Exception
            End Try

        End Try
    End Sub


End Class
