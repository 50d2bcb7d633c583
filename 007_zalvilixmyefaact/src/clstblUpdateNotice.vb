' Loads update notices into a dictionary keyed by Id. It runs either a caller-supplied SQL
' statement or a default query of the whole table in Id order. Load errors are caught and kept in
' the Exception field rather than thrown.
Imports System.Data.SqlClient

Public Class clstblUpdateNotice
    Inherits Dictionary(Of Integer, clstblUpdateNotice_row)

    Public Exception As Exception = Nothing

    ''' <summary>
    ''' Builds an empty dictionary without touching the database.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Exception = Nothing
    End Sub

    Public Sub New(Stmt As String)
        MyBase.New()
        Exception = Nothing

        Dim SQLDBConn As SqlConnection = Nothing
        Dim Reader As SqlDataReader = Nothing
        Dim R As clstblUpdateNotice_row

        Try
            SQLDBConn = sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLDBConn.State <> ConnectionState.Open Then
                Exception = New Exception("Can not connect to the database.")
                Throw Exception
            End If
            With SQLDBConn.CreateCommand
                .CommandTimeout = 120
                ' An empty Stmt selects the default query, while a Nothing Stmt throws here and
                ' the error lands in Exception. Any other text runs as given, so it must return
                ' Id, Title and Url columns.
                If Stmt.Length = 0 Then
                    .CommandText = "SELECT * FROM tblUpdateNotice ORDER BY Id"
                Else
                    .CommandText = Stmt
                End If
                .CommandType = CommandType.Text
                Reader = .ExecuteReader
            End With

            If Reader.HasRows Then
                Do While Reader.Read
                    R = New clstblUpdateNotice_row

                    ' There are no NULL checks: a NULL Id, Title or Url fails conversion and stops
                    ' the load. A repeated Id makes Add throw.
                    R.Id = Reader.Item(Reader.GetOrdinal("Id"))
                    R.Title = Reader.Item(Reader.GetOrdinal("Title"))
                    R.Url = Reader.Item(Reader.GetOrdinal("Url"))

                    MyBase.Add(R.Id, R)
                Loop
            End If
        Catch ex As Exception
            Exception = ex
        Finally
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
