Imports System.Reflection
Imports eFDesktop
Imports Xunit

''' <summary>
''' The main menu behind the login, built as login leaves it (the default frmLogin holding the
''' user and company), with the sample data in the data stand-in.
''' </summary>
Public Class MainTests
    Implements IDisposable

    ''' <summary>The program's default instance of a form (My.Forms), the one the menu opens.</summary>
    Private Shared Function Screen(name As String) As Form
        Dim forms As Object = GetType(frmMain).Assembly.GetType("eFDesktop.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Return CType(forms.GetType().GetProperty(name).GetValue(forms), Form)
    End Function

    ''' <summary>The sample data with the given company settings; the menu shown with login's fields set (HostProviderID is set at login too).</summary>
    Private Shared Function ShowMenu(data As DataSet, hostProviderID As Integer, ParamArray settings() As String) As frmMain
        data.ReadXml("sample.xml", XmlReadMode.ReadSchema)
        data.Tables("ef_companysettings_get").Rows.Clear()
        For i = 0 To settings.Length - 1 Step 2
            data.Tables("ef_companysettings_get").Rows.Add(settings(i), settings(i + 1))
        Next
        Dim login As frmLogin = Screen("frmLogin")
        login.ef_companyname = "Sample Engineering Co."
        login.EmployeeListID = "80000001-1111"
        SaveSetting("zalvilix", "efaact", "Key1", "")
        SaveSetting("zalvilix", "efaact", "Key3", "")
        SaveSetting("zalvilix", "efaact", "SwitchCustID", "41")
        GetType(frmMain).Assembly.GetType("eFDesktop.modGlobal").GetField("HostProviderID").SetValue(Nothing, hostProviderID)
        Return Screen("frmMain")
    End Function

    ''' <summary>A designer field of the form (Friend in 003): a control or a tool-strip item.</summary>
    Private Shared Function Field(f As Form, name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    Private Shared ReadOnly Features As String() = {"btnSyncLists", "btnProcessPeriod", "btnSendExpenses", "btnSendHours", "btnSendInvoices", "btnSendJE"}

    <Fact>
    Public Sub QuickBooksOnlineSwitchesOffTheDesktopFeatures()
        Dim data As New DataSet
        Dim menu = ShowMenu(data, 0, "QuickBooksOnline", "1")
        Using standIn As New DataStandIn(data)
            menu.Show()
            Application.DoEvents()

            Assert.All(Features, Sub(b) Assert.False(CBool(Field(menu, b).Enabled), b))
            Assert.True(CBool(Field(menu, "btnReports").Enabled))
            Assert.Equal("QuickBooks Online is active, QuickBooks Desktop integration features have been disabled.", CStr(Field(menu, "txtheadermsg").Text))
            Dim asked = standIn.Calls().Rows.Cast(Of DataRow)().Single(Function(r) r("procedure") = "ef_companysettings_get")
            Assert.Equal({"eFAACT", "SettingType=QuickBooksOnline"}, {asked("database"), asked("parameters")})
        End Using
    End Sub

    ''' <summary>
    ''' The support database gives no current version (the vendor's server is not rebuilt), so the
    ''' login's update check finds the grace period over and the menu disables every feature.
    ''' </summary>
    <Fact>
    Public Sub UpdateGateDisablesEveryFeatureButLogout()
        Dim data As New DataSet
        Dim menu = ShowMenu(data, 0, "QuickBooksOnline", "0")
        Using standIn As New DataStandIn(data)
            Dim login As frmLogin = Screen("frmLogin")
            login.Show()
            Application.DoEvents()
            Assert.False(login.OKtoContinue_Version)
            login.Hide()
            menu.Show()
            Application.DoEvents()

            Assert.All(Features.Append("btnReports"), Sub(b) Assert.False(CBool(Field(menu, b).Enabled), b))
            Assert.True(CBool(Field(menu, "btnlogout").Enabled))
            Assert.StartsWith("Grace period has expired for a required eFAACT update.", CStr(Field(menu, "txtheadermsg").Text))
            Assert.Contains(standIn.Calls().Rows.Cast(Of DataRow)(), Function(r) r("database") & "." & r("procedure") = "eFAACTSupport.ef_efaactdesktopversion_get")
        End Using
    End Sub

    ''' <summary>Each button opens its screen (titled with the company) in place of the menu; closing it brings the menu back.</summary>
    <Fact>
    Public Sub EachButtonOpensItsScreen()
        Dim data As New DataSet
        Dim menu = ShowMenu(data, 1015, "QuickBooksOnline", "0", "BackPickupDays", "30", "CONOption", "1")
        Using standIn As New DataStandIn(data), dialogs As New Dialogs()
            menu.Show()
            Application.DoEvents()
            For Each opens In {({"btnSyncLists", "frmLists", "Sync Lists"}), ({"btnSendHours", "frmSendHours", "Send Hours"}),
                               ({"btnSendExpenses", "frmSendExpenses", "Send Expenses"}), ({"btnReports", "frmReports", "Desktop Reports"}),
                               ({"btnProcessPeriod", "frmProcessingSchedule", "Period Processing"}), ({"btnSendJE", "frmJournalEntry", "Journal Entries"}),
                               ({"btnSendInvoices", "frmSendInvoices", "Send Invoices"})}
                Field(menu, opens(0)).PerformClick()
                Application.DoEvents()
                Dim opened = Screen(opens(1))
                Assert.True(opened.Visible, opens(1))
                Assert.False(menu.Visible, opens(1))
                Assert.Equal("eFAACT " & opens(2) & " [Sample Engineering Co.]", CStr(Field(opened, "FormHeader").Text))
                opened.Close()
                Application.DoEvents()
                Assert.True(menu.Visible, opens(1))
            Next
        End Using
    End Sub

    ''' <summary>Without the SQL Server driver (no machine registry here) Reports offers its download instead of opening.</summary>
    <Fact>
    Public Sub ReportsWithoutTheDatabaseDriverOffersItsDownload()
        Dim data As New DataSet
        Dim menu = ShowMenu(data, 0, "QuickBooksOnline", "0")
        Using standIn As New DataStandIn(data), dialogs As New Dialogs("Cancel")
            menu.Show()
            Application.DoEvents()
            Field(menu, "btnReports").PerformClick()
            Application.DoEvents()

            Assert.StartsWith("Microsoft Driver MSOLEDBSQL is required for viewing desktop reports.", dialogs.Shown.Single())
            Dim link = Field(menu, "MsgLink")
            Assert.True(CBool(link.Visible))
            Assert.Equal("Microsoft Driver MSOLEDBSQL is required for viewing desktop reports. Click to download compatible version.", CStr(link.Text))
            Assert.True(menu.Visible)
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) TypeOf f Is frmReports)
        End Using
    End Sub

    <Fact>
    Public Sub LogoutClosesTheMenuAndTheLogin()
        Dim data As New DataSet
        Dim menu = ShowMenu(data, 0, "QuickBooksOnline", "0")
        Using standIn As New DataStandIn(data)
            Dim login As frmLogin = Screen("frmLogin")
            login.Show()
            login.Hide()
            menu.Show()
            Application.DoEvents()
            Field(menu, "btnlogout").PerformClick()
            Application.DoEvents()

            Assert.True(menu.IsDisposed)
            Assert.True(login.IsDisposed)
        End Using
    End Sub

    ''' <summary>Every form a test left open goes, and the default instances with it.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            f.Dispose()
        Next
        Screen("frmLogin").Dispose()
        Screen("frmMain").Dispose()
        Application.DoEvents()
    End Sub

End Class
