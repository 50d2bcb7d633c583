' Loads city names into Cities when constructed, reading the first column of each row the
' efs_GetCities stored procedure returns. Errors are caught and stored in Exception, so callers
' check that field after New instead of catching.
Imports System.Data.SqlClient
Imports zalvilix.sql.Connection

Public Class clsCities
    Public Exception As Exception = Nothing
    ''
    Public Cities As New Collections.Specialized.StringCollection
    ''
    Public Sub New()
        '
        Dim d As SqlConnection = Nothing
        Dim r As SqlDataReader = Nothing
        '
        Try
            d = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            ' Thrown so a closed connection is recorded like any other failure.
            If d.State <> ConnectionState.Open Then Throw New System.Exception("Could not connect to the assigned datasource.")
            '
            Dim c As SqlCommand = d.CreateCommand
            c.CommandTimeout = 120
            c.CommandText = "efs_GetCities"
            c.CommandType = CommandType.StoredProcedure
            '
            r = c.ExecuteReader()
            While r.Read
                ' A failure partway, such as a null value, leaves the rows read so far in Cities.
                Cities.Add(CStr(r(0)))
            End While
            '
        Catch ex As Exception
            Exception = ex
        Finally
            ' Reader and connection close in separate Try blocks, because either may still be
            ' Nothing when an earlier step failed.
            Try
                r.Close()
            Catch ex As Exception
            End Try
            Try
                d.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub
End Class
