' Loads, stores and counts hosted server records in the support database through stored
' procedures. clsHostedServer keeps one server's settings in private fields behind plain
' properties. Insert, Update and Delete each open their own connection, pass those fields as
' parameters and close the connection again. Setting ServerID immediately runs a customer-count
' query that fills NumberOfCustomers. clsHostedServers fills itself at construction with one
' clsHostedServer per row, keyed by ServerID, and then reports which server has the fewest
' customers and which ID matches a name. The database methods and the constructor catch their
' errors and store them in the owning object's Exception field, so callers must check that field
' after each call.
Imports zalvilix.sql

Public Class clsHostedServer
    ''' <summary>
    ''' Stays -1 until ServerID is set. Insert does not send this value, while Update, Delete and
    ''' the count query all key on it.
    ''' </summary>
    Private proServerID As Integer = -1
    Private proServerName As String = String.Empty
    Private proServerIPAddress As String = String.Empty
    Private proServerInternalIPAddress As String = String.Empty
    Private proFtpServer As String = String.Empty
    Private proFtpUsername As String = String.Empty
    Private proFtpPassword As String = String.Empty
    Private proFtpFolder As String = String.Empty
    ''' <summary>
    ''' Defaults to -1, which is outside the DayOfWeek range of 0 (Sunday) to 6 (Saturday). The
    ''' OffsiteBackupDay property converts to and from DayOfWeek, and Insert and Update send the raw
    ''' integer.
    ''' </summary>
    Private proOffsiteBackupDay As Integer = -1
    Private proLocalFolder As String = String.Empty
    Private proDomainName As String = String.Empty
    ''' <summary>
    ''' Filled by GetNumberCustomers whenever ServerID is set. It stays 0 on a new object if the
    ''' count query fails, returns no row or returns NULL.
    ''' </summary>
    Private proNumberCustomers As Integer = 0
    ''' <summary>
    ''' Receives the last exception caught by Insert, Update, Delete or the count query, and it is
    ''' also passed to the connection helper. None of the methods here sets it back to Nothing, so
    ''' an error from an earlier call remains until the caller resets it.
    ''' </summary>
    Public Exception As Object = Nothing
    ''' <summary>
    ''' Can be written directly, so a caller can set a count without touching the database. A later
    ''' ServerID assignment overwrites it whenever the count query returns a non-NULL value.
    ''' </summary>
    Public Property NumberOfCustomers As Integer
        Get
            Return proNumberCustomers
        End Get
        Set(value As Integer)
            proNumberCustomers = value
        End Set
    End Property
    Public Property ServerID As Integer
        Get
            Return proServerID
        End Get
        Set(value As Integer)
            proServerID = value
            ' Every assignment runs a database query, even when the value is unchanged. Setting
            ' ServerID therefore costs a round trip and may set Exception.
            GetNumberCustomers()
        End Set
    End Property
    Public Property ServerName As String
        Get
            Return proServerName
        End Get
        Set(value As String)
            proServerName = value
        End Set
    End Property
    Public Property ServerIPAddress As String
        Get
            Return proServerIPAddress
        End Get
        Set(value As String)
            proServerIPAddress = value
        End Set
    End Property
    Public Property ServerInternalIPAddress As String
        Get
            Return proServerInternalIPAddress
        End Get
        Set(value As String)
            proServerInternalIPAddress = value
        End Set
    End Property
    Public Property FtpServer As String
        Get
            Return proFtpServer
        End Get
        Set(value As String)
            proFtpServer = value
        End Set
    End Property
    Public Property FtpUsername As String
        Get
            Return proFtpUsername
        End Get
        Set(value As String)
            proFtpUsername = value
        End Set
    End Property
    Public Property FtpPassword As String
        Get
            Return proFtpPassword
        End Get
        Set(value As String)
            proFtpPassword = value
        End Set
    End Property
    Public Property FtpFolder As String
        Get
            Return proFtpFolder
        End Get
        Set(value As String)
            proFtpFolder = value
        End Set
    End Property
    ''' <summary>
    ''' Converts the stored Integer implicitly. The default of -1 comes back as a DayOfWeek value
    ''' that matches none of the named days.
    ''' </summary>
    Public Property OffsiteBackupDay As DayOfWeek
        Get
            Return proOffsiteBackupDay
        End Get
        Set(value As DayOfWeek)
            proOffsiteBackupDay = value
        End Set
    End Property
    Public Property LocalFolder As String
        Get
            Return proLocalFolder
        End Get
        Set(value As String)
            proLocalFolder = value
        End Set
    End Property
    Public Property DomainName As String
        Get
            Return proDomainName
        End Get
        Set(value As String)
            proDomainName = value
        End Set
    End Property
    ''' <summary>
    ''' Adds this server as a new row through efs_INStblHostedServers, sending every field except
    ''' ServerID and NumberOfCustomers. No ID is read back, so proServerID keeps its current value
    ''' after the call.
    ''' </summary>
    Public Sub Insert()
        Dim oSQLConnection As SqlClient.SqlConnection = Nothing
        Dim oSQLparameter As SqlClient.SqlParameter = Nothing
        Try
            ' The helper's connection must come back open. Any other state is turned into an
            ' exception, so the Catch below records it and the command never runs.
            oSQLConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If oSQLConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            Dim oSQLCommand As SqlClient.SqlCommand = oSQLConnection.CreateCommand
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerName"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proServerName
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerIPAddress"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proServerIPAddress
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerInternalIPAddress"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proServerInternalIPAddress
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "FtpServer"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proFtpServer
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "FtpUsername"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proFtpUsername
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "FtpPassword"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proFtpPassword
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "FtpFolder"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proFtpFolder
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "OffsiteBackupDay"
            oSQLparameter.SqlDbType = SqlDbType.Int
            ' Sent as the raw integer, so an unset day reaches the procedure as -1.
            oSQLparameter.SqlValue = proOffsiteBackupDay
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "LocalFolder"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proLocalFolder
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "DomainName"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proDomainName
            oSQLCommand.Parameters.Add(oSQLparameter)
            ' Gives the procedure up to 120 seconds before SqlClient raises a timeout. That
            ' timeout is recorded in Exception like any other error.
            oSQLCommand.CommandTimeout = 120
            oSQLCommand.CommandText = "efs_INStblHostedServers"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            oSQLCommand.ExecuteNonQuery()
        Catch ex As Exception
            ' Errors are recorded rather than rethrown, so callers learn of a failed insert only
            ' by checking Exception.
            Exception = ex
        Finally
            ' Close is guarded on its own because oSQLConnection is still Nothing if the helper
            ' call failed. Any error here must not replace the exception already recorded.
            Try
                oSQLConnection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Rewrites the row identified by proServerID with all current field values through
    ''' efs_UPDtblHostedServers. If ServerID was never set, the procedure receives -1 as the key.
    ''' </summary>
    Public Sub Update()
        Dim oSQLConnection As SqlClient.SqlConnection = Nothing
        Dim oSQLparameter As SqlClient.SqlParameter = Nothing
        Try
            oSQLConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If oSQLConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            Dim oSQLCommand As SqlClient.SqlCommand = oSQLConnection.CreateCommand
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerID"
            oSQLparameter.SqlDbType = SqlDbType.Int
            oSQLparameter.SqlValue = proServerID
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerName"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proServerName
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerIPAddress"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proServerIPAddress
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerInternalIPAddress"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proServerInternalIPAddress
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "FtpServer"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proFtpServer
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "FtpUsername"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proFtpUsername
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "FtpPassword"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proFtpPassword
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "FtpFolder"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proFtpFolder
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "OffsiteBackupDay"
            oSQLparameter.SqlDbType = SqlDbType.Int
            oSQLparameter.SqlValue = proOffsiteBackupDay
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "LocalFolder"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proLocalFolder
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "DomainName"
            oSQLparameter.SqlDbType = SqlDbType.VarChar
            oSQLparameter.SqlValue = proDomainName
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLCommand.CommandTimeout = 120
            oSQLCommand.CommandText = "efs_UPDtblHostedServers"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            oSQLCommand.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                oSQLConnection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Removes the row for proServerID through efs_DELtblHostedServers. The object itself and its
    ''' field values are left unchanged.
    ''' </summary>
    Public Sub Delete()
        Dim oSQLConnection As SqlClient.SqlConnection = Nothing
        Dim oSQLparameter As SqlClient.SqlParameter = Nothing
        Try
            oSQLConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If oSQLConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            Dim oSQLCommand As SqlClient.SqlCommand = oSQLConnection.CreateCommand
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerID"
            oSQLparameter.SqlDbType = SqlDbType.Int
            oSQLparameter.SqlValue = proServerID
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLCommand.CommandTimeout = 120
            oSQLCommand.CommandText = "efs_DELtblHostedServers"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            oSQLCommand.ExecuteNonQuery()
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                oSQLConnection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Asks efs_GetAssignedCustomerCount for the number of customers on proServerID and stores the
    ''' result in proNumberCustomers. Only the ServerID setter calls this method.
    ''' </summary>
    Private Sub GetNumberCustomers()
        Dim oSQLConnection As SqlClient.SqlConnection = Nothing
        Dim oSQLDataReader As SqlClient.SqlDataReader = Nothing
        Dim oSQLparameter As SqlClient.SqlParameter = Nothing
        Try
            oSQLConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If oSQLConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            Dim oSQLCommand As SqlClient.SqlCommand = oSQLConnection.CreateCommand
            oSQLparameter = New SqlClient.SqlParameter
            oSQLparameter.ParameterName = "ServerID"
            oSQLparameter.SqlDbType = SqlDbType.Int
            oSQLparameter.SqlValue = proServerID
            oSQLCommand.Parameters.Add(oSQLparameter)
            oSQLCommand.CommandTimeout = 120
            oSQLCommand.CommandText = _
            "efs_GetAssignedCustomerCount"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            oSQLDataReader = oSQLCommand.ExecuteReader()
            ' Skips the first result set and takes the count from the first column of the first
            ' row of the second set. The count is replaced only when that second set has a row.
            oSQLDataReader.NextResult()
            If oSQLDataReader.HasRows = True Then
                oSQLDataReader.Read()
                ' A NULL count leaves the earlier value in place, for example 0 on a freshly
                ' created object.
                If oSQLDataReader.IsDBNull(0) = False Then
                    proNumberCustomers = CInt(oSQLDataReader.Item(0))
                End If
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                ' The reader is closed before the connection. Both closes are guarded because
                ' either variable is Nothing when the failure happened earlier.
                oSQLDataReader.Close()
            Catch ex As Exception
            End Try
            Try
                oSQLConnection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
End Class
''' <summary>
''' Holds every server returned by efs_GetHostServers, keyed by ServerID, and answers lookups over
''' that set.
''' </summary>
Public Class clsHostedServers
    Inherits Dictionary(Of Integer, clsHostedServer)
    ''' <summary>
    ''' Set when loading fails. The dictionary then holds only the servers added before the failing
    ''' row.
    ''' </summary>
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Loads all servers at construction with no later reload, so a new instance is needed to see
    ''' database changes.
    ''' </summary>
    Public Sub New()
        Dim oSQLConnection As SqlClient.SqlConnection = Nothing
        Dim oSQLDataReader As SqlClient.SqlDataReader = Nothing
        Try
            oSQLConnection = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If oSQLConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database...")
            End If
            Dim oSQLCommand As SqlClient.SqlCommand = oSQLConnection.CreateCommand
            oSQLCommand.CommandTimeout = 120
            oSQLCommand.CommandText = _
            "efs_GetHostServers"
            oSQLCommand.CommandType = CommandType.StoredProcedure
            oSQLDataReader = oSQLCommand.ExecuteReader()
            Dim oHostedServer As clsHostedServer = Nothing
            ' Each row becomes a new clsHostedServer. A NULL in any column makes CStr or CInt
            ' throw, which ends the loop and keeps the rows already added.
            Do While oSQLDataReader.Read()
                oHostedServer = New clsHostedServer
                oHostedServer.DomainName = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("DomainName")))
                oHostedServer.FtpFolder = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("FtpFolder")))
                oHostedServer.FtpPassword = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("FtpPassword")))
                oHostedServer.FtpServer = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("FtpServer")))
                oHostedServer.FtpUsername = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("FtpUsername")))
                oHostedServer.LocalFolder = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("LocalFolder")))
                ' The CInt result is turned into a DayOfWeek by the property setter.
                oHostedServer.OffsiteBackupDay = CInt(oSQLDataReader(oSQLDataReader.GetOrdinal("OffsiteBackupDay")))
                oHostedServer.ServerInternalIPAddress = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("ServerInternalIPAddress")))
                oHostedServer.ServerIPAddress = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("ServerIPAddress")))
                oHostedServer.ServerName = CStr(oSQLDataReader(oSQLDataReader.GetOrdinal("ServerName")))
                ' This setter runs the customer-count query for the row on a second connection
                ' while this reader is still open. Loading N servers therefore issues N extra
                ' queries.
                oHostedServer.ServerID = CInt(oSQLDataReader(oSQLDataReader.GetOrdinal("ServerID")))
                ' Dictionary.Add throws on a repeated ServerID, which stops the load at that row.
                Add(oHostedServer.ServerID, oHostedServer)
            Loop
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                oSQLDataReader.Close()
            Catch ex As Exception
            End Try
            Try
                oSQLConnection.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Returns the ServerID with the fewest customers, scanning keys in dictionary order and
    ''' keeping a server only when its count is strictly below the best so far. For counts {4: 12,
    ''' 7: 5, 9: 5} it returns 7, because 9 only ties. Servers with 1000 or more customers are never
    ''' chosen, so an empty dictionary, or one where every count reaches 1000, returns -1.
    ''' </summary>
    Public Function SuggestedNextServerAssignment() As Integer
        Dim lowestNumberCustomers As Integer = 1000
        Dim lowestNumberCustomersServerId As Integer = -1
        For Each id In Keys
            If Me(id).NumberOfCustomers < lowestNumberCustomers Then
                lowestNumberCustomers = Me(id).NumberOfCustomers
                lowestNumberCustomersServerId = id
            End If
        Next
        Return lowestNumberCustomersServerId
    End Function
    ''' <summary>
    ''' Returns the ServerID of the first server whose name matches ServerName after both are
    ''' lowered with ToLower, or -1 when none matches. The result is the dictionary key, not a
    ''' position in the collection.
    ''' </summary>
    Public Function GetHostServerIndex(ServerName As String) As Integer
        Dim id As Integer = -1
        For Each key In Keys
            If Me(key).ServerName.ToLower = ServerName.ToLower Then
                id = key
                Exit For
            End If
        Next
        Return id
    End Function
End Class
