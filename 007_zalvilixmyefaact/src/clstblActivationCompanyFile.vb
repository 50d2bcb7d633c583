''' <summary>
''' Company-file activations keyed by CustomerID.
''' </summary>
Public Class clstblActivationCompanyFile
    Inherits Dictionary(Of Integer, clstblActivationCompanyFile_row)
    ''' <summary>
    ''' Errors are not thrown to the caller; they are stored here, so check Exception after
    ''' construction.
    ''' </summary>
    Public Exception As Exception
    ''' <summary>
    ''' Leaves the dictionary empty and Exception as Nothing, and touches no database.
    ''' </summary>
    Sub New()
    End Sub
    ''' <summary>
    ''' Runs one query on the eFAACTSupport connection and adds one entry per row, keyed by
    ''' CustomerID. Any failure stops the load at that point. The rows already added stay, and the
    ''' error goes into Exception instead of reaching the caller.
    ''' </summary>
    Sub New(ByVal Stmt As String)
        Dim SC As SqlClient.SqlConnection = Nothing
        Dim SDR As SqlClient.SqlDataReader = Nothing
        Try
            SC = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' A connection that is not open is turned into an exception here so that the Catch
            ' below records it and the Finally still closes whatever was opened.
            If SC.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            Dim SCM As SqlClient.SqlCommand = SC.CreateCommand
            SCM.CommandTimeout = 120
            ' An empty Stmt loads the whole table. A Stmt of Nothing makes Length throw, and that
            ' error ends up in Exception.
            If Stmt.Length = 0 Then
                SCM.CommandText = "SELECT * FROM tblActivationCompanyFile"
            Else
                ' A custom statement must return every column read below. GetOrdinal throws for a
                ' missing name, so loading would stop at the first row.
                SCM.CommandText = Stmt
            End If
            SCM.CommandType = CommandType.Text

            SDR = SCM.ExecuteReader
            SCM = Nothing
            Do While SDR.Read
                Dim ROW As New clstblActivationCompanyFile_row
                With ROW
                    ' A NULL column leaves the row's own default in place for that property.
                    If SDR.IsDBNull(SDR.GetOrdinal("CustomerID")) = False Then .CustomerID = SDR.Item(SDR.GetOrdinal("CustomerID"))
                    If SDR.IsDBNull(SDR.GetOrdinal("InstanceName")) = False Then .InstanceName = SDR.Item(SDR.GetOrdinal("InstanceName"))
                    If SDR.IsDBNull(SDR.GetOrdinal("IPAddress")) = False Then .IPAddress = SDR.Item(SDR.GetOrdinal("IPAddress"))
                    If SDR.IsDBNull(SDR.GetOrdinal("PortNumber")) = False Then .PortNumber = SDR.Item(SDR.GetOrdinal("PortNumber"))
                    If SDR.IsDBNull(SDR.GetOrdinal("ActivatedDate")) = False Then .ActivatedDate = SDR.Item(SDR.GetOrdinal("ActivatedDate"))
                    If SDR.IsDBNull(SDR.GetOrdinal("InternalIPV4Addr")) = False Then .InternalIPV4Addr = SDR.Item(SDR.GetOrdinal("InternalIPV4Addr"))
                    If SDR.IsDBNull(SDR.GetOrdinal("ExternalIPV4Addr")) = False Then .ExternalIPV4Addr = SDR.Item(SDR.GetOrdinal("ExternalIPV4Addr"))
                    If SDR.IsDBNull(SDR.GetOrdinal("ModifiedDate")) = False Then .ModifiedDate = SDR.Item(SDR.GetOrdinal("ModifiedDate"))
                    If SDR.IsDBNull(SDR.GetOrdinal("ModifiedBy")) = False Then .ModifiedBy = SDR.Item(SDR.GetOrdinal("ModifiedBy"))
                    If SDR.IsDBNull(SDR.GetOrdinal("AgentAlive")) = False Then .AgentAlive = SDR.Item(SDR.GetOrdinal("AgentAlive"))
                    If SDR.IsDBNull(SDR.GetOrdinal("SQLReportsLocation")) = False Then .SQLReportsLocation = SDR.Item(SDR.GetOrdinal("SQLReportsLocation"))
                    If SDR.IsDBNull(SDR.GetOrdinal("LastUsed_SSO")) = False Then .SSO_LastUsed = SDR.Item(SDR.GetOrdinal("LastUsed_SSO"))
                    ' Version text without a dot is skipped, as in the row's own load.
                    LoadVersion(SDR, "SQLVersion", .SQLVersion)
                    LoadVersion(SDR, "WebVersion", .WebVersion)
                    LoadVersion(SDR, "OSVersion", .OSVersion)
                    LoadVersion(SDR, "AgentVersion", .AgentVersion)
                    LoadVersion(SDR, "eFWorkstationVersion", .WorkstationVersion)
                    LoadVersion(SDR, "eFAACTVersion", .eFAACTVersion)
                    LoadVersion(SDR, "eFAACTSystemVersion", .eFAACTSystemVersion)
                    LoadVersion(SDR, "SQLReportsVerson", .SQLReportsVerson)
                End With
                ' A second row with the same CustomerID makes Add throw, so loading stops there. A
                ' row whose CustomerID is NULL is added under the row's unset CustomerID.
                Me.Add(ROW.CustomerID, ROW)
            Loop

        Catch EX As Exception
            Exception = EX
        Finally
            ' Each close has its own Try because SDR or SC may still be Nothing when an earlier
            ' step failed, and one failed close must not skip the other.
            Try
                SDR.Close()
            Catch ex As Exception
            End Try
            Try
                SC.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
    ''' <summary>
    ''' Writes into the clsVersion object the row already holds. A version property left as Nothing
    ''' would throw here and stop the load.
    ''' </summary>
    Private Sub LoadVersion(ByVal SDR As SqlClient.SqlDataReader, ByVal Column As String, ByVal Version As clsVersion)
        If SDR.IsDBNull(SDR.GetOrdinal(Column)) = False Then
            If CStr(SDR.Item(SDR.GetOrdinal(Column))).Contains(".") = True Then Version.Version = SDR.Item(SDR.GetOrdinal(Column))
        End If
    End Sub
End Class
