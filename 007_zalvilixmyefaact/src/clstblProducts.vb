' Loads product rows from the eFAACTSupport database into a dictionary keyed by ProductID. Rows
' come from the given SQL text or, when it is empty, from the whole tblProducts table ordered by
' ProductID. Errors are caught and kept in the public Exception field instead of being thrown.
Imports System.Data.SqlClient
Imports zalvilix.security
Imports zalvilix.sql
Public Class clstblProducts
    Inherits Dictionary(Of Integer, clstblProducts_row)

    Public Exception As Exception = Nothing
    Public Sub New()
    End Sub
    Public Sub New(Stmt As String)
        Exception = Nothing
        Dim cn As SqlConnection = Nothing
        Dim rdr As SqlDataReader = Nothing
        Try
            cn = GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If cn.State <> ConnectionState.Open Then Throw New Exception("Can not connect to the database.")
            Dim cmd As SqlCommand = cn.CreateCommand
            ' A custom Stmt must return the five columns read below, since GetOrdinal throws on a
            ' missing name.
            If Stmt.Length = 0 Then
                cmd.CommandText = "SELECT * FROM tblProducts ORDER By ProductID"
            Else
                cmd.CommandText = Stmt
            End If
            cmd.CommandType = CommandType.Text
            rdr = cmd.ExecuteReader()
            cmd = Nothing
            If rdr.HasRows Then
                Do While rdr.Read
                    Dim nItem As New clstblProducts_row
                    With nItem
                        If Not rdr.IsDBNull(rdr.GetOrdinal("ProductID")) Then _
                            .ProductID = rdr(rdr.GetOrdinal("ProductID"))

                        If Not rdr.IsDBNull(rdr.GetOrdinal("ProductName")) Then _
                            .ProductName = rdr(rdr.GetOrdinal("ProductName"))

                        If Not rdr.IsDBNull(rdr.GetOrdinal("ProductDesc")) Then _
                            .ProductDesc = rdr(rdr.GetOrdinal("ProductDesc"))

                        If Not rdr.IsDBNull(rdr.GetOrdinal("DefaultPrice")) Then _
                            .DefaultPrice = rdr(rdr.GetOrdinal("DefaultPrice"))

                        If Not rdr.IsDBNull(rdr.GetOrdinal("templateid")) Then _
                            .TemplateId = rdr(rdr.GetOrdinal("templateid"))

                        ' Called after every field of the row has been assigned, so it runs once
                        ' per row.
                        .ResetDirty()
                    End With
                    ' A repeated ProductID makes Add throw. The Catch records the error, and
                    ' earlier rows stay in the dictionary.
                    Add(nItem.ProductID, nItem)
                Loop
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            Try
                rdr.Close()
            Catch ex As Exception
            End Try
            Try
                cn.Close()
            Catch ex As Exception
            End Try
        End Try
    End Sub


End Class
