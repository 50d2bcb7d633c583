' Reads training schedule rows into a dictionary keyed by ScheduleId and exports pending schedules
' as filled-in template lines. The query constructor runs either a default ordered SELECT or
' caller-supplied SQL and builds one row object per record. It stops at the first error, keeping
' the rows added so far and putting the error in Exception. ExportTrainingToStore does not use the
' loaded entries: it queries status-1 schedules that were never exported or were modified since
' export, and fills a template per schedule from type, event-type and instructor lookups. It
' writes those lines to a text file, then stamps ExportDate on exactly those ids.
Imports System.Data.SqlClient
Imports Zalvilix.sql

Imports zalvilix.security
Imports System.IO

''' <summary>
''' Keys are ScheduleId values; a duplicate id in the query result makes Add throw, which ends the
''' load with the earlier rows kept.
''' </summary>
Public Class clstblTrngSchedule
    Inherits Dictionary(Of Integer, clstblTrngSchedule_row)

    ''' <summary>
    ''' Holds the last load or export error; callers check it because neither method lets an error
    ''' escape.
    ''' </summary>
    Public Exception As Exception

    Public Sub New()
        Exception = Nothing
    End Sub
    ''' <summary>
    ''' An empty Stmt selects every schedule ordered by start date, then end date; otherwise Stmt
    ''' runs as given and must return every column read below, since GetOrdinal throws for a missing
    ''' one. A Nothing Stmt fails on Length and is only recorded in Exception.
    ''' </summary>
    Public Sub New(ByVal Stmt As String)
        Exception = Nothing

        Exception = Nothing
        Dim SQLClientConnection As SqlConnection = Nothing
        Dim SQLReader As SqlDataReader = Nothing
        Try
            SQLClientConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If
            With SQLClientConnection.CreateCommand
                .CommandTimeout = 120
                If Stmt.Length = 0 Then
                    .CommandText = "SELECT * FROM tblTrngSchedule ORDER BY STARTDATE, ENDDATE"
                Else
                    .CommandText = Stmt
                End If
                .CommandType = CommandType.Text
                SQLReader = .ExecuteReader()
            End With
            If SQLReader.HasRows Then
                Do While SQLReader.Read
                    Dim n As New clstblTrngSchedule_row
                    With n
                        ' Null columns are skipped, leaving the row object's own defaults for
                        ' those properties.
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("ScheduleId")) = False Then .ScheduleId = SQLReader.Item(SQLReader.GetOrdinal("ScheduleId"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("EventTypeId")) = False Then .EventTypeId = SQLReader.Item(SQLReader.GetOrdinal("EventTypeId"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("StartDate")) = False Then .StartDate = SQLReader.Item(SQLReader.GetOrdinal("StartDate"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("EndDate")) = False Then .EndDate = SQLReader.Item(SQLReader.GetOrdinal("EndDate"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("Location")) = False Then .Location = SQLReader.Item(SQLReader.GetOrdinal("Location"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("State")) = False Then .State = SQLReader.Item(SQLReader.GetOrdinal("State"))

                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("TrngTypeId")) = False Then .TrngTypeId = SQLReader.Item(SQLReader.GetOrdinal("TrngTypeId"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("TrngStatusId")) = False Then .TrngStatusId = SQLReader.Item(SQLReader.GetOrdinal("TrngStatusId"))

                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("PrimaryInstructor")) = False Then .PrimaryInstructor = SQLReader.Item(SQLReader.GetOrdinal("PrimaryInstructor"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("AlternateInstructor")) = False Then .AlternateInstructor = SQLReader.Item(SQLReader.GetOrdinal("AlternateInstructor"))

                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("Note")) = False Then .Note = SQLReader.Item(SQLReader.GetOrdinal("Note"))

                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("StoreUrl")) = False Then .StoreUrl = SQLReader.Item(SQLReader.GetOrdinal("StoreUrl"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("NavigationUrl")) = False Then .NavigationUrl = SQLReader.Item(SQLReader.GetOrdinal("NavigationUrl"))

                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("EventCreatedBy")) = False Then .EventCreatedBy = SQLReader.Item(SQLReader.GetOrdinal("EventCreatedBy"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("EventCreatedDate")) = False Then .EventCreatedDate = SQLReader.Item(SQLReader.GetOrdinal("EventCreatedDate"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("EventModifiedBy")) = False Then .EventModifiedBy = SQLReader.Item(SQLReader.GetOrdinal("EventModifiedBy"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("EventModifiedDate")) = False Then .EventModifiedDate = SQLReader.Item(SQLReader.GetOrdinal("EventModifiedDate"))

                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("InstAssignedBy")) = False Then .InstAssignedBy = SQLReader.Item(SQLReader.GetOrdinal("InstAssignedBy"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("InstAssignedDate")) = False Then .InstAssignedDate = SQLReader.Item(SQLReader.GetOrdinal("InstAssignedDate"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("InstModifiedBy")) = False Then .InstModifiedBy = SQLReader.Item(SQLReader.GetOrdinal("InstModifiedBy"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("InstModifiedDate")) = False Then .InstModifiedDate = SQLReader.Item(SQLReader.GetOrdinal("InstModifiedDate"))

                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("ExportDate")) = False Then .ExportDate = SQLReader.Item(SQLReader.GetOrdinal("ExportDate"))

                        ' ActualPrice alone is read without a null check, so the query has to
                        ' return a price for every row or the load stops there.
                        .ActualPrice = SQLReader.Item(SQLReader.GetOrdinal("ActualPrice"))
                        If SQLReader.IsDBNull(SQLReader.GetOrdinal("StatusModifiedDate")) = False Then .StatusModifiedDate = SQLReader.Item(SQLReader.GetOrdinal("StatusModifiedDate"))

                        .ResetDirty()
                        .LoadPurchases()
                    End With
                    Me.Add(n.ScheduleId, n)
                Loop
            End If

        Catch ex As Exception
            Exception = ex
        Finally
            ' Closed separately, so a Nothing reader after a failed connect still lets the
            ' connection close.
            Try
                SQLReader.Close()
            Catch ex As Exception

            End Try
            Try
                SQLClientConnection.Close()
            Catch ex As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when at least one schedule qualified and every line was written and
    ''' stamped. No qualifying rows gives False with Exception still Nothing; any failure gives
    ''' False with the error in Exception.
    ''' </summary>
    Public Function ExportTrainingToStore(ByVal ActionInitiatedBy As Integer) As Boolean
        Dim proReturnValue As Boolean = False
        Dim SQLClientConnection As SqlConnection = Nothing
        Dim SQLClientCommand As SqlClient.SqlCommand = Nothing
        Dim SQLClientReader As SqlClient.SqlDataReader = Nothing
        Dim LogFileWriter As StreamWriter = Nothing

        ' Cleared first, so after this call Exception reflects only this export.
        Exception = Nothing
        Try
            SQLClientConnection = zalvilix.sql.Connection.GetSQLClientConnectionToSupport("eFAACTSupport", Exception)
            If SQLClientConnection.State <> ConnectionState.Open Then
                Throw New Exception("Can not connect to the database.")
            End If

            SQLClientCommand = SQLClientConnection.CreateCommand
            SQLClientCommand.CommandTimeout = 120
            ' The UPDATE below repeats this condition and is limited to the ScheduleIds read here,
            ' so exactly the exported set gets an ExportDate, stamped with the time taken before
            ' this SELECT.
            Dim ExportStamp As Date = Date.Now
            Dim ExportedIds As New List(Of Object)
            ' Selects status 1 schedules whose ExportDate is null or not later than
            ' EventModifiedDate. For example, a schedule exported at 10:00 and modified at 11:00
            ' qualifies again.
            SQLClientCommand.CommandText = "SELECT * FROM tblTrngSchedule WHERE ((TrngStatusId = 1 AND ExportDate IS NULL) OR (TrngStatusId = 1 AND ExportDate <= EventModifiedDate))"
            SQLClientCommand.CommandType = CommandType.Text
            SQLClientReader = SQLClientCommand.ExecuteReader()

            If SQLClientReader.HasRows Then
                ' The lookups and the template are built once per run, and only when there is
                ' something to export.
                Dim ttype As New clstblTrngType
                Dim tEvent As New clstblEventType("")
                Dim Instructors As New clstblContact("SELECT * FROM tblContact WHERE IsInstructor = 1")
                Dim Template As New clstblTemplate_row(16)

                ' Opened with append False, so each run replaces the file with only this run's
                ' lines.
                LogFileWriter = FileIO.FileSystem.OpenTextFileWriter("C:\webresources\admin\trainingexport.txt", False)
                Do While SQLClientReader.Read

                    ' Each row starts from a fresh copy of the template. Its CRLFs are removed so
                    ' that one schedule becomes one written line, and explicit {CRLF} tokens
                    ' become <br /> further down.
                    Dim t As String = Template.template

                    t = t.Replace(vbCrLf, "")
                    ' The training type id keys the type lookup that supplies product id, title
                    ' and description.
                    Dim i As Integer = SQLClientReader.Item(SQLClientReader.GetOrdinal("TrngTypeId"))
                    t = t.Replace("{Product ID}", ttype.Item(i).ProductID.ToString)
                    t = t.Replace("{ScheduleID}", SQLClientReader.Item(SQLClientReader.GetOrdinal("ScheduleId")))
                    t = t.Replace("{Product Name}", ttype.Item(i).Title)
                    If SQLClientReader.IsDBNull(SQLClientReader.GetOrdinal("EventTypeId")) Then
                        t = t.Replace("{EventType}", "Private Webinar (topic selected at time of purchase)")
                    Else
                        ' Reached only when EventTypeId is not null. The label is chosen by the
                        ' training type id i: 5 and 6 get fixed words, and every other type takes
                        ' the name of the row's event type.
                        Select Case i
                            Case 5
                                t = t.Replace("{EventType}", "Workshop")
                            Case 6
                                t = t.Replace("{EventType}", "Seminar")
                            Case Else
                                t = t.Replace("{EventType}", tEvent.Item(SQLClientReader.Item(SQLClientReader.GetOrdinal("EventTypeId"))).EventType)
                        End Select

                    End If


                    t = t.Replace("{ProductName}", ttype.Item(i).Title)
                    ' Only the date part is inserted: VB's implicit Date-to-String conversion
                    ' drops a midnight time. The time placeholders below use the short-time
                    ' pattern.
                    t = t.Replace("{StartDate}", CDate(SQLClientReader.Item(SQLClientReader.GetOrdinal("StartDate"))).Date)
                    t = t.Replace("{EndDate}", CDate(SQLClientReader.Item(SQLClientReader.GetOrdinal("EndDate"))).Date)
                    t = t.Replace("{StartTime}", Format(CDate(SQLClientReader.Item(SQLClientReader.GetOrdinal("StartDate"))), "t"))
                    t = t.Replace("{EndTime}", Format(CDate(SQLClientReader.Item(SQLClientReader.GetOrdinal("EndDate"))), "t"))
                    t = t.Replace("{Event Description}", ttype.Item(i).Description)
                    t = t.Replace("{Location}", SQLClientReader.Item(SQLClientReader.GetOrdinal("Location")))
                    t = t.Replace("{PrimaryInstructorName}", Instructors.Item(SQLClientReader.Item(SQLClientReader.GetOrdinal("PrimaryInstructor"))).Name)
                    ' The pattern turns 1234.5 into $1234.50 and 0 into $0.00, with no thousands
                    ' separator.
                    t = t.Replace("{ActualPrice}", Format(CDbl(SQLClientReader.Item(SQLClientReader.GetOrdinal("ActualPrice"))), "$####0.00"))
                    t = t.Replace("{CRLF}", "<br />")

                    ' Any brace left after all replacements counts as an unknown placeholder. A
                    ' notice with the filled text is mailed, and the throw aborts the export, so
                    ' no ExportDate is set, the file keeps only earlier lines and False is
                    ' returned.
                    If t.Contains("{") Then
                        Dim m As New clsSMTPMail(1025)
                        Dim recipients As New Specialized.StringCollection
                        recipients.Add("support@portal.example")
                        m.SendMail("Template " & Template.templatedesc, "The following template has unrecognized variables - " & vbCrLf & vbCrLf & t, "", recipients, Nothing, Nothing, Nothing, "",
                                    "portal.example", ActionInitiatedBy, False)
                        Throw New Exception("Invalid variables in template...")
                    End If

                    LogFileWriter.WriteLine(t)
                    ' The id is recorded only after its line is written, so the stamped set
                    ' matches the file.
                    ExportedIds.Add(SQLClientReader.Item(SQLClientReader.GetOrdinal("ScheduleId")))
                Loop
                LogFileWriter.Close()

                ' The reader is closed before the command is reused, so the UPDATE can run on the
                ' same connection.
                SQLClientReader.Close()

                SQLClientCommand.CommandTimeout = 120
                With SQLClientCommand
                    ' Builds one parameter per exported id; for three ids the join yields IN
                    ' (@ScheduleId0, @ScheduleId1, @ScheduleId2). The list has at least one entry
                    ' here, because HasRows held and each read row was either added or aborted the
                    ' loop.
                    .CommandText = "UPDATE tblTrngSchedule SET ExportDate = @ExportDate WHERE ((TrngStatusId = 1 AND ExportDate IS NULL) OR (TrngStatusId = 1 AND ExportDate <= EventModifiedDate)) AND ScheduleId IN (@ScheduleId" & String.Join(", @ScheduleId", Enumerable.Range(0, ExportedIds.Count)) & ")"
                    For index As Integer = 0 To ExportedIds.Count - 1
                        .Parameters.AddWithValue("@ScheduleId" & index, ExportedIds(index))
                    Next
                    ' A row edited after the SELECT began gets a later EventModifiedDate and is
                    ' exported again. Because of <=, equal timestamps also re-export.
                    .Parameters.AddWithValue("@ExportDate", ExportStamp)
                    .CommandType = CommandType.Text
                    .ExecuteNonQuery()
                End With

                proReturnValue = True
            End If


        Catch ex As Exception
            Exception = ex
        Finally
            ' Each resource closes in its own Try. After success these are second closes, and
            ' Nothing values left by an early failure throw and are ignored.
            Try
                LogFileWriter.Close()
            Catch ex As Exception

            End Try
            Try
                SQLClientReader.Close()
            Catch ex As Exception

            End Try
            Try
                SQLClientConnection.Close()
            Catch ex As Exception

            End Try
        End Try
        Return proReturnValue
    End Function
End Class
