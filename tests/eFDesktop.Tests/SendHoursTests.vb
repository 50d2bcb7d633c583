Imports System.Reflection
Imports eFDesktop
Imports Xunit
Imports eFDesktop.Tests.QBTestCompany

''' <summary>
''' What the screen tests need of a form built behind the login: its designer's controls (Friend in
''' 003) and a click on a control as the user's click (OnClick, which also ticks a check box).
''' </summary>
Friend Module ScreenParts

    ''' <summary>The program's default instance of a screen (My.Forms), shown as the menu shows it.</summary>
    Function ShowScreen(name As String) As Form
        Dim forms As Object = GetType(frmMain).Assembly.GetType("eFDesktop.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim form As Form = forms.GetType().GetProperty(name).GetValue(forms)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    Function Ctl(Of T)(form As Form, name As String) As T
        Return CType(form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(form), T)
    End Function

    Sub UserClick(control As Control)
        GetType(Control).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    Sub Press(form As Form, button As String)
        Ctl(Of ToolStripButton)(form, button).PerformClick()
        Application.DoEvents()
    End Sub

End Module

''' <summary>
''' frmSendHours behind the login: the lists of people with hours (employees, sub/cons, by cost
''' center), Send Hours as QuickBooks time entries and Send Vendor Bill, against a copy of the
''' QuickBooks stand-in's company and the data stand-in.
''' </summary>
Public Class SendHoursTests

    Private Const NoClass As String = "SYSCLASS0000000000000000000000000000"

    ''' <summary>
    ''' The screen's data: sub/con option, approved-not-sent range 11/9-11/22, one cost center, the
    ''' people listed, and timecard rows (as 002's send-hours procedures give them) for each.
    ''' </summary>
    Private Shared Function HoursData(conOption As String, listed As String, ParamArray rows() As Object) As DataSet
        Dim data As New DataSet
        Settings(data, "CONOption", conOption)
        DataStandIn.Table(data, "ef_time_minapprovednotsent_get", "WorkDate", GetType(Date)).Rows.Add(#11/9/2026#)
        DataStandIn.Table(data, "ef_time_maxapprovednotsent_get", "WorkDate", GetType(Date)).Rows.Add(#11/22/2026#)
        DataStandIn.Table(data, "ef_costcenter_get", "CostCenterID", GetType(String)).Rows.Add("CC1")
        Dim people = DataStandIn.Table(data, listed, "EmployeeListID", GetType(String), "EmployeeName", GetType(String))
        Dim hours = DataStandIn.Table(data, If(listed = "ef_user_hours_get", "ef_qbi_sendhours_get", "ef_qbi_sendhoursasbill_get"), "EmployeeName", GetType(String),
            "EmployeeListID", GetType(String), "CustomRateType", GetType(String), "EmployeeHours", GetType(Decimal), "WDHours", GetType(Decimal), "PIListID", GetType(String),
            "VendorListID", GetType(String), "APAccountListID", GetType(String), "TxnID", GetType(String), "EditSequence", GetType(String), "EmpTimeID", GetType(Integer),
            "TaskListID", GetType(String), "SIListID", GetType(String), "ClassListID", GetType(String), "WDClassListID", GetType(String),
            "BillableStatus", GetType(Integer), "QBWorkDate", GetType(Date), "WorkDoc", GetType(String))
        For i = 0 To rows.Length - 1 Step 5
            If Not people.Select("EmployeeListID='" & Lid(CInt(rows(i))) & "'").Any() Then people.Rows.Add(Lid(CInt(rows(i))), rows(i + 1))
            hours.Rows.Add(rows(i + 1), Lid(CInt(rows(i))), "Standard", rows(i + 2), 0D, Lid(70), Lid(50), Lid(3), rows(i + 4), "1", 501 + i, rows(i + 3), Lid(60), NoClass,
                           DBNull.Value, 1, #11/16/2026#, DBNull.Value)
        Next
        Return data
    End Function

    ''' <summary>
    ''' Only the ticked employee is sent: that person's rows become one QuickBooks time entry, its ids
    ''' go back to the database, this run's TimeTrack messages were cleared first and a checkup
    ''' message above severity 10 shows the checkup link.
    ''' </summary>
    <Fact>
    Public Sub SendHoursSendsTheTickedEmployeesAsTimeEntries()
        Dim data = HoursData("0", "ef_user_hours_get", 40, "Dana Ortiz", 7.75D, Lid(31), "0", 41, "Lee Chen", 6.5D, Lid(33), "0")
        DataStandIn.Table(data, "ef_checkup_sendhours_get", "MsgSeverity", GetType(Integer)).Rows.Add(20)
        Using qb As New QBTestCompany(), service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendHours")
            Dim tree = Ctl(Of TreeView)(form, "tvEmployeeswithHours")
            Assert.Equal({"Dana Ortiz", "Lee Chen"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            tree.Nodes(Lid(40)).Checked = True
            Press(form, "btnSendHours")

            Assert.Empty(dialogs.Shown)
            Assert.Equal("Hours sent to QuickBooks.", Ctl(Of ToolStripLabel)(form, "lblStatus").Text)
            Dim sent = qb.Entries("TimeTracking").Where(Function(e) e.Element("TxnDate").Value = "2026-11-16").ToList()
            Assert.Equal({Lid(40)}, sent.Select(Function(e) e.Element("EntityRef").Element("ListID").Value))
            Assert.Equal("PT7H45M0S", sent(0).Element("Duration").Value)
            Assert.Equal("TimeTrack", CallsTo(service, "ef_efmessage_bytype_del").Single()("MsgType"))
            Dim asked = CallsTo(service, "ef_qbi_sendhours_get").Single()
            Assert.Equal({Lid(40), "Yes"}, {asked("EmployeeListID"), asked("SkipExportStatus")})
            Assert.Equal(sent(0).Element("TxnID").Value, CallsTo(service, "ef_qbi_sendhours_upd").Single()("TxnId"))
            Assert.True(Ctl(Of LinkLabel)(form, "eFCheckup").Visible)
        End Using
    End Sub

    ''' <summary>
    ''' Resend Hours lists and sends all hours in the range (SkipExportStatus ALL) and has 002 add a
    ''' row already sent as a new entry instead of changing the old one.
    ''' </summary>
    <Fact>
    Public Sub ResendHoursReplacesTheEntriesAlreadySent()
        Dim data = HoursData("0", "ef_user_hours_get", 41, "Lee Chen", 6.5D, Lid(33), Tid(102))
        DataStandIn.Table(data, "ef_qbi_sendhours_forlegacydelete_get", "EmpTimeID", GetType(Integer), "QBTXNSTR", GetType(String)).Rows.Add(501, Tid(102))
        Using qb As New QBTestCompany(), service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendHours")
            UserClick(Ctl(Of CheckBox)(form, "chkResendHours"))
            Assert.Equal("ALL", CallsTo(service, "ef_user_hours_get").Last()("SkipExportStatus"))
            Ctl(Of TreeView)(form, "tvEmployeeswithHours").Nodes(Lid(41)).Checked = True
            Press(form, "btnSendHours")

            Assert.Empty(dialogs.Shown)
            Assert.Equal("ALL", CallsTo(service, "ef_qbi_sendhours_get").Single()("SkipExportStatus"))
            Dim added = qb.Entries("TimeTracking").Single(Function(e) e.Element("TxnDate").Value = "2026-11-16")
            Assert.Equal({Lid(41), "PT6H30M0S"}, {added.Element("EntityRef").Element("ListID").Value, added.Element("Duration").Value})
            Assert.NotEqual(Tid(102), added.Element("TxnID").Value)
            Assert.Equal(added.Element("TxnID").Value, CallsTo(service, "ef_qbi_sendhours_upd").Single()("TxnId"))
        End Using
    End Sub

    ''' <summary>
    ''' A refused entry stops the run at that person: the message is shown, that person stays ticked,
    ''' and those ticked after are not sent.
    ''' </summary>
    <Fact>
    Public Sub SendHoursStopsAtTheFirstRefusedPerson()
        Dim data = HoursData("0", "ef_user_hours_get", 40, "Dana Ortiz", 7.75D, "80009999-1767600000", "0", 41, "Lee Chen", 6.5D, Lid(33), "0")
        Using qb As New QBTestCompany(), service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendHours")
            Dim tree = Ctl(Of TreeView)(form, "tvEmployeeswithHours")
            tree.Nodes(Lid(40)).Checked = True
            tree.Nodes(Lid(41)).Checked = True
            Press(form, "btnSendHours")

            Assert.Contains(dialogs.Shown, Function(m) m.Contains("3140"))
            Assert.True(tree.Nodes(Lid(40)).Checked)
            Assert.Equal({Lid(40)}, CallsTo(service, "ef_qbi_sendhours_get").Select(Function(p) p("EmployeeListID")))
            Assert.DoesNotContain(qb.Entries("TimeTracking"), Function(e) e.Element("TxnDate").Value = "2026-11-16")
        End Using
    End Sub

    ''' <summary>
    ''' With the sub/con option, the ticked sub/con's hours become one QuickBooks vendor bill dated
    ''' the end of the range, and the bill's id goes back to the database.
    ''' </summary>
    <Fact>
    Public Sub SendVendorBillPutsTheSubconsHoursOnABill()
        Dim data = HoursData("1", "ef_user_conhoursforbill", 42, "Sam Reyes", 7.75D, Lid(31), "0", 42, "Sam Reyes", 6.5D, Lid(33), "0")
        Using qb As New QBTestCompany(), service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendHours")
            Dim tree = Ctl(Of TreeView)(form, "tvSubConwithHours")
            Assert.True(tree.Visible)
            tree.Nodes(Lid(42)).Checked = True
            Press(form, "btnSendConHours")

            Assert.Empty(dialogs.Shown)
            Assert.Equal("Bill(s) sent to QuickBooks.", Ctl(Of ToolStripLabel)(form, "lblStatus").Text)
            Dim bill = qb.Entries("Bill").Single(Function(e) e.Element("TxnDate").Value = "2026-11-22")
            Assert.Equal(Lid(50), bill.Element("VendorRef").Element("ListID").Value)
            Assert.Equal({"7.75", "6.50"}, bill.Elements("ItemLineRet").Select(Function(l) l.Element("Quantity").Value))
            Assert.Equal(Lid(42), CallsTo(service, "ef_qbi_sendhoursasbill_get").Single()("EmployeeListID"))
            Assert.All(CallsTo(service, "ef_qbi_sendhoursasbill_upd"), Sub(p) Assert.Equal(bill.Element("TxnID").Value, p("TxnId")))
        End Using
    End Sub

    ''' <summary>With no approved hours left unsent, the screen still opens on today and lists the sub/cons.</summary>
    <Fact>
    Public Sub OpensWithNoApprovedHoursLeftUnsent()
        Dim data = HoursData("1", "ef_user_conhoursforbill", 42, "Sam Reyes", 7.75D, Lid(31), "0")
        data.Tables("ef_time_minapprovednotsent_get").Rows.Clear()
        data.Tables("ef_time_maxapprovednotsent_get").Rows.Clear()
        Using service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendHours")
            Assert.Empty(dialogs.Shown)
            Assert.Equal(Date.Today, Ctl(Of DateTimePicker)(form, "DPStartDate").Value.Date)
            Assert.True(Ctl(Of TreeView)(form, "tvSubConwithHours").Visible)
            Assert.Equal({"Sam Reyes"}, Ctl(Of TreeView)(form, "tvSubConwithHours").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
        End Using
    End Sub

    ''' <summary>
    ''' The lists shown before sending, from the sample data: employees (a star marks hours outside
    ''' the entry period), sub/cons, and, with two cost centers, the employees of the chosen one.
    ''' </summary>
    <Fact>
    Public Sub ListsShowEmployeesSubconsAndEachCostCenter()
        Dim data As New DataSet("zalvilixdata")
        data.ReadXml("sample.xml", XmlReadMode.ReadSchema)
        Using service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendHours")
            Dim employees = Ctl(Of TreeView)(form, "tvEmployeeswithHours")
            Assert.Equal({"Avery, Dana", "Brooks, Lee", "Castillo, Ray*"}, employees.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.True(Ctl(Of Label)(form, "lblOutsidePeriod").Visible)
            Assert.Equal({"Delta Surveying LLC"}, Ctl(Of TreeView)(form, "tvSubConwithHours").Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal(#12/1/2026#, Ctl(Of DateTimePicker)(form, "DPStartDate").Value)
            Assert.Equal(#12/11/2026#, Ctl(Of DateTimePicker)(form, "DPEndDate").Value)

            Dim byCostCenter = Ctl(Of CheckBox)(form, "chkSelectCC")
            Assert.True(byCostCenter.Visible)
            byCostCenter.Checked = True
            Application.DoEvents()
            Assert.Equal({"Avery, Dana"}, employees.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Ctl(Of ComboBox)(form, "cboCostCenter").SelectedValue = "CC2"
            Application.DoEvents()
            Assert.Equal({"Brooks, Lee"}, employees.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal({"CC1", "CC2"}, CallsTo(service, "ef_user_hoursbyCC_get").Select(Function(p) p("CCID")))
            Assert.Empty(dialogs.Shown)
        End Using
    End Sub


End Class
