' Builds, when constructed, a dictionary keyed by company ID from the rows returned by the stored
' procedure efs_GetHostPorts. Each row becomes a clsHostedSQLPort that holds its SQL instance ID
' and port number. Failures are kept in the public Exception field instead of being thrown, so
' callers should check that field after New. In that case the dictionary may be empty or only
' partly filled.
Imports zalvilix.sql.Connection
Imports System.Data.SqlClient


Public Class clsHostedSQLPorts

  Inherits Dictionary(Of String, clsHostedSQLPort)

  Public Exception As Exception = Nothing

  Public Sub New()

    Dim sqlconn As SqlConnection = Nothing
    Dim SqlDr As SqlDataReader = Nothing
    Dim HostedSQLPort As clsHostedSQLPort
    Dim comm As SqlCommand

    '1 
    'connect to efaact support

    Try

      sqlconn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
      If sqlconn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database...")

      comm = sqlconn.CreateCommand

      comm.CommandTimeout = 120
      comm.CommandText = "efs_GetHostPorts"
      comm.CommandType = CommandType.StoredProcedure

      'action
      SqlDr = comm.ExecuteReader

      Do While SqlDr.Read = True

        HostedSQLPort = New clsHostedSQLPort
        HostedSQLPort.CompanyID = SqlDr(SqlDr.GetOrdinal("SQLInstanceID"))
        HostedSQLPort.Port = SqlDr(SqlDr.GetOrdinal("PortNumber"))
        ' Add throws on a repeated SQLInstanceID, which ends the loop and keeps only the rows read
        ' before it.
        Add(HostedSQLPort.CompanyID, HostedSQLPort)

      Loop

    Catch ex As Exception

      'handle
      Exception = ex

    Finally

      'exit gracefully

      '1
      Try
        SqlDr.Close()
      Catch ex_ As Exception
      End Try

      '2
      Try
        sqlconn.Close()
      Catch ex_ As Exception
      End Try

    End Try

  End Sub

End Class
