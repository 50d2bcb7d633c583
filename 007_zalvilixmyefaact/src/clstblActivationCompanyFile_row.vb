' Holds one customer's activation record from the eFAACTSupport database and moves it to and from
' that database through stored procedures keyed on the customer ID. Either the CustomerID
' constructor or Load fills the private fields and the clsVersion objects from a single result
' row. Update and the Update… methods then write back one value or a small group of values each.
' Every database method opens its own connection, binds CustomerID from proCustomerID, runs one
' procedure and closes the connection in Finally. So CustomerID must be set before calling any of
' them. No method lets an exception escape; the outcome is reported only through the public
' Exception field, which callers must check after each call.
Imports zalvilix.sql

''' <summary>
''' Each database method follows the same pattern: throw inside Try when the connection is not open,
''' so that the Catch block handles that failure and every other one the same way. The exception is
''' stored in Exception and nothing reaches the caller.
''' </summary>
Public Class clstblActivationCompanyFile_row
    ''' <summary>
    ''' Set by any method that fails. The Update methods and Load clear it first. Deactivate does not,
    ''' so an older error can still be present after it succeeds.
    ''' </summary>
    Public Exception As Exception
    ''' <summary>
    ''' Re-reads the row for the current proCustomerID into this instance, so CustomerID must be set
    ''' first, or the default of -1 is sent. Fields whose column is null, and all fields when no row
    ''' comes back, keep whatever values they already held rather than being reset.
    ''' </summary>
    Public Sub Load()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim rdr As SqlClient.SqlDataReader = Nothing
        Exception = Nothing

        Try

            ' The helper receives the Exception field as well, so it may leave its own error
            ' there. The state check below still decides whether this method goes on.
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' If the helper returns Nothing instead of a closed connection, reading State throws,
            ' and that exception is the one the Catch block stores.
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand
            Dim par As SqlClient.SqlParameter


            par = New SqlClient.SqlParameter
            par.ParameterName = "CustomerID"
            par.SqlDbType = SqlDbType.Int
            ' The parameter name must match the stored procedure's parameter; the same single
            ' CustomerID parameter is built the same way in every method of the class.
            par.SqlValue = proCustomerID
            cmd.Parameters.Add(par)

            ' SqlCommand.CommandTimeout is in seconds, so each procedure call in this class may
            ' run up to two minutes before it fails into the Catch block.
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GettblActivationCompanyFile"
            cmd.CommandType = CommandType.StoredProcedure

            rdr = cmd.ExecuteReader
            ' Only the first row is read; any further rows the procedure returns are ignored.
            If rdr.HasRows = True Then
                rdr.Read()
                ' GetOrdinal throws if the result set lacks a column name. In that case the fields
                ' assigned before it are already updated, the later ones keep their old values,
                ' and the error lands in Exception.
                If rdr.IsDBNull(rdr.GetOrdinal("CustomerID")) = False Then
                    ' The row's CustomerID replaces the one that was sent, so the instance
                    ' reflects whatever key the procedure returned.
                    proCustomerID = rdr.Item(rdr.GetOrdinal("CustomerID"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("InstanceName")) = False Then
                    proInstanceName = rdr.Item(rdr.GetOrdinal("InstanceName"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("IPAddress")) = False Then
                    proIPAddress = rdr.Item(rdr.GetOrdinal("IPAddress"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("PortNumber")) = False Then
                    proPortNumber = rdr.Item(rdr.GetOrdinal("PortNumber"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("ActivatedDate")) = False Then
                    proActivatedDate = rdr.Item(rdr.GetOrdinal("ActivatedDate"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("InternalIPV4Addr")) = False Then
                    proInternalIPV4Addr = rdr.Item(rdr.GetOrdinal("InternalIPV4Addr"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("ExternalIPV4Addr")) = False Then
                    proExternalIPV4Addr = rdr.Item(rdr.GetOrdinal("ExternalIPV4Addr"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("ModifiedDate")) = False Then
                    proModifiedDate = rdr.Item(rdr.GetOrdinal("ModifiedDate"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("ModifiedBy")) = False Then
                    proModifiedBy = rdr.Item(rdr.GetOrdinal("ModifiedBy"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("SQLVersion")) = False Then
                    ' Unlike the CustomerID constructor, Load copies every non-null version value
                    ' without checking for a dot, so a value such as "15" is accepted here but
                    ' skipped there.
                    SQLVersion.Version = rdr.Item(rdr.GetOrdinal("SQLVersion"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("WebVersion")) = False Then
                    WebVersion.Version = rdr.Item(rdr.GetOrdinal("WebVersion"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("OSVersion")) = False Then
                    OSVersion.Version = rdr.Item(rdr.GetOrdinal("OSVersion"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("AgentVersion")) = False Then
                    AgentVersion.Version = rdr.Item(rdr.GetOrdinal("AgentVersion"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("AgentAlive")) = False Then
                    ' The value is turned into text and then parsed by CDate, which uses the
                    ' current culture. A text value whose day/month order does not match that
                    ' culture fails and stops the load at this column.
                    proAgentAlive = CDate(CStr(rdr.Item(rdr.GetOrdinal("AgentAlive"))))
                End If

                If rdr.IsDBNull(rdr.GetOrdinal("eFWorkstationVersion")) = False Then
                    WorkstationVersion.Version = rdr.Item(rdr.GetOrdinal("eFWorkstationVersion"))
                End If

                If rdr.IsDBNull(rdr.GetOrdinal("eFAACTVersion")) = False Then
                    eFAACTVersion.Version = rdr.Item(rdr.GetOrdinal("eFAACTVersion"))
                End If

                If rdr.IsDBNull(rdr.GetOrdinal("eFAACTSystemVersion")) = False Then
                    eFAACTSystemVersion.Version = rdr.Item(rdr.GetOrdinal("eFAACTSystemVersion"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("SQLReportsLocation")) = False Then
                    proSQLReportsLocation = rdr.Item(rdr.GetOrdinal("SQLReportsLocation"))
                End If
                ' The column name is spelled "SQLReportsVerson" and must match the result set
                ' exactly, because GetOrdinal looks it up by name.
                If rdr.IsDBNull(rdr.GetOrdinal("SQLReportsVerson")) = False Then
                    SQLReportsVerson.Version = rdr.Item(rdr.GetOrdinal("SQLReportsVerson"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("LastUsed_SSO")) = False Then
                    proLastUsed_SSO = rdr.Item(rdr.GetOrdinal("LastUsed_SSO"))
                End If
            End If
        Catch ex As Exception
            ' Catching here means a failed Load leaves a partly filled instance; Exception is the
            ' only sign of that.
            Exception = ex
        Finally
            ' rdr is still Nothing when the failure came before ExecuteReader; the empty Catch
            ' swallows the resulting error so the connection below is still closed and Exception
            ' is not overwritten.
            Try
                rdr.Close()
            Catch ex As Exception
            End Try
            ' Closed after the reader, and wrapped the same way, so a close failure never replaces
            ' the error already stored.
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Starts at -1, which is what every procedure receives as the customer key until CustomerID is
    ''' set or loaded.
    ''' </summary>
    Private proCustomerID As Integer = -1
    ''' <summary>
    ''' Leaves every field at its declared default. The caller is expected to set CustomerID and
    ''' then call Load or one of the Update methods.
    ''' </summary>
    Public Sub New()
        'nothing to do
    End Sub
    ''' <summary>
    ''' Loads the record for the given customer, like Load, but it does not clear Exception first.
    ''' It also stores a version value only when its text contains a dot.
    ''' </summary>
    Public Sub New(CustomerID As Integer)
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim rdr As SqlClient.SqlDataReader = Nothing

        Try
            ' Assigned before connecting, so even when the connection or the query fails the
            ' instance still carries the requested customer ID for later calls.
            proCustomerID = CustomerID
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand
            Dim par As SqlClient.SqlParameter


            par = New SqlClient.SqlParameter
            par.ParameterName = "CustomerID"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = proCustomerID
            cmd.Parameters.Add(par)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GettblActivationCompanyFile"
            cmd.CommandType = CommandType.StoredProcedure

            rdr = cmd.ExecuteReader
            ' When no row exists, every field except CustomerID keeps its declared default.
            If rdr.HasRows = True Then
                rdr.Read()
                If rdr.IsDBNull(rdr.GetOrdinal("CustomerID")) = False Then
                    proCustomerID = rdr.Item(rdr.GetOrdinal("CustomerID"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("InstanceName")) = False Then
                    proInstanceName = rdr.Item(rdr.GetOrdinal("InstanceName"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("IPAddress")) = False Then
                    proIPAddress = rdr.Item(rdr.GetOrdinal("IPAddress"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("PortNumber")) = False Then
                    proPortNumber = rdr.Item(rdr.GetOrdinal("PortNumber"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("ActivatedDate")) = False Then
                    proActivatedDate = rdr.Item(rdr.GetOrdinal("ActivatedDate"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("InternalIPV4Addr")) = False Then
                    proInternalIPV4Addr = rdr.Item(rdr.GetOrdinal("InternalIPV4Addr"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("ExternalIPV4Addr")) = False Then
                    proExternalIPV4Addr = rdr.Item(rdr.GetOrdinal("ExternalIPV4Addr"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("ModifiedDate")) = False Then
                    proModifiedDate = rdr.Item(rdr.GetOrdinal("ModifiedDate"))
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("ModifiedBy")) = False Then
                    proModifiedBy = rdr.Item(rdr.GetOrdinal("ModifiedBy"))
                End If

                If rdr.IsDBNull(rdr.GetOrdinal("SQLVersion")) = False Then
                    ' Version values without a dot are skipped and the clsVersion keeps its prior
                    ' value. For example, "15" is ignored while "15.0" is passed on. CStr on the
                    ' column value runs first, so a value that cannot become text throws into the
                    ' Catch.
                    If CStr(rdr.Item(rdr.GetOrdinal("SQLVersion"))).Contains(".") = True Then
                        SQLVersion.Version = rdr.Item(rdr.GetOrdinal("SQLVersion"))
                    End If
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("WebVersion")) = False Then
                    If CStr(rdr.Item(rdr.GetOrdinal("WebVersion"))).Contains(".") = True Then
                        WebVersion.Version = rdr.Item(rdr.GetOrdinal("WebVersion"))
                    End If
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("OSVersion")) = False Then
                    If CStr(rdr.Item(rdr.GetOrdinal("OSVersion"))).Contains(".") = True Then
                        OSVersion.Version = rdr.Item(rdr.GetOrdinal("OSVersion"))
                    End If
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("AgentVersion")) = False Then
                    If CStr(rdr.Item(rdr.GetOrdinal("AgentVersion"))).Contains(".") = True Then
                        AgentVersion.Version = rdr.Item(rdr.GetOrdinal("AgentVersion"))
                    End If
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("AgentAlive")) = False Then
                    ' Same culture-dependent CDate parsing as in Load; no dot check applies to
                    ' this date column.
                    proAgentAlive = CDate(CStr(rdr.Item(rdr.GetOrdinal("AgentAlive"))))
                End If

                If rdr.IsDBNull(rdr.GetOrdinal("eFWorkstationVersion")) = False Then
                    If CStr(rdr.Item(rdr.GetOrdinal("eFWorkstationVersion"))).Contains(".") = True Then
                        WorkstationVersion.Version = rdr.Item(rdr.GetOrdinal("eFWorkstationVersion"))
                    End If
                End If

                If rdr.IsDBNull(rdr.GetOrdinal("eFAACTVersion")) = False Then
                    If CStr(rdr.Item(rdr.GetOrdinal("eFAACTVersion"))).Contains(".") = True Then
                        eFAACTVersion.Version = rdr.Item(rdr.GetOrdinal("eFAACTVersion"))
                    End If
                End If

                If rdr.IsDBNull(rdr.GetOrdinal("eFAACTSystemVersion")) = False Then
                    If CStr(rdr.Item(rdr.GetOrdinal("eFAACTSystemVersion"))).Contains(".") = True Then
                        eFAACTSystemVersion.Version = rdr.Item(rdr.GetOrdinal("eFAACTSystemVersion"))
                    End If
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("SQLReportsLocation")) = False Then
                    proSQLReportsLocation = rdr.Item(rdr.GetOrdinal("SQLReportsLocation"))
                End If

                If rdr.IsDBNull(rdr.GetOrdinal("SQLReportsVerson")) = False Then
                    If CStr(rdr.Item(rdr.GetOrdinal("SQLReportsVerson"))).Contains(".") = True Then
                        SQLReportsVerson.Version = rdr.Item(rdr.GetOrdinal("SQLReportsVerson"))
                    End If
                End If
                If rdr.IsDBNull(rdr.GetOrdinal("LastUsed_SSO")) = False Then
                    proLastUsed_SSO = rdr.Item(rdr.GetOrdinal("LastUsed_SSO"))
                End If
            End If
        Catch ex As Exception
            ' Any error from connecting, a missing column or a conversion ends the constructor
            ' here. The object still gets created, holding whatever was filled before the failure.
            Exception = ex
        Finally
            Try
                rdr.Close()
            Catch ex As Exception
            End Try
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Empty until a non-null SQLReportsLocation column is loaded. UpdateSQLReportsLocation sends
    ''' it as it stands, empty or not.
    ''' </summary>
    Private proSQLReportsLocation As String = String.Empty
    Public Property SQLReportsLocation() As String
        Get
            Return proSQLReportsLocation
        End Get
        Set(ByVal Value As String)
            proSQLReportsLocation = Value
        End Set
    End Property
    ''' <summary>
    ''' The 1990-01-01 default stays in place when the LastUsed_SSO column is null or no row is
    ''' found. UpdateSSOLastUsed sends whatever value is here, default included.
    ''' </summary>
    Private proLastUsed_SSO As Date = New Date(1990, 1, 1, 0, 0, 0)
    Public Property SSO_LastUsed() As Date
        Get
            Return proLastUsed_SSO
        End Get
        Set(ByVal Value As Date)
            proLastUsed_SSO = Value
        End Set
    End Property
    ''' <summary>
    ''' Filled only by loading. None of the Update methods here send it.
    ''' </summary>
    Private proModifiedDate As Date = New Date(1990, 1, 1, 0, 0, 0)
    Public Property ModifiedDate() As Date
        Get
            Return proModifiedDate
        End Get
        Set(ByVal Value As Date)
            proModifiedDate = Value
        End Set
    End Property
    ''' <summary>
    ''' -1 unless the ModifiedBy column was loaded; it is never written back by this class.
    ''' </summary>
    Private proModifiedBy As Integer = -1
    Public Property ModifiedBy() As Integer
        Get
            Return proModifiedBy
        End Get
        Set(ByVal Value As Integer)
            proModifiedBy = Value
        End Set
    End Property
    ''' <summary>
    ''' Changing this redirects every later Load, Deactivate and Update call to a different
    ''' customer's record, because each of them binds proCustomerID at call time.
    ''' </summary>
    Public Property CustomerID() As Integer
        Get
            Return proCustomerID
        End Get
        Set(ByVal Value As Integer)
            proCustomerID = Value
        End Set
    End Property
    Private proInstanceName As String = String.Empty
    Public Property InstanceName() As String
        Get
            Return proInstanceName
        End Get
        Set(ByVal Value As String)
            proInstanceName = Value
        End Set
    End Property
    Private proIPAddress As String = String.Empty
    Public Property IPAddress() As String
        Get
            Return proIPAddress
        End Get
        Set(ByVal Value As String)
            proIPAddress = Value
        End Set
    End Property
    ''' <summary>
    ''' Held as text; whatever the column holds is converted implicitly by the assignment in the
    ''' loaders.
    ''' </summary>
    Private proPortNumber As String = String.Empty
    Public Property PortNumber() As String
        Get
            Return proPortNumber
        End Get
        Set(ByVal Value As String)
            proPortNumber = Value
        End Set
    End Property
    Private proActivatedDate As Date = New Date(1990, 1, 1, 0, 0, 0)
    Public Property ActivatedDate() As Date
        Get
            Return proActivatedDate
        End Get
        Set(ByVal Value As Date)
            proActivatedDate = Value
        End Set
    End Property
    Private proInternalIPV4Addr As String = String.Empty
    Public Property InternalIPV4Addr() As String
        Get
            Return proInternalIPV4Addr
        End Get
        Set(ByVal Value As String)
            proInternalIPV4Addr = Value
        End Set
    End Property
    Private proExternalIPV4Addr As String = String.Empty
    Public Property ExternalIPV4Addr() As String
        Get
            Return proExternalIPV4Addr
        End Get
        Set(ByVal Value As String)
            proExternalIPV4Addr = Value
        End Set
    End Property

    ''' <summary>
    ''' Set only by loading. UpdateAgentAlive sends the current clock time instead of this value and
    ''' does not change it, so it stays stale until the next load.
    ''' </summary>
    Private proAgentAlive As Date = New Date(1990, 1, 1, 0, 0, 0)
    Public Property AgentAlive() As Date
        Get
            Return proAgentAlive
        End Get
        Set(ByVal Value As Date)
            proAgentAlive = Value
        End Set
    End Property
    ''' <summary>
    ''' Runs the deactivate procedure for proCustomerID and changes none of this instance's fields,
    ''' so a later Load is needed to see the result.
    ''' </summary>
    Public Sub Deactivate()

        Dim conn As SqlClient.SqlConnection = Nothing

        Try
            ' The same connection check and error capture as the other methods. A failure here is
            ' reported only through Exception.
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then

                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand
            Dim par As SqlClient.SqlParameter
            par = New SqlClient.SqlParameter
            par.ParameterName = "CustomerID"
            par.SqlDbType = SqlDbType.Int
            par.SqlValue = proCustomerID
            cmd.Parameters.Add(par)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_DeactivateCompanyFile_byCustomerID"
            cmd.CommandType = CommandType.StoredProcedure

            ' The number of affected rows is discarded, so deactivating a customer with no record
            ' is not distinguished from success.
            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally

            ' There is no reader here, so only the connection needs closing.
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Writes the two IPv4 address fields for proCustomerID, passing ContactId through unchanged to
    ''' the procedure. No other property is written by this method, and each version, date and
    ''' location value has its own method below.
    ''' </summary>
    Public Sub Update(ContactId As Integer)
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "InternalIPV4Addr"
            parm.SqlDbType = SqlDbType.VarChar
            ' Sent as it stands: an empty InternalIPV4Addr reaches the database as an empty
            ' string, not as NULL.
            parm.SqlValue = proInternalIPV4Addr
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            With parm
                .ParameterName = "ExternalIPV4Addr"
                .SqlDbType = SqlDbType.VarChar
                ' An empty ExternalIPV4Addr is sent as DBNull, so the column is stored as NULL.
                ' Any non-empty text is passed through unchanged.
                If proExternalIPV4Addr.Length = 0 Then
                    .SqlValue = DBNull.Value
                Else
                    .SqlValue = proExternalIPV4Addr
                End If
            End With
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "ContactId"
            parm.SqlDbType = SqlDbType.Int
            ' Not stored on the instance; it only exists for this one call.
            parm.SqlValue = ContactId
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Filled by the loaders from the WebVersion column; UpdateWebVersion sends its Version text
    ''' back.
    ''' </summary>
    Public WebVersion As New clsVersion

    ''' <summary>
    ''' Writes only the WebVersion value for proCustomerID. Setting WebVersion.Version without
    ''' calling this leaves the database unchanged.
    ''' </summary>
    Public Sub UpdateWebVersion()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "WebVersion"
            parm.SqlDbType = SqlDbType.NVarChar
            ' Passed as NVarChar with no length set, so the parameter's size is inferred from the
            ' value.
            parm.SqlValue = WebVersion.Version
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_WebVersion"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub


    ''' <summary>
    ''' Filled from the SQLVersion column; the constructor accepts it only when the text contains a
    ''' dot.
    ''' </summary>
    Public SQLVersion As New clsVersion
    ''' <summary>
    ''' Writes SQLVersion.Version for proCustomerID through its own procedure, leaving every other
    ''' column alone.
    ''' </summary>
    Public Sub UpdateSQLVersion()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "SQLVersion"
            parm.SqlDbType = SqlDbType.NVarChar
            parm.SqlValue = SQLVersion.Version
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_SQLVersion"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Filled from the OSVersion column and written back only by UpdateOSVersion.
    ''' </summary>
    Public OSVersion As New clsVersion
    ''' <summary>
    ''' Sends OSVersion.Version for proCustomerID; it has the same error handling and connection
    ''' lifetime as the other single-value updates.
    ''' </summary>
    Public Sub UpdateOSVersion()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "OSVersion"
            parm.SqlDbType = SqlDbType.NVarChar
            parm.SqlValue = OSVersion.Version
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_OSVersion"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Loaded from a column named eFWorkstationVersion, but written through a parameter named
    ''' WorkstationVersion; both names must match the database side.
    ''' </summary>
    Public WorkstationVersion As New clsVersion
    ''' <summary>
    ''' Writes WorkstationVersion.Version for proCustomerID and nothing else.
    ''' </summary>
    Public Sub UpdateWorkstationVersion()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "WorkstationVersion"
            parm.SqlDbType = SqlDbType.NVarChar
            parm.SqlValue = WorkstationVersion.Version
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_WorkstationVersion"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Filled from the AgentVersion column and written back only by UpdateAgentVersion.
    ''' </summary>
    Public AgentVersion As New clsVersion
    ''' <summary>
    ''' Sends AgentVersion.Version for proCustomerID through its own procedure.
    ''' </summary>
    Public Sub UpdateAgentVersion()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "AgentVersion"
            parm.SqlDbType = SqlDbType.NVarChar
            parm.SqlValue = AgentVersion.Version
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_AgentVersion"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Records a heartbeat for proCustomerID using this machine's clock at call time; the
    ''' AgentAlive property plays no part in the call.
    ''' </summary>
    Public Sub UpdateAgentAlive()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "AgentAlive"
            parm.SqlDbType = SqlDbType.DateTime
            ' Date.Now is local time, sent as DateTime. When callers run in different time zones,
            ' they store times on different clocks.
            parm.SqlValue = Date.Now
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_AgentAlive"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Filled from the eFAACTVersion column; UpdateeFAACTVersion sends it back.
    ''' </summary>
    Public eFAACTVersion As New clsVersion
    ''' <summary>
    ''' Writes eFAACTVersion.Version for proCustomerID.
    ''' </summary>
    Public Sub UpdateeFAACTVersion()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            ' This procedure takes its value under the generic name "Version", unlike the Web,
            ' SQL, OS, Workstation and Agent updates, which name the parameter after the column.
            parm.ParameterName = "Version"
            parm.SqlDbType = SqlDbType.NVarChar
            parm.SqlValue = eFAACTVersion.Version
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_eFAACTVersion"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Filled from the eFAACTSystemVersion column and written back by UpdateeFAACTSystemVersion.
    ''' </summary>
    Public eFAACTSystemVersion As New clsVersion
    ''' <summary>
    ''' Writes eFAACTSystemVersion.Version for proCustomerID, again through a parameter named
    ''' "Version".
    ''' </summary>
    Public Sub UpdateeFAACTSystemVersion()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "Version"
            parm.SqlDbType = SqlDbType.NVarChar
            parm.SqlValue = eFAACTSystemVersion.Version
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_eFAACTSystemVersion"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' The field, column and procedure names all use the "Verson" spelling, while the method name
    ''' does not. Renaming any one of them breaks the match with the others.
    ''' </summary>
    Public SQLReportsVerson As New clsVersion
    ''' <summary>
    ''' Sends SQLReportsVerson.Version for proCustomerID under the parameter name "Version".
    ''' </summary>
    Public Sub UpdateSQLReportsVersion()
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "Version"
            parm.SqlDbType = SqlDbType.NVarChar
            parm.SqlValue = SQLReportsVerson.Version
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_SQLReportsVerson"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Writes the SQLReportsLocation property for proCustomerID under the parameter name
    ''' "Location"; an empty location is sent as an empty string, not NULL.
    ''' </summary>
    Public Sub UpdateSQLReportsLocation()

        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "Location"
            parm.SqlDbType = SqlDbType.NVarChar
            parm.SqlValue = proSQLReportsLocation
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_SQLReportsLocation"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Writes the SSO_LastUsed property for proCustomerID. If nothing was loaded or set, the
    ''' 1990-01-01 default is what gets stored.
    ''' </summary>
    Public Sub UpdateSSOLastUsed()

        Dim conn As SqlClient.SqlConnection = Nothing
        Dim parm As SqlClient.SqlParameter = Nothing
        Exception = Nothing
        Try
            conn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If conn.State <> ConnectionState.Open Then
                Exception = New Exception(Message:="Can not connect to the database.")
                Throw Exception
            End If

            Dim cmd As SqlClient.SqlCommand = conn.CreateCommand

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "CustomerID"
            parm.SqlDbType = SqlDbType.Int
            parm.SqlValue = proCustomerID
            cmd.Parameters.Add(parm)

            parm = New SqlClient.SqlParameter
            parm.ParameterName = "LastUsed"
            ' The date travels as text rather than DateTime, so the procedure is left to convert
            ' it; the fixed format below is what makes that conversion predictable.
            parm.SqlDbType = SqlDbType.NVarChar
            ' The invariant culture keeps the digits and the ':' separator fixed whatever the
            ' machine's locale is. HH gives a 24-hour clock and fff keeps milliseconds. For
            ' example, a time of 14:05:09.007 is written as the four-digit year, month and day,
            ' then T14:05:09.007.
            parm.SqlValue = proLastUsed_SSO.ToString("yyyy-MM-ddTHH:mm:ss.fff", System.Globalization.CultureInfo.InvariantCulture)
            cmd.Parameters.Add(parm)

            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_UPDtblActivationCompanyFile_LastUsed_SSO"
            cmd.CommandType = CommandType.StoredProcedure

            cmd.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                conn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

End Class
