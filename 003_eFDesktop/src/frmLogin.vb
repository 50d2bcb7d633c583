' Runs the login form: on load it restores remembered credentials and checks the desktop version
' against the support database, and the OK button chains credential checks before opening the main
' form. ValidLogin resolves a customer from the PIN, ValidUser checks username and password and
' fills the employee fields, loginauthenticated runs optional two-factor sign-in, and
' ValidateProductCode checks the product code and customer access. Customer and product settings
' pass between these steps through registry values such as SwitchCustID, CustomerID and
' ProductCode rather than through parameters. Option Compare Text makes the =, <> and > string
' comparisons here case-insensitive, including the version check and the use2fa_nav test.
Option Compare Text
Imports System.ServiceModel

Public Class frmLogin

    Public PIN As String = Nothing
    Public ef_companyname As String = Nothing
    Public use2fa_nav As String = Nothing
    ''' <summary>
    ''' Reset to True at the start of each ValidLogin and cleared by every failure path there; btnOK
    ''' reads it after ValidLogin returns.
    ''' </summary>
    Private OKtoContinue As Boolean = True

    ''' <summary>
    ''' Starts True and is set False only by VersionOK, when the version differs and both the
    ''' release date and the required install date have passed.
    ''' </summary>
    Public OKtoContinue_Version As Boolean = True


    Private Sub frmLogin_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Reads use "zalvilix"/"efaact" while later writes use "Zalvilix"/"eFAACT"; registry key
        ' names ignore case, so both reach the same keys. Empty when never saved.
        username.Text = fnDecrypt(GetSetting("zalvilix", "efaact", "Key1", ""))
        userPIN.Text = fnDecrypt(GetSetting("zalvilix", "efaact", "Key3", ""))
        efversion.Text = "eFAACT version " & Application.ProductVersion
        VersionOK()
        ' Comparing with > "" is true for any non-empty text, so both remembered values must exist
        ' before Remember me is ticked and focus moves to the password box.
        If username.Text > "" And userPIN.Text > "" Then
            chkrememberme.Checked = True
            Me.ActiveControl = Me.userpswd
        End If
    End Sub
    Private Sub VersionOK()
        OKtoContinue = True
        Dim p As zalvilix.web.package.parms
        Dim o As zalvilix.web.package.parm
        Dim i As System.Data.IDataReader
        Dim x As Exception = Nothing
        Dim Version As String = Nothing
        Dim ReleaseDate As Date = Nothing
        Dim ReqInstallDate As Date = Nothing
        Dim LocalCustID As String = GetSetting("zalvilix", "efaact", "SwitchCustID", "")
        ' Seeds SwitchCustID with 0 on first run so it is never blank when read later.
        If LocalCustID = "" Then SaveSetting("zalvilix", "efaact", "SwitchCustID", 0)
        Dim TodaysDate As Date = Now
        p = New zalvilix.web.package.parms
        i = eFAACT.GetData("eFAACTSupport", "ef_efaactdesktopversion_get", p)
        ' If several rows come back, the last row's values win.
        Do While i.Read
            Version = i.GetValue(i.GetOrdinal("ProductVersion"))
            ReleaseDate = i.GetValue(i.GetOrdinal("ReleaseDate"))
            ReqInstallDate = i.GetValue(i.GetOrdinal("RequiredInstallDate"))
            UpdateLink = i.GetValue(i.GetOrdinal("UpdateLink"))
        Loop
        i.Close()
        p.Clear()
        ' If no row is returned, Version stays Nothing, which compares as empty text, and both
        ' dates stay at Date's minimum value, so the expired-grace branch below is taken.
        If Application.ProductVersion <> Version Then
            ' Example: a release date last week with a required date yesterday gives the expired
            ' message; a release date last week with a required date next month falls to the
            ' ElseIf warning; a release date tomorrow shows nothing.
            If ReleaseDate.Date <= TodaysDate.Date And ReqInstallDate.Date <= TodaysDate.Date Then
                OKtoContinue_Version = False
                updatemsg.Visible = True
                updatemsg.Text = "Grace period has expired for a required eFAACT update.  After login, download the latest update for the Release Notes link."
            ElseIf Not ReleaseDate.Date > TodaysDate.Date Then
                updatemsg.Visible = True
                updatemsg.Text = "Apply required eFAACT update before " & ReqInstallDate.ToLongDateString & "." & vbCrLf & "After login, click Release Notes to download the latest update."
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs the checks in order: PIN to customer ID, then ValidUser (credentials and two-factor),
    ''' then ValidateProductCode for that customer; any failure sets OKtoContinue False and puts a
    ''' message in msgbox.
    ''' </summary>
    Private Function ValidLogin() As Boolean
        Dim passed As Boolean = False
        Dim p As zalvilix.web.package.parms
        Dim i As System.Data.IDataReader
        Dim x As Exception = Nothing
        OKtoContinue = True
        p = New zalvilix.web.package.parms
        Try
            With p
                .Add(New zalvilix.web.package.parm("PIN", SqlDbType.NVarChar, userPIN.Text))
            End With
            Dim lCustomerID As Integer = 0
            i = eFAACT.GetData("eFAACTSupport", "ef_customeridfromlogincreds_get", p)
            ' Every returned row overwrites SwitchCustID, so the last CustomerID wins; with no
            ' rows lCustomerID stays 0 and is still passed on.
            Do While i.Read
                lCustomerID = i.GetValue(i.GetOrdinal("CustomerID"))
                SaveSetting("zalvilix", "efaact", "SwitchCustID", lCustomerID)
            Loop
            i.Close()
            p.Clear()

            If ValidUser() Then
                ' In a single-line If, everything after Else on this line belongs to the Else
                ' branch, so a failed product check clears both PIN and password and blocks
                ' continuing.
                If ValidateProductCode(lCustomerID) Then passed = True Else passed = False : OKtoContinue = False : msgbox.Text = "Not authorized to access customer " & userPIN.Text & ", please try again." : userpswd.Text = Nothing : userPIN.Text = Nothing
            Else
                passed = False : OKtoContinue = False : msgbox.Text = "Invalid username or password, please try again." : userpswd.Text = Nothing
            End If

        Catch ex As Exception
            ' Any exception from the lookups, including a column read error inside ValidUser,
            ' lands here with the generic credentials message and is reported through
            ' SubErrHandler.
            passed = False : OKtoContinue = False : msgbox.Text = "Invalid username or password, please try again." : userpswd.Text = Nothing
            SubErrHandler(ex.Message, 0, ex.Source, "", MessageBoxIcon.Hand, True, True)
        End Try

        Return passed
    End Function
    ''' <summary>
    ''' Filled from the last row of ValidUser's query; the contact fields are handed to frm2fa and
    ''' EmployeeListID scopes ValidateProcess.
    ''' </summary>
    Public EmployeeListID As String = Nothing
    Public EmployeeMobileNumber As String = String.Empty
    Public EmployeeMobileProvider As String = String.Empty
    Public Employeeemail As String = String.Empty
    Public twofa_code As String = String.Empty
    ''' <summary>
    ''' Any row returned for the username and password marks the user valid; the two-factor step and
    ''' the remember-me save run only after that.
    ''' </summary>
    Private Function ValidUser() As Boolean
        Dim passed As Boolean = False

        Dim p As zalvilix.web.package.parms
        Dim o As zalvilix.web.package.parm
        Dim i As System.Data.IDataReader
        Dim x As Exception = Nothing

        p = New zalvilix.web.package.parms
        With p
            .Add(New zalvilix.web.package.parm("eUserID", SqlDbType.NVarChar, username.Text))
            .Add(New zalvilix.web.package.parm("ePassword", SqlDbType.NVarChar, userpswd.Text))
        End With
        i = eFAACT.GetData(DBName, "ef_user_mobileandemail_get", p)
        Try
        Do While i.Read
            EmployeeListID = i.GetString(i.GetOrdinal("EmployeeListID"))
            ' GetString throws on a database null, so the mobile number and provider fall back to
            ' empty text; the other columns have no such fallback, and an exception there
            ' propagates to ValidLogin after Finally closes the reader.
            Try : EmployeeMobileNumber = i.GetString(i.GetOrdinal("MobileNumber")) : Catch ex As Exception : EmployeeMobileNumber = "" : End Try
            Try : EmployeeMobileProvider = i.GetString(i.GetOrdinal("mobile_provider")) : Catch ex As Exception : EmployeeMobileProvider = "" : End Try
            Employeeemail = i.GetString(i.GetOrdinal("emailAddr"))
            ef_companyname = i.GetString(i.GetOrdinal("ef_companyname"))
            use2fa_nav = i.GetString(i.GetOrdinal("use2fa_nav"))
            passed = True
            msgbox.Text = ""
        Loop
        Finally
            i.Close()
        End Try

        If passed <> True Then
            msgbox.Text = "Invalid username or password, please try again." : userpswd.Text = Nothing
        Else
            '  otherwise...perform two-factor authentication (if turned on for database)...
            If loginauthenticated() = True Then
                ' Credentials are remembered only after two-factor sign-in succeeds and before the
                ' product code check runs; an unticked box wipes the stored values.
                If chkrememberme.Checked = True Then
                    SaveSetting("Zalvilix", "eFAACT", "Key1", fnEncrypt(username.Text))
                    SaveSetting("Zalvilix", "eFAACT", "Key3", fnEncrypt(userPIN.Text))
                Else
                    SaveSetting("Zalvilix", "eFAACT", "Key1", "")
                    SaveSetting("Zalvilix", "eFAACT", "Key3", "")
                End If
            Else
                passed = False
            End If
        End If

        Return passed
    End Function
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' And (not AndAlso) evaluates left to right, so OKtoContinue is read after ValidLogin has
        ' updated it.
        If ValidLogin() And OKtoContinue Then
            frmMain.Show()
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Relies on EmployeeListID from a successful ValidUser; returns True as soon as any authorized
    ''' row matches ProcessID, and False when none does.
    ''' </summary>
    Public Function ValidateProcess(ProcessID As Integer) As Boolean
        Dim passed As Boolean = False
        Dim p As zalvilix.web.package.parms
        Dim o As zalvilix.web.package.parm
        Dim i As System.Data.IDataReader

        p = New zalvilix.web.package.parms
        With p
            .Add(New zalvilix.web.package.parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))
        End With
        i = eFAACT.GetData(DBName, "efsGetAuthorizedProcesses", p)
        Do While i.Read
            If ProcessID = i.GetValue(i.GetOrdinal("ProcessID")) Then : passed = True : Exit Do : End If
        Loop
        i.Close()
        Return passed
    End Function

    Private Function loginauthenticated() As Boolean
        Dim passed As Boolean = True
        ' use2fa_nav comes from ValidUser; any value other than "1" skips two-factor and passes.
        If use2fa_nav = "1" Then
            Me.Enabled = False
            frm2fa.twofaEmployeeListID = EmployeeListID
            frm2fa.twofaEmployeeMobileNumber = EmployeeMobileNumber
            frm2fa.twofaEmployeeMobileProvider = EmployeeMobileProvider
            frm2fa.twofaEmployeeemail = Employeeemail
            frm2fa.twofaCustID = GetSetting("zalvilix", "efaact", "SwitchCustID", "")
            With frm2fa
                .Show()
                .BringToFront()
            End With
            ' Pumps the message loop while this form is disabled, so the call returns only once
            ' frm2fa hides itself; its passed value is read before it is closed.
            Do
                My.Application.DoEvents()
            Loop While frm2fa.Visible
            Me.Enabled = True
            passed = frm2fa.passed
            frm2fa.Close()
        Else
            passed = True
        End If

        Return passed
    End Function

    ''' <summary>
    ''' The product code comes from the registry, then the company system table, then a prompt; the
    ''' return value depends only on the customer access check at the end.
    ''' </summary>
    Private Function ValidateProductCode(cpid As Integer) As Boolean
        Dim passed As Boolean = False
        Dim p As zalvilix.web.package.parms
        Dim o As zalvilix.web.package.parm
        Dim i As System.Data.IDataReader

        p = New zalvilix.web.package.parms
        Dim productcode As String = Nothing
        productcode = GetSetting("zalvilix", "efaact", "productcode", "")
        If productcode.Length = 0 Then
            productcode = FnGettblSystemValue("ProductRegistrationCode", "", "eFAACT")
            ' Saves whatever came back, even empty text, so an empty result leads to the prompt
            ' below.
            SaveSetting("zalvilix", "efaact", "productcode", productcode)
            If productcode.Length = 0 Then
                Cursor = Cursors.Default
                Do
                    productcode = InputBox("Please enter your product code.  Your product code can be found in the Company section of your eFAACT MyAccount web page.", "eFAACT", "", -1, -1)
                    ' An empty entry, including Cancel on InputBox, ends the whole application
                    ' through End.
                    If productcode.Length = 0 Then
                        MessageBox.Show("Your product code is required to continue...", "eFAACT", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        End
                    Else
                        ' Example: a 21-character code is rejected, the stored code is cleared and
                        ' the prompt repeats; a 22-character code is written to the company
                        ' settings and stored with cpid as CustomerID. Registry names ignore case,
                        ' so ProductCode and productcode are the same value.
                        If productcode.Length <> 22 Then
                            MessageBox.Show("The product code entered is invalid, access denied.", "eFAACT", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            SaveSetting("zalvilix", "efaact", "ProductCode", "")
                            passed = False
                        Else
                            With p
                                .Add(New zalvilix.web.package.parm("SettingType", SqlDbType.NVarChar, "ProductRegistrationCode"))
                                .Add(New zalvilix.web.package.parm("SettingValue", SqlDbType.NVarChar, productcode))
                            End With
                            i = eFAACT.GetData(DBName, "ef_companysettings_upd", p)
                            p.Clear()
                            SaveSetting("zalvilix", "efaact", "ProductCode", productcode)
                            SaveSetting("zalvilix", "efaact", "CustomerID", cpid)
                            passed = True
                            Exit Do
                        End If
                    End If
                Loop
                Cursor = Cursors.Default
            End If
        End If

        passed = False

        Dim validCustID As String = Nothing
        validCustID = GetSetting("zalvilix", "efaact", "customerid", "")
        ' A CustomerID already in the registry takes precedence over cpid; cpid is used and saved
        ' only when none is stored.
        If validCustID.Length = 0 Then
            validCustID = cpid
            SaveSetting("zalvilix", "efaact", "CustomerID", cpid)
        End If

        With p
            .Add(New zalvilix.web.package.parm("ProductCode", SqlDbType.NVarChar, productcode))
            .Add(New zalvilix.web.package.parm("customerid", SqlDbType.Int, validCustID))
        End With
        ' The passed flag from this loop is reset right after, so only HostProviderID carries
        ' forward from this call.
        i = eFAACT.GetData("eFAACTSupport", "ef_customer_validate", p)
        Do While i.Read
            passed = True
            HostProviderID = i.GetValue(i.GetOrdinal("HostProviderID"))
        Loop
        i.Close()
        p.Clear()
        passed = False

        With p
            .Add(New zalvilix.web.package.parm("CustomerID", SqlDbType.Int, validCustID))
            .Add(New zalvilix.web.package.parm("SwitchCustID", SqlDbType.NVarChar, userPIN.Text))
            .Add(New zalvilix.web.package.parm("username", SqlDbType.NVarChar, username.Text))
        End With
        ' Sends the PIN as SwitchCustID together with the username; any row grants access, stores
        ' the returned SwitchCustID and overwrites HostProviderID.
        i = eFAACT.GetData("eFAACTSupport", "ef_customeraccess_validate", p)
        Do While i.Read
            passed = True
            SaveSetting("zalvilix", "efaact", "SwitchCustID", i.GetValue(i.GetOrdinal("SwitchCustID")))
            HostProviderID = i.GetValue(i.GetOrdinal("HostProviderID"))
        Loop
        i.Close()

        Cursor = Cursors.Default
        Return passed
    End Function
End Class
