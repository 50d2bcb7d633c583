''' <summary>
''' Records a web exception in the support database through the stored procedure
''' zalvilix_web_instblwebexceptionlog, and also defines a string-keyed collection of per-user
''' items. The shared log_exception needs no setup. It picks a path from the process's Windows
''' domain: either a direct SQL connection, or a request package that names the same procedure with
''' the same seven values and SQL types. The user and useritem classes do not depend on the logging
''' code, and nothing in this file fills or reads them.
''' </summary>
Public Class log

    ''' <summary>
    ''' Every failure is caught inside this method, so logging never raises an error into the
    ''' caller.
    ''' </summary>
    Public Shared Sub log_exception(url As String, customerid As Int32, user As String, browser_device As String, browser_name As String, browser_version As String, [exception] As String)
        ' sqlcon starts as Nothing so the Finally block can refer to it even when getting the
        ' connection fails early.
        Dim sqlcon As SqlClient.SqlConnection = Nothing
        Dim sqlparm As SqlClient.SqlParameter = Nothing
        Dim nException As Exception = Nothing
        Try
            ' The branch depends on the process's Windows user domain, compared
            ' case-insensitively. "apphosting" calls the stored procedure directly. Any other
            ' domain sends the same seven parameters through a request package.
            If System.Environment.UserDomainName.ToLower = "apphosting" Then
                sqlcon = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("valnoTroSupport", nException)
                ' A connection that is not open is turned into an exception, which the Catch
                ' below absorbs.
                If sqlcon.State <> ConnectionState.Open Then
                    ' If the connection helper left an error in nException, that error is rethrown
                    ' rather than the generic message, so the cause survives into the wrapped
                    ' exception built in the Catch.
                    If nException IsNot Nothing Then
                        Throw nException
                    Else
                        Throw New Exception("Can't connect to the support database...")
                    End If
                End If
                ' The seven parameters are added in the same order, with the same names and SQL
                ' types, as the package branch below; a change to the procedure's signature must
                ' be made in both places.
                Dim sqlcmd As SqlClient.SqlCommand = sqlcon.CreateCommand
                sqlparm = New SqlClient.SqlParameter()
                sqlparm.ParameterName = "url"
                sqlparm.SqlDbType = SqlDbType.NVarChar
                sqlparm.SqlValue = url
                sqlcmd.Parameters.Add(sqlparm)

                sqlparm = New SqlClient.SqlParameter()
                sqlparm.ParameterName = "customerid"
                sqlparm.SqlDbType = SqlDbType.Int
                sqlparm.SqlValue = customerid
                sqlcmd.Parameters.Add(sqlparm)

                sqlparm = New SqlClient.SqlParameter()
                sqlparm.ParameterName = "user"
                sqlparm.SqlDbType = SqlDbType.NVarChar
                sqlparm.SqlValue = user
                sqlcmd.Parameters.Add(sqlparm)

                sqlparm = New SqlClient.SqlParameter()
                sqlparm.ParameterName = "browser_device"
                sqlparm.SqlDbType = SqlDbType.NVarChar
                sqlparm.SqlValue = browser_device
                sqlcmd.Parameters.Add(sqlparm)

                sqlparm = New SqlClient.SqlParameter()
                sqlparm.ParameterName = "browser_name"
                sqlparm.SqlDbType = SqlDbType.NVarChar
                sqlparm.SqlValue = browser_name
                sqlcmd.Parameters.Add(sqlparm)

                sqlparm = New SqlClient.SqlParameter()
                sqlparm.ParameterName = "browser_version"
                sqlparm.SqlDbType = SqlDbType.NVarChar
                sqlparm.SqlValue = browser_version
                sqlcmd.Parameters.Add(sqlparm)

                sqlparm = New SqlClient.SqlParameter()
                sqlparm.ParameterName = "exception"
                sqlparm.SqlDbType = SqlDbType.NVarChar
                sqlparm.SqlValue = [exception]
                sqlcmd.Parameters.Add(sqlparm)

                ' CommandTimeout is in seconds, so a stalled insert can hold the caller for up to
                ' two minutes before the failure is absorbed by the Catch.
                sqlcmd.CommandTimeout = 120
                sqlcmd.CommandText = "zalvilix_web_instblwebexceptionlog"
                sqlcmd.CommandType = System.Data.CommandType.StoredProcedure
                ' ExecuteNonQuery is used because nothing is read back from the procedure; only an
                ' error from it matters, and that error is absorbed too.
                sqlcmd.ExecuteNonQuery()
            Else
                Dim oRequestPackage As New package.requestpackage
                Dim oResponsePackage As package.responsepackage = Nothing
                oRequestPackage.Action = package.requestpackage.PackageAction.execute_command

                oRequestPackage.CommandName = "zalvilix_web_instblwebexceptionlog"
                ' Each package parameter pairs a name with an SqlDbType and a value. The names
                ' match the direct branch, so the same procedure receives identical inputs
                ' whichever path runs.
                oRequestPackage.Parms.Add(New package.parm("url", SqlDbType.NVarChar, url))
                ' Package parameters carry their values as text, so the integer is converted
                ' to a string here.
                oRequestPackage.Parms.Add(New package.parm("customerid", SqlDbType.Int, customerid.ToString))
                oRequestPackage.Parms.Add(New package.parm("user", SqlDbType.NVarChar, user))
                oRequestPackage.Parms.Add(New package.parm("browser_device", SqlDbType.NVarChar, browser_device))
                oRequestPackage.Parms.Add(New package.parm("browser_name", SqlDbType.NVarChar, browser_name))
                oRequestPackage.Parms.Add(New package.parm("browser_version", SqlDbType.NVarChar, browser_version))
                oRequestPackage.Parms.Add(New package.parm("exception", SqlDbType.NVarChar, [exception]))

                oRequestPackage.CommandType = package.requestpackage.PackageCommandType.script

                oRequestPackage.CustomerId = 332
                oRequestPackage.DatabaseName = "efaactsupport"
                oRequestPackage.SQLInstanceType = package.requestpackage.SQLInstance.support
                oRequestPackage.ExecuteAsync = False
                oRequestPackage.ExpectingData = False
                oRequestPackage.Token = New Guid("00000000-0000-0000-0000-000000000000")
                oRequestPackage.UTCDateTimeStamp = Date.UtcNow

                ' Send is the only call in this branch that leaves the process, so it is where any
                ' transport failure surfaces before the Catch absorbs it.
                oResponsePackage = oRequestPackage.Send
                ' A Nothing response counts as success. Only a response that lists exceptions
                ' raises an error.
                If oResponsePackage IsNot Nothing Then
                    If oResponsePackage.Exceptions.Count > 0 Then
                        Throw New Exception("ZalvilixData is not accepting the request...")
                    End If
                End If
            End If
        Catch ex As Exception
            nException = New Exception("global.asax.loadsmtpdefaultcredentials - " & ex.ToString)
        Finally
            ' The domain is tested again, so only the direct branch closes sqlcon. The package
            ' branch never opens it.
            If System.Environment.UserDomainName.ToLower = "apphosting" Then
                Try
                    ' Close has its own Try, so a failure while closing is swallowed. That
                    ' includes a NullReferenceException when the helper returned no connection and
                    ' sqlcon is still Nothing.
                    sqlcon.Close()
                Catch ex As Exception
                End Try
            End If
        End Try
    End Sub

End Class

''' <summary>
''' Keys are plain strings, and nothing here ties a key to an item's Username or SessionId. Callers
''' must keep the two consistent themselves, and adding a duplicate key through Add throws, as
''' Dictionary does.
''' </summary>
Public Class user
    Inherits Dictionary(Of String, useritem)

End Class
''' <summary>
''' Fields start as empty strings and 1 January 1990 rather than Nothing, so a fresh item always
''' has usable values.
''' </summary>
Public Class useritem
    Private prousername As String = String.Empty
    Private prologintime As Date = New Date(1990, 1, 1)
    Private prosessionid As String = String.Empty
    ''' <summary>
    ''' Both dates share the same placeholder, so an item whose LoginTime or LastCommunication still
    ''' equals 1 January 1990 cannot be told apart from one set to that date on purpose.
    ''' </summary>
    Private prolastcommunication As Date = New Date(1990, 1, 1)

    Public Property Username As String
        Get
            ' Assigning to the property name sets the getter's return value, so this returns the
            ' backing field unchanged. The other three getters work the same way.
            Username = prousername
        End Get
        Set(ByVal value As String)
            prousername = value
        End Set
    End Property

    Public Property SessionId As String
        Get
            SessionId = prosessionid
        End Get
        Set(ByVal value As String)
            prosessionid = value
        End Set
    End Property

    ''' <summary>
    ''' The property is declared DateTime while its backing field is Date. These are the same type
    ''' in Visual Basic, so no conversion takes place.
    ''' </summary>
    Public Property LoginTime As DateTime
        Get
            LoginTime = prologintime
        End Get
        Set(ByVal value As DateTime)
            prologintime = value
        End Set
    End Property
    Public Property LastCommunication As DateTime
        Get
            LastCommunication = prolastcommunication
        End Get
        Set(ByVal value As DateTime)
            prolastcommunication = value
        End Set
    End Property


End Class
