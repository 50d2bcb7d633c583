Imports System.IO
Imports System.IO.Compression
Imports eFDesktop
Imports Xunit
Imports eFDesktop.Tests.QBTestCompany

''' <summary>
''' frmSendExpenses behind the login: Send Expenses and Resend into a copy of the QuickBooks
''' stand-in's company, Advance Date, and Receipts through 002's clsMoveReceipts, with what went to
''' the data stand-in.
''' </summary>
Public Class SendExpensesTests

    ''' <summary>
    ''' The people listed (id number, name) and, for Dana Ortiz, one expense report (group 101) as
    ''' 002's ef_qbi_sendexpenses_get gives it, plus the tblSystem values the screen reads.
    ''' </summary>
    Private Shared Function ExpenseData(receiptFolder As String, ParamArray people() As Object) As DataSet
        Dim data As New DataSet
        With DataStandIn.Table(data, "efsGettblSystem", "Type", GetType(String), "Value", GetType(String)).Rows
            .Add("ReceiptDownloadFolder", receiptFolder)
            .Add("FPBillable", "False")
            .Add("reimburseviapayroll", "0")
        End With
        Dim listed = DataStandIn.Table(data, "ef_user_expenses_get", "EmployeeListID", GetType(String), "EmployeeName", GetType(String))
        For i = 0 To people.Length - 1 Step 2
            listed.Rows.Add(Lid(CInt(people(i))), people(i + 1))
        Next
        DataStandIn.Table(data, "ef_qbi_sendexpenses_get", "ExpenseGroupID", GetType(Integer), "EmployeeName", GetType(String),
            "EmployeeListID", GetType(String), "VendorListID", GetType(String), "APAccountListID", GetType(String), "ExpenseReimbursementListID", GetType(String),
            "CreditAccountListID", GetType(String), "Amount", GetType(Decimal), "ReceiptTotal", GetType(Decimal), "ExpenseReportTotal", GetType(Decimal),
            "TravelTypeID", GetType(Integer), "TotalTax", GetType(Decimal), "TotalReceipts", GetType(Decimal), "Unallowable", GetType(Decimal),
            "ReceiptTax", GetType(Decimal), "Purpose", GetType(String), "ContractType", GetType(String), "Receipt", GetType(String), "TravelDesc", GetType(String),
            "EIListID", GetType(String), "TaskListID", GetType(String), "CostCenterID", GetType(Integer), "Quantity", GetType(Decimal), "Rate", GetType(Decimal),
            "BillableStatus", GetType(String), "ClassListID", GetType(String), "TxnID", GetType(String), "WorkDate", GetType(Date), "ResetMsg", GetType(String)) _
            .Rows.Add(101, "Dana Ortiz", Lid(40), Lid(51), Lid(3), Lid(7), DBNull.Value, 180D, 180D, 180D, 1, 0D, 180D, 0D, 0D, "Hotel", "T&M",
                      "r.jpg", DBNull.Value, Lid(62), Lid(31), 1, DBNull.Value, DBNull.Value, "Billable", "", DBNull.Value, #11/16/2026#, "")
        Return data
    End Function

    ''' <summary>The user ticks the start date's box and picks 11/1-11/30.</summary>
    Private Shared Sub PickNovember(form As Form)
        Ctl(Of DateTimePicker)(form, "DPStartDate").Checked = True
        Ctl(Of DateTimePicker)(form, "DPStartDate").Value = #11/1/2026#
        Ctl(Of DateTimePicker)(form, "DPEndDate").Value = #11/30/2026#
        Application.DoEvents()
    End Sub

    ''' <summary>The bills made from expense report 101.</summary>
    Private Shared Function Bills(qb As QBTestCompany) As IEnumerable(Of XElement)
        Return qb.Entries("Bill").Where(Function(e) e.Element("RefNumber")?.Value = "101")
    End Function

    Private Shared Function Bill(qb As QBTestCompany) As XElement
        Return Bills(qb).Single()
    End Function

    ''' <summary>
    ''' The ticked employee's expense report becomes a QuickBooks bill and its id goes back to the
    ''' database; with no date box ticked the report is asked for without dates.
    ''' </summary>
    <Fact>
    Public Sub SendExpensesSendsTheTickedEmployees()
        Using qb As New QBTestCompany(), service As New DataStandIn(ExpenseData("", 40, "Dana Ortiz", 41, "Lee Chen")), dialogs As New Dialogs(),
              form = ShowScreen("frmSendExpenses")
            Dim tree = Ctl(Of TreeView)(form, "tvEmployeeswithExpenses")
            Assert.Equal({"Dana Ortiz", "Lee Chen"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            tree.Nodes(Lid(40)).Checked = True
            Press(form, "btnSendExpenses")

            Assert.Empty(dialogs.Shown)
            Assert.Equal("Dana Ortiz: Expenses sent.", Ctl(Of ToolStripLabel)(form, "lblStatus").Text)
            Assert.Equal({"Hotel|Receipt included"}, Bill(qb).Elements("ItemLineRet").Select(Function(l) l.Element("Desc").Value))
            Dim asked = CallsTo(service, "ef_qbi_sendexpenses_get").Single()
            Assert.Equal({"EmployeeListID", "SkipExportStatus"}, asked.Keys)
            Assert.Equal({Lid(40), "Yes"}, asked.Values)
            Assert.Equal(Bill(qb).Element("TxnID").Value, CallsTo(service, "efs_UPDUserBillTXNID").Single()("TxnId"))
        End Using
    End Sub

    ''' <summary>
    ''' Resend lists everyone with expenses in the range; after the warning is accepted (and not
    ''' when it is cancelled) each ticked person's reports are reset for the range and sent again,
    ''' also a second time on the same screen.
    ''' </summary>
    <Fact>
    Public Sub ResendResetsAndSendsAgainOnceConfirmed()
        Dim data = ExpenseData("", 40, "Dana Ortiz")
        With DataStandIn.Table(data, "efs_UsersWithExpenses", "EmployeeListID", GetType(String), "EmployeeName", GetType(String)).Rows
            .Add(Lid(40), "Dana Ortiz")
            .Add(Lid(41), "Lee Chen")
        End With
        Using qb As New QBTestCompany(), service As New DataStandIn(data), dialogs As New Dialogs("Cancel", "OK", "OK"), form = ShowScreen("frmSendExpenses")
            PickNovember(form)
            Dim reset = Ctl(Of CheckBox)(form, "ChkReset")
            Assert.True(reset.Visible)
            UserClick(reset)
            Dim tree = Ctl(Of TreeView)(form, "tvEmployeeswithExpenses")
            Assert.Equal({"Dana Ortiz", "Lee Chen"}, tree.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal({"All", CStr(#11/1/2026#.ToShortDateString()), CStr(#11/30/2026#.ToShortDateString())},
                         CallsTo(service, "efs_UsersWithExpenses").Last().Values)
            tree.Nodes(Lid(40)).Checked = True
            Press(form, "btnResetExpenses")
            Assert.Equal("Reset process cancelled.", Ctl(Of ToolStripLabel)(form, "lblStatus").Text)
            Assert.Empty(CallsTo(service, "ef_expensereport_reset"))
            Press(form, "btnResetExpenses")
            tree.Nodes(Lid(40)).Checked = True
            Press(form, "btnResetExpenses")

            Assert.Equal(3, dialogs.Shown.Count)
            Assert.All(dialogs.Shown, Sub(m) Assert.StartsWith("ORIGINAL EXPENSE REPORT MUST BE DELETED IN QUICKBOOKS", m))
            Assert.Equal("Expense reports reset. IMPORTANT delete expense report in QuickBooks before re-sending.", Ctl(Of ToolStripLabel)(form, "lblStatus").Text)
            Dim resetFor = {CStr(#11/1/2026#), CStr(#11/30/2026#), Lid(40)}
            Assert.Equal({resetFor, resetFor}, CallsTo(service, "ef_expensereport_reset").Select(Function(p) p.Values.ToArray()))
            Dim sent = {Lid(40), "Yes", CStr(#11/1/2026#), CStr(#11/30/2026#)}
            Assert.Equal({sent, sent}, CallsTo(service, "ef_qbi_sendexpenses_get").Select(Function(p) p.Values.ToArray()))
            Dim made = Bills(qb).Select(Function(e) e.Element("TxnID").Value).ToList()
            Assert.Equal(2, made.Count)
            Assert.Equal(made, CallsTo(service, "efs_UPDUserBillTXNID").Select(Function(p) p("TxnId")))
        End Using
    End Sub

    ''' <summary>
    ''' Reports dated in a period already processed are marked (adv); with a start date chosen,
    ''' Advance Date moves them on and shows their new date.
    ''' </summary>
    <Fact>
    Public Sub AdvanceDateMovesBackDatedReports()
        Dim data = ExpenseData("", 40, "Dana Ortiz", 41, "Lee Chen (adv)")
        DataStandIn.Table(data, "efs_UPDBackDatedExpRpts", "NewERDate", GetType(String)).Rows.Add("12/01/2026")
        Using service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendExpenses")
            Dim advance = Ctl(Of ToolStripButton)(form, "btnUpdERDate")
            Assert.False(advance.Enabled)
            PickNovember(form)
            Assert.True(advance.Enabled)
            Assert.StartsWith("(adv) Indicates expenses fall within a period already processed.", Ctl(Of ToolStripLabel)(form, "lblStatus").Text)
            Press(form, "btnUpdERDate")

            Assert.Single(CallsTo(service, "efs_UPDBackDatedExpRpts"))
            Assert.Equal("Lee Chen (12/01/2026)", Ctl(Of TreeView)(form, "tvEmployeeswithExpenses").Nodes(Lid(41)).Text)
            Assert.Equal("Expense report dates updated to 12/01/2026", Ctl(Of ToolStripLabel)(form, "Label1").Text)
            Assert.False(advance.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' Receipts of the range go into the receipt folder and one zip through clsMoveReceipts, and the
    ''' user is told where both are.
    ''' </summary>
    <Fact>
    Public Sub ReceiptsAreDownloadedAndZipped()
        Dim source = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        IO.File.WriteAllText(Path.Combine(source, "hotel.jpg"), "hotel receipt")
        Dim data = ExpenseData(folder, 40, "Dana Ortiz")
        DataStandIn.Table(data, "ef_expensereceipt_get", "ExpenseGroupID", GetType(Integer), "Receipt", GetType(String)).Rows.Add(101, New Uri(Path.Combine(source, "hotel.jpg")).AbsoluteUri)
        Using service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendExpenses")
            PickNovember(form)
            Press(form, "btnReceiptDownload")

            Assert.Equal("Zipped receipts location: " & folder & "\eFZip", Ctl(Of ToolStripLabel)(form, "lblStatus").Text)
            Assert.StartsWith("QuickBooks receipts: " & folder, dialogs.Shown.Single())
            Assert.Equal("hotel receipt", IO.File.ReadAllText(Path.Combine(folder, "eF101_hotel.jpg")))
            Using zip = ZipFile.OpenRead(Path.Combine(folder, "eFZip", "eFReceipts_20261101_20261130.zip"))
                Assert.Equal({"eF101_hotel.jpg"}, zip.Entries.Select(Function(e) e.FullName))
            End Using
        End Using
        Directory.Delete(source, True)
        Directory.Delete(folder, True)
    End Sub

    ''' <summary>With no receipt folder set and no QuickBooks file known, the download is refused and told.</summary>
    <Fact>
    Public Sub ReceiptsWithoutAFolderAreRefused()
        Using service As New DataStandIn(ExpenseData("", 40, "Dana Ortiz")), dialogs As New Dialogs(), form = ShowScreen("frmSendExpenses")
            Press(form, "btnReceiptDownload")

            Assert.Equal("Receipt download did not complete.  Set the receipt download folder, or connect to QuickBooks once, before downloading receipts.",
                         Ctl(Of ToolStripLabel)(form, "lblStatus").Text)
            Assert.Empty(CallsTo(service, "ef_expensereceipt_get"))
        End Using
    End Sub

End Class
