' Handles the processing schedule window's lifecycle: opening it logs a "ProcessPeriod" session,
' loads the schedule and preferences grids, and locks the form while job 46 is active; closing it
' ends the session and brings back the main form. FillGrid is the central refresh: it binds the
' schedule, derives the session dates and fiscal-year label from it, and then updates the step
' buttons, end-of-month/week buttons, contract list and suggested action in that order. Option
' Compare Text makes string comparisons and Like patterns case-insensitive.
Option Compare Text
Imports zalvilix.data.sql
Imports zalvilix.web.convert
Imports zalvilix.convert
Imports zalvilix.security
Imports Microsoft.Office.Interop
Imports Microsoft.Win32
Imports System.Data.SqlClient

Imports zalvilix.web.package
Imports zalvilix.web
Imports zalvilix.crystalreport
Imports eFD_QBHandler
Imports eFAACTQBD
Imports System.ServiceModel
Imports CrystalDecisions.CrystalReports.Engine


Partial Public Class frmProcessingSchedule
    Inherits System.Windows.Forms.Form

    Private Sub frmProcessingSchedule_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' UserLogEnd catches its own errors, so a logging failure does not stop the main form
            ' from being restored below.
            UserLogEnd()
            frmMain.MainMenuStrip.Visible = True
            frmMain.Text = "eFAACT Desktop"
            frmMain.Show()

        Catch ex As Exception
            ' The main form is shown here too, so the user is not left without a window if
            ' restoring its menu or title throws.
            frmMain.Show()
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    Private Sub frmProcessingSchedule_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            Me.WindowState = FormWindowState.Maximized
            lblStatus.ForeColor = Color.Teal
            lblStatus.Visible = False
            Me.btnInsertDate.Visible = False
            Dim switchcustID As String = GetSetting("zalvilix", "efaact", "SwitchCustID", "")
            Me.username = frmLogin.username.Text
            UserLogStart()
            ' FillGrid calls SetStepButtons again once the schedule is bound, so this earlier call
            ' only covers the form before data arrives.
            SetStepButtons()
            FillGrid()
            FillPreferences()


            ' SessionStart and SessionEnd are only valid after FillGrid has read the first
            ' schedule row, so this block needs at least one row.
            If grdProcessingSchedule.RowCount > 0 Then

                grdContracts.Columns(5).HeaderText = "Contracts scheduled, fixed price, or with previous activity for " & grdProcessingSchedule.Rows(0).Cells(3).Value
                scheduleDate.Text = SessionStart.ToShortDateString & "-" & SessionEnd.ToShortDateString
            End If
            btnZipInvoiceReceipts.Visible = False

            ShowReceiptButton = FnGettblSystemValue("ShowReceiptButton", "", "eFAACT")

            ' While job 46 has an active history row, the form is disabled and TimerEnabled is
            ' set; the status label tells the user why.
            If IsJob46Running() Then
                DisableForm()
                Me.Cursor = Cursors.Default
                TimerEnabled = True
                lblStatus.Visible = True
                lblStatus.Text = "Processing Schedule is disabled: The job to complete your last activity is running."
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try

    End Sub


    Public Sub UserLogStart()
        Try
            Dim p As New parms
            With p
                .Add(New parm("UserListID", SqlDbType.NVarChar, frmLogin.EmployeeListID))
                .Add(New parm("ProcessName", SqlDbType.NVarChar, "ProcessPeriod"))
                ' The start entry records user and computer, while UserLogEnd passes only process
                ' and computer name, so the two calls line up by those shared values.
                .Add(New parm("UserName", SqlDbType.NVarChar, username))
                .Add(New parm("ComputerName", SqlDbType.NVarChar, My.Computer.Name))
            End With
            Dim r As IDataReader = eFAACT.GetData("eFAACT", "ef_userlog_ins", p)
            r.Close()
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try

    End Sub

    Public Sub UserLogEnd()
        Try
            Dim p As New parms
            With p
                .Add(New parm("ProcessName", SqlDbType.NVarChar, "ProcessPeriod"))
                .Add(New parm("ComputerName", SqlDbType.NVarChar, My.Computer.Name))
            End With
            Dim r As IDataReader = eFAACT.GetData("eFAACT", "ef_userlog_del", p)
            r.Close()
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try

    End Sub

    ''' <summary>
    ''' Any row returned means active; a query error is reported and the result stays False, so the
    ''' form stays usable.
    ''' </summary>
    Public Function IsJob46Running() As Boolean
        Dim active As Boolean = False
        Try

            Dim p As New parms
            With p
                .Add(New parm("jobID", SqlDbType.Int, 46))
            End With
            Dim r As IDataReader = EFAACT.GetData("eFAACTSystem", "ef_JobHist_Active_GET", p)
            While r.Read
                active = True
            End While
            r.Close()
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try
        Return active
    End Function


    Public Sub FillGrid()
        Try
            ' The unbound column is removed before rebinding so the Insert below recreates it once
            ' and column indexes stay aligned.
            If grdProcessingSchedule.Columns.Contains("periodstatus2") Then
                grdProcessingSchedule.Columns.Remove("periodstatus2")
            End If
            Dim Count As Integer = 0
            Dim p As New parms
            Dim r As IDataReader = EFAACT.GetData(dbname, "ef_processingschedule_get", p)
            Dim dt As New DataTable
            dt.Load(r)
            grdProcessingSchedule.DataSource = dt
            If Not grdProcessingSchedule.Columns.Contains("periodstatus2") Then
                Dim column As New DataGridViewTextBoxColumn
                column.Name = "periodstatus2"
                column.HeaderText = "Period Status"
                column.Width = 175
                column.MinimumWidth = 100
                ' Inserting at index 5 shifts the bound column that was at 5 to 6, while the
                ' status column stays at 4.
                grdProcessingSchedule.Columns.Insert(5, column)
            End If

            For Each row As DataGridViewRow In grdProcessingSchedule.Rows
                ' The unbound column is a display copy of the bound status, so it can be formatted
                ' or edited without touching the data source.
                row.Cells(5).Value = row.Cells(4).Value
            Next
            ' The first row sets the session range: column 2 is the start and column 3 the end.
            ' With no rows this line throws, and the Catch skips every later step.
            SessionStart = grdProcessingSchedule.Rows(0).Cells(2).Value
            SessionEnd = grdProcessingSchedule.Rows(0).Cells(3).Value
            Dim fystring As String = Nothing
            Dim fyestring As String = Nothing
            ' The same empty parameter list is reused. If several rows come back, the last one
            ' wins; if none, the label reads "Fiscal Year  - ".
            r = EFAACT.GetData(DBName, "ef_fystartandend_get", p)
            While r.Read
                fystring = r.GetString(r.GetOrdinal("FYS"))
                fyestring = r.GetString(r.GetOrdinal("FYE"))
            End While
            r.Close()
            lblFY.Text = "Fiscal Year " & fystring & " - " & fyestring
            SetStepButtons()

            If eomexists() = True Then btnaddeom.Visible = False Else btnAddEOM.Visible = True
            If eowexists() = True Then btnaddeow.Visible = False Else btnAddEOW.Visible = True
            ContractListSetup()
            SuggestedAction()
            grdProcessingSchedule.Focus()
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try

    End Sub
    ''' <summary>
    ''' There is no Try here, so a failure goes to the caller's handler; on load that is the Catch
    ''' in frmProcessingSchedule_Load.
    ''' </summary>
    Public Sub FillPreferences()
        Dim p As New parms
        Dim r As IDataReader = EFAACT.GetData(DBName, "ef_companysettings_processing_get", p)
        Dim dt As New DataTable
        dt.Load(r)
        grdProcessingPreferences.DataSource = dt
    End Sub

    Public Sub SuggestedAction()
        lblsuggestedaction.Visible = False
        For Each row As DataGridViewRow In grdProcessingSchedule.Rows
            ' HISTORY takes priority: any such row sets the STEP 2 hint and stops the scan, so
            ' PENDING is only checked when no HISTORY row exists.
            If UCase(row.Cells(4).Value) Like "*HISTORY*" Then
                lblsuggestedaction.Text = "Select HISTORY periods and click STEP 2 to recalculate due to manually entered changes."
                lblsuggestedaction.Visible = True
                Exit For
            End If
        Next
        ' The label's visibility records whether the first scan matched. If neither status
        ' appears, the label stays hidden.
        If Not lblsuggestedaction.Visible Then
            For Each row As DataGridViewRow In grdProcessingSchedule.Rows
                If UCase(row.Cells(4).Value) Like "*PENDING*" Then
                    lblsuggestedaction.Text = "Click STEP 3 to complete period summaries."
                    lblsuggestedaction.Visible = True
                    Exit For
                End If
            Next
        End If
    End Sub

End Class
