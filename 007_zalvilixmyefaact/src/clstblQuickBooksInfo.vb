' Reads every row of efs_GETtblQuickBooksInfo twice on one connection. The first pass stores the
' rows in this dictionary as row objects keyed by QuickBooksId. The second loads them into a
' DataTable exposed by the DataTable property. Errors are kept in the public Exception field
' rather than thrown.
Imports System.Data
Imports System.Data.SqlClient
Imports zalvilix.sql
Imports zalvilix.security


Public Class clstblQuickBooksInfo
    Inherits Dictionary(Of Integer, clstblQuickBooksInfo_row)
    Public Exception As System.Exception = Nothing
    Dim DT As DataTable = New DataTable

    Public Sub New()
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim dr As SqlDataReader = Nothing
        Dim cmd1 As SqlCommand = Nothing
        Dim dr1 As SqlDataReader = Nothing
        Try
             cn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If (cn.State <> ConnectionState.Open) Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            cmd1 = cn.CreateCommand
            cmd.CommandText = "efs_GETtblQuickBooksInfo"
            cmd.CommandType = CommandType.StoredProcedure
            dr = cmd.ExecuteReader
            ' When the procedure returns no rows, the second query is skipped and both the
            ' dictionary and the DataTable stay empty.
            If (dr.HasRows) Then
                While (dr.Read)
                    Dim d = New clstblQuickBooksInfo_row
                    With d
                        If Not dr.IsDBNull(dr.GetOrdinal("QuickBooksId")) Then .QuickBooksId = dr(dr.GetOrdinal("QuickBooksId"))
                        If Not dr.IsDBNull(dr.GetOrdinal("QuickBooksVersion")) Then .QuickBooksVersion = dr(dr.GetOrdinal("QuickBooksVersion"))
                        If Not dr.IsDBNull(dr.GetOrdinal("QuickBooksExe")) Then .QuickBooksExe = dr(dr.GetOrdinal("QuickBooksExe"))
                    End With
                    ' Dictionary.Add throws on a repeated QuickBooksId. The Catch records it, and
                    ' loading stops with the DataTable still empty.
                    Me.Add(d.QuickBooksId, d)
                End While

                ' The procedure runs again on a second command so that DataTable.Load gets a
                ' reader positioned at the start of the result set.
                cmd1.CommandText = "efs_GETtblQuickBooksInfo"
                cmd1.CommandType = CommandType.StoredProcedure
                dr1 = cmd1.ExecuteReader
                DT.Load(dr1)
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                dr.Close()
            Catch
            End Try
            Try
                dr1.Close()
            Catch
            End Try
            Try
                cn.Close()
            Catch
            End Try
        End Try
    End Sub

    Public ReadOnly Property DataTable() As DataTable
        Get
            Return DT
        End Get
    End Property

End Class
