' Drives the form's processing-schedule and contract grids: checked periods set which step buttons
' are usable, a clicked period loads its contracts, and contract checkbox edits are written back
' as invoice dates. Status text in column 4 of the schedule grid is ranked into a lowest completed
' step, which SetStepButtons turns into enabled or grayed buttons. Clicking a period stores its
' start and end dates in SessionStart and SessionEnd before ContractListSetup reloads the contract
' grid. Apply Changes compares each contract row's checkbox with its earlier value and fixed-price
' amount, calls stored procedures to insert or maintain invoice dates, then rebuilds the schedule
' and reloads the list. Option Compare Text makes every Like comparison here case-insensitive.
Option Compare Text

Imports zalvilix.web.package

Partial Public Class frmProcessingSchedule
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Ranks the status text of the periods into a step number and keeps the lowest: 1 for import,
    ''' building, history or time; 2 for commit; 3 for a status starting with Processed or
    ''' containing resync. For example, checked rows reading "Processed" and "Building history" give
    ''' Min(3, 1) = 1. A status matching none of the patterns leaves the result unchanged.
    ''' </summary>
    Private Function SelectedPeriodsLowestStepCompleted() As Integer
        ' Integer.MaxValue marks that no row has matched yet, so each Math.Min below can only
        ' lower it.
        Dim result As Integer = Integer.MaxValue

        For Each row As DataGridViewRow In grdProcessingSchedule.Rows
            If grdProcessingSchedule.Rows(row.Index).Cells(0).Value = True Then
                ' A checked period whose status contains NOT returns 0 at once. Because it is
                ' tested first, it wins over any other word in the same status. Otherwise each
                ' matching row can only lower the result, so only a NOT status stops the scan.
                If UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*NOT*" Then
                    result = 0 ' no reconciling items
                    Exit For
                ElseIf UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*IMPORT*" Or _
                     UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*BUILDING*" Or _
                     UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*HISTORY*" Or _
                     UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*TIME*" Then
                    result = Math.Min(result, 1) ' Import/Review/Reconcile indirect and direct labor
                ElseIf UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*COMMIT*" Then
                    result = Math.Min(result, 2) ' Commit approved time, labor and indirect entries
                ElseIf UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "PROCESSED*" Or _
                    UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*RESYNC*" Then
                    result = Math.Min(result, 3) ' Completely processed
                End If
            ElseIf UCase(grdProcessingSchedule.Rows(row.Index).Cells(4).Value) Like "*COMMIT*" Then
                result = Math.Min(result, 2) ' Commit approved time, labor and indirect entries
            End If
        Next

        ' When no row contributed, the result becomes 0, the most restrictive button state.
        If result = Integer.MaxValue Then result = 0
        Return result

    End Function

    Private Sub grdProcessingSchedule_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles grdProcessingSchedule.CellMouseClick
        ' Clicks on the column header row carry RowIndex -1 and are ignored.
        If e.RowIndex < 0 Then Exit Sub

        ' Columns 2 and 3 hold the period start and end. They are stored before ContractListSetup
        ' runs and are reused for the date label below.
        SessionStart = (grdProcessingSchedule.Rows(e.RowIndex).Cells(2).Value)  'StartDate column
        SessionEnd = (grdProcessingSchedule.Rows(e.RowIndex).Cells(3).Value) 'EndDate column

        Cursor = Cursors.WaitCursor

        'Display the Contracts for the selected period
        Call ContractListSetup()
        grdContracts.Columns(5).HeaderText = "Contracts scheduled, fixed price, or with previous activity for " & grdProcessingSchedule.Rows(e.RowIndex).Cells(3).Value
        scheduleDate.Text = SessionStart.ToShortDateString & "-" & SessionEnd.ToShortDateString

        Cursor = Cursors.Default

    End Sub

    Private Sub grdProcessingSchedule_CurrentCellDirtyStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles grdProcessingSchedule.CurrentCellDirtyStateChanged
        'Set processing steps to available and active.  For unavailable processing steps, disable and set color to inactive
        If grdProcessingSchedule.CurrentCell.ColumnIndex = 0 Then
            SetStepButtons()
            chkContractswithActivity.Checked = False
        End If

    End Sub

    ''' <summary>
    ''' Resets the three step buttons to enabled with the active blue, then grays out the ones past
    ''' the lowest completed step. Step 0 disables Details and Commit, and also ReSync unless the
    ''' full-fiscal-year sync box is checked. Step 1 disables only Commit. Steps 2 and 3 leave all
    ''' enabled and may reveal the receipt zip button. btn1_QBTxns is never disabled here, and
    ''' btnZipInvoiceReceipts is never hidden here.
    ''' </summary>
    Public Sub SetStepButtons()
        Dim lowstep As Integer = SelectedPeriodsLowestStepCompleted()
        btn1_QBTxns.Enabled = True
        btn2_TxnDetails.Enabled = True
        btn3_Commit.Enabled = True
        btn4_ReSyncFY.Enabled = True
        btn2_TxnDetails.BackColor = Color.FromArgb(32, 65, 123)
        btn3_Commit.BackColor = Color.FromArgb(32, 65, 123)
        btn4_ReSyncFY.BackColor = Color.FromArgb(32, 65, 123)

        If lowstep = 0 Then
            btn2_TxnDetails.Enabled = False
            btn3_Commit.Enabled = False
            btn2_TxnDetails.BackColor = Color.DarkGray
            btn3_Commit.BackColor = Color.DarkGray
            If chkSyncIndirectsFullFY.Checked = False Then
                btn4_ReSyncFY.Enabled = False
                btn4_ReSyncFY.BackColor = Color.DarkGray
            End If
        ElseIf lowstep = 1 Then
            btn3_Commit.Enabled = False
            btn3_Commit.BackColor = Color.DarkGray
        Else
            ' ShowReceiptButton is compared as the string "1".
            If ShowReceiptButton = "1" Then
                btnZipInvoiceReceipts.Visible = True
            End If
        End If

        'Force DGV to update so color change to buttons is noted.
        grdProcessingSchedule.EndEdit()

    End Sub

    Private Sub btnContractInvoice_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Hand

    End Sub

    Private Sub btnContractInvoice_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnAddEOM_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddEOM.Click

        Dim msg As MsgBoxResult = MsgBox("Processing Schedule will be updated to include every month end." & vbCrLf & "ARE YOU SURE?" & vbCrLf & vbCrLf & "This action will change your processing periods and could create partially processed periods.  If unsure, click NO and consult your eFAACT Advisor.", MsgBoxStyle.YesNo, "Add EOM to Processing Schedule")
        ' Only an explicit Yes runs AddEOMtoSchedule; No leaves the schedule untouched.
        If msg = MsgBoxResult.Yes Then
            'Add month end ending dates to processing schedule
            Call AddEOMtoSchedule()
        End If

    End Sub

    Private Sub btnZipInvoiceReceipts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnZipInvoiceReceipts.Click
        ' zipcnt is reset before the loop and reported in the status text after it.
        zipcnt = 0
        For Each row As DataGridViewRow In grdProcessingSchedule.Rows
            ' Only checked periods whose status starts with Processed are zipped, each by its
            ' start and end dates. Option Compare Text lets this match regardless of case without
            ' UCase.
            If grdProcessingSchedule.Rows(row.Index).Cells(0).Value = True And grdProcessingSchedule.Rows(row.Index).Cells(4).Value Like "Processed*" Then
                Call ZipInvoiceReceipts(grdProcessingSchedule.Rows(row.Index).Cells(2).Value, grdProcessingSchedule.Rows(row.Index).Cells(3).Value)
            End If
        Next

        ' A status that already contains "cancelled", in any case, is left in place instead of
        ' being overwritten by the count.
        If lblStatus.Text Like "*cancelled*" = False Then
            lblStatus.Text = zipcnt & " receipt(s) zipped. " & MyFolder
            lblStatus.Visible = True
        End If

    End Sub

    ''' <summary>
    ''' Writes one manual invoice date for a contract through efs_INStblContractInvoiceDatesManual,
    ''' tagged with the logged-in employee. The date is sent as text made by CStr, so its format
    ''' follows the current culture. On failure SubErrHandler reports the error and the status label
    ''' keeps its previous text.
    ''' </summary>
    Private Sub InsertInvoiceDate(ByVal ContractListID As String, ByVal InvoiceEndDate As Date)
        Try
            Dim p As New parms
            With p
                .Add(New parm("ContractListID", SqlDbType.NVarChar, ContractListID))
                .Add(New parm("InvoiceEndDate", SqlDbType.DateTime, CStr(InvoiceEndDate)))
                .Add(New parm("eUserID", SqlDbType.NVarChar, frmLogin.EmployeeListID))
            End With
            'execute stored procedure to insert invoice date
            Dim rdr As IDataReader = eFAACT.GetData(DBName, "efs_INStblContractInvoiceDatesManual", p)
            lblStatus.Text = "Contract scheduled for invoicing on " & InvoiceEndDate & "."
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the schedule flag, contract, end date, CN list ID and fixed-price amount to
    ''' efs_MaintainContractInvoiceDatesFromProcessing, all as strings; CStr turns the flag into
    ''' True or False. Callers pass -1 as FPAmount when the grid holds no amount.
    ''' </summary>
    Private Sub MaintainInvoiceDate(ByRef UpdateSchedule As Boolean, ByVal ContractListID As String, ByVal InvoiceEndDate As Date, ByVal CNListID As String, ByVal FPAmount As Decimal)
        Try
            Dim p As New parms
            With p
                .Add(New parm("UpdateSchedule", SqlDbType.Bit, CStr(UpdateSchedule)))
                .Add(New parm("ContractListID", SqlDbType.NVarChar, ContractListID))
                .Add(New parm("EndDate", SqlDbType.DateTime, CStr(InvoiceEndDate)))
                .Add(New parm("CNListID", SqlDbType.NVarChar, CNListID))
                .Add(New parm("FPAMount", SqlDbType.Decimal, CStr(FPAmount)))
            End With
            'Execute stored procedure
            Dim rdr As IDataReader = eFAACT.GetData(DBName, "efs_MaintainContractInvoiceDatesFromProcessing", p)
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try

    End Sub

    Private Sub chkContractswithActivity_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkContractswithActivity.CheckStateChanged
        lblStatus.Text = ""
        If chkContractswithActivity.Checked = True Then

            'Display Contracts with activity in period 

            For Each row As DataGridViewRow In grdContracts.Rows
                ' Row 0 is skipped. So are fixed-price rows (column 3 containing (FP)) and rows
                ' whose checkbox is read-only; every other row is checked and shown as editable.
                If row.Index > 0 Then
                    If Not UCase(row.Cells(3).Value) Like "*(FP)*" And row.Cells(0).ReadOnly = False Then
                        row.Cells(0).Value = True
                        row.Cells(0).ReadOnly = False
                        row.Cells(0).Style.BackColor = Color.White
                    End If
                End If
            Next

            ' The green Apply button signals unsaved checkbox changes, as in
            ' grdContracts_CellClick.
            btnApplyContractChanges.BackColor = Color.ForestGreen
            btnApplyContractChanges.ForeColor = Color.AntiqueWhite
            LblStatusContract.Text = "To save, click Apply Changes BEFORE selecting another period."
        Else
            Call ContractListSetup()
        End If

    End Sub

    Private Sub btnApplyContractChanges_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyContractChanges.Click
        Try
            ' The period end date comes from the first selected schedule row. With no selected row
            ' the indexer throws, and the Catch reports the error.
            Dim InvoiceEndDate As Date = grdProcessingSchedule.SelectedRows(0).Cells(3).Value
            LblStatusContract.Text = "Updating invoice schedule for " & InvoiceEndDate.Date & "."
            Cursor = Cursors.WaitCursor
            ' DoEvents lets the status text and wait cursor paint before the loop holds the UI
            ' thread.
            System.Windows.Forms.Application.DoEvents()
            For Each row As DataGridViewRow In grdContracts.Rows
                ' A row is handled when its invoice checkbox differs from column 11, or when
                ' column 6 holds a fixed-price amount. Unchanged rows without an amount are
                ' skipped.
                If row.Cells(11).Value <> row.Cells(0).Value Or IsDBNull(row.Cells(6).Value) = False Then  'current schedule 0 And old schedule value not yet established
                    ' Null cells in columns 10 and 12 become False; column 12 is then compared
                    ' with the amount in column 6.
                    If IsDBNull(row.Cells(10).Value) Then
                        row.Cells(10).Value = False
                    End If
                    If IsDBNull(row.Cells(12).Value) Then
                        row.Cells(12).Value = False
                    End If
                    If IsDBNull(row.Cells(6).Value) OrElse row.Cells(6).Value <> row.Cells(12).Value Or row.Cells(11).Value <> row.Cells(0).Value Then
                        Dim amt As decimal
                        ' -1 marks a missing fixed-price amount. It fails both the amt > 0 and amt
                        ' > -1 tests below and is passed on unchanged. An amount of 0 passes amt >
                        ' -1 but not amt > 0.
                        If IsDBNull(grdContracts.Rows(row.Index).Cells(6).Value) Then 'FPAmount
                            amt = -1
                        Else
                            amt = grdContracts.Rows(row.Index).Cells(6).Value
                        End If
                        ' A checked row is both inserted as a manual invoice date and maintained
                        ' with UpdateSchedule True. Column 4 is the contract ID, column 9 the
                        ' invoice end date and column 5 the CN list ID.
                        If grdContracts.Rows(row.Index).Cells(0).Value = True Then 'Invoice cb isChecked
                            Call InsertInvoiceDate(grdContracts.Rows(row.Index).Cells(4).Value, grdContracts.Rows(row.Index).Cells(9).Value)
                            Call MaintainInvoiceDate(grdContracts.Rows(row.Index).Cells(0).Value, grdContracts.Rows(row.Index).Cells(4).Value, grdContracts.Rows(row.Index).Cells(9).Value, grdContracts.Rows(row.Index).Cells(5).Value, amt)
                        Else
                            ' For an unchecked row, a positive amount with (FP) in column 7 is
                            ' maintained with True. Any other unchecked row is maintained with the
                            ' checkbox value False.
                            If amt > 0 And grdContracts.Rows(row.Index).Cells(7).Value Like "*(FP)*" Then
                                'keep on schedule
                                Call MaintainInvoiceDate(True, grdContracts.Rows(row.Index).Cells(4).Value, grdContracts.Rows(row.Index).Cells(9).Value, grdContracts.Rows(row.Index).Cells(5).Value, amt)
                            Else
                                'remove from schedule
                                Call MaintainInvoiceDate(grdContracts.Rows(row.Index).Cells(0).Value, grdContracts.Rows(row.Index).Cells(4).Value, grdContracts.Rows(row.Index).Cells(9).Value, grdContracts.Rows(row.Index).Cells(5).Value, amt)
                            End If
                        End If
                        ' Any row with a non-null amount and (FP) in column 7 gets one more
                        ' MaintainInvoiceDate call with the checkbox value, after the call above.
                        If amt > -1 And grdContracts.Rows(row.Index).Cells(7).Value Like "*(FP)*" Then
                            'Always keep fixed price contract scheduled regardless of user selection
                            Call MaintainInvoiceDate(grdContracts.Rows(row.Index).Cells(0).Value, grdContracts.Rows(row.Index).Cells(4).Value, grdContracts.Rows(row.Index).Cells(9).Value, grdContracts.Rows(row.Index).Cells(5).Value, amt)
                        End If
                    End If
                End If
            Next
            LblStatusContract.Text = ""
            ' After all rows are written, the schedule is rebuilt and the contract list reloaded
            ' so both grids show the stored dates. Clearing chkContractswithActivity afterwards
            ' can trigger another reload through its handler.
            Call ReBuildProcessingSchedule(InvoiceEndDate)
            Call ContractListSetup()
            Cursor = Cursors.Default
            chkContractswithActivity.Checked = False
            LblStatusContract.Text = "Invoice Schedule update completed for " & InvoiceEndDate.Date & "."
            System.Windows.Forms.Application.DoEvents()
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Calls efs_BuildProcessingScheduleFromContractDates with an empty parameter list;
    ''' InvoiceEndDate is used only for the status message.
    ''' </summary>
    Private Sub ReBuildProcessingSchedule(ByVal InvoiceEndDate As Date)
        Try
            Dim p As New parms
            Dim rdr As IDataReader = eFAACT.GetData(DBName, "efs_BuildProcessingScheduleFromContractDates", p)
            lblStatus.Text = "Schedule updated for " & InvoiceEndDate.Date & "."
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Error, False, True)
        End Try
    End Sub

    Private Sub grdContracts_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grdContracts.CellClick
        ' Only clicks on editable cells highlight the Apply button and prompt the user to save.
        If grdContracts.CurrentCell IsNot Nothing AndAlso grdContracts.CurrentCell.ReadOnly = False Then
            btnApplyContractChanges.BackColor = Color.ForestGreen
            btnApplyContractChanges.ForeColor = Color.AntiqueWhite
            LblStatusContract.Text = "Click APPLY CHANGES to  save changes for selected period ."
        End If
    End Sub
End Class
