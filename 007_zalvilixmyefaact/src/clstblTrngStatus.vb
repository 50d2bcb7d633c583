' The constructor loads every training status row from the efs_GETtblTrngStatus stored procedure
' into a dictionary keyed by TrngStatusId. Failures are caught and stored in the Exception field
' instead of being thrown, so callers must check that field. Rows added before a failure stay in
' the dictionary.
Imports System.Data.SqlClient
Public Class clstblTrngStatus
    Inherits Dictionary(Of Integer, clstblTrngStatus_row)

    Public Exception As Exception = Nothing

    Public Sub New()
        MyBase.New()
        Exception = Nothing

        Dim SQLDBConn As SqlConnection = Nothing
        Dim Reader As SqlDataReader = Nothing
        Dim R As clstblTrngStatus_row

        Try
            SQLDBConn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLDBConn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            With SQLDBConn.CreateCommand
                .CommandTimeout = 120
                .CommandText = "efs_GETtblTrngStatus"
                .CommandType = CommandType.StoredProcedure
                Reader = .ExecuteReader
            End With

            ' A NULL column leaves the row's default in place, so a row with a NULL TrngStatusId
            ' is keyed as -1.
            If Reader.HasRows Then
                Do While Reader.Read
                    R = New clstblTrngStatus_row
                    With R
                        If Not Reader.IsDBNull(Reader.GetOrdinal("TrngStatusId")) Then .TrngStatusId = Reader.Item(Reader.GetOrdinal("TrngStatusId"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("TrngStatus")) Then .TrngStatus = Reader.Item(Reader.GetOrdinal("TrngStatus"))
                        If Not Reader.IsDBNull(Reader.GetOrdinal("TrngStatusDesc")) Then .TrngStatusDesc = Reader.Item(Reader.GetOrdinal("TrngStatusDesc"))
                    End With

                    ' Add throws on a repeated key, so a duplicate TrngStatusId ends the load with
                    ' that error stored in Exception.
                    MyBase.Add(R.TrngStatusId, R)
                Loop
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' Reader or SQLDBConn is still Nothing when an earlier step failed, so each close is
            ' wrapped to swallow that error.
            Try
                Reader.Close()
            Catch ex As Exception
            End Try
            Try
                SQLDBConn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub

End Class
