Imports eFDesktop
Imports Xunit

Public Class LoginTests

    ''' <summary>
    ''' A known user with the right password still gets no further than the licence check: the
    ''' vendor's licensing server (support database) answers no rows, so the login stays on its
    ''' form with the customer refusal.
    ''' </summary>
    <Fact>
    Public Sub LoginIsRefusedByTheLicenceCheck()
        Dim data As New DataSet("zalvilixdata")
        DataStandIn.Table(data, "ef_user_mobileandemail_get", "eUserID", GetType(String), "ePassword", GetType(String), "EmployeeListID", GetType(String),
            "emailAddr", GetType(String), "ef_companyname", GetType(String), "use2fa_nav", GetType(String)).Rows.Add("demo", "demo", "80000001-1111", "demo@example.com", "Sample Engineering Co.", "0")
        DataStandIn.Table(data, "efsGettblSystem", "Type", GetType(String), "Value", GetType(String)).Rows.Add("ProductRegistrationCode", "NOT-A-PRODUCT-CODE")
        Using standIn As New DataStandIn(data), dialogs As New Dialogs()
            ' Remembered credentials are read through fnDecrypt at load; none are remembered here.
            SaveSetting("zalvilix", "efaact", "Key1", "")
            SaveSetting("zalvilix", "efaact", "Key3", "")
            Using login As New frmLogin
                login.Show()
                login.Controls("username").Text = "demo"
                login.Controls("userpswd").Text = "demo"
                login.Controls("userPIN").Text = "1234"
                CType(login.Controls("btnOK"), Button).PerformClick()
                Application.DoEvents()

                Assert.Equal("Not authorized to access customer 1234, please try again.", login.Controls("msgbox").Text)
                Assert.True(login.Visible)
                Assert.Equal("demo", login.Controls("username").Text)
                Assert.Equal("", login.Controls("userpswd").Text)
                Dim calls = standIn.Calls().Rows.Cast(Of DataRow)().Select(Function(r) r("database") & "." & r("procedure")).ToList()
                Assert.Contains("eFAACT.ef_user_mobileandemail_get", calls)
                Assert.Equal("eFAACTSupport.ef_customeraccess_validate", calls.Last())
                Assert.Empty(dialogs.Shown)
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' A wrong password, or an empty user name beside a right password, gets the bad-credentials
    ''' message and nothing is asked after the user lookup: the password is cleared, the user name
    ''' and PIN stay.
    ''' </summary>
    <Fact>
    Public Sub BadPasswordAndEmptyUserNameAreRefused()
        Dim data As New DataSet("zalvilixdata")
        DataStandIn.Table(data, "ef_user_mobileandemail_get", "eUserID", GetType(String), "ePassword", GetType(String), "EmployeeListID", GetType(String),
            "emailAddr", GetType(String), "ef_companyname", GetType(String), "use2fa_nav", GetType(String)).Rows.Add("demo", "demo", "80000001-1111", "demo@example.com", "Sample Engineering Co.", "0")
        Using standIn As New DataStandIn(data), dialogs As New Dialogs()
            SaveSetting("zalvilix", "efaact", "Key1", "")
            SaveSetting("zalvilix", "efaact", "Key3", "")
            Using login As New frmLogin
                login.Show()
                For Each typed In {({"demo", "wrong"}), ({"", "demo"})}
                    login.Controls("username").Text = typed(0)
                    login.Controls("userpswd").Text = typed(1)
                    login.Controls("userPIN").Text = "1234"
                    CType(login.Controls("btnOK"), Button).PerformClick()
                    Application.DoEvents()

                    Assert.Equal("Invalid username or password, please try again.", login.Controls("msgbox").Text)
                    Assert.Equal({typed(0), "", "1234"}, {login.Controls("username").Text, login.Controls("userpswd").Text, login.Controls("userPIN").Text})
                    Assert.True(login.Visible)
                Next
                Dim calls = standIn.Calls().Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("procedure"))).ToList()
                Assert.Equal(2, calls.Where(Function(c) c = "ef_user_mobileandemail_get").Count())
                Assert.Equal("ef_user_mobileandemail_get", calls.Last())
                Assert.Empty(dialogs.Shown)
            End Using
        End Using
    End Sub

End Class
