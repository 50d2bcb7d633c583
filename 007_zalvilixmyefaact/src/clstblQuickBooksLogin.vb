' Decides whether the caller identified by MyId may proceed by comparing MyId with the first Id
' returned from efs_GETtblQuickBooksLogin.
Imports System.Data
Imports System.Data.SqlClient
Imports zalvilix.sql
Imports zalvilix.security

Public Class clstblQuickBooksLogin
    Inherits Dictionary(Of Integer, clstblQuickBooksInfo_row)

    Dim proException As System.Exception = Nothing

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Returns True when the procedure yields no rows or when the first row's Id equals MyId; for
    ''' example, MyId 5 against Id 7 gives False. On any error the initial False is returned and the
    ''' exception goes to the private field. A Return inside Try still runs Finally, so the reader
    ''' and connection are closed on every path.
    ''' </summary>
    Public Function CanExecute(MyId As Integer) As Boolean
        CanExecute = False
        proException = Nothing
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Try
            cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", proException)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GETtblQuickBooksLogin"
            cmd.CommandType = CommandType.StoredProcedure
            dr = cmd.ExecuteReader
            If (dr.HasRows) Then
                dr.Read()
                If CInt(dr(dr.GetOrdinal("Id"))) = MyId Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            proException = ex
        Finally
            Try
                dr.Close()
            Catch
            End Try
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Function

End Class
