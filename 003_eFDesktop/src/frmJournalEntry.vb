' Lets the user pick a pay period end and accrual and reversal dates, then sends Labor, Accrual,
' Reversal or LeaveAccrual journal entries through eFQBI_SendJournalEntry. On load it fills the
' pay period pulldown from a stored procedure and sets default dates from three lookup functions,
' each of which calls a stored procedure and keeps the date from the last row it reads. Changing
' the pay period or the accrual date resets the reversal date to one day after the accrual date.
' SendJournalEntry stores any failure in the public Exception field, which the labor handler
' checks afterward. Closing the form shows frmMain again.
Option Compare Text
Imports eFD_QBHandler
Imports System.ComponentModel
Imports zalvilix
Imports System.Data.SqlDbType
Imports Microsoft.SqlServer
Imports zalvilix.web.package
Public Class frmJournalEntry
    ''' <summary>
    ''' Cleared at the start of each SendJournalEntry call and set to the error when a send fails;
    ''' btnPayroll_Click_1 shows its month-crossing hint only while this is Nothing.
    ''' </summary>
    Public Exception As Exception

    Private Sub frmJournalEntry_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        WindowState = FormWindowState.Maximized

        lblStatus.ForeColor = Color.Teal
        lblMessage.Text = ""
        btnAccRev.Enabled = True
        btnAccRev.Enabled = True
        Me.btnLeaveAccrual.Enabled = True
        Me.cboPayPeriodEnd.Enabled = True
        Me.dtReversalDate.Enabled = True

        ' Pay Period Ends for Pay Period pulldown
        Dim Args As New parms
        Dim rdr As System.Data.IDataReader
        rdr = eFAACT.GetData(DBName, "ef_payperiodendlist_get", Args)
        Dim tbl As New DataTable
        tbl.Load(rdr)

        cboPayPeriodEnd.DropDownStyle = ComboBoxStyle.DropDown
        cboPayPeriodEnd.DisplayMember = "PPE"
        cboPayPeriodEnd.ValueMember = "PPE"
        cboPayPeriodEnd.DataSource = tbl

        Dim PPS As Date ' Current Pay Period Start Date
        Dim PPE As Date ' Current Pay Period End Date
        Dim eom As Date ' Current Month End Date
        Dim da As Date  ' Journal Entry Accrual Date

        ' Initialize  Pay Period selections
        PPS = GetPPStartDate(Today)  ' Current Pay Period Start Date
        PPE = GetPPEndDate(PPS)      ' Current Pay Period End Date
        ' Runs only when binding left nothing selected, for example when the list is empty; it
        ' then falls back to the end of the current pay period.
        If IsNothing(cboPayPeriodEnd.SelectedValue) Then cboPayPeriodEnd.SelectedValue = GetPPEndDate(PPS)

        ' Initialize Labor Accrual Date 
        eom = GetMonthEndDate(PPS) ' Current Month End Date
        da = Nothing                                  ' Initailze da 
        ' The accrual date is the month end when the month closes before the pay period ends,
        ' otherwise the pay period end. For example, PPS 6/24, PPE 7/7 and eom 6/30 give accrual
        ' 6/30 and reversal 7/1.
        If eom < PPE Then
            dtLaborAccrual.Value = eom.Date
        Else
            ' The cap is set before Value so the accrual date cannot move past the pay period end.
            dtLaborAccrual.MaxDate = PPE.Date
            dtLaborAccrual.Value = PPE.Date
        End If

        ' Initialize Labor Reversal Date
        dtReversalDate.Value = DateAdd(DateInterval.Day, 1, dtLaborAccrual.Value)
    End Sub

    Private Sub HelpURL_Click(sender As Object, e As EventArgs) Handles HelpURL.Click
        System.Diagnostics.Process.Start(HelpLink(170))
    End Sub

    ' Returns earliest pay period start date of pay period containing InputDate
    Private Function GetPPStartDate(InputDate As Date) As Date
        Dim PPStartDate As Date
        Dim Args As New parms
        Dim rdr As System.Data.IDataReader

        ' When InputDate is today, no parameter is sent and the procedure uses its own default;
        ' otherwise the date goes as text with a DateTime type.
        If Not InputDate = Today Then Args.Add(New parm("InputDate", SqlDbType.DateTime, CStr(InputDate)))
        rdr = eFAACT.GetData(DBName, "ef_payperiodstart_get", Args)

        ' If several rows come back, the last one wins; if none do, the default Date value is
        ' returned.
        Do While rdr.Read()
            PPStartDate = rdr.GetDateTime(rdr.GetOrdinal("PPS")).Date
        Loop
        rdr.Close()
        Return PPStartDate
    End Function

    ''' <summary>
    ''' Same pattern as GetPPStartDate, but the date is always sent, typed NVarChar, and the PPE
    ''' column is read.
    ''' </summary>
    Private Function GetPPEndDate(InputDate As Date) As Date
        Dim PPEndDate As Date
        Dim Args As New parms
        Dim rdr As System.Data.IDataReader
        Args.Add(New parm("InputDate", SqlDbType.NVarChar, CStr(InputDate)))
        rdr = eFAACT.GetData(DBName, "ef_payperiodend_get", Args)

        Do While rdr.Read()
            PPEndDate = rdr.GetDateTime(rdr.GetOrdinal("PPE")).Date
        Loop
        rdr.Close()
        Return PPEndDate
    End Function

    ''' <summary>
    ''' Reads the EOM column for InputDate; with no rows it returns the default Date value.
    ''' </summary>
    Private Function GetMonthEndDate(InputDate As Date) As Date
        Dim MonthEndDate As Date
        Dim Args As New parms
        Dim rdr As System.Data.IDataReader
        Args.Add(New parm("InputDate", SqlDbType.NVarChar, CStr(InputDate)))
        rdr = eFAACT.GetData(DBName, "ef_monthend_get", Args)

        Do While rdr.Read()
            MonthEndDate = rdr.GetDateTime(rdr.GetOrdinal("EOM")).Date
        Loop
        rdr.Close()
        Return MonthEndDate
    End Function

    Public Sub SendJournalEntry(ByVal EndDate As DateTime, ByVal JEType As String, ByVal ReversalDate As DateTime)
        Me.Exception = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            lblStatus.ForeColor = Color.DarkRed

            Dim _JE As New eFD_QBHandler.eFQBI_SendJournalEntry
            With _JE
                .JEEnd = EndDate  ' <- Set by user on frmJournalEntry form
                .JEType = JEType
                .ReversalDate = ReversalDate
                .subSendJournalEntry()
            End With
            ' The handler reports failure through its Exception property instead of throwing. The
            ' message is rethrown here so it goes through the Catch block, while the setup hint
            ' stays in lblMessage.
            If _JE.Exception IsNot Nothing Then
                Me.Exception = New Exception(_JE.Exception.Message)
                lblMessage.Text = "Verify posting account setup found in top section of eFC Account Allocations"
                Throw Exception
            End If
            If _JE.JELinecnt > 0 Then
                Dim eomd As String    ' End of Month Date formatted for labels
                eomd = Nothing
                If JEType = "Reversal" Then
                    eomd = ReversalDate.ToShortDateString
                Else
                    eomd = EndDate.ToShortDateString
                End If
                ' The count shown is JELinecnt plus one, so a JELinecnt of 4 displays "5 lines".
                lblStatus.Text = JEType & " JE sent containing " & Trim(Str(_JE.JELinecnt + 1)) & " lines dated " & eomd & "."
            Else
                lblStatus.Text = "Hours not available for " & JEType & " JE."
            End If

        Catch ex As Exception
            Me.Exception = ex
            SubErrHandler(Me.Exception.Message, 0, Me.Exception.Source, "", MessageBoxIcon.Exclamation, False, True)
            lblStatus.ForeColor = Color.Red
            lblStatus.Text = "Send Journal Entry did not complete. " & Exception.Message
        End Try

        ' This sits after the Try block, so the cursor is reset on success and on failure.
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub cboPayPeriodEnd_SelectedValueChanged(sender As Object, e As EventArgs) Handles cboPayPeriodEnd.SelectedValueChanged
        If Not cboPayPeriodEnd.SelectedValue Is Nothing Then
            dtLaborAccrual.MaxDate = DateTimePicker.MaximumDateTime
            Dim PPE As Date = CDate(cboPayPeriodEnd.SelectedValue)
            Dim PPS As Date = GetPPStartDate(PPE)
            Dim eom As Date = GetMonthEndDate(PPS)
            Dim da As Date = Nothing                                  ' Initailze da 

            If eom < PPE Then
                dtLaborAccrual.Value = eom
            Else
                dtLaborAccrual.Value = PPE.Date
            End If
            dtLaborAccrual.MaxDate = PPE.Date
            ' This repeats what dtLaborAccrual_ValueChanged does, so the reversal date is still
            ' set when the accrual value does not change.
            dtReversalDate.Value = DateAdd(DateInterval.Day, 1, dtLaborAccrual.Value)
        End If
    End Sub

    ''' <summary>
    ''' Keeps the reversal date one day after any accrual date the user enters, for example 6/30
    ''' gives 7/1.
    ''' </summary>
    Private Sub dtLaborAccrual_ValueChanged(sender As Object, e As EventArgs) Handles dtLaborAccrual.ValueChanged
        If Not IsNothing(dtLaborAccrual.Value) Then
            dtReversalDate.Value = DateAdd(DateInterval.Day, 1, dtLaborAccrual.Value)
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmJournalEntry_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Shows the main form again whether the form is closed with btnClose or by other means.
        Call My.Forms.frmMain.Show()
    End Sub

    Private Sub btnPayroll_Click_1(sender As Object, e As EventArgs) Handles btnPayroll.Click
        lblStatus.Text = "Sending labor journal entry"
        SendJournalEntry(CDate(cboPayPeriodEnd.SelectedValue.Date), "Labor", dtReversalDate.Value)

        If Exception Is Nothing Then
            ' Print message about hours that may cross months for current Pay Period End Date selection
            Dim msg As String = "To accrue labor into the month it was worked, keep date settings and click the Accrue/Reverse button."
            Dim pps As Date = GetPPStartDate(CDate(cboPayPeriodEnd.SelectedValue.Date)) ' set by selectchange
            ' Only the month numbers are compared. For example, a pay period of 6/24 to 7/7 gives
            ' 6 and 7, so the hint is shown.
            If Month(pps) <> Month(CDate(cboPayPeriodEnd.SelectedValue)) Then
                lblMessage.Text = CStr("Pay period " & pps.ToShortDateString & " - " _
                    + cboPayPeriodEnd.SelectedValue.ToShortDateString + " crosses months.  " + msg)
            End If
        End If
    End Sub
    Private Sub btnAccRev_Click_1(sender As Object, e As EventArgs) Handles btnAccRev.Click
        lblStatus.Text = "Sending Accrual/Reversal journal entry"
        Dim eom As Date = dtLaborAccrual.Value
            ' Both calls always run in this order with the same end date. The second runs even if
            ' the first fails, and the status label keeps the result of the Reversal call.
            SendJournalEntry(eom, "Accrual", dtReversalDate.Value)
            SendJournalEntry(eom, "Reversal", dtReversalDate.Value)
    End Sub

    Private Sub btnLeaveAccrual_Click_1(sender As Object, e As EventArgs) Handles btnLeaveAccrual.Click
        lblStatus.Text = "Sending Leave journal entry"
        ' The reversal date is fixed at 1/1/1900 rather than taken from dtReversalDate.
        SendJournalEntry(CDate(cboPayPeriodEnd.SelectedValue.Date), "LeaveAccrual", CDate("1/1/1900"))
    End Sub

End Class
