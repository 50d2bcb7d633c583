' Main menu shown after login, from which each button opens one task form and hides itself. Each
' opening handler puts the company name from frmLogin into the target form's header, shows that
' form, then hides this one. Load builds the header and release-notes link, then runs QBOSwitch
' and VersionCheck in that order, and each can disable menu buttons. Closing this form closes
' frmLogin too, so navigation uses Hide and only logout or the close box ends the session. Option
' Compare Text makes string comparisons here, such as the "1" setting test, case-insensitive.
Option Compare Text

Imports zalvilix.web
Imports zalvilix.web.package
Imports zalvilix.web.convert
Imports System.Windows.Forms


Public Class frmMain

    Private Sub btnSyncLists_Click(sender As Object, e As EventArgs) Handles btnSyncLists.Click
        Me.Cursor = Cursors.WaitCursor
        ' The menu is hidden, not closed, because closing it fires FormClosed and closes frmLogin.
        ' It is hidden first, as frmLists shows it again when it closes itself in Load.
        Me.Hide()
        With frmLists
            .FormHeader.Text = "eFAACT Sync Lists [" & frmLogin.ef_companyname & "]"

            .Show()
        End With
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub frmMain_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        MainHeader.Width = 938

        MainHeader.Text = "eFAACT Desktop  [" & frmLogin.ef_companyname & "]"

        ' A link set before Load runs is kept, and the default address is used only when none was
        ' set.
        If UpdateLink Is Nothing Then
            UpdateLink = "https://vendor-portal.example/releasenotes/efaactreleasenotes.htm"
        End If

        eFDUpdate.Text = "eFAACT release notes"

        ' "eFAACT release notes" is exactly 20 characters, so the link range from 0 with length 20
        ' makes the whole label clickable.
        eFDUpdate.Links.Add(0, 20, UpdateLink)

        ' The MDI client area is given the form's background colour so it matches the rest of the
        ' window.
        For Each c As Control In Controls
            If TypeOf c Is MdiClient Then
                c.BackColor = Me.BackColor
            End If
        Next

        ' QBOSwitch runs before VersionCheck, so when both apply, the version message overwrites
        ' the QuickBooks message and the Reports button is also disabled.
        QBOSwitch()

        VersionCheck()

    End Sub

    Private Sub frmMain_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        ' Only a real close reaches this handler, because the task buttons hide this form instead
        ' of closing it.
        frmLogin.Close()
    End Sub

    ''' <summary>
    ''' The target form is shown before this one is hidden, so there is no moment with no window on
    ''' screen.
    ''' </summary>
    Private Sub btnSendHours_Click(sender As Object, e As EventArgs) Handles btnSendHours.Click
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "eFAACT DESKTOP"
        With frmSendHours
            .FormHeader.Text = "eFAACT Send Hours [" & frmLogin.ef_companyname & "]"

            .Show()
        End With
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnSendExpenses_Click(sender As Object, e As EventArgs) Handles btnSendExpenses.Click
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "eFAACT DESKTOP"
        With frmSendExpenses
            .FormHeader.Text = "eFAACT Send Expenses [" & frmLogin.ef_companyname & "]"
            .Show()
        End With
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnReports_Click(sender As Object, e As EventArgs) Handles btnReports.Click
        Me.Cursor = Cursors.WaitCursor
        Me.Text = "eFAACT DESKTOP"
        ' Clears the earlier driver and Crystal Reports prompts, so each shows again only if its component is still missing.
        MsgLink.Visible = False
        MsgLink2.Visible = False
        ' For host provider 1015 the driver and Crystal Reports checks are skipped and reports
        ' open directly.
        If HostProviderID = 1015 Then
            With frmReports
                .FormHeader.Text = "eFAACT Desktop Reports [" & frmLogin.ef_companyname & "]"
                .Show()
            End With
            Me.Hide()
        ElseIf My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\MSOLEDBSQL", "InstalledVersion", Nothing) Is Nothing And My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Microsoft\MSOLEDBSQL19", "InstalledVersion", Nothing) Is Nothing Then
            Dim MyResult As MsgBoxResult
            Dim strMsg As String
            strMsg = "Microsoft Driver MSOLEDBSQL is required for viewing desktop reports.  See below to share download or click OK to start the installation." & vbCrLf & "https://vendor-portal.example/efd_msoledbsql/msoledbsql.msi "
            MyResult = MsgBox(strMsg, MsgBoxStyle.OkCancel, "eFAACT Desktop Reports - required Microsoft component")
            ' OK opens the installer address with the default handler. Cancel leaves a clickable
            ' link on the menu, and reports stay closed either way.
            If MyResult = MsgBoxResult.Ok Then
                System.Diagnostics.Process.Start("https://vendor-portal.example/efd_msoledbsql/msoledbsql.msi")
            Else
                MsgLink.Text = "Microsoft Driver MSOLEDBSQL is required for viewing desktop reports. Click to download compatible version."
                MsgLink.Visible = True
            End If
        ElseIf My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Wow6432Node\SAP BusinessObjects\Crystal Reports for .NET Framework 4.0\Crystal Reports", "CRRuntime32Version", Nothing) Is Nothing Then
            Dim MyResult As MsgBoxResult
            Dim strMsg As String
            strMsg = "Required Crystal Reports components are missing.  See below to share download or click OK to start the installation." & vbCrLf & "https://vendor-portal.example/eFD_crystalreports/CRRuntime.msi"
            MyResult = MsgBox(strMsg, MsgBoxStyle.OkCancel, "eFAACT Desktop Reports - required Crystal Reports component")
            If MyResult = MsgBoxResult.Ok Then
                System.Diagnostics.Process.Start("https://vendor-portal.example/eFD_crystalreports/CRRuntime.msi")
            Else
                MsgLink2.Text = "Crystal Reports is required for viewing desktop reports. Click to download compatible version."
                MsgLink2.Visible = True
            End If
        Else
            ' Reports open only when the driver and the Crystal Reports runtime are both present.
            With frmReports
                .FormHeader.Text = "eFAACT Desktop Reports [" & frmLogin.ef_companyname & "]"
                .Show()
            End With
            Me.Hide()
        End If
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btneFC_Click(sender As Object, e As EventArgs)
        Try
            Dim uri As String = "https://vendor-portal.example"
            Process.Start(uri)
        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, ex.StackTrace, MessageBoxIcon.Exclamation, True, True)
        End Try
    End Sub
    Private Sub btnProcessPeriod_Click(sender As Object, e As EventArgs) Handles btnProcessPeriod.Click
        Me.Cursor = Cursors.WaitCursor
        With frmProcessingSchedule
            .FormHeader.Text = "eFAACT Period Processing [" & frmLogin.ef_companyname & "]"
            .Show()
        End With
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnSendJE_Click(sender As Object, e As EventArgs) Handles btnSendJE.Click
        Me.Cursor = Cursors.WaitCursor
        With frmJournalEntry
            .FormHeader.Text = "eFAACT Journal Entries [" & frmLogin.ef_companyname & "]"
            .Show()
        End With
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub btnSendInvoices_Click(sender As Object, e As EventArgs) Handles btnSendInvoices.Click
        Me.Cursor = Cursors.WaitCursor
        With frmSendInvoices
            .FormHeader.Text = "eFAACT Send Invoices [" & frmLogin.ef_companyname & "]"
            .Show()
        End With

        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub SyncListsToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Me.Cursor = Cursors.WaitCursor
        With frmLists
            .Show()
        End With
        Me.Hide()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Reads company settings of type QuickBooksOnline through the ef_companysettings_get
    ''' procedure. Any row whose SettingValue is "1" disables the six QuickBooks Desktop buttons and
    ''' shows a notice. Reports and logout stay enabled.
    ''' </summary>
    Sub QBOSwitch()

        Dim qbo As Boolean = False

        Dim p As New parms
        Dim dr As IDataReader
        With p
            .Add(New parm("SettingType", SqlDbType.NVarChar, "QuickBooksOnline"))
        End With
        dr = eFAACT.GetData(DBName, "ef_companysettings_get", p)
        ' Every returned row is checked, so one matching row is enough to disable the buttons.
        ' Once disabled, they are not enabled again here.
        Do While dr.Read
            If dr.GetString(dr.GetOrdinal("SettingValue")) = "1" Then
                btnSyncLists.Enabled = False
                btnProcessPeriod.Enabled = False
                btnSendExpenses.Enabled = False
                btnSendHours.Enabled = False
                btnSendInvoices.Enabled = False
                btnSendJE.Enabled = False
                txtheadermsg.Text = "QuickBooks Online is active, QuickBooks Desktop integration features have been disabled."
                txtheadermsg.Visible = True
                txtheadermsg.ForeColor = Color.Blue
            End If
        Loop

        ' The reader is closed after the loop, which frees the data connection before Load goes
        ' on.
        dr.Close()

        ' DoEvents lets the disabled buttons and header text repaint before Load continues.
        My.Application.DoEvents()

    End Sub

    Sub VersionCheck()

        ' The flag is read from frmLogin, which must already have set it. When it is False, all
        ' seven task buttons including Reports are disabled, while logout and the release-notes
        ' link remain usable for updating.
        If frmLogin.OKtoContinue_Version = False Then
            btnSyncLists.Enabled = False
            btnProcessPeriod.Enabled = False
            btnSendExpenses.Enabled = False
            btnSendHours.Enabled = False
            btnSendInvoices.Enabled = False
            btnSendJE.Enabled = False
            btnReports.Enabled = False

            txtheadermsg.Text = "Grace period has expired for a required eFAACT update.  Open Release Notes below to download and apply the latest release."
            txtheadermsg.Visible = True
            txtheadermsg.ForeColor = Color.Blue

        End If

        My.Application.DoEvents()

    End Sub


    ''' <summary>
    ''' Closing here fires FormClosed, which also closes frmLogin and ends the session.
    ''' </summary>
    Private Sub btnlogout_Click_1(sender As Object, e As EventArgs) Handles btnlogout.Click
        Me.Close()
    End Sub

    Private Sub MsgLink_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles MsgLink.LinkClicked
        System.Diagnostics.Process.Start("https://vendor-portal.example/efd_msoledbsql/msoledbsql.msi")
    End Sub

    Private Sub MsgLink2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles MsgLink2.LinkClicked
        System.Diagnostics.Process.Start("https://vendor-portal.example/eFD_crystalreports/CRRuntime_32bit_13_0_34.msi")
    End Sub

    Private Sub eFDUpdate_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles eFDUpdate.LinkClicked
        ' Opens the same address that Load attached to the link, either the default or one set
        ' earlier.
        System.Diagnostics.Process.Start(UpdateLink)
    End Sub

End Class
