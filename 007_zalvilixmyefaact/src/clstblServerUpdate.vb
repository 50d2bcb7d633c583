''' <summary>
''' Loads the server update records into a dictionary keyed by VersionID and answers which recorded
''' version matches a given database name. The constructor runs one SELECT, fills each row through
''' its setters and clears the dirty flags. It stores any failure in the public Exception field
''' rather than throwing. GetCurrentDatabaseVersion only walks the rows already loaded, so it finds
''' nothing if the load failed.
''' </summary>
Public Class clstblServerUpdate
    Inherits Dictionary(Of Integer, clstblServerUpdate_row)

    Public Exception As Exception = Nothing

    Public Sub New()
    End Sub

    Public Sub New(ByVal Stmt As String)
        Exception = Nothing

        Exception = Nothing
        Dim sqlConnection1 As System.Data.SqlClient.SqlConnection = Nothing
        Dim myObj As System.Data.SqlClient.SqlDataReader = Nothing
        Try
            sqlConnection1 = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If sqlConnection1.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            Dim sqlCommand1 As System.Data.SqlClient.SqlCommand = sqlConnection1.CreateCommand()
            ' The default query sorts by the four version parts, so rows are added lowest version
            ' first. A custom Stmt must return the seven columns read below, or GetOrdinal ends
            ' the load.
            If Stmt.Length = 0 Then
                sqlCommand1.CommandText = "SELECT * FROM tblServerUpdate ORDER BY VersionMajor, VersionMinor1, VersionMinor2, VersionMinor3"
            Else
                sqlCommand1.CommandText = Stmt
            End If

            sqlCommand1.CommandType = CommandType.Text
            myObj = sqlCommand1.ExecuteReader()
            sqlCommand1 = Nothing

            If myObj.HasRows Then
                Do While myObj.Read()
                    Dim row As New clstblServerUpdate_row
                    With row
                        If Not myObj.IsDBNull(myObj.GetOrdinal("VersionID")) Then .VersionID = myObj.Item(myObj.GetOrdinal("VersionID"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("Version")) Then .Version = myObj.Item(myObj.GetOrdinal("Version"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("VersionMajor")) Then .VersionMajor = myObj.Item(myObj.GetOrdinal("VersionMajor"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("VersionMinor1")) Then .VersionMinor1 = myObj.Item(myObj.GetOrdinal("VersionMinor1"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("VersionMinor2")) Then .VersionMinor2 = myObj.Item(myObj.GetOrdinal("VersionMinor2"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("VersionMinor3")) Then .VersionMinor3 = myObj.Item(myObj.GetOrdinal("VersionMinor3"))
                        If Not myObj.IsDBNull(myObj.GetOrdinal("Released")) Then .Released = myObj.Item(myObj.GetOrdinal("Released"))
                        ' Clears the flags raised by the setters above so each loaded row starts
                        ' clean.
                        .ResetDirty()
                    End With

                    Me.Add(row.VersionID, row)
                Loop
            End If
        Catch ex As Exception
            Me.Exception = ex
        Finally
            Try
                myObj.Close()
            Catch ex As Exception
            End Try
            Try
                sqlConnection1.Close()
            Catch ex As Exception
            End Try
        End Try

    End Sub

    ''' <summary>
    ''' Returns the Version text of the last row, in Keys order, whose tblServerUpdateDetail reports
    ''' DbName. It returns an empty string when no row matches or nothing was loaded. Exceptions
    ''' raised here are not caught and reach the caller.
    ''' </summary>
    Public Function GetCurrentDatabaseVersion(ByVal DbName As String) As String
        Dim Result As String = String.Empty

        For Each VersionId As Integer In Me.Keys
            If Me(VersionId).tblServerUpdateDetail.ContainsDatabaseName(DbName) Then
                ' Later matches overwrite earlier ones, so when two rows match, the one enumerated
                ' second decides the result.
                Result = Me(VersionId).Version
            End If
        Next

        Return Result
    End Function

End Class
