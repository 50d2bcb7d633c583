' Fetches every zip code returned by a stored procedure into a string collection when the object
' is built. Any failure is kept in Exception instead of being thrown, and the codes read before it
' stay in the collection.
Imports System.Collections.Specialized
Imports System.Data.SqlClient
Public Class clsZipCodes
    Public Exception As Exception = Nothing

    Public Zipcodes As New StringCollection
    Sub New()
        Dim Connection As SqlConnection = Nothing
        Dim DataReader_SQLClient As SqlDataReader = Nothing
        Try
            Connection = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If Connection.State <> ConnectionState.Open Then Throw New Exception("Could not connect to the assigned datasource.")
            Dim cmd As SqlCommand = Connection.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GetZipcodes"
            cmd.CommandType = CommandType.StoredProcedure
            DataReader_SQLClient = cmd.ExecuteReader()
            While DataReader_SQLClient.Read
                ' Column 0 of each row is added. A DBNull cannot convert to String, so it throws
                ' and ends the loop through the Catch.
                Zipcodes.Add(DataReader_SQLClient(0))
            End While
        Catch ex As Exception
            Exception = ex
        Finally
            Try : DataReader_SQLClient.Close() : Catch ex As Exception : End Try
            Try : Connection.Close() : Catch ex As Exception : End Try
        End Try
    End Sub

End Class
