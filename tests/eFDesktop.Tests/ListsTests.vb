Imports System.Reflection
Imports eFDesktop
Imports Xunit
Imports eFDesktop.Tests.QBTestCompany

''' <summary>
''' Sync Lists (frmLists) behind the login, as the menu opens it, against a copy of the QuickBooks
''' stand-in's company and the data stand-in with the sample data: what each button sends to the
''' company file and hands on to the database, and how a refused connect is reported.
''' </summary>
Public Class ListsTests
    Implements IDisposable

    ''' <summary>The lists screen (the program's default instance) shown for the sample user, as the menu opens it.</summary>
    Private Shared Function ShowLists() As Form
        ProcessingScheduleTests.Program("frmLogin").EmployeeListID = "80000001-1111"
        Dim lists As Form = ProcessingScheduleTests.Program("frmLists")
        lists.Show()
        Application.DoEvents()
        Return lists
    End Function

    Private Shared Function Field(f As Form, name As String) As Object
        Return f.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)
    End Function

    ''' <summary>The lists (QBElement) handed to the database, in order.</summary>
    Private Shared Function Imported(service As DataStandIn) As List(Of String)
        Return CallsTo(service, "ef_qbi_processqbresponse").Select(Function(p) p("QBElement")).ToList()
    End Function

    Private Shared Function EmployeesImported(service As DataStandIn) As List(Of String)
        Dim response = CallsTo(service, "ef_qbi_processqbresponse").Last(Function(p) p("QBElement") = "EmployeeQuery")("QBXMLResponse")
        Return XDocument.Parse(response).Descendants("EmployeeRet").Select(Function(e) e.Element("Name").Value).ToList()
    End Function

    ''' <summary>Start Full Sync imports every list, also after a single-list sync on the same screen.</summary>
    <Fact>
    Public Sub FullSyncImportsEveryList()
        Using qb As New QBTestCompany(), service As New DataStandIn(ProcessingScheduleTests.Sample())
            Dim lists = ShowLists()
            Field(lists, "btnCustJobOnly").PerformClick()
            Dim before = Imported(service).Count
            Field(lists, "btnLists").PerformClick()
            Application.DoEvents()

            Assert.Equal("QuickBooks Import Complete.", CStr(Field(lists, "StatusMsg").Text))
            Assert.Equal({"CompanyQuery", "PreferencesQuery", "AccountQuery", "ItemOtherQuery", "ClassQuery", "VendorQuery", "PriceLevelQuery",
                          "ItemServiceQuery", "ItemInventoryQuery", "ItemInventoryAssemblyQuery", "ItemNonInventoryQuery", "ItemFixedAssetQuery",
                          "PayrollItemWageQuery", "PayrollItemNonWageQuery", "CustomerQuery", "EmployeeQuery"}, Imported(service).Skip(before))
            Assert.Equal({"Dana Ortiz", "Lee Chen"}, EmployeesImported(service))
            Assert.True(CBool(Field(lists, "btnLists").Enabled))
        End Using
    End Sub

    <Fact>
    Public Sub CustomerJobsOnlyImportsTheCustomerList()
        Using qb As New QBTestCompany(), service As New DataStandIn(ProcessingScheduleTests.Sample())
            Dim lists = ShowLists()
            Field(lists, "btnCustJobOnly").PerformClick()
            Application.DoEvents()

            Assert.Equal("QuickBooks Customer Job  Import Complete.", CStr(Field(lists, "StatusMsg").Text))
            Assert.Equal({"CompanyQuery", "CustomerQuery"}, Imported(service))
            Dim customers = XDocument.Parse(CallsTo(service, "ef_qbi_processqbresponse")(1)("QBXMLResponse")).Descendants("CustomerRet")
            Assert.Equal(qb.Entries("Customer").Count, customers.Count())
        End Using
    End Sub

    <Fact>
    Public Sub EmployeesOnlyImportsTheEmployeeList()
        Using qb As New QBTestCompany(), service As New DataStandIn(ProcessingScheduleTests.Sample())
            Dim lists = ShowLists()
            Field(lists, "btnEmployeesOnly").PerformClick()
            Application.DoEvents()

            Assert.Equal("Employee  Import Complete.", CStr(Field(lists, "StatusMsg").Text))
            Assert.Equal({"CompanyQuery", "EmployeeQuery"}, Imported(service))
            Assert.Equal({"Dana Ortiz", "Lee Chen"}, EmployeesImported(service))
        End Using
    End Sub

    ''' <summary>
    ''' Ticking Include inactive asks first: Cancel unticks it and stores False; OK stores True, and
    ''' the next sync brings the inactive employee too.
    ''' </summary>
    <Fact>
    Public Sub IncludeInactiveIsAskedStoredAndImportsInactiveEntries()
        Using qb As New QBTestCompany(), service As New DataStandIn(ProcessingScheduleTests.Sample()), dialogs As New Dialogs("Cancel", "OK")
            Dim lists = ShowLists()
            Dim inactive = Field(lists, "chkinactive")
            inactive.Checked = True
            Application.DoEvents()
            Assert.False(CBool(inactive.Checked))
            inactive.Checked = True
            Application.DoEvents()
            Field(lists, "btnEmployeesOnly").PerformClick()
            Application.DoEvents()

            Assert.Equal(2, dialogs.Shown.Count)
            Assert.All(dialogs.Shown, Sub(s) Assert.StartsWith("This option imports the INACTIVE entries from all QuickBooks lists", s))
            Assert.Equal({"SyncInactive=False", "SyncInactive=True"}, CallsTo(service, "ef_companysettings_upd").Where(Function(p) p("SettingType") = "SyncInactive").Select(Function(p) "SyncInactive=" & p("SettingValue")))
            Assert.Equal({"Dana Ortiz", "Lee Chen", "Sam Reyes"}, EmployeesImported(service))
        End Using
    End Sub

    ''' <summary>With no company file open, the screen says it could not connect and imports nothing.</summary>
    <Fact>
    Public Sub AFailedConnectIsReported()
        Using qb As New QBTestCompany(), service As New DataStandIn(ProcessingScheduleTests.Sample())
            Environment.SetEnvironmentVariable("QBFC_COMPANY_FILE", qb.File & ".missing")
            Dim lists = ShowLists()
            Field(lists, "btnLists").PerformClick()
            Application.DoEvents()

            Assert.Equal("Could not connect to QuickBooks, ensure your company file is opened. ", CStr(Field(lists, "StatusMsg").Text))
            Assert.Empty(Imported(service))
        End Using
    End Sub

    ''' <summary>
    ''' A company file whose EIN differs from the one stored at the last connect asks to switch; on
    ''' No the file is refused: nothing is imported and the stored EIN stays.
    ''' </summary>
    <Fact>
    Public Sub ACompanyWithAnotherEINIsRefused()
        Using qb As New QBTestCompany(registeredEIN:="11-1111111"), service As New DataStandIn(ProcessingScheduleTests.Sample()), dialogs As New Dialogs("No")
            Dim lists = ShowLists()
            Field(lists, "btnLists").PerformClick()
            Application.DoEvents()

            Assert.Equal("Switch eFAACT connection to Harbor Point Engineering: EIN " & EIN, dialogs.Shown.Single())
            Assert.Equal("Could not connect to QuickBooks, ensure your company file is opened. ", CStr(Field(lists, "StatusMsg").Text))
            Assert.Equal("11-1111111", GetSetting("zalvilix", "efaact", "QBCompanyEIN"))
            Assert.Empty(Imported(service))
        End Using
    End Sub

    ''' <summary>A user without the Sync Lists process who presses Sync Lists on the menu is turned back to the menu.</summary>
    <Fact>
    Public Sub AnUnauthorizedUserIsSentBackToTheMenu()
        Dim data = ProcessingScheduleTests.Sample()
        data.Tables("efsGetAuthorizedProcesses").Rows.Clear()
        Using service As New DataStandIn(data), dialogs As New Dialogs()
            ProcessingScheduleTests.Program("frmLogin").EmployeeListID = "80000001-1111"
            Dim menu As Form = ProcessingScheduleTests.Program("frmMain")
            menu.Show()
            Application.DoEvents()
            Field(menu, "btnSyncLists").PerformClick()
            Application.DoEvents()

            Assert.True(menu.Visible)
            Assert.DoesNotContain(Application.OpenForms.Cast(Of Form)(), Function(f) f.Visible AndAlso TypeOf f Is frmLists)
            Dim header As Control = Field(menu, "txtheadermsg")
            Assert.Equal("Not authorized, see your eFAACT Administrator.", header.Text)
            Assert.Equal(Drawing.Color.Blue, header.ForeColor)
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ProcessingScheduleTests.Close()
    End Sub

End Class
