' Lets the user pick a date range and a set of employees or sub/contractors, then pushes their
' hours through the QBSendHours handler either as timesheets or as vendor bills. On load it reads
' company settings and cost centers to decide which lists and controls appear. It fills each tree
' from a stored procedure using the picker dates and the SkipExportStatus mode chosen by the
' resend checkbox. A send button walks the checked nodes, calling SubSendHourstoQB or
' SubSendBillstoQB once per node with the node key as the list ID, then reloads the trees. Errors
' travel through the shared Exception field: routines clear it on entry and store any failure in
' it, and callers test it after each call to stop the run without showing the same message twice;
' Option Compare Text makes every = and Like string test here ignore case.
Option Compare Text

Imports System.IO
Imports System.Web
Imports System.Security.Cryptography
Imports zalvilix.web.package

Imports zalvilix.web.convert
Imports zalvilix.security.crypto


Public Class frmSendHours

    ''' <summary>
    ''' Shared error slot for the whole form. Routines set it to Nothing on entry and to the caught
    ''' exception on failure, and a caller compares a later caught exception with it by reference to
    ''' tell an error that was already reported from a new one.
    ''' </summary>
    Dim Exception As Exception

    ''' <summary>
    ''' Raises Status while it works, which Hours_Status handles. Its Exception, ActionCancelled and
    ''' InvalidHours members are read after each QBRequests call to decide how a send ended.
    ''' </summary>
    Public WithEvents QBSendHours As New eFD_QBHandler.eFQBI_SendHours
    Public QBInterfaceActivity As New eFD_QBHandler.QBInterfaceActivity

    ''' <summary>
    ''' Set on load from the CONOption company setting. True shows the sub/con tree, its label and
    ''' its send button, and adds the sub/con tree load to the form's startup.
    ''' </summary>
    Dim ConOption As Boolean = False
    Dim AuthToReSend As Boolean
    ''' <summary>
    ''' Holds "ALL" when resend is checked and "Yes" otherwise. SubLoadTree and SubLoadTreeforCon
    ''' set it, and the cost center load and both send routines then reuse it unchanged, so a tree
    ''' load must run before any of them.
    ''' </summary>
    Dim SkipExportStatus As String 'controls whether previously sent hours are selected again
    'progress bar counters
    Dim TotalUsers As Integer
    ''' <summary>
    ''' SelectedUsers counts the checked nodes before a send loop, and UserCount counts the nodes
    ''' processed so far; together they give the "user 2 of 5" status text.
    ''' </summary>
    Dim SelectedUsers As Integer
    Dim UserCount As Integer

    'Keyboard control
    Dim ShiftKey As Boolean
    Dim CtrlKey As Boolean
    Dim QKey As Boolean
    Dim BKey As Boolean
    Dim TKey As Boolean
    Dim IKey As Boolean
    Dim AKey As Boolean
    Dim DKey As Boolean
    Dim PKey As Boolean
    Public processid As Integer = 7

    ''' <summary>
    ''' Restores the main form's menu and title and shows it again. If any of that fails, it still
    ''' shows the main form before reporting the error.
    ''' </summary>
    Private Sub frmSendHours_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        Try
            frmMain.MainMenuStrip.Visible = True
            frmMain.Text = "eFAACT Desktop"

            frmMain.Show()


        Catch ex As Exception
            frmMain.Show()
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    Private Sub frmSendHours_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.WindowState = FormWindowState.Maximized

        lblStatus.ForeColor = Color.Teal : Exception = Nothing
        Try
            ' BeginUpdate suspends tree redraw; the matching EndUpdate is at the end of
            ' SubLoadTree.
            With tvEmployeeswithHours
                .BeginUpdate()
                .Nodes.Clear()
            End With
            AuthToReSend = False
            PBar.Visible = False
            eFCheckup.Visible = False
            chkAllUsers.Enabled = False

            lblOutsidePeriod.Visible = False
            ' ConOption must be known before SetupSendHoursForm runs, because that routine uses it
            ' to show or hide the sub/con controls.
            ConOption = IsUsingConOption()

            ' Assigning the picker values inside this call raises ValueChanged whenever a date
            ' differs from the picker's current value, and those handlers already load the trees.
            ' The explicit loads below still run, so the trees are filled even when no date
            ' changed.
            SetupSendHoursForm()

            SubLoadTree()
            If ConOption Then
                SubLoadTreeforCon()
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try

    End Sub


    Private Sub HelpURL_Click(sender As Object, e As EventArgs) Handles HelpURL.Click
        Process.Start(HelpLink(7))
    End Sub

    ''' <summary>
    ''' Reads the CONOption company setting. When several rows come back, the last one wins, and its
    ''' value is converted to Boolean. No rows or any error leave the result False.
    ''' </summary>
    Public Function IsUsingConOption() As Boolean
        IsUsingConOption = False
        Try
            Dim reader As IDataReader
            Dim sqlParms As New parms

            sqlParms.Add(New parm("SettingType", SqlDbType.NVarChar, "CONOption"))

            reader = eFAACT.GetData(DBName, "ef_companysettings_get", sqlParms)
            While reader.Read
                IsUsingConOption = reader.GetValue(reader.GetOrdinal("SettingValue"))
            End While
            sqlParms.Clear()
            reader.Close()
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Function

    ''' <summary>
    ''' Puts the form into its starting state. The pickers show the pending date range, the cost
    ''' center choice is offered only when more than one cost center exists, and both send buttons
    ''' stay disabled and grey until a tree is loaded or clicked.
    ''' </summary>
    Private Sub SetupSendHoursForm()
        DPStartDate.Visible = True
        DPEndDate.Visible = True
        lblEndDate.Visible = True
        lblStartDate.Visible = True
        lblStatus.Text = ""
        eFCheckup.Visible = False
        'DPStartDate and DPEndDate default to the range of approved hours not yet sent.
        DPStartDate.Value = ApprovedNotSent("Min")
        DPEndDate.Value = ApprovedNotSent("Max")

        chkResendHours.Visible = True
        ' The combo is hidden before MoreThanOneCostCenter binds its data. Any
        ' SelectedIndexChanged raised by that binding is therefore ignored, because
        ' cboCostCenter_SelectedIndexChanged acts only while the combo is visible.
        cboCostCenter.Visible = False
        If MoreThanOneCostCenter() Then
            chkSelectCC.Visible = True
        Else
            chkSelectCC.Visible = False
        End If


        btnSendHours.Enabled = False
        btnSendConHours.Enabled = False

        '----------------------------------------------
        'Grey out buttons until a user is selected
        '-----------------------------------------------
        btnSendHours.BackColor = Color.DarkGray

        btnSendConHours.BackColor = Color.DarkGray

        If ConOption Then
            btnSendConHours.Visible = True
            tvSubConwithHours.Visible = True
            SubConListLabel.Visible = True
        Else
            btnSendConHours.Visible = False
            tvSubConwithHours.Visible = False
            SubConListLabel.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Returns the WorkDate from the min or max pending-date procedure, keeping only the last row
    ''' read. With no row it returns today, so both pickers show today when nothing is pending. Any
    ''' MinMax other than "Min" selects the max procedure, and the comparison ignores case. The
    ''' function has no As clause, so the Date comes back as Object.
    ''' </summary>
    Private Function ApprovedNotSent(ByVal MinMax As String)
        Dim SPString As String

        If MinMax = "Min" Then

            SPString = "ef_time_minapprovednotsent_get"
        Else
            SPString = "ef_time_maxapprovednotsent_get"
        End If
        Dim sqlParms As New parms
        Dim rdr = eFAACT.GetData(DBName, SPString, sqlParms)
        Dim rCnt As Integer = 0
        Dim workDate As Date = Date.Today
        While rdr.Read
            workDate = rdr.GetDateTime(rdr.GetOrdinal("WorkDate")).Date
        End While
        rdr.Close()
        Return workDate
    End Function

    ''' <summary>
    ''' Load tree for hours not yet sent.
    ''' </summary>
    ''' <remarks></remarks>
    Sub SubLoadTree()
        Exception = Nothing
        Dim sqlParms As New parms
        Dim DR As IDataReader
        Dim StartDate As String
        Dim EndDate As String

        Try
            ' The tree is cleared and select-all is disabled first, so a failed load leaves an
            ' empty list that cannot be bulk-selected.
            chkAllUsers.Enabled = False
            tvEmployeeswithHours.Nodes.Clear()

            'Gives users the option to resend messages previously sent rather than just those not sent.
            If chkResendHours.Checked And DPStartDate.Visible Then
                ' Example: with resend checked and the pickers visible, the mode is "ALL";
                ' unchecked, it is "Yes" with the same dates. Both dates are sent as short date
                ' strings in the current culture's format, and "none" is sent instead when the
                ' pickers are not visible.
                SkipExportStatus = "ALL"
                StartDate = DPStartDate.Value.ToShortDateString
                EndDate = DPEndDate.Value.ToShortDateString
            ElseIf DPStartDate.Visible Then
                SkipExportStatus = "Yes"
                StartDate = DPStartDate.Value.ToShortDateString
                EndDate = DPEndDate.Value.ToShortDateString
            Else
                SkipExportStatus = "Yes"
                StartDate = "none"
                EndDate = "none"
            End If

            sqlParms.Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
            sqlParms.Add(New parm("StartDate", SqlDbType.NVarChar, StartDate))
            sqlParms.Add(New parm("EndDate", SqlDbType.NVarChar, EndDate))

            DR = eFAACT.GetData(DBName, "ef_user_hours_get", sqlParms)
            Dim i As Integer = 0
            While DR.Read
                UserListLabel.Text = "Users with hours to send"
                ' Each node's Name is the EmployeeListID and its Text is the display name.
                ' SubProcessTree later passes Name to SubSendHourstoQB as the list ID. Image index
                ' 1 is used for both the normal and the selected state.
                tvEmployeeswithHours.Nodes.Add(DR.GetString(DR.GetOrdinal("EmployeeListID")), DR.GetString(DR.GetOrdinal("EmployeeName")), 1, 1)
                ' A name with an asterisk after its first character, such as "Lee*" (index 3),
                ' shows the outside-period label; an asterisk only at index 0 does not. Nothing in
                ' this routine hides the label again.
                If DR.GetString(DR.GetOrdinal("EmployeeName")).LastIndexOf("*") > 0 Then
                    lblOutsidePeriod.Visible = True
                End If
                i = i + 1
            End While
            DR.Close()
            ' With no rows, the send button stays disabled and grey. Otherwise the button is
            ' enabled in the active blue and select-all becomes available.
            If i = 0 Then
                UserListLabel.Text = "No hours to send."
                btnSendHours.Enabled = False
                btnSendHours.BackColor = Color.DarkGray
            Else
                btnSendHours.Enabled = True
                btnSendHours.BackColor = Color.FromArgb(32, 65, 123)
                chkAllUsers.Enabled = True
            End If

            ' Pairs with the BeginUpdate done on load and is called on every reload.
            tvEmployeeswithHours.EndUpdate()

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Load tree for subcons with hours to send
    ''' </summary>
    ''' <remarks></remarks>
    Sub SubLoadTreeforCon()
        Exception = Nothing
        Dim sqlParms As New parms
        Dim DR As IDataReader
        Dim StartDate As String
        Dim EndDate As String

        Try
            tvSubConwithHours.Nodes.Clear()

            'Gives users the option to resend messages previously sent rather than just those not sent.
            If chkResendHours.Checked And DPStartDate.Visible Then
                ' Uses the same mode and date rules as SubLoadTree. Whichever of the two runs last
                ' therefore leaves the same SkipExportStatus value for the send routines.
                SkipExportStatus = "ALL"
                StartDate = DPStartDate.Value.ToShortDateString
                EndDate = DPEndDate.Value.ToShortDateString
            ElseIf DPStartDate.Visible Then
                SkipExportStatus = "Yes"
                StartDate = DPStartDate.Value.ToShortDateString
                EndDate = DPEndDate.Value.ToShortDateString
            Else
                SkipExportStatus = "Yes"
                StartDate = "none"
                EndDate = "none"
            End If

            sqlParms.Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
            sqlParms.Add(New parm("StartDate", SqlDbType.NVarChar, StartDate))
            sqlParms.Add(New parm("EndDate", SqlDbType.NVarChar, EndDate))

            DR = eFAACT.GetData(DBName, "ef_user_conhoursforbill", sqlParms)
            Dim i As Integer = 0
            While DR.Read
                SubConListLabel.Text = "Sub/Con with bill to send"
                tvSubConwithHours.Nodes.Add(DR.GetString(DR.GetOrdinal("EmployeeListID")), DR.GetString(DR.GetOrdinal("EmployeeName")), 1, 1)
                If DR.GetString(DR.GetOrdinal("EmployeeName")).LastIndexOf("*") > 0 Then
                    'tag used to indicate that hours are outside of hours entry period.
                    lblOutsidePeriod.Visible = True
                End If
                i = i + 1
            End While
            DR.Close()
            ' Unlike the employee tree, an empty sub/con list only disables its button without
            ' changing its colour, and a non-empty list does not enable select-all.
            If i = 0 Then
                SubConListLabel.Text = "No hours ready for vendor bill."
                btnSendConHours.Enabled = False
            Else
                btnSendConHours.Enabled = True
            End If

            tvSubConwithHours.EndUpdate()

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    'Select hours by CostCenter when CostCenters are in use.
    Sub SubLoadTreeForCostCenter()
        Exception = Nothing
        Dim sqlParms As New parms
        Dim DR As IDataReader
        Dim StartDate As String
        Dim EndDate As String

        Try
            tvEmployeeswithHours.Nodes.Clear()

            ' Reads the pickers directly, whether or not they are visible. It also reuses the
            ' SkipExportStatus left by the last tree load, so resend mode carries over into the
            ' filtered list.
            StartDate = DPStartDate.Value.ToShortDateString
            EndDate = DPEndDate.Value.ToShortDateString

            sqlParms.Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
            sqlParms.Add(New parm("StartDate", SqlDbType.NVarChar, StartDate))
            sqlParms.Add(New parm("EndDate", SqlDbType.NVarChar, EndDate))
            ' SelectedValue is the CostCenterID column, which MoreThanOneCostCenter set as the
            ' combo's ValueMember.
            sqlParms.Add(New parm("CCID", SqlDbType.NVarChar, cboCostCenter.SelectedValue))

            DR = eFAACT.GetData(DBName, "ef_user_hoursbyCC_get", sqlParms)
            Dim i As Integer = 0
            While DR.Read
                UserListLabel.Text = "Users with hours to send"
                tvEmployeeswithHours.Nodes.Add(DR.GetString(DR.GetOrdinal("EmployeeListID")), DR.GetString(DR.GetOrdinal("EmployeeName")), 1, 1)
                i = i + 1
            End While
            DR.Close()

            ' The button is enabled first and then reset to disabled grey when no rows came back.
            btnSendHours.Enabled = True
            btnSendHours.BackColor = Color.FromArgb(32, 65, 123)
            If i = 0 Then
                UserListLabel.Text = "No hours to send."
                btnSendHours.Enabled = False
                btnSendHours.BackColor = Color.DarkGray
            End If

            tvEmployeeswithHours.EndUpdate()

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub


    Private Sub DPStartDate_ValueChanged(sender As Object, e As EventArgs) Handles DPStartDate.ValueChanged
        ' A reversed range only produces a warning; the reload still runs and the procedures
        ' receive the dates as given. The employee tree is reloaded filtered by cost center when
        ' that option is checked. The sub/con tree is always reloaded, even when ConOption is
        ' False.
        If DPStartDate.Value > DPEndDate.Value Then
            lblStatus.Text = "Start date must be less than or equal to end date."
        Else
            lblStatus.Text = ""
        End If
        If chkSelectCC.Checked Then
            SubLoadTreeForCostCenter()
        Else
            SubLoadTree()
        End If
        SubLoadTreeforCon()
    End Sub

    Private Sub DPEndDate_ValueChanged(sender As Object, e As EventArgs) Handles DPEndDate.ValueChanged
        ' Mirrors DPStartDate_ValueChanged, with the warning worded for the end date.
        If DPStartDate.Value > DPEndDate.Value Then
            lblStatus.Text = "End date must be greater than or equal to start date."
        Else
            lblStatus.Text = ""
        End If
        If chkSelectCC.Checked Then
            SubLoadTreeForCostCenter()
        Else
            SubLoadTree()
        End If
        SubLoadTreeforCon()
    End Sub
    Private Sub btnCheckAllUsers_Click(sender As Object, e As EventArgs)
        Dim tnc As TreeNode

        For Each tnc In tvEmployeeswithHours.Nodes
            If Not tnc.Checked Then
                tnc.Checked = True
            End If
            My.Application.DoEvents()
        Next
    End Sub

    Private Sub btnUnCheckAllUsers_Click(sender As Object, e As EventArgs)
        Dim tnc As TreeNode

        For Each tnc In tvEmployeeswithHours.Nodes
            If tnc.Checked Then
                tnc.Checked = False
            End If
            My.Application.DoEvents()
        Next
    End Sub
    Public Function fnActiveComponents(ByRef ListID As String) As Boolean
        Return True
    End Function

    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Main routine to send hours
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SubProcessTree()
        Exception = Nothing

        Try
            Dim bChecked As Boolean = False
            ' ClearErrorMessages deletes the stored TimeTrack messages before the run and also
            ' resets Exception to Nothing.
            ClearErrorMessages()

            lblStatus.Text = ""
            Me.Cursor = Cursors.WaitCursor

            'initialize progress bar
            PBar.Visible = True
            ' Maximum is ten per node and the step is ten, so the bar takes one step per checked
            ' node plus a final step. Example: 4 nodes with 2 checked gives Maximum 40 and values
            ' 10, 20, then 30 at the end. With 0 or 1 node the maximum is 20, so a single send
            ' steps to 10 and the final step fills the bar.
            If tvEmployeeswithHours.Nodes.Count > 1 Then
                PBar.Maximum = tvEmployeeswithHours.Nodes.Count * 10
            Else
                PBar.Maximum = 20
            End If

            PBar.Step = 10
            SelectedUsers = 0
            TotalUsers = 0
            UserCount = 0

            ' Checked nodes are counted first so that the status text can show "user n of total
            ' selected".
            For Each child As TreeNode In tvEmployeeswithHours.Nodes
                If child.Checked Then
                    SelectedUsers = SelectedUsers + 1
                End If
            Next
            TotalUsers = tvEmployeeswithHours.Nodes.Count

            For Each tnc As TreeNode In tvEmployeeswithHours.Nodes
                If tnc.Checked Then
                    bChecked = True
                    Dim CancelBarred As Boolean = False
                    UserCount = UserCount + 1
                    PBar.PerformStep()
                    lblStatus.ForeColor = Color.DarkGreen
                    lblStatus.Text = "Sending " & tnc.Text & " -  user " & UserCount & " of " & SelectedUsers
                    My.Application.DoEvents()

                    ' Passes the node key as the EmployeeListID. The call reports its own errors
                    ' and leaves them in Exception.
                    SubSendHourstoQB(tnc.Name, tnc.Text)

                    Me.Cursor = Cursors.Default
                    ' Stops the whole run at the first failed employee. Earlier employees are
                    ' already unchecked and drawn in dark blue, while this one and all later ones
                    ' stay checked, and the trees are not reloaded.
                    If Exception IsNot Nothing Then
                        tsStatus.Text = tnc.Name & " cancelled."
                        Throw Exception
                    End If
                    lblStatus.Text = tnc.Text & " send complete."
                    tnc.ForeColor = Color.DarkBlue
                    ' Only checked nodes are processed, so unchecking marks this employee as done;
                    ' a rerun after a failure sends only the ones still checked.
                    tnc.Checked = False
                End If
            Next

            PBar.PerformStep()
            My.Application.DoEvents()
            PBar.Visible = False
            Me.Cursor = Cursors.Default
            lblStatus.ForeColor = Color.DarkBlue
            ' bChecked stays False when no node was checked, which gives the selection prompt
            ' instead of the sent message.
            If Not bChecked Then
                lblStatus.Text = "Please select one or more employees."
            Else
                lblStatus.Text = "Hours sent to QuickBooks."
            End If

            SubLoadTree()
            SubLoadTreeforCon()

        Catch ex As Exception
            ' An error already reported by SubSendHourstoQB is only stored here; any other is
            ' reported here. btnSendHours_Click rethrows it without reporting it again.
            If ex IsNot Exception Then SubErrHandler(ex.Message, 0, ex.Source, "", MessageBoxIcon.Exclamation, True, True)
            Exception = ex
            PBar.Visible = False
        End Try
    End Sub

    ''' <summary>
    ''' Checks the send hours checkup messages for any with a severity above 10.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function fnWarningMsg() As Boolean
        ' Returns True as soon as a row has MsgSeverity above 10. No rows, only lower severities,
        ' or an error give False. The comparison is late bound on the raw column value.
        fnWarningMsg = False
        Dim DR As IDataReader
        Dim sqlParms As New parms
        Try
            DR = eFAACT.GetData(DBName, "ef_checkup_sendhours_get", sqlParms)
            Dim i As Integer = 0
            While DR.Read
                If DR.GetValue(DR.GetOrdinal("MsgSeverity")) > 10 Then
                    fnWarningMsg = True
                    Exit While
                End If
            End While
            DR.Close()
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Function

    ''' <summary>
    ''' Initiates process to send hours
    ''' </summary>
    ''' <param name="EmployeeListID"> Selected user passed as parameter for SQL query</param>
    ''' <param name="UserName">User name for reference</param>
    ''' <remarks></remarks>
    Public Sub SubSendHourstoQB(ByRef EmployeeListID As String, UserName As String)
        Exception = Nothing

        Dim reader As IDataReader
        Try

            'Parms are passed to the stored procedure to supply the proper values.
            Dim sqlParms As New parms
            sqlParms.Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
            ' The dates go as Date values reduced to the day part, while the tree loads send short
            ' date strings.
            sqlParms.Add(New parm("StartDate", SqlDbType.NVarChar, DPStartDate.Value.Date))
            sqlParms.Add(New parm("EndDate", SqlDbType.NVarChar, DPEndDate.Value.Date))
            sqlParms.Add(New parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))

            reader = eFAACT.GetData(DBName, "ef_qbi_sendhours_get", sqlParms)

            '-------------------------------------------------------------------
            'Process hours into QuickBooks timesheet.
            '--------------------------------------------------------------------
            Dim io As Integer = 0

            ' The False argument selects timesheets; SubSendBillstoQB passes True for vendor
            ' bills. Status events raised during this call update lblStatus through Hours_Status.
            QBSendHours.QBRequests(reader, DPStartDate.Value.Date, DPEndDate.Value.Date, False)
            ' Like matches the phrase anywhere in ActionCancelled, regardless of case, and this
            ' case gets its own connection message.
            If QBSendHours.ActionCancelled Like "*Could not start QuickBooks*" Then
                Me.lblStatus.Text = "Could not connect to QuickBooks, ensure your company file is opened. "
                Exception = New Exception("Could not connect to QuickBooks, ensure your company file is opened. ")
                Throw Exception
            End If
            ' Any other handler exception, or any ActionCancelled text that is not Nothing,
            ' becomes an exception carrying that text. A cancellation therefore stops the send
            ' loop the same way an error does.
            If QBSendHours.Exception IsNot Nothing Or QBSendHours.ActionCancelled IsNot vbNullString Then
                Me.lblStatus.Text = QBSendHours.ActionCancelled
                Exception = New Exception(QBSendHours.ActionCancelled)
                Throw Exception
            End If

            ' The checkup link is hidden only after a send that raised nothing.
            eFCheckup.Visible = False
        Catch ex As Exception
            Exception = ex
            ' When the status label contains "No action required", the error is kept in Exception
            ' but no message is shown; the label may have been last written by Hours_Status.
            ' SubProcessTree still stops on it, and because it is the same object, it shows
            ' nothing either.
            If Not lblStatus.Text Like "*No action required*" Then
                SubErrHandler(Exception.Message, 0, "", "", MessageBoxIcon.Exclamation, True, True)
            End If
        End Try
    End Sub

    '======================================================================================================================
    'This series of procedures is for timesheets entered as a "bill" with lineitems to a vendor.
    '=========================================================================================================================

    Private Sub SubProcessTreeforCons()
        Exception = Nothing
        Try
            Dim bChecked As Boolean = False

            Me.Cursor = Cursors.WaitCursor

            'initialize progress bar
            PBar.Visible = True
            ' Uses the same progress arithmetic as SubProcessTree, applied to the sub/con tree.
            If tvSubConwithHours.Nodes.Count > 1 Then
                PBar.Maximum = tvSubConwithHours.Nodes.Count * 10
            Else
                PBar.Maximum = 20
            End If

            PBar.Step = 10
            SelectedUsers = 0
            TotalUsers = 0
            UserCount = 0

            For Each child As TreeNode In tvSubConwithHours.Nodes
                If child.Checked Then
                    SelectedUsers = SelectedUsers + 1
                End If
            Next
            TotalUsers = tvSubConwithHours.Nodes.Count

            For Each tnc As TreeNode In tvSubConwithHours.Nodes
                If tnc.Checked Then
                    bChecked = True
                    Dim CancelBarred As Boolean = False
                    UserCount = UserCount + 1
                    PBar.PerformStep()
                    lblStatus.ForeColor = Color.DarkGreen
                    lblStatus.Text = "Sending " & tnc.Text & " - " & UserCount & " of " & SelectedUsers
                    My.Application.DoEvents()

                    SubSendBillstoQB(tnc.Name, tnc.Text)

                    ' A failed bill has already been reported by SubSendBillstoQB. Throwing the
                    ' same object stops the loop, and the catch below skips a second message.
                    If Exception IsNot Nothing Then Throw Exception
                    ' InvalidHours marks a node whose bill was not created. The node is still
                    ' unchecked so the loop moves on, but it keeps its colour so it stands apart
                    ' from the created ones.
                    If QBSendHours.InvalidHours Then
                        lblStatus.Text = tnc.Text & ": Bill not created, see message(s)."
                    Else
                        lblStatus.Text = tnc.Text & ": Bill(s) created."
                        tnc.ForeColor = Color.DarkBlue
                    End If
                    tnc.Checked = False
                End If
            Next

            PBar.PerformStep()
            My.Application.DoEvents()
            PBar.Visible = False
            Me.Cursor = Cursors.Arrow
            lblStatus.ForeColor = Color.DarkBlue
            If Not bChecked Then
                lblStatus.Text = "Please select one or more sub/cons."
            Else
                lblStatus.Text = "Bill(s) sent to QuickBooks."
            End If
            'Update tree with subcons
            SubLoadTreeforCon()

        Catch ex As Exception
            If ex IsNot Exception Then SubErrHandler(ex.Message, 0, ex.Source, "", MessageBoxIcon.Exclamation, True, True)
            Exception = ex
        End Try
    End Sub

    ''' <summary>
    ''' Initiates process to send hours to Vendor bill.
    ''' </summary>
    ''' <param name="EmployeeListID"> Selected user passed as parameter for SQL query</param>
    ''' <param name="UserName">User name for reference</param>
    ''' <remarks></remarks>
    Public Sub SubSendBillstoQB(ByRef EmployeeListID As String, UserName As String)
        Exception = Nothing

        Dim reader As IDataReader
        Try
            Dim AsBill As Boolean = True
            'Parms are passed to the stored procedure to supply the proper values.
            Dim sqlParms As New parms
            sqlParms.Add(New parm("SkipExportStatus", SqlDbType.NVarChar, SkipExportStatus))
            sqlParms.Add(New parm("StartDate", SqlDbType.NVarChar, DPStartDate.Value.Date))
            sqlParms.Add(New parm("EndDate", SqlDbType.NVarChar, DPEndDate.Value.Date))
            sqlParms.Add(New parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))

            reader = eFAACT.GetData(DBName, "ef_qbi_sendhoursasbill_get", sqlParms)

            '-------------------------------------------------------------------
            'Process hours into QuickBooks bill.
            '--------------------------------------------------------------------

            QBSendHours.QBRequests(reader, DPStartDate.Value.Date, DPEndDate.Value.Date, AsBill)
            ' Only the handler's Exception counts as a failure here; ActionCancelled is not
            ' checked for bills. Refused bills show up through InvalidHours instead.
            If Not IsNothing(QBSendHours.Exception) Then
                Me.Cursor = Me.DefaultCursor
                Exception = QBSendHours.Exception

                Throw Exception
            End If

        Catch ex As Exception
            Exception = ex
            ' The checkup link is shown after any failure in a bill send.
            eFCheckup.Visible = True
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    Private Sub SubShrinkForm()
        Me.WindowState = FormWindowState.Normal
        Me.Width = 832
        My.Application.DoEvents()
    End Sub

    Private Sub tvEmployeeswithHours_AfterCheck(sender As Object, e As TreeViewEventArgs) Handles tvEmployeeswithHours.AfterCheck
        ' Checking any node enables the employee send button, and this handler does nothing on
        ' uncheck. A send with nothing checked is answered by SubProcessTree's selection prompt.
        If e.Node.Checked Then
            btnSendHours.Enabled = True
            btnSendHours.BackColor = Color.FromArgb(32, 65, 123)
        End If
    End Sub

    Private Sub chkResendHours_Click(sender As Object, e As EventArgs) Handles chkResendHours.Click
        ' The handler flag follows the checkbox, and both trees reload because the checkbox
        ' switches SkipExportStatus between "ALL" and "Yes". The reload uses SubLoadTree even when
        ' the cost center filter is on, so the list is unfiltered until the filter or a date
        ' changes.
        If chkResendHours.Checked Then
            QBSendHours.DeletedQBTime = True
        Else
            QBSendHours.DeletedQBTime = False
        End If
        SubLoadTree()
        SubLoadTreeforCon()
    End Sub

    Private Sub btnHelp_Click(sender As Object, e As EventArgs)
        Try
            Me.Cursor = Cursors.Default
        Catch ex As Exception

        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub chkSelectCC_CheckedChanged(sender As Object, e As EventArgs) Handles chkSelectCC.CheckedChanged
        ' Turning the filter on shows the combo and loads the tree for the selected cost center.
        ' Turning it off hides the combo and returns to the unfiltered list.
        If chkSelectCC.Checked Then
            cboCostCenter.Visible = True
            SubLoadTreeForCostCenter()
        Else
            cboCostCenter.Visible = False
            SubLoadTree()
        End If
        lblStatus.Text = ""
    End Sub

    Private Sub cboCostCenter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCostCenter.SelectedIndexChanged
        If cboCostCenter.Visible Then
            SubLoadTreeForCostCenter()
        End If

    End Sub

    ''' <summary>
    ''' Loads all cost centers into a DataTable, which consumes the reader. With two or more rows,
    ''' it binds them to the combo with CostCenterID as the value and returns True. With zero or one
    ''' row, or on error, the combo stays unbound and the result is False.
    ''' </summary>
    Private Function MoreThanOneCostCenter() As Boolean
        MoreThanOneCostCenter = False
        Exception = Nothing
        Try
            Dim rCnt As Integer = 0
            Dim CostCenterParms As New parms

            Dim CostCenterReader = eFAACT.GetData(DBName, "ef_costcenter_get", CostCenterParms)
            Dim dtCostCenter As New DataTable
            dtCostCenter.Load(CostCenterReader)
            If dtCostCenter.Rows.Count > 1 Then
                cboCostCenter.DataSource = dtCostCenter
                cboCostCenter.ValueMember = "CostCenterID"
                MoreThanOneCostCenter = True
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Function

    Private Sub ClearErrorMessages()
        'delete messages from EFMessage table MsgType='TimeTrack'.
        Exception = Nothing
        Try
            Dim rCnt As Integer = 0
            Dim sqlParms As New parms
            sqlParms.Add(New parm("MsgType", SqlDbType.NVarChar, "TimeTrack"))
            ' The delete procedure runs through GetData, and the returned reader is closed at once
            ' because no rows are read.
            Dim rdr As IDataReader = eFAACT.GetData(DBName, "ef_efmessage_bytype_del", sqlParms)
            rdr.Close()

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    ''' <summary>
    ''' Relays the handler's Status text to the label, and DoEvents lets the label repaint while a
    ''' long send is still running.
    ''' </summary>
    Private Sub Hours_Status(StatusText As String) Handles QBSendHours.Status
        lblStatus.Text = StatusText
        My.Application.DoEvents()
    End Sub
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Clicking a tree makes its send button the only active one. An employee-tree click disables
    ''' the sub/con button, and tvSubConwithHours_Click does the reverse.
    ''' </summary>
    Private Sub tvEmployeeswithHours_Click(sender As Object, e As EventArgs) Handles tvEmployeeswithHours.Click
        btnSendHours.Enabled = True
        btnSendHours.BackColor = Color.FromArgb(32, 65, 123)
        btnSendConHours.Enabled = False
        btnSendConHours.BackColor = Color.DarkGray
    End Sub

    Private Sub tvSubConwithHours_Click(sender As Object, e As EventArgs) Handles tvSubConwithHours.Click
        btnSendHours.Enabled = False
        btnSendHours.BackColor = Color.DarkGray
        btnSendConHours.Enabled = True
        btnSendConHours.BackColor = Color.FromArgb(32, 65, 123)
    End Sub

    Private Sub eFCheckup_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles eFCheckup.LinkClicked
        Try
            Dim url As String
            url = "https://portal.example/#/checkup"

            ' Opens the checkup page with the system's default handler. A failure is reported
            ' together with its stack trace.
            Process.Start(url)
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub

    Private Sub chkAllUsers_CheckedChanged(sender As Object, e As EventArgs) Handles chkAllUsers.CheckedChanged
        ' Each change to Checked raises AfterCheck, so checking all also enables the send button.
        ' DoEvents after each node keeps the form responsive for long lists.
        If chkAllUsers.Checked Then
            For Each tnc As TreeNode In tvEmployeeswithHours.Nodes
                If Not tnc.Checked Then
                    tnc.Checked = True
                End If
                My.Application.DoEvents()
            Next
        Else
            For Each tnc As TreeNode In tvEmployeeswithHours.Nodes
                If tnc.Checked Then
                    tnc.Checked = False
                End If
                My.Application.DoEvents()
            Next
        End If
    End Sub

    Private Sub btnClose_Click_1(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnSendHours_Click(sender As Object, e As EventArgs) Handles btnSendHours.Click
        Exception = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            DPEndDate.Focus()
            DPStartDate.Focus()
            bCancel = False
            lblStatus.Text = ""
            eFCheckup.Visible = False
            PBar.Value = 0
            ' Sets the handler flag from the checkbox just before the run, so the flag matches
            ' even when chkResendHours_Click has not run.
            If chkResendHours.Checked Then
                QBSendHours.DeletedQBTime = True
            Else
                QBSendHours.DeletedQBTime = False
            End If
            SubProcessTree()
            ' SubProcessTree has already reported its error, so it is raised here only to skip the
            ' reload and warning check below, which run only after a run with no error.
            If Exception IsNot Nothing Then
                Throw Exception
            End If
            ' Only the sub/con tree is reloaded here, because SubProcessTree has already reloaded
            ' both trees.
            SubLoadTreeforCon()
            Me.Cursor = Cursors.Default
            ' The checkup link appears when any stored send-hours checkup message has a severity
            ' above 10.
            If fnWarningMsg() Then
                eFCheckup.Visible = True
            End If
        Catch ex As Exception
            If ex IsNot Exception Then SubErrHandler(ex.Message, 0, ex.Source, "", MessageBoxIcon.Exclamation, True, True)
            Exception = ex
        End Try
    End Sub

    Private Sub btnSendConHours_Click(sender As Object, e As EventArgs) Handles btnSendConHours.Click
        Exception = Nothing
        Try
            Me.Cursor = Cursors.WaitCursor
            DPEndDate.Focus()
            DPStartDate.Focus()
            bCancel = False
            lblStatus.Text = ""
            PBar.Value = 0
            My.Application.DoEvents()
            lblQBBar.Visible = False
            QBPBar.Visible = False

            SubProcessTreeforCons()
            ' SubProcessTreeforCons has already reported any error. Rethrowing the same object
            ' only resets the cursor in the catch, without a second message.
            If Exception IsNot Nothing Then
                Throw Exception
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            If ex IsNot Exception Then SubErrHandler(ex.Message, 0, ex.Source, "", MessageBoxIcon.Exclamation, True, True)
            Exception = ex
        End Try
    End Sub


    ''' <summary>
    ''' Writes the SendDoctoQB setting as a bit on every change of the checkbox, including changes
    ''' made in code.
    ''' </summary>
    Private Sub chkSendDocToQB_CheckedChanged(sender As Object, e As EventArgs) Handles chkSendDocToQB.CheckedChanged
        Try
            Dim b As Boolean = False
            If chkSendDocToQB.Checked Then b = True

            Dim sqlParms As New parms
            sqlParms.Add(New parm("SettingType", SqlDbType.NVarChar, "SendDoctoQB"))
            sqlParms.Add(New parm("SettingValue", SqlDbType.Bit, b))

            Dim rdr As IDataReader = eFAACT.GetData(DBName, "ef_companysettings_upd", sqlParms)
            rdr.Close()
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub


End Class
