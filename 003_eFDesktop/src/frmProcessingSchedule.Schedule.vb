' Loads the invoice-schedule contract grid, adds end-of-month and end-of-week periods to the
' processing schedule, and polls a running processing job until it finishes. Contract rows come
' from a stored procedure for the SessionStart–SessionEnd range and get two unbound columns whose
' values are copied from bound ones. The step flow relies on DisableForm before a job starts and
' on ProcessTimer_Tick calling EnableForm once no row is still processing, importing or building.
' Option Compare Text makes every "=" and "Like" test on status text case-insensitive.
Option Compare Text

Imports System.Data
Imports System.Diagnostics
Imports zalvilix.web.package
Imports System.Data.SqlClient
Imports zalvilix.web.convert
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmProcessingSchedule
    Inherits System.Windows.Forms.Form

    Public Sub ContractListSetup()
        Try
            Dim ap As New zalvilix.web.package.parms
            With ap
                ' The session dates are sent as strings typed DateTime, so the procedure parses
                ' them.
                .Add(New zalvilix.web.package.parm("StartDate", SqlDbType.DateTime, CStr(SessionStart)))
                .Add(New zalvilix.web.package.parm("EndDate", SqlDbType.DateTime, CStr(SessionEnd)))
            End With
            Dim r As IDataReader = eFAACT.GetData(DBName, "ef_invoiceschedule_get", ap)

            Dim dtResults As New System.Data.DataTable
            dtResults.Load(r)
            ' On an empty result the grid is bound to the empty table, so no rows from an
            ' earlier range remain.
            If dtResults.Rows.Count > 0 Then
                ' Rebinding keeps unbound columns, so the temp columns from an earlier load are
                ' removed first; otherwise they would be inserted twice.
                If grdContracts.Columns(0).Name = "TempSelect" Then
                    Me.grdContracts.Columns.Remove("TempSelect")
                    Me.grdContracts.Columns.Remove("TempFPAmount")
                End If
                Dim mDataGridCellStyle As New DataGridViewCellStyle
                mDataGridCellStyle.Format = "N"
                Me.grdContracts.DataSource = dtResults
                'Add a temp column to find FP contracts by looking for "(FP)"
                Dim mDGTempSelect As New DataGridViewCheckBoxColumn
                With mDGTempSelect
                    .Name = "TempSelect"
                    .HeaderText = "Select to Invoice"
                    .Width = 64
                    .ReadOnly = False
                    .Visible = True
                    .AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                End With
                Dim mDGTempFPAmount As New DataGridViewTextBoxColumn
                With mDGTempFPAmount
                    .Name = "TempFPAmount"
                    .HeaderText = "FP Amount"
                    .Width = 95
                    .ReadOnly = True
                    .Visible = True
                    .DefaultCellStyle = mDataGridCellStyle
                    .ToolTipText = "Enter amounts using eFC Fixed Price Entry."
                End With
                ' Inserting at 0 shifts every bound column right by one, so the indexes in the row
                ' loop below refer to the grid after both inserts, with the FP amount at position
                ' 6.
                Me.grdContracts.Columns.Insert(0, mDGTempSelect)
                Me.grdContracts.Columns.Insert(6, mDGTempFPAmount)
            Else
                Me.grdContracts.DataSource = dtResults
            End If
            Me.grdContracts.Columns(3).ToolTipText = "Contracts listed are scheduled, have activity or fixed price."
            Me.LblStatusContract.Text = ""
            Me.btnApplyContractChanges.BackColor = Color.Transparent
            Me.btnApplyContractChanges.ForeColor = Color.Black

            ' Each row's checkbox is seeded from column 11 and its FP amount from column 12, with
            ' DBNull amounts shown as 0.
            For Each row As DataGridViewRow In Me.grdContracts.Rows
                row.Cells(0).Value = row.Cells(11).Value
                row.Cells(6).Value = row.Cells(12).Value
                If IsDBNull(row.Cells(6).Value) Then
                    row.Cells(6).Value = 0
                End If
                ' Contracts whose column 3 text contains "(FP)" cannot be ticked here, and their
                ' amount stays read-only; only the background colour marks them. For example, a
                ' name like "Alpha (FP)" gets a cleared, grey checkbox.
                If UCase(row.Cells(3).Value) Like "*(FP)*" Then
                    row.Cells(0).Value = False
                    row.Cells(0).ReadOnly = True
                    row.Cells(0).Style.BackColor = Color.Gainsboro
                    row.Cells(6).ReadOnly = True
                    row.Cells(6).Style.BackColor = Color.Snow
                Else
                    row.Cells(6).ReadOnly = True
                    row.Cells(6).Style.BackColor = Color.Gainsboro
                End If
                ' Rows where column 2 is True keep their checkbox locked, and the tooltip points
                ' to removing the invoice number instead.
                If row.Cells(2).Value = True Then
                    row.Cells(0).ReadOnly = True
                    row.Cells(0).ToolTipText = "To remove an invoice, delete the invoice number (see Invoice Date Range)."
                End If
            Next


        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True as soon as the procedure yields at least one row. On an error the message is
    ''' shown and the result stays False.
    ''' </summary>
    Private Function EOMExists() As Boolean
        EOMExists = False
        Try
            Dim ap As New parms

            Using r As IDataReader = eFAACT.GetData(DBName, "ef_processingschedule_eom_get", ap)
                While r.Read
                    EOMExists = True
                    Exit While
                End While
            End Using

        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try
    End Function


    Private Sub AddEOMtoSchedule()
        Try
            Dim ap As New parms
            ' GetData runs the build procedure; the reader is only closed, and FillGrid then
            ' reloads the schedule to show the added periods.
            Dim r As IDataReader = eFAACT.GetData(DBName, "efs_BuildProcessingSchedule_IncludeEOM", ap)
            r.Close()
            FillGrid()
            lblStatus.Text = "Your processing schedule now includes End of Month."
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try

    End Sub
#Region "EOW"
    Private Function EOWExists() As Boolean
        EOWExists = False
        Try
            Dim ap As New parms

            Using r As IDataReader = eFAACT.GetData(DBName, "ef_processingschedule_eow_get", ap)
                While r.Read
                    EOWExists = True
                    Exit While
                End While
            End Using

        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try
    End Function
    Private Sub btnAddEOW_Click_1(sender As System.Object, e As System.EventArgs) Handles btnAddEOW.Click
        Dim messagetext As String
        messagetext = "Processing Schedule will be updated to include every week." & vbCrLf & _
            "ARE YOU SURE?" & vbCrLf & vbCrLf & _
            "This action will change your processing periods and could create partially processed periods.  If unsure, click NO and consult your eFAACT Advisor."
        Dim myTitle As String = "Add EOW to Processing Schedule"
        Dim userpick As MsgBoxResult = MsgBox(messagetext, MsgBoxStyle.YesNo, myTitle)
        ' Any answer but Yes leaves the schedule unchanged.
        If Not userpick = vbYes Then
            Exit Sub
        End If
        AddEOWtoSchedule()
    End Sub

    Private Sub AddEOWtoSchedule()
        Try
            Dim ap As New parms
            Dim r As IDataReader = eFAACT.GetData(DBName, "efs_BuildProcessingSchedule_IncludeEOW", ap)
            r.Close()
            FillGrid()
            lblStatus.Text = "Your processing schedule now includes End of Week."
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Locks the grids, step buttons and options while a job runs; EnableForm undoes this, but
    ''' leaves the three step buttons to SetStepButtons rather than enabling them directly.
    ''' </summary>
    Private Sub DisableForm()
        Me.grdProcessingSchedule.Columns(0).ReadOnly = True
        Me.grdContracts.Enabled = False
        Me.grdProcessingPreferences.Enabled = False
        Me.grdProcessingSchedule.Enabled = False
        Me.btn1_QBTxns.Enabled = False
        Me.btn2_TxnDetails.Enabled = False
        Me.btn3_Commit.Enabled = False
        Me.btnApplyContractChanges.Enabled = False
        Me.chkContractswithActivity.Enabled = False
        Me.chkSyncIndirectsFullFY.Enabled = False
        Me.lblStatus.Text = Nothing
        Me.lblStatus.Visible = True
        Me.Cursor = Cursors.WaitCursor
    End Sub


    Private Sub EnableForm()
        grdProcessingSchedule.Columns(0).ReadOnly = False
        grdContracts.Enabled = True
        grdProcessingPreferences.Enabled = True
        grdProcessingSchedule.Enabled = True
        Me.chkContractswithActivity.Enabled = True
        Me.chkSyncIndirectsFullFY.Enabled = True
        btnApplyContractChanges.Enabled = True
        SetStepButtons()
        Me.Cursor = Cursors.Default
        ' Lets the form repaint and handle pending input before control returns.
        My.Application.DoEvents()
    End Sub

    Private Sub ProcessTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ProcessTimer.Tick
        ' TimerEnabled gates the work, so ticks after a job ends do nothing until it is set again.
        If TimerEnabled = True Then
            Dim SelectedRange As Integer
            ' Remembers the first row whose status is "Processing" or starts with "Building" so
            ' the scroll position can be restored after FillGrid reloads the grid. With statuses
            ' "Processed", "Building CTD Summaries", the index is 1; with no such row it stays 0.
            For Each row As DataGridViewRow In Me.grdProcessingSchedule.Rows
                If UCase(row.Cells(4).Value) = "PROCESSING" Or UCase(row.Cells(4).Value) Like "BUILDING*" Then
                    SelectedRange = row.Index
                    Exit For
                End If
            Next
            FillGrid()
            grdProcessingSchedule.FirstDisplayedScrollingRowIndex = SelectedRange
            ' Once no row is in progress and IsJob46Running is False, polling stops, the form is
            ' unlocked and the outcome is reported.
            If Not SelectedPeriodsInProgress() Then
                TimerEnabled = False
                EnableForm()
                Dim ni = New NotifyIcon
                ' When the job timer still reads 1, only the tray text is set; the icon is never
                ' shown, so it is disposed below.
                If Step3InProgress() Then
                    ni.Text = "eFAACT period processing has completed for selected period(s)."
                Else
                    Dim strStareport As String = Nothing
                    strStareport = Step3Error()
                    ' A Nothing result means no step 3 message exists; otherwise Step3Error has
                    ' already set lblStatus and shown the error.
                    If strStareport Is Nothing Then
                        ni.Text = "Action completed for the selected period(s)."
                        If Not Step3InProgress() Then
                            ni.Visible = True
                            ni.Icon = System.Drawing.SystemIcons.Exclamation
                            ' Either closing or clicking the balloon disposes the tray icon, so it
                            ' does not stay in the notification area.
                            AddHandler DirectCast(ni, NotifyIcon).BalloonTipClosed, Sub(s As Object, ev As EventArgs) ni.Dispose()
                            AddHandler DirectCast(ni, NotifyIcon).BalloonTipClicked, Sub(s As Object, ev As EventArgs) ni.Dispose()
                            ni.ShowBalloonTip(30000, "Period Processing Job Completed", ni.Text, ToolTipIcon.Info)
                        End If
                        lblStatus.Text = ni.Text
                        lblsuggestedaction.Visible = False
                    End If
                End If
                ' Icons that were never made visible are disposed here, since no balloon event
                ' will do it.
                If Not ni.Visible Then
                    ni.Dispose()
                End If

            End If
            My.Application.DoEvents()
        End If
    End Sub


    ''' <summary>
    ''' Without an As clause this returns Object holding a Boolean. Only the first row of the job
    ''' timer is read, from the database named "eFAACT" rather than DBName; a "timer" value of 1
    ''' means True, and no rows means False.
    ''' </summary>
    Public Function Step3InProgress()
        Step3InProgress = False
        Try
            Dim ap As New parms
            Using r As IDataReader = eFAACT.GetData("eFAACT", "ef_jobtimer_get", ap)
                While r.Read
                    If r.GetValue(r.GetOrdinal("timer")) = 1 Then
                        Step3InProgress = True
                    End If
                    Exit While
                End While
            End Using
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing when no step 3 message row exists. Otherwise it uses the first row's
    ''' MsgAction text, shows it in lblStatus, and passes MsgText to the error handler as detail.
    ''' </summary>
    Public Function Step3Error()
        Step3Error = Nothing
        Try
            Dim ap As New parms
            Using r As IDataReader = eFAACT.GetData("eFAACT", "ef_efmessage_step3_get", ap)
                While r.Read
                    Step3Error = CStr(r.GetValue(r.GetOrdinal("MsgAction")) + " error message also available in eFAACT Checkup under type PERIOD.")
                    lblStatus.Text = Step3Error
                    SubErrHandler("Period Processing Step 3 cancelled.  ", 0, "", r.GetValue(r.GetOrdinal("MsgText")), MessageBoxIcon.Error, True, True)
                    Exit While
                End While
            End Using
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try
    End Function
    ''' <summary>
    ''' True when any row's status, column 4, equals "Building CTD Summaries", in any letter case.
    ''' </summary>
    Public Function RowsStillBuildingCTD() As Boolean
        RowsStillBuildingCTD = False
        For Each row As DataGridViewRow In Me.grdProcessingSchedule.Rows
            If UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) = "BUILDING CTD SUMMARIES" Then
                RowsStillBuildingCTD = True
                Exit For
            End If
        Next

    End Function

    ''' <summary>
    ''' Column 0 is the selection checkbox, and any ticked row makes this True.
    ''' </summary>
    Private Function IsARowSelected() As Boolean
        IsARowSelected = False
        For Each row As DataGridViewRow In Me.grdProcessingSchedule.Rows
            If Me.grdProcessingSchedule.Rows(row.Index).Cells(0).Value = True Then
                IsARowSelected = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' True when a ticked row's status starts with "Processed" or contains "Complete" or "COMMIT",
    ''' all compared case-insensitively.
    ''' </summary>
    Private Function SelectedPeriodsAreProcessed() As Boolean
        SelectedPeriodsAreProcessed = False
        For Each row As DataGridViewRow In Me.grdProcessingSchedule.Rows
            If Me.grdProcessingSchedule.Rows(row.Index).Cells(0).Value = True And _
                (Me.grdProcessingSchedule.Rows(row.Index).Cells(4).Value Like "Processed*" _
                    Or Me.grdProcessingSchedule.Rows(row.Index).Cells(4).Value Like "*Complete*" _
                Or Me.grdProcessingSchedule.Rows(row.Index).Cells(4).Value Like "*COMMIT*") Then
                SelectedPeriodsAreProcessed = True
                Exit For
            End If
        Next
    End Function

    ''' <summary>
    ''' Every row is checked, whether ticked or not, for status text containing PROCESSING,
    ''' IMPORTING or BUILDING.
    ''' </summary>
    Private Function SelectedPeriodsInProgress() As Boolean
        SelectedPeriodsInProgress = False
        For Each row As DataGridViewRow In Me.grdProcessingSchedule.Rows
            If UCase(Me.grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*PROCESSING*" _
                Or UCase(Me.grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*IMPORTING*" _
                    Or UCase(Me.grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*BUILDING*" Then
                SelectedPeriodsInProgress = True
                Exit For
            End If
        Next
        ' A running job 46 counts as in progress even when no row status shows it.
        If IsJob46Running() Then
            SelectedPeriodsInProgress = True
        End If

    End Function

End Class
