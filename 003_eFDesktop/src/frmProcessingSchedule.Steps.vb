' Runs the schedule's period-processing steps for the periods checked in the grid. Step 1 imports
' accounting transactions, or resyncs only GL accounts. Step 2 builds period details, and Step 3
' queues the commit as a background job. Each button handler disables the form and calls a worker
' (PrepStepOne, SubmitStep2_TxnDetails or SubmitStep3_Commit). It then refreshes with
' SetStepButtons and FillGrid and re-enables the form. Grid column 0 is the selection checkbox,
' columns 2 and 3 hold the period start and end dates, and column 4 holds the status that is
' compared and sent as PreviousStatus. Workers report failure through the shared Exception field,
' PeriodCancelled and SubErrHandler rather than rethrowing, and Option Compare Text makes the
' status string comparisons case-insensitive.
Option Compare Text

Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports zalvilix.web
Imports zalvilix.web.package
Imports eFAACT.modDeclarations
Imports eFD_QBHandler
Imports zalvilix.web.convert

Partial Public Class frmProcessingSchedule
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Guards the Step 1 handler against re-entry: Application.DoEvents runs during the import, so
    ''' a second click could otherwise start a nested import.
    ''' </summary>
    Private QBImportRunning As Boolean
    ''' <summary>
    ''' Holds the tray icon made by AddJobToJobQueue, so it can be disposed before a new one is
    ''' created and again when the form closes.
    ''' </summary>
    Private JobNotifyIcon As NotifyIcon


    ''' <summary>
    ''' Step 1 first syncs lists once per SyncListCompleted. It asks for confirmation if any checked
    ''' period was imported before, then runs PrepStepOne in full-import mode and marks each checked
    ''' row "QB Import Complete".
    ''' </summary>
    Private Sub btn1_QBTxns_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn1_QBTxns.Click
        '---------------------------------------------------------------------------------------------------------------------------
        'Purpose:   Import Transactions from QuickBooks
        '
        '---------------------------------------------------------------------------------------------------------------------------

        Dim Answer As MsgBoxResult = vbYes
        ' The Finally block resets this flag on every path, including errors, so the button works
        ' again after a failure.
        If QBImportRunning Then Exit Sub
        QBImportRunning = True
        Try

            ' The list sync runs only while SyncListCompleted is false. The flag is set only after
            ' frmLists.btnLists_Click returns, so if the sync throws, the next click retries it.
            If Not SyncListCompleted Then
                Cursor = Cursors.WaitCursor
                lblStatus.Visible = True
                lblStatus.Text = "Syncing with QuickBooks lists..."
                ' DoEvents lets the label repaint before the blocking list sync starts.
                Application.DoEvents()

                frmLists.btnLists_Click(sender, e)
                SyncListCompleted = True
                Cursor = Cursors.Default

                lblStatus.Text = "Sync Lists complete."
                Application.DoEvents()
            End If
            ' The default is Yes, so a first-time import proceeds without a prompt.
            ' StepOneAlreadyProcessed returns True on its own errors, so a failed check still
            ' shows the prompt.
            Answer = vbYes
            If StepOneAlreadyProcessed() Then
                Answer = MsgBox("A selected period has previously been imported from QuickBooks." & vbCrLf &
                                "Are you sure?" & vbCrLf & vbCrLf &
                                "If reprocessing a Step 1 due to QuickBooks  " &
                                "INDIRECT cost changes, we recommend  " &
                                "the GL Sync option which syncs but does not " &
                                "impact invoices. If unsure, click NO and consult your " &
                                "eFAACT Advisor.", MsgBoxStyle.YesNo, "Step 1 is REIMPORTING from QuickBooks")
            End If

            ' Both a checked row and a Yes answer are needed; anything else falls to the Else
            ' branch and its message.
            If IsARowSelected() And Answer = vbYes Then
                DisableForm()
                ' EndEdit commits a checkbox still in edit mode, so Cells(0).Value reflects the
                ' user's latest click before the rows are scanned.
                grdProcessingSchedule.EndEdit()
                Cursor = Cursors.Default
                grdProcessingSchedule.ClearSelection()
                bCancel = False
                Cursor = Cursors.WaitCursor
                lblStatus.Text = "Importing TRANSACTIONS from QuickBooks, please wait..."

                ' False selects the full transaction import. PrepStepOne receives this as a ByVal
                ' parameter, so its own reset of SyncGLOnly does not change this field.
                SyncGLOnly = False

                PrepStepOne(SyncGLOnly)

                ' PeriodCancelled is set by PrepStepOne when TXN reports an exception or when
                ' PrepStepOne catches one. In that case rows are not marked complete, and FillGrid
                ' reloads them from the database.
                If PeriodCancelled Then
                    FillGrid()
                    lblStatus.Visible = True
                Else
                    For Each Row As DataGridViewRow In grdProcessingSchedule.Rows

                        ' PreviousStatus comes from column 4, which PrepStepOne leaves as it was
                        ' because it writes only column 5.
                        If Row.Cells(0).Value = True Then
                            Dim PreviousStatus As String
                            PreviousStatus = grdProcessingSchedule.Rows(Row.Index).Cells(4).Value

                            Dim parms As New parms From {
                                    New parm("PeriodEndDate", SqlDbType.DateTime, CStr(Row.Cells(3).Value)),
                                    New parm("PeriodStatus", SqlDbType.NVarChar, "QB Import Complete"),
                                    New parm("PreviousStatus", SqlDbType.NVarChar, PreviousStatus)
                                }
                            Dim dr As IDataReader
                            dr = eFAACT.GetData(DBName, "efs_UPDProcessingScheduleStatus", parms)

                            ' This text and highlight are visible only until FillGrid below
                            ' reloads the grid.
                            grdProcessingSchedule.Rows(Row.Index).Cells(5).Value = "QB Import Complete"
                            grdProcessingSchedule.Rows(Row.Index).Cells(5).Style.BackColor = Color.Goldenrod

                        End If
                    Next
                    lblStatus.Text = "Importing TRANSACTIONS from QuickBooks - COMPLETE"
                    If ShowReceiptButton = "1" Then
                        btnZipInvoiceReceipts.Visible = True
                    End If

                    SetStepButtons()

                    FillGrid()
                    Application.DoEvents()
                End If
                ' Re-enabling runs on both the cancelled and the completed path; the Catch
                ' re-enables on errors.
                EnableForm()

            Else
                lblStatus.Visible = True
                lblStatus.Text = "Check a box to select the period(s) for importing QuickBooks transactions."
            End If

        Catch ex As Exception
            EnableForm()
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        Finally
            QBImportRunning = False
        End Try

    End Sub
    ''' <summary>
    ''' For each checked row, queries ef_processschedule_step1_check with that period's end date,
    ''' and any SessionEnd read marks the selection as already imported. SessionEnd is never reset
    ''' inside the loop, so once one period returns a row the result stays True. For example, with
    ''' three checked rows where only the second returns a row, the function returns True.
    ''' </summary>
    Private Function StepOneAlreadyProcessed() As Boolean
        Dim dr As IDataReader
        Dim AlreadyProcessed As Boolean = False
        Dim SessionEnd As String
        Try
            SessionEnd = Nothing
            For Each Row As DataGridViewRow In grdProcessingSchedule.Rows

                If Row.Cells(0).Value = True Then
                    Dim parms As New parms
                    parms.Add(New parm("PeriodEndDate", SqlDbType.DateTime, CStr(Row.Cells(3).Value)))
                    dr = eFAACT.GetData(DBName, "ef_processschedule_step1_check ", parms)
                    While dr.Read
                        ' If several rows come back, the last value read is kept; only whether it
                        ' is Nothing matters. GetString on a DBNull column throws, which sends
                        ' control to the Catch.
                        SessionEnd = dr.GetString(dr.GetOrdinal("SessionEnd"))
                    End While
                    If Not IsNothing(SessionEnd) Then
                        AlreadyProcessed = True
                    End If
                End If
            Next
            Return AlreadyProcessed
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
            ' On error the selection counts as already imported, so the reimport prompt is shown.
            Return True
        End Try

    End Function
    ''' <summary>
    ''' Step 2 requires a checked row and commits pending edits in both grids before
    ''' SubmitStep2_TxnDetails runs. That method handles its own errors, so this Catch mainly covers
    ''' the refresh calls around it.
    ''' </summary>
    Private Sub btn2_TxnDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn2_TxnDetails.Click
        '---------------------------------------------------------------------------------------------------------------------------
        'Purpose:   Minor data manipulation on new txns
        '
        '---------------------------------------------------------------------------------------------------------------------------

        Try
            If IsARowSelected() Then
                grdContracts.EndEdit()
                lblStatus.Text = ""

                DisableForm()
                grdProcessingSchedule.EndEdit()
                TimerEnabled = True
                SubmitStep2_TxnDetails(False)

                SetStepButtons()

                FillGrid()
                EnableForm()
            Else
                lblStatus.Text = "Check a box to select the period(s) for processing."
            End If
        Catch ex As Exception

            ' On error the buttons and grid are refreshed before re-enabling, so the screen
            ' matches whatever status the partial run left in the database.
            SetStepButtons()
            FillGrid()
            EnableForm()
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)

        End Try


    End Sub


    ''' <summary>
    ''' This handler makes no selection check. SubmitStep3_Commit marks the checked rows and queues
    ''' the commit job whether or not any row is checked.
    ''' </summary>
    Private Sub btn3_Commit_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btn3_Commit.Click
        Try
            grdContracts.EndEdit()
            lblStatus.Text = ""
            DisableForm()

            TimerEnabled = True
            SubmitStep3_Commit()

            SetStepButtons()

            FillGrid()
            EnableForm()
        Catch ex As Exception
            EnableForm()
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)

        End Try
    End Sub

    ''' <summary>
    ''' The GL-only resync runs when a row is checked or when the full-fiscal-year box is set, in
    ''' which case every period not in "Not Processed" qualifies.
    ''' </summary>
    Private Sub btn4_ReSyncFY_Click(sender As Object, e As EventArgs) Handles btn4_ReSyncFY.Click
        Try

            If IsARowSelected() Or chkSyncIndirectsFullFY.Checked Then
                DisableForm()
                grdProcessingSchedule.EndEdit()
                Cursor = Cursors.Default
                grdProcessingSchedule.ClearSelection()
                bCancel = False
                Cursor = Cursors.WaitCursor
                lblStatus.Text = "Resync QuickBooks GL Accounts in progress..."

                SyncGLOnly = True
                Dim FullFYResync As Boolean = chkSyncIndirectsFullFY.Checked

                PrepStepOne(SyncGLOnly)

                If PeriodCancelled Then
                    FillGrid()
                    lblStatus.Visible = True
                Else
                    For Each Row As DataGridViewRow In grdProcessingSchedule.Rows

                        ' PrepStepOne unchecks chkSyncIndirectsFullFY when it finishes without an
                        ' exception, so its state from before the call decides which rows are marked.
                        If Row.Cells(0).Value = True Or (SyncGLOnly And FullFYResync) And grdProcessingSchedule.Rows(Row.Index).Cells(4).Value <> "Not Processed" Then
                            Dim PreviousStatus As String
                            PreviousStatus = grdProcessingSchedule.Rows(Row.Index).Cells(4).Value

                            Dim parms As New parms From {
                                    New parm("PeriodEndDate", SqlDbType.DateTime, CStr(Row.Cells(3).Value)),
                                    New parm("PeriodStatus", SqlDbType.NVarChar, "GL Resync Complete"),
                                    New parm("PreviousStatus", SqlDbType.NVarChar, PreviousStatus)
                                }
                            Dim dr As IDataReader
                            dr = eFAACT.GetData(DBName, "efs_UPDProcessingScheduleStatus", parms)

                            ' Unlike Step 1, this only highlights column 4 and writes no status
                            ' text into the grid.
                            grdProcessingSchedule.Rows(Row.Index).Cells(4).Style.BackColor = Color.Goldenrod

                        End If
                    Next
                    lblStatus.Text = "QuickBooks GL Accounts Resync - COMPLETE"
                    If ShowReceiptButton = "1" Then
                        btnZipInvoiceReceipts.Visible = True
                    End If

                    SetStepButtons()

                    FillGrid()
                    Application.DoEvents()
                End If

                EnableForm()

            Else
                lblStatus.Visible = True
                lblStatus.Text = "Check a box to select the period(s) for importing QuickBooks transactions."
            End If

        Catch ex As Exception
            EnableForm()
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try

    End Sub

    Private Sub HelpURL_Click(sender As Object, e As EventArgs) Handles HelpURL.Click
        ' Opens HelpLink entry 8 through the shell.
        Process.Start(HelpLink(8))
    End Sub

    Private Sub chkSyncIndirectsFullFY_Click(sender As Object, e As EventArgs) Handles chkSyncIndirectsFullFY.Click

        ' Toggling the full-FY box can change which step buttons are available, because the resync
        ' accepts the box in place of a checked row.
        SetStepButtons()

    End Sub


    ''' <summary>
    ''' For each qualifying row, sets the period window from columns 2 and 3 and marks column 5
    ''' "Processing...". It then records an in-progress status and runs TXN.QBRequests for that
    ''' window. A TXN exception cancels via efs_ProcessPeriodCancel and sets PeriodCancelled, but
    ''' the loop goes on to later rows. In GL-only mode each successful period also runs
    ''' ef_qbi_GLsync_accountsummary.
    ''' </summary>
    Public Sub PrepStepOne(SyncGLOnly As Boolean)

        Try
            Dim PeriodStatus As String = "QB Importing - Transactions"

            ' This status text is written to the schedule before the request runs, so the database
            ' shows which kind of Step 1 is in progress.
            If SyncGLOnly Then PeriodStatus = "GL Account Resync"


            For Each Row As DataGridViewRow In Me.grdProcessingSchedule.Rows
                ' Uses the same row test as the resync handler, whose copy must stay in step with
                ' this one to mark the same rows.
                If Row.Cells(0).Value = True Or (SyncGLOnly And chkSyncIndirectsFullFY.Checked) And grdProcessingSchedule.Rows(Row.Index).Cells(4).Value <> "Not Processed" Then
                    ' SessionStart and SessionEnd are not declared in this method, so they persist
                    ' after the loop holding the last processed period.
                    SessionStart = CDate(Row.Cells(2).Value)
                    SessionEnd = CDate(Row.Cells(3).Value)
                    Dim PreviousStatus As String
                    PreviousStatus = Me.grdProcessingSchedule.Rows(Row.Index).Cells(4).Value
                    With Me.grdProcessingSchedule
                        .Rows(Row.Index).Cells(5).Style.BackColor = Color.Goldenrod
                        .Rows(Row.Index).Cells(5).Value = "Processing..."

                    End With

                    Dim parms As New parms From {
                        New parm("PeriodEndDate", SqlDbType.DateTime, CStr(Row.Cells(3).Value)),
                        New parm("PeriodStatus", SqlDbType.NVarChar, PeriodStatus),
                        New parm("PreviousStatus", SqlDbType.NVarChar, PreviousStatus)
                                }
                    Dim dr As IDataReader
                    dr = eFAACT.GetData(DBName, "efs_UPDProcessingScheduleStatus", parms)

                    ' DoEvents repaints the "Processing..." cell before QBRequests blocks; during
                    ' the request, TXN.Status events update lblStatus through Process_Status.
                    Application.DoEvents()
                    With Me

                        .TXN.UserListID = frmLogin.EmployeeListID
                        .TXN.SessionStart = SessionStart
                        .TXN.SessionEnd = SessionEnd
                        .TXN.SyncGLOnly = SyncGLOnly

                        .TXN.QBRequests()
                        ' TXN reports failure through its Exception property rather than throwing,
                        ' so the check has to happen here.
                        If Not IsNothing(.TXN.Exception) Then
                            PeriodCancelled = True
                            ' The cancel procedure is called with an empty parameter list, so no
                            ' period end date is passed to it.
                            parms.Clear()
                            dr = eFAACT.GetData(DBName, "efs_ProcessPeriodCancel", parms)
                            Me.lblStatus.Text = .TXN.Exception.Message
                            Application.DoEvents()
                        Else
                            If SyncGLOnly Then
                                parms.Clear()
                                parms.Add(New parm("SessionStart", SqlDbType.DateTime, CStr(SessionStart)))
                                parms.Add(New parm("SessionEnd", SqlDbType.DateTime, CStr(SessionEnd)))
                                dr = eFAACT.GetData(DBName, "ef_qbi_GLsync_accountsummary", parms)

                            End If
                        End If
                    End With
                End If
            Next

            ' Runs once after all rows, only in GL-only mode, and is skipped if the loop threw.
            ' Clearing SyncGLOnly affects only the ByVal parameter.
            If SyncGLOnly Then
                Dim parms As New parms
                Dim dr As IDataReader = eFAACT.GetData("eFAACT", "efs_RebuildASessiontblCalcHist", parms)
                chkSyncIndirectsFullFY.Checked = False
                SyncGLOnly = False
            End If
        Catch ex As Exception
            ' Any exception counts as a cancel, so callers skip marking rows complete.
            PeriodCancelled = True
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts a queue row through ef_JobQueue_INS in the eFAACTSystem database with job id 46, the
    ''' user id and OtherInfo, then shows a tray balloon. Exception is cleared first, so after the
    ''' call it holds only this call's error.
    ''' </summary>
    Public Sub AddJobToJobQueue(UserListID As String, Optional OtherInfo As Object = Nothing)
        Exception = Nothing
        Try
            If IsNothing(OtherInfo) Then
                OtherInfo = DBNull.Value
            End If
            Dim parms As New parms From {
                New parm("jobid", SqlDbType.Int, 46),
                New parm("userlistid", SqlDbType.NVarChar, UserListID),
                New parm("otherinfo", SqlDbType.NVarChar, CStr(OtherInfo))
            }
            Dim dr As IDataReader

            dr = eFAACT.GetData("eFAACTSystem", "ef_JobQueue_INS", parms)

            ' Disposing the previous icon keeps repeated Step 3 runs from leaving several tray
            ' icons; the new one is stored for FormClosed to dispose.
            If JobNotifyIcon IsNot Nothing Then JobNotifyIcon.Dispose()
            Dim MSG As New NotifyIcon
            JobNotifyIcon = MSG
            MSG.Visible = True
            MSG.Icon = SystemIcons.Exclamation
            MSG.Text = "Processing notifications sent via eF Desktop and email"
            ' 30000 is the requested balloon display time in milliseconds, that is 30 seconds.
            MSG.ShowBalloonTip(30000, "CTD Summary Job Submitted", MSG.Text, ToolTipIcon.Info)

            Me.lblStatus.Text = "eFAACT Admins will be notified when processing of periods is complete.  Closing this form will not impact the process."


        Catch ex As Exception
            Exception = ex
            ' The error is labelled as a Step 3 cancel because SubmitStep3_Commit is the caller in
            ' this form.
            lblStatus.Text = "Step 3 cancelled."
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)

        End Try

    End Sub

    ''' <summary>
    ''' Delegates the download for the invoice date range to clsMoveReceipts, rethrows its reported
    ''' exception so the Catch records it, and keeps the output folder in MyFolder. ReceiptCount is
    ''' added to zipcnt, which this method never resets, so it totals across calls.
    ''' </summary>
    Public Sub ZipInvoiceReceipts(ByVal InvoiceStart As Date, ByVal InvoiceEnd As Date)
        Exception = Nothing
        Try
            Dim IRZIP As String = Nothing
            Dim ReceiptList As String = Nothing
            Dim QBReceiptMgr As New eFD_QBHandler.clsMoveReceipts
            QBReceiptMgr.StartDownload(InvoiceStart, InvoiceEnd)
            If QBReceiptMgr.Exception IsNot Nothing Then Throw QBReceiptMgr.Exception
            zipcnt += QBReceiptMgr.ReceiptCount
            MyFolder = QBReceiptMgr.eFZipFolder

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)

        End Try

    End Sub
    ''' <summary>
    ''' Works in two phases. First it marks each checked row BUILDING DETAILS; then, if any row was
    ''' checked, it runs ef_processschedulebackend_withoutCTD once with no parameters for all of
    ''' them. A backend failure triggers a cancel and is rethrown with a fixed message that the
    ''' outer Catch reports.
    ''' </summary>
    Public Sub SubmitStep2_TxnDetails(ByVal QBImport As Boolean)
        '---------------------------------------------------------------------------------------------------------------------------
        'Purpose:   Minor data manipulation on new txns
        '---------------------------------------------------------------------------------------------------------------------------
        'Answer each database recordset that is obtained for this purpose, then run through new transactions
        '----------------------------------------------------------------------------------------------------------
        Exception = Nothing
        Dim SessionEnd As Date
        Dim SelectedPeriods As Integer = 0
        Try
            Dim dr As IDataReader
            Dim UserName As String = Nothing
            Dim SelectedPeriod As Boolean = False

            Me.lblStatus.Text = "Building period details, please wait..."

            For Each Row As DataGridViewRow In Me.grdProcessingSchedule.Rows
                If Row.Cells(0).Value = True Then
                    Me.grdProcessingSchedule.Rows(Row.Index).Cells(4).Style.BackColor = Color.Goldenrod
                    SelectedPeriod = True
                    If SelectedPeriods = 1 Then
                        SessionEnd = CDate(Row.Cells(3).Value)
                    End If

                    Dim parms As New parms From {
                                    New parm("PeriodEndDate", SqlDbType.DateTime, CStr(Row.Cells(3).Value)),
                                    New parm("PeriodStatus", SqlDbType.NVarChar, "BUILDING DETAILS"),
                                    New parm("PreviousStatus", SqlDbType.NVarChar, "Processed")
                                }
                    dr = eFAACT.GetData(DBName, "efs_UPDProcessingScheduleStatus", parms)

                End If
            Next
            Application.DoEvents()

            ' The backend is skipped entirely when no row is checked.
            If SelectedPeriod Then
                Try
                    lblStatus.Text = "Step 2 - BUILDING DETAILS"
                    Application.DoEvents()
                    Dim parms As New parms

                    dr = eFAACT.GetData(DBName, "ef_processschedulebackend_withoutCTD", parms)

                    lblStatus.Text = "Step 2 - COMPLETE"
                    Application.DoEvents()

                Catch ex As Exception

                    ' The cancel runs before the rethrow and the original exception is replaced by
                    ' a fixed message; if the cancel call itself throws, that exception reaches
                    ' the outer Catch instead.
                    Dim parms As New parms
                    dr = eFAACT.GetData(DBName, "efs_ProcessPeriodCancel", parms)
                    Exception = New Exception("Building period details did not complete, review eFAACT Checkup")
                    Throw Exception

                End Try
            End If
        Catch ex As Exception
            Me.lblStatus.Text = "Period Processing Cancelled."
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)

        End Try

    End Sub
    ''' <summary>
    ''' Marks checked rows that are not already COMMIT PENDING, then queues a background job under
    ''' the user name "admin" with the CTD procedure name as OtherInfo. The contract summaries are
    ''' not built here; the job queue carries them out.
    ''' </summary>
    Public Sub SubmitStep3_Commit()
        '---------------------------------------------------------------------------------------------------------------------------
        'Purpose:   Minor data manipulation on new txns
        '---------------------------------------------------------------------------------------------------------------------------
        'Answer each database recordset that is obtained for this purpose, then run through new transactions
        '----------------------------------------------------------------------------------------------------------
        Exception = Nothing
        Try
            Dim dr As IDataReader
            Dim UserName As String
            Me.lblStatus.Text = "Building contract summaries, please wait..."


            For Each Row As DataGridViewRow In Me.grdProcessingSchedule.Rows

                ' And evaluates both cells on every row. Because Option Compare Text is set, a
                ' status in any letter case counts as COMMIT PENDING and is skipped.
                If Me.grdProcessingSchedule.Rows(Row.Index).Cells(0).Value = True And
                    Me.grdProcessingSchedule.Rows(Row.Index).Cells(4).Value <> "COMMIT PENDING" Then

                    Dim parms As New parms From {
                                    New parm("PeriodEndDate", SqlDbType.DateTime, CStr(Row.Cells(3).Value)),
                                    New parm("PeriodStatus", SqlDbType.NVarChar, "COMMIT PENDING"),
                                    New parm("PreviousStatus", SqlDbType.NVarChar, "Processed")
                                }
                    dr = eFAACT.GetData(DBName, "efs_UPDProcessingScheduleStatus", parms)

                End If
            Next
            Application.DoEvents()

            UserName = "admin"
            AddJobToJobQueue(UserName, "ef_processschedulebackend_CTD")

        Catch ex As Exception

            Me.lblStatus.Text = "Period Processing Cancelled."
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)

        End Try

    End Sub

    ''' <summary>
    ''' Relays each TXN.Status message to the label; DoEvents repaints it because the import blocks
    ''' the UI thread.
    ''' </summary>
    Private Sub Process_Status(ByVal Status As String) Handles TXN.Status
        lblStatus.Text = Status
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Opens the checkup page through the shell; failures are reported with their stack trace.
    ''' </summary>
    Private Sub eFCheckup_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles eFCheckup.LinkClicked

        Try

            Dim url As String = "https://portal.example/#/efcheckup"
            Process.Start(url)

        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    Private Sub btnmenuClose_Click(sender As Object, e As EventArgs) Handles btnmenuClose.Click
        ' Purpose:  Exit form through menu

        Close()

    End Sub

    ''' <summary>
    ''' Disposing the tray icon on close keeps it from lingering after the form is gone; setting it
    ''' to Nothing prevents a second dispose.
    ''' </summary>
    Private Sub frmProcessingSchedule_JobIconClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If JobNotifyIcon IsNot Nothing Then
            JobNotifyIcon.Dispose()
            JobNotifyIcon = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Writes the opposite of the current value in column 2 to ef_companysettings_upd, keyed by the
    ''' setting name in column 1. FillPreferences then reloads the grid instead of flipping the cell
    ''' locally. For example, a True cell sends "False", since CStr of a Boolean gives "True" or
    ''' "False" for the Bit parameter.
    ''' </summary>
    Private Sub grdProcessingPreferences_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdProcessingPreferences.CellClick
        'Used to enable / disable processing features
        Dim SettingValue_ As Boolean
        ' Header clicks have RowIndex -1 and are ignored.
        If e.RowIndex < 0 OrElse grdProcessingPreferences.CurrentRow Is Nothing Then Exit Sub
        If grdProcessingPreferences.CurrentRow.Cells(2).Value = True Then
            SettingValue_ = False
        Else
            SettingValue_ = True
        End If
        Try

            Dim parms As New parms From {
                    New parm("SettingType", SqlDbType.NVarChar, CStr(grdProcessingPreferences.CurrentRow.Cells(1).Value)),
                    New parm("SettingValue", SqlDbType.Bit, CStr(SettingValue_))
                }
            Dim dr As IDataReader
            dr = eFAACT.GetData("eFAACT", "ef_companysettings_upd", parms)

            lblStatus.Visible = True
            lblStatus.Text = "Period processing setting update complete."
            FillPreferences()

        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Stop, False, True)

        End Try
    End Sub

    Private Sub grdContracts_Click(sender As Object, e As EventArgs) Handles grdContracts.Click


        ' A click in column 6 shows a hint that fixed price amounts are entered on another page; a
        ' click anywhere else clears the hint.
        If grdContracts.CurrentCell IsNot Nothing AndAlso grdContracts.CurrentCell.ColumnIndex = 6 Then
            LblStatusContract.Text = "Enter period specific fixed price amounts on the eFAACT Central Fixed Price page."
        Else
            LblStatusContract.Text = ""
        End If
    End Sub
End Class
