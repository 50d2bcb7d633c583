' Runs QuickBooks list imports through one shared eFQBI_ProcessList and reports the outcome on
' this form. Each of the three sync buttons disables the controls, resets the list's result
' fields, sets Rtirequesttype (Nothing for the full run, otherwise a single query), calls
' QBRequests synchronously, then reads Exception, ActionCancelled and QBInterface.QBConnectError
' to choose a status message. During the run the Status event updates the label and progress bar.
' The inactive checkbox saves a company setting and copies the flag onto the process list before
' the next run. Option Compare Text makes the string comparisons and Like matches below
' case-insensitive.
Option Compare Text

Imports eFD_QBHandler
Imports zalvilix.web.package
Imports System.ComponentModel


Public Class frmLists
    Public WithEvents QBProcessList As New eFQBI_ProcessList

    ''' <summary>
    ''' Field initializers run in order, so QBProcessList already exists here and this field refers
    ''' to the interface object the process list itself uses, which is where QBConnectError is read
    ''' after a run.
    ''' </summary>
    Public WithEvents QBInterface As QBInterfaceActivity = QBProcessList.QBInterface

    ''' <summary>
    ''' Holds the last exception caught while saving the inactive setting.
    ''' </summary>
    Private Exception As Exception
    ''' <summary>
    ''' Passed to frmLogin.ValidateProcess on load to check that the user may open this form.
    ''' </summary>
    Public processid As Integer = 1
    ''' <summary>
    ''' Set only after the user confirms the warning, and copied to QBProcessList.IncludeInactive on
    ''' every checkbox change.
    ''' </summary>
    Public IncludeInactive As Boolean = False

    ''' <summary>
    ''' Full sync. Clears Rtirequesttype, which a single-list button may have left set, so
    ''' QBRequests runs the full import.
    ''' </summary>
    Public Sub btnLists_Click(sender As Object, e As EventArgs) Handles btnLists.Click

        StatusMsg.Text = "Synchronizing QuickBooks Lists..."
        Me.Cursor = Cursors.WaitCursor
        btnmenuClose.Enabled = False
        PBarImport.Value = 0
        PBarImport.Visible = True
        btnLists.Enabled = False
        btnCustJobOnly.Enabled = False
        btnEmployeesOnly.Enabled = False
        StatusMsg.ForeColor = Color.Teal
        PBarImport.Step = 3
        Dim errmsg As String = Nothing

        ' These fields are read after QBRequests returns to choose the message, so values left by
        ' an earlier run must be cleared first or a clean run would still report the old failure.
        QBProcessList.ActionCancelled = Nothing
        QBProcessList.Exception = Nothing
        QBProcessList.Rtirequesttype = Nothing
        ' Runs on the UI thread; the form repaints only through DoEvents in Lists_Status, which is
        ' why the buttons are disabled above to keep a second sync from starting.
        QBProcessList.QBRequests()
        ' Success needs all three: no exception, no cancel text and no connect error.
        If QBProcessList.Exception Is Nothing And
            QBProcessList.ActionCancelled Is Nothing And
            Not QBInterface.QBConnectError = True Then
            StatusMsg.Text = "QuickBooks Import Complete."
        Else
            ' bCancel is set on every failure path.
            bCancel = True
            If QBProcessList.ActionCancelled IsNot Nothing Or
                QBInterface.QBConnectError = True Then
                If QBInterface.QBConnectError = True Or
                    QBProcessList.ActionCancelled Like "*Could not start QuickBooks*" Then
                    StatusMsg.Text = "Could not connect to QuickBooks, ensure your company file is opened. "
                Else
                    ' Any other cancel text is shown in upper case after the fixed prefix.
                    StatusMsg.Text = "Sync Lists cancelled during the " & UCase(QBProcessList.ActionCancelled)
                    eFCheckup.Visible = True
                End If
                StatusMsg.ForeColor = Color.DarkRed
            Else
                ' Reached when only Exception is set: the run was neither cancelled nor blocked by
                ' a connection error.
                StatusMsg.Text = "QuickBooks Import completed with errors, review eF Checkup messages.  If no critical messages then zip and attach the eFQBI.log file located in your Documents folder."
                eFCheckup.Visible = True
            End If

        End If
        ' Restores the cursor and controls on both the success and failure paths.
        Me.Cursor = Cursors.Default
        PBarImport.Visible = False
        btnmenuClose.Enabled = True
        btnLists.Enabled = True
        btnCustJobOnly.Enabled = True
        btnEmployeesOnly.Enabled = True

    End Sub

    Private Sub HelpURL_Click(sender As Object, e As EventArgs) Handles HelpURL.Click
        ' Opens entry 1 of HelpLink with the shell's default handler.
        System.Diagnostics.Process.Start(HelpLink(1))
    End Sub
    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub
    Private Sub frmLists_Load(sender As Object, e As EventArgs) Handles Me.Load
        txtheader.Text = "Click Start Sync to import QuickBooks lists, this includes items such as Accounts, Customer Jobs, Employees, and all Items types."
        PBarImport.Visible = False
        eFCheckup.Visible = False
        chkinactive.Visible = True
        ' On failure the message is shown on the main form, and closing here raises
        ' frmLists_Closing, which shows frmMain again.
        If Not frmLogin.ValidateProcess(processid) Then
            frmMain.txtheadermsg.Text = "Not authorized, see your eFAACT Administrator."
            frmMain.txtheadermsg.ForeColor = Color.Blue
            Me.Close()
        End If

    End Sub
    Private Sub Lists_Status(ByVal Status As String) Handles QBProcessList.Status
        ' The bar steps only when the first three characters change, so successive messages for
        ' one phase do not advance it; for example "Importing Accounts 10" after "Importing
        ' Accounts 5" share the prefix "Imp" and add no step.
        If Mid(StatusMsg.Text, 1, 3) <> Mid(Status, 1, 3) Then PBarImport.PerformStep()
        StatusMsg.Text = Status
        ' Lets the label repaint while QBRequests is still running on this thread.
        My.Application.DoEvents()
    End Sub
    Private Sub eFCheckup_LinkClicked(ByVal sender As Object, ByVal e As LinkLabelLinkClickedEventArgs) Handles eFCheckup.LinkClicked
        'open the eFCheckup portal list
        System.Diagnostics.Process.Start("https://checkup.example/#/efcheckup/qbsynclists")
    End Sub

    Private Sub frmLists_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        ' Runs on every close, including the close from an unauthorized load, so the main form
        ' always reappears.
        frmMain.Show()

    End Sub
    Private Sub btnmenuClose_Click(sender As Object, e As EventArgs) Handles btnmenuClose.Click
        Me.Close()

    End Sub
    Private Sub chkinactive_CheckedChanged(sender As Object, e As EventArgs) Handles chkinactive.CheckedChanged
        Dim warning As String = Nothing
        Dim answer As MsgBoxResult
        If chkinactive.Checked = True Then
            ' Start Sync stays disabled while the warning box is open.
            btnLists.Enabled = False
            warning = "This option imports the INACTIVE entries from all QuickBooks lists and is usually applicable only during an initial eFAACT implementation." & vbNewLine & vbNewLine &
                "If uncertain, click CANCEL."
            answer = MsgBox(warning, vbOKCancel, "eFAACT - QuickBooks Sync Lists")
            If answer = MsgBoxResult.Ok Then  'turn on inactive imports
                IncludeInactive = True
                SetInactiveSetting(IncludeInactive)
            Else  ' turn off the check box
                ' Unchecking raises CheckedChanged again, which runs the Else branch, so
                ' IncludeInactive becomes False and the setting is saved as False before control
                ' returns here and re-enables Start Sync.
                chkinactive.Checked = False
            End If
            btnLists.Enabled = True
        Else  'turn off inactive imports
            IncludeInactive = False
            SetInactiveSetting(IncludeInactive)
        End If
        ' Runs on every change, so the next QBRequests uses the current choice.
        QBProcessList.IncludeInactive = IncludeInactive
    End Sub
    Private Sub SetInactiveSetting(IncludeInactive As Boolean)
        Try

            Dim parms As New parms

            With parms
                .Add(New parm("SettingType", SqlDbType.NVarChar, "SyncInactive"))
                ' The Boolean is sent as its string form, "True" or "False", under a Bit type.
                .Add(New parm("SettingValue", SqlDbType.Bit, CStr(IncludeInactive)))
            End With
            Dim dr As IDataReader
            ' The reader is closed at once; nothing is read back from the update.
            dr = eFAACT.GetData(DBName, "ef_companysettings_upd", parms)
            dr.Close()
        Catch ex As Exception
            Exception = ex
            ' A failed save is shown as a warning and not rethrown.
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Warning, True, True)
            IncludeInactive = False
        End Try

    End Sub
    ''' <summary>
    ''' Reads the QBUnsubscribed setting; for each row whose value is "0" it launches the subscriber
    ''' program from Program Files and then writes "1", so a later call finds "1" and skips the
    ''' launch.
    ''' </summary>
    Private Sub UnsubscribeQBevents()

        Dim parms As New parms
        With parms
            .Add(New parm("SettingType", SqlDbType.NVarChar, "QBUnsubscribed"))
        End With
        Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_companysettings_get", parms)

        While dr.Read
            If dr.GetString(dr.GetOrdinal("SettingValue")) = "0" Then
                Dim programfiles As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ProgramFiles)
                ' The path is wrapped in quotes because the Program Files folder contains spaces.
                Dim programname As String = """" & programfiles & "\Zalvilix Technologies\eFAACT Desktop\eFQBI_Subscriber.exe" & """"
                Try
                    Process.Start(programname)
                    ' let eFqbi_subscriber unhook the QB event handlers
                    ' update the setting to true so eFQBI_subscriber runs only once
                    parms.Clear()
                    With parms
                        .Add(New parm("SettingType", SqlDbType.NVarChar, "QBUnsubscribed"))
                        .Add(New parm("SettingValue", SqlDbType.NVarChar, "1"))
                    End With
                    Dim dr1 As IDataReader
                    dr1 = eFAACT.GetData(DBName, "ef_companysettings_upd", parms)
                    dr1.Close()
                Catch ex As Exception
                    ' If the launch or the update fails, the setting stays "0", so a later call
                    ' tries the launch again.
                    SubErrHandler("The QuickBooks unsubscribe did not complete.  " & ex.Message, 0, ex.Source, "", MessageBoxIcon.Warning, False, True)
                End Try
            End If
        End While
        dr.Close()
    End Sub

    ''' <summary>
    ''' Same flow as the full sync, limited to the customer query.
    ''' </summary>
    Private Sub btnCustJobOnly_Click(sender As Object, e As EventArgs) Handles btnCustJobOnly.Click

        StatusMsg.Text = "Synchronizing QuickBooks Customer Jobs..."
        Me.Cursor = Cursors.WaitCursor
        btnmenuClose.Enabled = False
        PBarImport.Value = 0
        PBarImport.Visible = True
        btnLists.Enabled = False
        btnCustJobOnly.Enabled = False
        btnEmployeesOnly.Enabled = False
        StatusMsg.ForeColor = Color.Teal
        PBarImport.Step = 3
        Dim errmsg As String = Nothing

        QBProcessList.ActionCancelled = Nothing
        QBProcessList.Exception = Nothing
        ' This value stays on QBProcessList after the run; the full sync button clears it before
        ' its own run.
        QBProcessList.Rtirequesttype = "CustomerQuery"
        QBProcessList.QBRequests()
        If QBProcessList.Exception Is Nothing And
            QBProcessList.ActionCancelled Is Nothing And
            Not QBInterface.QBConnectError = True Then
            StatusMsg.Text = "QuickBooks Customer Job  Import Complete."
        Else
            bCancel = True
            If QBProcessList.ActionCancelled IsNot Nothing Or
                QBInterface.QBConnectError = True Then
                If QBInterface.QBConnectError = True Or
                    QBProcessList.ActionCancelled Like "*Could not start QuickBooks*" Then
                    StatusMsg.Text = "Could not connect to QuickBooks, ensure your company file is opened. "
                Else
                    StatusMsg.Text = "Sync Lists cancelled during the " & UCase(QBProcessList.ActionCancelled)
                    eFCheckup.Visible = True
                End If
                StatusMsg.ForeColor = Color.DarkRed
            Else
                StatusMsg.Text = "QuickBooks Import completed with errors, review eF Checkup messages.  If no critical messages then zip and attach the eFQBI.log file located in your Documents folder."
                eFCheckup.Visible = True
            End If

        End If
        Me.Cursor = Cursors.Default
        PBarImport.Visible = False
        btnmenuClose.Enabled = True
        btnLists.Enabled = True
        btnCustJobOnly.Enabled = True
        btnEmployeesOnly.Enabled = True
    End Sub

    ''' <summary>
    ''' Same flow as the full sync, limited to the employee query.
    ''' </summary>
    Private Sub btnEmployeesOnly_Click(sender As Object, e As EventArgs) Handles btnEmployeesOnly.Click
        StatusMsg.Text = "Synchronizing QuickBooks Employees..."
        Me.Cursor = Cursors.WaitCursor
        btnmenuClose.Enabled = False
        PBarImport.Value = 0
        PBarImport.Visible = True
        btnLists.Enabled = False
        btnCustJobOnly.Enabled = False
        btnEmployeesOnly.Enabled = False
        StatusMsg.ForeColor = Color.Teal
        PBarImport.Step = 3
        Dim errmsg As String = Nothing

        QBProcessList.ActionCancelled = Nothing
        QBProcessList.Exception = Nothing
        ' Like the customer run, this leaves Rtirequesttype set until the next button sets it
        ' again.
        QBProcessList.Rtirequesttype = "EmployeeQuery"
        QBProcessList.QBRequests()
        If QBProcessList.Exception Is Nothing And
            QBProcessList.ActionCancelled Is Nothing And
            Not QBInterface.QBConnectError = True Then
            StatusMsg.Text = "Employee  Import Complete."
        Else
            bCancel = True
            If QBProcessList.ActionCancelled IsNot Nothing Or
                QBInterface.QBConnectError = True Then
                If QBInterface.QBConnectError = True Or
                    QBProcessList.ActionCancelled Like "*Could not start QuickBooks*" Then
                    StatusMsg.Text = "Could not connect to QuickBooks, ensure your company file is opened. "
                Else
                    StatusMsg.Text = "Sync Lists cancelled during the " & UCase(QBProcessList.ActionCancelled)
                    eFCheckup.Visible = True
                End If
                StatusMsg.ForeColor = Color.DarkRed
            Else
                StatusMsg.Text = "QuickBooks Import completed with errors, review eF Checkup messages.  If no critical messages then zip and attach the eFQBI.log file located in your Documents folder."
                eFCheckup.Visible = True
            End If

        End If
        Me.Cursor = Cursors.Default
        PBarImport.Visible = False
        btnmenuClose.Enabled = True
        btnLists.Enabled = True
        btnCustJobOnly.Enabled = True
        btnEmployeesOnly.Enabled = True

    End Sub
End Class
