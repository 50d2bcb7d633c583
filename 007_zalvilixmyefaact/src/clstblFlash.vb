' Loads every Flash settings row returned by the get procedure into a dictionary keyed by
' ScheduleId as soon as the collection is created. Each result row becomes a clstblFlash_row whose
' properties are copied column by column. Errors are stored in the public Exception field rather
' than thrown. The nested FlashCollection enum supplies the type codes that clstblFlashCollection
' passes to its own procedure.
Imports zalvilix.sql

Public Class clstblFlash
    Inherits Dictionary(Of Integer, clstblFlash_row)

    ''' <summary>
    ''' Nothing after a complete load; otherwise it holds the error that stopped loading, and any
    ''' rows added before that error stay in the dictionary.
    ''' </summary>
    Public Exception As Exception

    Sub New()
        Exception = Nothing
        Exception = Nothing
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim SqlReader As SqlClient.SqlDataReader = Nothing
        Try
            Conn = Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If Conn.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            Dim cmd As SqlClient.SqlCommand = Conn.CreateCommand
            cmd.CommandTimeout = 120
            cmd.CommandText = "efs_GETtblFlash_1"
            cmd.CommandType = CommandType.StoredProcedure
            SqlReader = cmd.ExecuteReader
            If SqlReader.HasRows = True Then
                Do While SqlReader.Read
                    Dim clstblFlash_row = New clstblFlash_row
                    With clstblFlash_row
                        ' Columns are copied only when not NULL, so a NULL leaves the row's own
                        ' default. The Loop column fills LoopVideo, and the Quaility column name
                        ' is used as spelled.
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("ScheduleId")) = False Then .ScheduleId = SqlReader.Item(SqlReader.GetOrdinal("ScheduleId"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("BackColor")) = False Then .BackColor = SqlReader.Item(SqlReader.GetOrdinal("BackColor"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("BorderColor")) = False Then .BorderColor = SqlReader.Item(SqlReader.GetOrdinal("BorderColor"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("BorderStyle")) = False Then .BorderStyle = SqlReader.Item(SqlReader.GetOrdinal("BorderStyle"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("BorderWidth")) = False Then .BorderWidth = SqlReader.Item(SqlReader.GetOrdinal("BorderWidth"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("FlashUrl")) = False Then .FlashUrl = SqlReader.Item(SqlReader.GetOrdinal("FlashUrl"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("Height")) = False Then .Height = SqlReader.Item(SqlReader.GetOrdinal("Height"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("Loop")) = False Then .LoopVideo = SqlReader.Item(SqlReader.GetOrdinal("Loop"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("Menu")) = False Then .Menu = SqlReader.Item(SqlReader.GetOrdinal("Menu"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("Play")) = False Then .Play = SqlReader.Item(SqlReader.GetOrdinal("Play"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("Quaility")) = False Then .Quaility = SqlReader.Item(SqlReader.GetOrdinal("Quaility"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("RequiredFlashVersion")) = False Then .RequiredFlashVersion = SqlReader.Item(SqlReader.GetOrdinal("RequiredFlashVersion"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("ShowGetFlashPlayer")) = False Then .ShowGetFlashPlayer = SqlReader.Item(SqlReader.GetOrdinal("ShowGetFlashPlayer"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("UseExpressInstall")) = False Then .UseExpressInstall = SqlReader.Item(SqlReader.GetOrdinal("UseExpressInstall"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("Width")) = False Then .Width = SqlReader.Item(SqlReader.GetOrdinal("Width"))
                        If SqlReader.IsDBNull(SqlReader.GetOrdinal("WMode")) = False Then .WMode = SqlReader.Item(SqlReader.GetOrdinal("WMode"))
                        ' SecurityLevel is the one column assigned without a NULL check.
                        .SecurityLevel = SqlReader.Item(SqlReader.GetOrdinal("SecurityLevel"))
                    End With
                    ' Dictionary.Add throws on a repeated ScheduleId; the Catch records that error
                    ' in Exception and no further rows are read, so each schedule may appear only
                    ' once in the result.
                    Me.Add(clstblFlash_row.ScheduleId, clstblFlash_row)
                Loop
            End If
        Catch ex As Exception
            Exception = ex
        Finally
            ' The two closes are wrapped separately so a failure before the reader exists still
            ' closes the connection.
            Try : SqlReader.Close() : Catch : End Try
            Try : Conn.Close() : Catch : End Try
        End Try
    End Sub

    ''' <summary>
    ''' These are the codes passed as the CollectionType parameter by clstblFlashCollection; for
    ''' example, Variable is sent as 3.
    ''' </summary>
    Enum FlashCollection
        Attribute = 1
        Parameter = 2
        Variable = 3
    End Enum


End Class
