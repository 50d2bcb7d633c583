' Lists employees whose expense reports are stored in the database, lets the user tick them, and
' sends each ticked employee's expenses to QuickBooks through the shared eFQBI_SendExpenses
' object; it can also reset and resend reports for a date range, advance back-dated reports and
' download receipts. Form load, date changes and ChkReset fill the tree through SubLoadTree or
' SubLoadTreeForResend, and each node's key is the EmployeeListID. Send runs SubProcessTree, which
' calls SubSendExpensetoQB once per ticked node; Reset runs ResetExpenses per node and then
' SubProcessTreeResend. The SkipExportStatus field is set by the tree loads and the reset handler
' and read by every send, while the Exception field carries failures from helpers back to their
' calling loops. Option Compare Text makes the string comparisons and Like tests below ignore
' case.
Option Compare Text
Imports eFD_QBHandler
Imports zalvilix.web.package

Public Class frmSendExpenses
    ''' <summary>
    ''' Carries the last failure between methods. A helper such as SubSendExpensetoQB or
    ''' ResetExpenses reports its own error and leaves this field set, and the calling loop tests it
    ''' after each node so it can stop and rethrow. Callers set it to Nothing before they start so
    ''' an earlier error is not seen again.
    ''' </summary>
    Dim Exception As Exception
    ''' <summary>
    ''' Created once with the form, so one sender object and its reimburseviapayroll_adv,
    ''' InvalidExpenses, ActionCancelled and Exception state serve every employee sent while the
    ''' form is open.
    ''' </summary>
    Public WithEvents QBSendExpenses As New eFQBI_SendExpenses
    Dim AuthToReSend As Boolean
    Dim ShowReceiptButton As String
    Dim FPBillable As Boolean = False
    Dim FPBillableString As String
    ''' <summary>
    ''' Export filter passed to the stored procedures: "Yes" for the normal tree and "All" for the
    ''' resend tree. SubSendExpensetoQB reads whatever the last tree load or reset handler left
    ''' here, so a send uses the filter of the list the user picked from.
    ''' </summary>
    Dim SkipExportStatus As String
    ''' <summary>
    ''' Shows the main form again whenever this form closes, by any route.
    ''' </summary>
    Private Sub frmSendExpenses_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            frmMain.Show()
        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub
    Private Sub frmSendExpenses_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Revised tree updates, processing and resend functions.
        Exception = Nothing
        Try
            Me.WindowState = FormWindowState.Maximized

            btnReceiptDownload.Visible = False

            lblStatus.Visible = True
            lblStatus.ForeColor = Color.Teal
            btnSendExpenses.Enabled = False
            btnSendExpenses.BackColor = Color.DarkGray
            ' The resend checkbox starts unchecked and hidden and only appears after a date picker
            ' changes, so the first tree always comes from the normal send query.
            ChkReset.Checked = False
            ChkReset.Visible = False

            Dim QBExpRptPath As String = FnGettblSystemValue("ReceiptDownloadFolder", "", "eFAACT")
            btnReceiptDownload.Visible = True

            ' DoEvents lets the wait cursor paint before the database query blocks the UI thread.
            Me.Cursor = Cursors.WaitCursor
            My.Application.DoEvents()

            'optimize tree updates
            With tvEmployeeswithExpenses
                ' This BeginUpdate is matched by the EndUpdate at the end of SubLoadTree, so the
                ' nodes added there are drawn once the reader is finished.
                .BeginUpdate()
                .Nodes.Clear()
            End With
            AuthToReSend = False
            QBPBar.Visible = False
            SubLoadTree()

            Me.Cursor = Cursors.Default
            My.Application.DoEvents()

            'billable markup setting
            FPBillableString = FnGettblSystemValue("FPBillable", "", "eFAACT")
            ' Under Option Compare Text any non-empty string compares greater than "", so the flag
            ' is assigned only when the setting has a value. The string converts implicitly to
            ' Boolean, so a value other than "True", "False" or a number raises an error that the
            ' Catch below reports.
            If FPBillableString > "" Then FPBillable = FPBillableString

            'set QBSendExpenses.reimburseviapayroll_adv to tblSystem reimburseviapayroll 
            QBSendExpenses.reimburseviapayroll_adv = FnGettblSystemValue("reimburseviapayroll", "", "eFAACT")


        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    Private Sub HelpURL_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpURL.Click
        ' Opens this form's help link with the system's default handler for it.
        System.Diagnostics.Process.Start(HelpLink(HelpURLEnum.frmSendExpenses))
    End Sub

    ''' <summary>
    ''' Fills the tree with employees whose expenses are ready to send, using ef_user_expenses_get
    ''' with SkipExportStatus "Yes". The date range is passed only when the start picker's checkbox
    ''' is ticked; otherwise the procedure gets the status filter alone. It ends with EndUpdate,
    ''' which pairs with the BeginUpdate done in form load.
    ''' </summary>
    Public Sub SubLoadTree()
        Try
            tvEmployeeswithExpenses.Nodes.Clear()
            SkipExportStatus = "Yes"
            ' Both dates are formatted as short-date strings in the current culture before they go
            ' to the procedure.
            Dim StartDate As String = FormatDateTime(DPStartDate.Value, DateFormat.ShortDate)
            Dim EndDate As String = FormatDateTime(DPEndDate.Value, DateFormat.ShortDate)
            Dim LenLabel As Boolean = False

            Dim QueryParms As New parms

            If DPStartDate.Checked = True Then
                With QueryParms
                    .Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
                    .Add(New parm("StartDate", SqlDbType.NVarChar, StartDate))
                    .Add(New parm("EndDate", SqlDbType.NVarChar, EndDate))
                End With

            Else
                With QueryParms
                    .Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
                End With
            End If

            Dim rd As IDataReader = eFAACT.GetData(DBName, "ef_user_expenses_get", QueryParms)
            Dim RecCount As Integer = 0
            ' Each row becomes a root node whose key is EmployeeListID, read back later as
            ' mynode.Name, and whose text is the employee name; image index 1 is used for both the
            ' normal and the selected state.
            Do While rd.Read
                Label1.Text = "Users with expenses ready to send to QuickBooks"
                'tree shows the user name; (adv) marks back-dated expenses, explained in the status line.
                tvEmployeeswithExpenses.Nodes.Add(rd(rd.GetOrdinal("EmployeeListID")), rd(rd.GetOrdinal("EmployeeName")), 1, 1)
                ' Case-insensitive under Option Compare Text. It matches names ending in "(adv)",
                ' and parentheses are literal characters in Like patterns. One match is enough to
                ' show the advance-dates hint below.
                If rd(rd.GetOrdinal("EmployeeName")) Like "*(adv)" Then LenLabel = True

                RecCount += 1
            Loop
            ' The button is enabled first and greyed out again only when the loop added nothing.
            ' For example, 0 rows give "No expense reports ready to send." with the button
            ' disabled, while 3 rows leave it enabled.
            btnSendExpenses.Enabled = True
            btnSendExpenses.BackColor = Color.FromArgb(32, 65, 123)
            'disable button if no records in tree
            If RecCount = 0 Then
                Label1.Text = "No expense reports ready to send."
                btnSendExpenses.Enabled = False
                btnSendExpenses.BackColor = Color.DarkGray

            End If
            tvEmployeeswithExpenses.EndUpdate()

            ' Reset belongs to the resend view, so it is disabled here. Advance Dates is enabled
            ' only when at least one "(adv)" name was found and the start picker's date filter is
            ' on.
            btnResetExpenses.Enabled = False
            btnUpdERDate.Enabled = False
            If LenLabel = True Then
                lblStatus.Text = "(adv) Indicates expenses fall within a period already processed.  As needed, click Advance Dates to move these to next period."
                If DPStartDate.Checked = True Then btnUpdERDate.Enabled = True
            End If

        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub
    ''' <summary>
    ''' Fills the tree with all users who have expenses in the range, using efs_UsersWithExpenses
    ''' with SkipExportStatus "All" and always passing the dates, whether or not the start picker is
    ''' ticked. It enables Reset and disables Send, so from this view expenses go out only through
    ''' the reset-and-resend path.
    ''' </summary>
    Public Sub SubLoadTreeForResend()
        'Tree load showing all users with expenses.  Note date selection required.
        Try
            tvEmployeeswithExpenses.Nodes.Clear()
            SkipExportStatus = "All"
            Dim StartDate As String = FormatDateTime(DPStartDate.Value, DateFormat.ShortDate)
            Dim EndDate As String = FormatDateTime(DPEndDate.Value, DateFormat.ShortDate)
            Dim LenLabel As Boolean = False

            Dim QueryParms As New parms

            With QueryParms
                .Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
                .Add(New parm("StartDate", SqlDbType.NVarChar, StartDate))
                .Add(New parm("EndDate", SqlDbType.NVarChar, EndDate))
            End With


            Dim rd As IDataReader = eFAACT.GetData(DBName, "efs_UsersWithExpenses", QueryParms)
            Dim RecCount As Integer = 0
            Do While rd.Read
                Label1.Text = "Users with expenses ready to Resend"
                tvEmployeeswithExpenses.Nodes.Add(rd(rd.GetOrdinal("EmployeeListID")), rd(rd.GetOrdinal("EmployeeName")), 1, 1)
                If rd(rd.GetOrdinal("EmployeeName")) Like "*(adv)" Then LenLabel = True


                RecCount += 1
            Loop

            btnResetExpenses.Enabled = True
            btnResetExpenses.BackColor = Color.FromArgb(32, 65, 123)

            btnSendExpenses.Enabled = False
            btnSendExpenses.BackColor = Color.DarkGray


            ' With no rows only the label changes. Reset stays enabled, and clicking it with
            ' nothing ticked just shows the selection prompt.
            If RecCount = 0 Then
                Label1.Text = "No users with expenses to be Resent."
                btnSendExpenses.Enabled = False
            End If
            tvEmployeeswithExpenses.EndUpdate()


        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps start no later than end by pulling the start back: with start on the 12th and end on
    ''' the 10th, the start becomes the 10th. Assigning DPStartDate.Value raises this handler again,
    ''' so the nested call also reloads the tree. The reload then follows whichever view ChkReset
    ''' selects.
    ''' </summary>
    Private Sub DPStartDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DPStartDate.ValueChanged
        If DPStartDate.Value > DPEndDate.Value Then
            lblStatus.Text = "Start date must be less than or equal to end date."
            If DPStartDate.Value > DPEndDate.Value Then DPStartDate.Value = DPEndDate.Value
        Else
            lblStatus.Text = ""
        End If
        'tree load procedures for expenses and resend
        If ChkReset.Checked = True Then
            SubLoadTreeForResend()  'for resending
        Else
            SubLoadTree()   'for sending expenses to QB
        End If

        'display check box for resend.
        ChkReset.Visible = True
    End Sub

    ''' <summary>
    ''' The start date is the one moved here as well. If the end is set to the 5th while the start
    ''' is the 8th, the start becomes the 5th rather than the end being pushed forward. That
    ''' assignment raises DPStartDate_ValueChanged, which reloads the tree before this handler
    ''' reloads it again.
    ''' </summary>
    Private Sub DPEndDate_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DPEndDate.ValueChanged
        If DPStartDate.Value > DPEndDate.Value Then
            lblStatus.Text = "End date must be greater than or equal to start date."
            If DPEndDate.Value < DPStartDate.Value Then DPStartDate.Value = DPEndDate.Value
        Else
            lblStatus.Text = ""
        End If
        'tree load procedures for expenses and resend
        If ChkReset.Checked = True Then
            SubLoadTreeForResend()  'for resending
        Else
            SubLoadTree()   'for sending expenses to QB
        End If

        'display check box for resend.
        ChkReset.Visible = True

    End Sub
    Private Sub btnCheckAllUsers_Click(sender As Object, e As EventArgs)
        For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
            If mynode.Checked = False Then mynode.Checked = True
            Application.DoEvents()
        Next
    End Sub
    Private Sub btnUnCheckAllUsers_Click(sender As Object, e As EventArgs)
        'only unchecks nodes that are checked
        For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
            If mynode.Checked = True Then mynode.Checked = False
            Application.DoEvents()
        Next
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sends each ticked employee to QuickBooks in turn through SubSendExpensetoQB, updating the
    ''' status line and progress bar per node. The first failure stops the loop: the helper has
    ''' already reported it and left the Exception field set, so the rethrow lands in this Catch,
    ''' which reports it again, and the tree is not reloaded. After a clean run the normal tree is
    ''' reloaded from the database.
    ''' </summary>
    Private Sub SubProcessTree()
        Exception = Nothing
        Try
            Dim SubHasCheckedBox = False
            Dim SubErrs As Boolean
            Me.Cursor = Cursors.WaitCursor
            ' The maximum is ten per node, or 20 when there are 0 or 1 nodes; each step adds 10,
            ' with one extra step after the loop. With 4 nodes all ticked the maximum is 40, four
            ' steps reach 40 and the final step stays at the maximum; with one node the bar reads
            ' 10 after the send and 20 after the final step.
            QBPBar.Visible = True
            'define progress bar max based on at least 2 records in tree
            If tvEmployeeswithExpenses.Nodes.Count > 1 Then QBPBar.Maximum = tvEmployeeswithExpenses.Nodes.Count * 10 Else QBPBar.Maximum = 20
            QBPBar.Step = 10
            For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
                If mynode.Checked Then
                    SubHasCheckedBox = True
                    SubErrs = False
                    QBPBar.PerformStep()
                    lblStatus.ForeColor = Color.DarkGreen
                    lblStatus.Text = "Sending " & mynode.Text & "."
                    My.Application.DoEvents()
                    SubSendExpensetoQB(mynode.Name, mynode.Text)
                    ' SubSendExpensetoQB leaves the field set after its own handler has run;
                    ' rethrowing skips the remaining nodes.
                    If Exception IsNot Nothing Then Throw Exception

                    ' Read right after each send, so it reflects this employee only; the node
                    ' turns green only when the flag is False.
                    If QBSendExpenses.InvalidExpenses Then
                        lblStatus.Text = mynode.Text & ": Expenses not sent, see message(s)."
                    Else
                        lblStatus.Text = mynode.Text & ": Expenses sent."
                        mynode.ForeColor = Color.DarkOliveGreen
                    End If
                    mynode.Checked = False
                End If

            Next
            QBPBar.PerformStep()
            My.Application.DoEvents()
            QBPBar.Visible = False
            Me.Cursor = Cursors.Arrow

            ' The ElseIf reads InvalidExpenses as left by the last employee sent, not by the whole
            ' batch.
            If SubHasCheckedBox = False Then
                lblStatus.Text = "Please select one or more employees."
            ElseIf QBSendExpenses.InvalidExpenses Then
                lblStatus.Text = "See eFAACT Checkup for expenses not sent."
            End If

            ' The reload also sets SkipExportStatus back to "Yes".
            SubLoadTree()
        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub
    ''' <summary>
    ''' Reads one employee's expenses through ef_qbi_sendexpenses_get and passes the open reader,
    ''' with the picker dates, to QBSendExpenses.QBRequests. The filter is the form's
    ''' SkipExportStatus, so a tree load or reset handler must have set it first. Any failure is
    ''' reported here and left in the Exception field for the caller to test.
    ''' </summary>
    Public Sub SubSendExpensetoQB(ByRef EmployeeListID As String, UserName As String)
        Exception = Nothing
        Try

            Dim QueryParms As New parms

            ' Same rule as the tree load: the date limits go in only when the start picker is
            ' ticked. Here they are passed as the pickers' Date values rather than as short-date
            ' strings.
            If DPStartDate.Checked = True Then
                With QueryParms
                    .Add(New parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))
                    .Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
                    .Add(New parm("StartDate", SqlDbType.NVarChar, DPStartDate.Value.Date))
                    .Add(New parm("EndDate", SqlDbType.NVarChar, DPEndDate.Value.Date))
                End With
            Else
                With QueryParms
                    .Add(New parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))
                    .Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
                End With
            End If

            Dim rd As IDataReader = eFAACT.GetData(DBName, "ef_qbi_sendexpenses_get", QueryParms)
            Dim RecCount As Integer = 0

            ' QBRequests always receives the picker dates, even when the date filter is off and
            ' the query is unbounded.
            QBSendExpenses.QBRequests(rd, DPStartDate.Value.Date, DPEndDate.Value.Date)

            ' Case-insensitive under Option Compare Text; this cancel text is replaced with a
            ' fixed hint about opening the company file.
            If QBSendExpenses.ActionCancelled Like "*Could not start QuickBooks*" Then
                lblStatus.Text = "Could not connect to QuickBooks, ensure your company file is opened. "
                Exception = New Exception("Could not connect to QuickBooks, ensure your company file is opened. ")
                Throw Exception

            ElseIf QBSendExpenses.Exception IsNot Nothing Or QBSendExpenses.ActionCancelled IsNot Nothing Then
                ' Any other problem, either an exception inside the sender or any non-Nothing
                ' ActionCancelled, is raised using ActionCancelled as its message. If the sender
                ' has an exception but no cancel text, the new exception gets the .NET default
                ' message.
                lblStatus.Text = QBSendExpenses.ActionCancelled
                Exception = New Exception(QBSendExpenses.ActionCancelled)
                Throw Exception
            End If
        Catch caught As Exception
            ' The catch keeps the exception in the field instead of clearing it, which is how
            ' SubProcessTree and SubProcessTreeResend learn that the send failed.
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same per-node loop and progress arithmetic as SubProcessTree but skips the
    ''' InvalidExpenses check, so a ticked node counts as resent unless an error stops the loop.
    ''' Afterwards it reloads the resend view, which sets SkipExportStatus back to "All".
    ''' </summary>
    Private Sub SubProcessTreeResend()
        Exception = Nothing
        Try
            Dim SubHasCheckedBox = False
            Dim SubErrs As Boolean
            Me.Cursor = Cursors.WaitCursor
            QBPBar.Visible = True
            'define progress bar max based on at least 2 records in tree
            If tvEmployeeswithExpenses.Nodes.Count > 1 Then QBPBar.Maximum = tvEmployeeswithExpenses.Nodes.Count * 10 Else QBPBar.Maximum = 20
            QBPBar.Step = 10
            For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
                If mynode.Checked Then
                    SubHasCheckedBox = True
                    SubErrs = False
                    QBPBar.PerformStep()
                    lblStatus.ForeColor = Color.DarkGreen
                    lblStatus.Text = "Resending " & mynode.Text & "."
                    My.Application.DoEvents()
                    SubSendExpensetoQB(mynode.Name, mynode.Text)
                    If Exception IsNot Nothing Then Throw Exception

                    mynode.Checked = False
                End If

            Next
            QBPBar.PerformStep()
            My.Application.DoEvents()
            QBPBar.Visible = False
            Me.Cursor = Cursors.Arrow
            ' Any ticked node produces the receipt-download hint; the reset handlers overwrite
            ' this text after the call returns.
            If SubHasCheckedBox = False Then lblStatus.Text = "Please select one or more employees." Else lblStatus.Text = "Expenses resent to QuickBooks, click Receipt Download to send/attach receipts."
            SubLoadTreeForResend()
        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs ef_expensereport_reset for one employee over the picker dates; the returned reader is
    ''' not read. It does not clear the Exception field, so callers clear it first, and a failure
    ''' here leaves it set for the caller's loop to test.
    ''' </summary>
    Private Sub ResetExpenses(ByRef EmployeeListID As String)
        Try   'reset expenses for selected persons

            Dim QueryParms As New parms

            With QueryParms
                .Add(New parm("StartDate", SqlDbType.NVarChar, DPStartDate.Value.Date))
                .Add(New parm("EndDate", SqlDbType.NVarChar, DPEndDate.Value.Date))
                .Add(New parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))
            End With

            Dim rd As IDataReader = eFAACT.GetData(DBName, "ef_expensereport_reset", QueryParms)

        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try

    End Sub
    ''' <summary>
    ''' Reacts to Click rather than CheckedChanged and switches the tree between the resend query
    ''' and the normal send query.
    ''' </summary>
    Private Sub ChkReset_Click(sender As Object, e As EventArgs) Handles ChkReset.Click
        'resend tree display or regular tree
        If ChkReset.Checked Then
            SubLoadTreeForResend()
        Else
            SubLoadTree()
        End If
    End Sub

    Private Sub btnSendExpenses2_Click(sender As Object, e As EventArgs)
        Exception = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            DPEndDate.Focus()
            DPStartDate.Focus()
            bCancel = False
            lblQBBar.Visible = False
            QBPBar.Visible = False

            SubProcessTree()

            Me.Cursor = Cursors.Default

        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub
    Private Sub btnResend2_Click(sender As Object, e As EventArgs)
        'Resets all users showing for selected date range rather than just persons with valid (non-billed) records.
        Exception = Nothing
        Try
            'check for a checked node first so a message is displayed instead of the prompt
            Dim AnyChecked As Boolean = False
            For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
                If mynode.Checked Then
                    AnyChecked = True
                    Exit For
                End If
            Next
            If AnyChecked = True Then
                Dim ResetSend As MsgBoxResult = MsgBox("ORIGINAL EXPENSE REPORT MUST BE DELETED IN QUICKBOOKS" & vbNewLine & vbNewLine & "This action resends selected persons Expense Reports for the selected date range. A new bill and optionally credit card charges will be created." & vbNewLine & vbNewLine & "In QuickBooks, delete each person's expense report bills/credit card charges BEFORE continuing.", MsgBoxStyle.OkCancel, "Resend Expense Reports")
                If ResetSend = MsgBoxResult.Ok Then
                    For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
                        If mynode.Checked Then
                            lblStatus.ForeColor = Color.DarkGreen

                            lblStatus.Text = "Resetting " & mynode.Text & "."
                            My.Application.DoEvents()
                            ResetExpenses(mynode.Name)
                            If Exception IsNot Nothing Then Throw Exception

                        End If
                    Next
                    lblQBBar.Text = "Connecting to QuickBooks."
                    lblQBBar.Visible = True
                    QBPBar.Visible = True
                    lblStatus.Text = ""
                    QBPBar.Value = 0
                    lblQBBar.Visible = False
                    QBPBar.Visible = False

                    'skip export status all to pick all expense reports
                    SkipExportStatus = "All"
                    SubProcessTreeResend()

                    Me.Cursor = Cursors.Default
                    lblStatus.Text = "Expense reports reset. IMPORTANT delete expense report in QuickBooks before re-sending."
                Else
                    lblStatus.Text = "Reset process cancelled."
                End If
            Else
                lblStatus.Text = "Select person to reset expense report(s)."
            End If
        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub
    ''' <summary>
    ''' Makes every root node match chkAllUsers, changing only nodes whose state differs; DoEvents
    ''' keeps the form painting while long lists are processed.
    ''' </summary>
    Private Sub chkAllUsers_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllUsers.CheckedChanged
        If chkAllUsers.Checked = True Then
            For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
                If mynode.Checked = False Then mynode.Checked = True
                Application.DoEvents()
            Next
        Else
            For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
                If mynode.Checked = True Then mynode.Checked = False
                Application.DoEvents()
            Next
        End If
    End Sub

    Private Sub btnClose2_Click(sender As Object, e As EventArgs) Handles btnClose2.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs efs_UPDBackDatedExpRpts with no parameters and keeps NewERDate from the last row read.
    ''' If no row comes back, NewERDate stays Nothing and the label ends right after "updated to".
    ''' The handler has no Try, so a database error here does not go through SubErrHandler.
    ''' </summary>
    Private Sub btnUpdERDate_Click(sender As Object, e As EventArgs) Handles btnUpdERDate.Click
        'increment start/end dates for back-dated (adv) expense reports.
        Dim NewERDate As String = Nothing
        Dim QueryParms As New parms

        'get the increment interval and incr the start and end dates
        Dim rd As IDataReader = eFAACT.GetData(DBName, "efs_UPDBackDatedExpRpts", QueryParms)
        Do While rd.Read
            NewERDate = rd.GetString(rd.GetOrdinal("NewERDate"))
        Loop
        Label1.Text = "Expense report dates updated to " & NewERDate
        Label1.ForeColor = Color.DarkGreen
        ' Stays disabled until a later tree load finds "(adv)" names again.
        btnUpdERDate.Enabled = False

        'change the node date once advanced
        For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
            ' Only the node text changes: "Name (adv)" becomes "Name (" & NewERDate & ")". The
            ' node key and the tree's contents in the database are not touched here.
            If mynode.Text Like "*(adv)*" Then mynode.Text = mynode.Text.Replace("(adv)", "(" & NewERDate & ")")
            tvEmployeeswithExpenses.Refresh()
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>
    ''' Clears Exception, shows the wait cursor, hides the progress controls and runs
    ''' SubProcessTree. SubProcessTree handles its own errors, so this Catch only sees failures from
    ''' the setup lines.
    ''' </summary>
    Private Sub btnSendExpenses_Click_1(sender As Object, e As EventArgs) Handles btnSendExpenses.Click
        Exception = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            DPEndDate.Focus()
            DPStartDate.Focus()
            bCancel = False
            lblQBBar.Visible = False
            QBPBar.Visible = False

            SubProcessTree()

            Me.Cursor = Cursors.Default

        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)

        End Try
    End Sub
    ''' <summary>
    ''' Nothing is reset until the user confirms the prompt about deleting the original reports in
    ''' QuickBooks, and with no node ticked the prompt is never shown.
    ''' </summary>
    Private Sub btnResetExpenses_Click(sender As Object, e As EventArgs) Handles btnResetExpenses.Click
        'Resets all users showing for selected date range rather than just persons with valid (non-billed) records.
        Exception = Nothing
        Try
            'check for a checked node first so a message is displayed instead of the prompt
            Dim AnyChecked As Boolean = False
            For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
                If mynode.Checked Then
                    AnyChecked = True
                    Exit For
                End If
            Next
            If AnyChecked = True Then
                Dim ResetSend As MsgBoxResult = MsgBox("ORIGINAL EXPENSE REPORT MUST BE DELETED IN QUICKBOOKS" & vbNewLine & vbNewLine & "This action resends selected persons Expense Reports for the selected date range. A new bill and optionally credit card charges will be created." & vbNewLine & vbNewLine & "In QuickBooks, delete each person's expense report bills/credit card charges BEFORE continuing.", MsgBoxStyle.OkCancel, "Resend Expense Reports")
                If ResetSend = MsgBoxResult.Ok Then
                    For Each mynode As TreeNode In tvEmployeeswithExpenses.Nodes
                        If mynode.Checked Then
                            lblStatus.ForeColor = Color.DarkGreen

                            lblStatus.Text = "Resetting " & mynode.Text & "."
                            My.Application.DoEvents()
                            ' ResetExpenses leaves Exception set when it fails, so a single reset
                            ' failure stops the loop before any resend starts.
                            ResetExpenses(mynode.Name)
                            If Exception IsNot Nothing Then Throw Exception

                        End If
                    Next
                    ' The label and bar are shown and then hidden again straight away with the
                    ' value set to zero; the visible progress comes from SubProcessTreeResend
                    ' itself.
                    lblQBBar.Text = "Connecting to QuickBooks."
                    lblQBBar.Visible = True
                    QBPBar.Visible = True
                    lblStatus.Text = ""
                    QBPBar.Value = 0
                    lblQBBar.Visible = False
                    QBPBar.Visible = False

                    ' This sets "Yes", unlike the "All" used by the resend tree, so
                    ' SubSendExpensetoQB applies the "Yes" filter after the reset;
                    ' SubProcessTreeResend's reload then sets the field back to "All".
                    SkipExportStatus = "Yes"
                    SubProcessTreeResend()

                    Me.Cursor = Cursors.Default
                    ' This overwrites the status left by SubProcessTreeResend, including its
                    ' receipt-download hint.
                    lblStatus.Text = "Expense reports reset. IMPORTANT delete expense report in QuickBooks before re-sending."
                Else
                    lblStatus.Text = "Reset process cancelled."
                End If
            Else
                lblStatus.Text = "Select person to reset expense report(s)."
            End If
        Catch caught As Exception
            Exception = caught
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try

    End Sub

    ''' <summary>
    ''' Creates a new clsMoveReceipts on each click and downloads receipts for the picker range.
    ''' Success is judged by its Exception property being Nothing, in which case both folders are
    ''' shown; on failure the message goes to the status line and to SubErrHandler.
    ''' </summary>
    Private Sub btnReceiptDownload_Click(sender As Object, e As EventArgs) Handles btnReceiptDownload.Click
        lblStatus.Text = "Downloading Expense Report reciepts"
        Dim QBReceiptMgr As New eFD_QBHandler.clsMoveReceipts

        QBReceiptMgr.StartDownload(DPStartDate.Value.Date, DPEndDate.Value.Date)

        If QBReceiptMgr.Exception Is Nothing Then
            lblStatus.Text = "Zipped receipts location: " & QBReceiptMgr.eFZipFolder

            MsgBox("QuickBooks receipts: " + QBReceiptMgr.ReceiptFolder + vbNewLine + vbNewLine + "Zipped receipts: " + QBReceiptMgr.eFZipFolder + vbNewLine + vbNewLine + "In QuickBooks, open the Company menu, select Documents, Repair Attached Documents and click Repair Links.", MsgBoxStyle.Information, "How to access receipts in QuickBoks")
        Else
            lblStatus.Text = "Receipt download did not complete.  " & QBReceiptMgr.Exception.Message
            SubErrHandler(QBReceiptMgr.Exception.Message, 0, QBReceiptMgr.Exception.Source, "", MessageBoxIcon.Exclamation, False, True)
        End If
    End Sub

End Class
