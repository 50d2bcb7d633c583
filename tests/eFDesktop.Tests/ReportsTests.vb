Imports System.IO
Imports Xunit
Imports P = eFDesktop.Tests.ProcessingScheduleTests

''' <summary>
''' Reports (frmReports, frmReport) behind the login, as frmMain opens them: the default instance,
''' with the user login would have set, against the sample data and the Crystal and Excel stand-ins.
''' </summary>
Public Class ReportsTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Uses the schedule tests' cleanup, so forms and the Dialogs made by Open are disposed
        ' after each test.
        P.Close()
    End Sub

    <Fact>
    Public Sub TheListShowsTheGroupsReportsForTheUser()
        Using service As New DataStandIn(P.Sample())
            Dim form = P.Open("frmReports")
            Dim groups As ToolStrip = P.Part(form, "tsRptGrps")
            ' Only items with a Tag are report groups; the other tool strip items are left out.
            Assert.Equal({"Accounting", "Contracts", "Indirect Cost", "Invoices and Vouchers", "Schedules"}, groups.Items.Cast(Of ToolStripItem)().Where(Function(i) i.Tag IsNot Nothing).Select(Function(i) i.Text))
            Group(form, "Contracts")

            ' The Contracts group lists a single report for this user.
            Assert.Equal({"1100"}, Items(form).Select(Function(i) i.Text))
            Dim asked = QBTestCompany.CallsTo(service, "efs_GettblReportsByTypeByEmployee").Last()
            ' The group is asked for by report type id 2, with the employee id set at login.
            Assert.Equal({"2", "80000001-1111"}, {asked("RptTypeID"), asked("EmployeeListID")})
            P.Done()
        End Using
    End Sub

    <Fact>
    Public Sub ViewReportOpensTheCheckedReportWithItsParameters()
        Dim report = Path.Combine(Path.GetDirectoryName(GetType(eFDesktop.frmLogin).Assembly.Location), "LegacyReports", "eFTestParameters.rpt")
        ' The report file is text with one parameter name per line, written next to the program
        ' assembly. crvReport's Text then shows the file path and one "name = value" line per
        ' parameter.
        File.WriteAllLines(report, {"UserName", "start date", "EndingDate", "Copies"})
        Dim data = P.Sample()
        Dim row = data.Tables("efs_GettblReportsByTypeByEmployee").Rows(0)
        row("RptTitle") = "Parameter Test"
        ' The first report of the Accounting group is pointed at that file.
        row("RptName") = "eFTestParameters.rpt"
        Using service As New DataStandIn(data)
            Dim form = P.Open("frmReports")
            Group(form, "Accounting")
            Items(form)(0).Checked = True
            P.Part(form, "btnRun").PerformClick()

            ' Single proves exactly one viewer opened, titled from RptTitle.
            Dim viewer = Application.OpenForms.OfType(Of eFDesktop.frmReport)().Single()
            Assert.Equal("Parameter Test", viewer.Text)
            Dim shown As String() = P.Part(viewer, "crvReport").Text.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
            Assert.EndsWith("eFTestParameters.rpt", shown(0))
            ' Each parameter is filled by name: UserName from the login, start and end from the
            ' 11/1 to 11/30 period, and Copies left empty.
            Assert.Equal({"UserName = demo", "start date = " & Convert.ToString(#11/1/2026#), "EndingDate = " & Convert.ToString(#11/30/2026#), "Copies = "}, shown.Skip(1))
            ' A report that opened is unticked in the list.
            Assert.False(Items(form)(0).Checked)
            ' The user's invoice records are cleared once, by user name.
            Assert.Equal("demo", QBTestCompany.CallsTo(service, "efs_RemoveUserInvoiceRecords").Single()("eUserID"))
            ' The licensing side answers no connection for the customer: the report gets no server.
            Assert.Equal("41", QBTestCompany.CallsTo(service, "ef_customerreportaccess_validate").Single()("customerid"))
            Assert.Null(P.Part(viewer, "crvReport").ReportSource.DataSourceConnections.Item(0).ServerName)
            P.Done()
        End Using
        ' The report file is deleted after the Using block ends.
        File.Delete(report)
    End Sub

    <Fact>
    Public Sub AMissingReportFileOpensNothing()
        Dim data = P.Sample()
        ' No file named eF0000.rpt exists on disk; the report then stays ticked, no viewer opens
        ' and no dialog is shown.
        data.Tables("efs_GettblReportsByTypeByEmployee").Rows(0)("RptName") = "eF0000.rpt"
        Using service As New DataStandIn(data)
            Dim form = P.Open("frmReports")
            Group(form, "Accounting")
            Items(form)(0).Checked = True
            P.Part(form, "btnRun").PerformClick()

            Assert.Empty(Application.OpenForms.OfType(Of eFDesktop.frmReport)())
            Assert.True(Items(form)(0).Checked)
            P.Done()
        End Using
    End Sub

    <Fact>
    Public Sub InvoicesAndVouchersOpenPerCheckedDocument()
        Using service As New DataStandIn(P.Sample())
            Dim form = P.Open("frmReports")
            Group(form, "Invoices and Vouchers")
            Dim tree As TreeView = P.Part(form, "trvInvVchr")
            ' Nodes are found by key; the 2026 year holds two months, and the first is taken.
            Dim october = tree.Nodes("InvoicesRoot").Nodes("InvoiceYear=2026").Nodes(0)
            Assert.Equal(2, tree.Nodes("InvoicesRoot").Nodes("InvoiceYear=2026").Nodes.Count)
            october.Nodes(0).Checked = True
            ' The second document under the first voucher branch is ticked too.
            tree.Nodes("VouchersRoot").Nodes(0).Nodes(0).Nodes(1).Checked = True
            P.Part(form, "btnRun").PerformClick()

            ' One viewer opens per ticked document; ToDictionary keys them by title, so two
            ' viewers with the same title would throw.
            Dim viewers = Application.OpenForms.OfType(Of eFDesktop.frmReport)().ToDictionary(Function(f) f.Text, Function(f) CStr(P.Part(f, "crvReport").Text))
            Assert.Equal({"Invoice For Harbor Authority:Pier 4 Survey", "Voucher For City Water:Main Line Design"}, viewers.Keys.OrderBy(Function(k) k))
            Dim invoice = viewers("Invoice For Harbor Authority:Pier 4 Survey")
            Assert.Contains("eF5000.rpt", invoice)
            ' Invoices and vouchers take their parameters in different orders. SessionID is the 41
            ' saved at Open, and ComputerName is this machine.
            Assert.Contains("ComputerName = " & My.Computer.Name & Environment.NewLine & "ContractListID = 8000A001-1" & Environment.NewLine & "UserID = demo" & Environment.NewLine & "SessionID = 41", invoice)
            Assert.Contains("eF5100.rpt", viewers("Voucher For City Water:Main Line Design"))
            Assert.Contains("ContractListID = 8000A002-1" & Environment.NewLine & "SessionID = 41" & Environment.NewLine & "UserID = demo", viewers("Voucher For City Water:Main Line Design"))
            ' Only the invoice is prepared, once, with its contract, session and user.
            Dim prep = QBTestCompany.CallsTo(service, "efsInvoicesPrep").Single()
            Assert.Equal({"8000A001-1", "41", "demo"}, {prep("ContractListID"), prep("SessionID"), prep("eUserID")})
            ' The opened invoice node is unticked afterwards.
            Assert.False(october.Nodes(0).Checked)
            P.Done()
        End Using
    End Sub

    <Fact>
    Public Sub ChoosingInvoicesAndVouchersAgainKeepsOneTree()
        Using service As New DataStandIn(P.Sample())
            Dim form = P.Open("frmReports")
            Group(form, "Invoices and Vouchers")
            Group(form, "Accounting")
            ' Returning to the group keeps the tree as it was: still two roots, and the invoiced
            ' periods are fetched only once.
            Group(form, "Invoices and Vouchers")

            Dim tree As TreeView = P.Part(form, "trvInvVchr")
            Assert.Equal({"InvoicesRoot", "VouchersRoot"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Name))
            Assert.Single(QBTestCompany.CallsTo(service, "efsGetInvoicedPeriods"))
            P.Done()
        End Using
    End Sub

    <Fact>
    Public Sub IndirectCostReportsFirstPrepareThePeriod()
        Using service As New DataStandIn(P.Sample())
            Dim form = P.Open("frmReports")
            Group(form, "Indirect Cost")
            Items(form)(0).Checked = True
            P.Part(form, "btnRun").PerformClick()

            ' The user log is looked up first for ProcessPeriod, then for ICPrep, before the
            ' period is prepared.
            Assert.Equal({"ProcessPeriod", "ICPrep"}, QBTestCompany.CallsTo(service, "efs_GettblUserLog_ByProcessName").Select(Function(p) p("ProcessName")))
            ' The end date goes to the prep procedure in ISO form, and the end picker shows
            ' 11/30/2026.
            Assert.Equal("2026-11-30T00:00:00", QBTestCompany.CallsTo(service, "ef_indirectrates_calcprep").Single()("EndDate"))
            Assert.Equal(#11/30/2026#, P.Part(form, "dtpEnd").Value)
            Assert.Contains("eF3200.rpt", P.Part(Application.OpenForms.OfType(Of eFDesktop.frmReport)().Single(), "crvReport").Text)
            P.Done()
        End Using
    End Sub

    <Fact>
    Public Sub IndirectCostReportsWaitWhilePeriodProcessingRuns()
        Dim data = P.Sample()
        ' A ProcessPeriod entry in the user log means period processing is running.
        DataStandIn.Table(data, "efs_GettblUserLog_ByProcessName", "ProcessName", GetType(String)).Rows.Add("ProcessPeriod")
        Using service As New DataStandIn(data)
            Dim form = P.Open("frmReports")
            Group(form, "Indirect Cost")
            Items(form)(0).Checked = True
            P.Part(form, "btnRun").PerformClick()

            Assert.Equal("These reports are not available while period processing is being run, please try again later.", P.Part(form, "lblStatus").Text)
            ' While it runs, nothing is prepared and no viewer opens.
            Assert.Empty(QBTestCompany.CallsTo(service, "ef_indirectrates_calcprep"))
            Assert.Empty(Application.OpenForms.OfType(Of eFDesktop.frmReport)())
            P.Done()
        End Using
    End Sub

    <Fact>
    Public Sub ExcelExportFailsOnItsOwnSqlServerConnection()
        Using service As New DataStandIn(P.Sample())
            Dim form = P.Open("frmReports")
            Group(form, "Schedules")
            ' Schedules are exported to Excel, not run: Run is hidden, and SendToExcel turns on
            ' once a report is ticked.
            Assert.False(P.Part(form, "btnRun").Visible)
            Items(form)(0).Checked = True
            Assert.True(P.Part(form, "SendToExcel").Enabled)
            P.Part(form, "SendToExcel").PerformClick()

            ' No SQL Server here: the workbook is never completed and the report stays checked.
            Assert.NotEqual("Excel Worksheet is complete.", P.Part(form, "lblStatus").Text)
            Assert.True(Items(form)(0).Checked)
            P.Done()
        End Using
    End Sub

    Private Shared Sub Group(form As Object, name As String)
        Dim groups As ToolStrip = P.Part(form, "tsRptGrps")
        ' Single throws if no item, or more than one, has that text; DoEvents then lets the
        ' group's list load.
        groups.Items.Cast(Of ToolStripItem)().Single(Function(i) i.Text = name).PerformClick()
        Application.DoEvents()
    End Sub

    Private Shared Function Items(form As Object) As List(Of ListViewItem)
        ' The items are the ListView's own objects, so setting Checked on them ticks the list.
        Return CType(P.Part(form, "lsvReports"), ListView).Items.Cast(Of ListViewItem)().ToList()
    End Function

End Class
