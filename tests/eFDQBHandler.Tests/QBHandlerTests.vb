Imports System.IO
Imports System.IO.Compression
Imports eFD_QBHandler
Imports eFAACTQBD
Imports zalvilix.web.package
Imports Xunit
Imports eFDQBHandler.Tests.QBTestCompany

''' <summary>
''' Each job of part 002 through its own classes, against the QuickBooks stand-in (a copy of its
''' sample company) and the data-service stand-in: what reached the company file and what went back
''' to the data service.
''' </summary>
Public Class QBHandlerTests

    ''' <summary>
    ''' With QBTestCompany given an empty registeredEIN, connecting takes the first-connect path.
    ''' The EIN read from the company file is persisted to the registry, and the data service gets
    ''' the file path, the product-code/EIN binding and the company name and EIN. Each call is taken
    ''' with Single(), so a duplicate call fails the test as surely as a missing one.
    ''' </summary>
    <Fact>
    Public Sub FirstConnectBindsTheCompanyEIN()
        Dim data As New DataSet
        ' The registration code seeded here is what must come back as the ProductCode parameter of
        ' the binding call, tying the setting to the bind.
        Settings(data, "ProductRegistrationCode", "PC-777")
        Using qb As New QBTestCompany(registeredEIN:=""), service As New DataStandIn(data)
            Dim activity As New QBInterfaceActivity
            activity.SubQBConnect(1)

            Assert.Null(activity.ListException)
            Assert.False(activity.QBConnectError)
            ' CurrentQBFileInfo is compared with the normalised full path, so the connect stores
            ' an absolute path even when qb.File is relative.
            Assert.Equal(Path.GetFullPath(qb.File), activity.CurrentQBFileInfo)
            ' GetSetting reads the VB application registry store, so the EIN has to be written
            ' under exactly this application, section and key.
            Assert.Equal(EIN, GetSetting("zalvilix", "efaact", "QBCompanyEIN"))
            Assert.Equal(qb.File, CallsTo(service, "ef_companysettings_upd").Single()("SettingValue"))
            Dim bind = CallsTo(service, "efs_UPDtblCustomer_CompanyEIN_FirstTimeOnly").Single()
            ' The three bind parameters are compared as one array, so their pairing matters:
            ' product code, company EIN, then customer id.
            Assert.Equal({"PC-777", EIN, "41"}, {bind("ProductCode"), bind("CompanyEIN"), bind("customerid")})
            Dim company = CallsTo(service, "ef_company_update").Single()
            Assert.Equal({"Harbor Point Engineering", EIN}, {company("QBCompanyName"), company("QBCompanyEIN")})
        End Using
    End Sub

    ''' <summary>
    ''' ef_company_Get names a different registered company and taxpayer id than the one
    ''' QBTestCompany opens by default. The connect must refuse with a message naming the registered
    ''' company, write no Key1 setting and send no company update. The second half checks that a
    ''' file that cannot be opened is reported as an unavailable connection.
    ''' </summary>
    <Fact>
    Public Sub ConnectRefusesAnotherCompanyAndAMissingFile()
        Dim data As New DataSet
        ' This procedure answers with name/value pairs, one setting per row, instead of one column
        ' per setting.
        With DataStandIn.Table(data, "ef_company_Get", "MyType", GetType(String), "MyValue", GetType(String)).Rows
            .Add("CompanyName", "Lakeside Surveyors")
            .Add("TaxpayerID", "99-7654321")
        End With
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim activity As New QBInterfaceActivity
            activity.SubQBConnect(1)
            Assert.True(activity.QBConnectError)
            Assert.StartsWith("Open QuickBooks file registered to: Lakeside Surveyors", activity.ListException.Message)
            Assert.Equal("", GetSetting("zalvilix", "efaact", "Key1"))
            ' The refused connect must stop before the company record is updated in the database.
            Assert.Empty(CallsTo(service, "ef_company_update"))

            ' Appending a suffix gives a path with no file behind it; the variable is
            ' process-wide, so the next connect in this process reads it.
            Environment.SetEnvironmentVariable("QBFC_COMPANY_FILE", qb.File & ".missing")
            ' A fresh activity is used so the error state of the refused connect cannot leak into
            ' this check.
            Dim second As New QBInterfaceActivity
            second.SubQBConnect(1)
            Assert.True(second.QBConnectError)
            ' The match is exact, so the double space inside the message is part of the expected
            ' text.
            Assert.Equal("QuickBooks connection not available, ensure  your QuickBooks company file is open", second.ListException.Message)
        End Using
    End Sub

    ''' <summary>
    ''' With external employees and accrual updates switched on, QBRequests pushes the database's
    ''' employees and accrual policies into the company file, then hands each list query's response
    ''' to ef_qbi_processqbresponse, one call per list in a fixed order.
    ''' </summary>
    <Fact>
    Public Sub SyncListsHandsEachListToTheDatabaseWithExternalEmployeesAndAccruals()
        Dim data As New DataSet
        Settings(data, "ExternalEmployeeSource", "1", "QBUpdateAccrual", "1")
        With DataStandIn.Table(data, "ef_qbi_employee_get", "EmployeeListID", GetType(String), "EmployeeName", GetType(String), "FirstName", GetType(String),
                               "MiddleName", GetType(String), "LastName", GetType(String), "HireDate", GetType(Date), "ReleaseDate", GetType(Date),
                               "SSN", GetType(String), "MobileNumber", GetType(String), "IsActive", GetType(Integer), "EditSequence", GetType(String)).Rows
            ' A null ListID and EditSequence make this row a new employee, found afterwards by
            ' name because its ListID is assigned by QuickBooks; the row with a ListID and
            ' EditSequence "1" is a modification of that existing entry.
            .Add(DBNull.Value, "Pat Kim", "Pat", DBNull.Value, "Kim", #11/2/2026#, DBNull.Value, "222-33-4444", DBNull.Value, 1, DBNull.Value)
            .Add(Lid(41), "Lee Chen", "Lee", DBNull.Value, "Chen", #3/1/2024#, DBNull.Value, DBNull.Value, "217-555-0199", 1, "1")
        End With
        ' One policy row for employee 40: 6.75 hours accrued must arrive as the duration PT6H45M0S
        ' (0.75 h = 45 min), and period code 2 as EveryPaycheck.
        DataStandIn.Table(data, "wrs_EmpAccrualPolicy", "EmployeeListID", GetType(String), "PolicyHoursAccrued", GetType(Decimal),
                          "PolicyAccrualPeriod", GetType(Integer)).Rows.Add(Lid(40), 6.75D, 2)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim lists As New eFQBI_ProcessList
            lists.QBRequests()

            Assert.Null(lists.Exception)
            ' Both vendor types must be present in the company file, in this order.
            Assert.Equal({"eF_Expense", "eF_TimeCard"}, qb.Entries("VendorType").Select(Function(e) e.Element("Name").Value))
            Assert.Equal("Kim", qb.Entries("Employee").Single(Function(e) e.Element("Name").Value = "Pat Kim").Element("LastName").Value)
            Assert.Equal("217-555-0199", qb.Entry("Employee", Lid(41)).Element("Mobile").Value)
            Dim vacation = qb.Entry("Employee", Lid(40)).Element("EmployeePayrollInfo").Element("VacationHours")
            Assert.Equal({"PT6H45M0S", "EveryPaycheck", "PT40H0M0S"}, {vacation.Element("HoursAccrued").Value, vacation.Element("AccrualPeriod").Value, vacation.Element("HoursAvailable").Value})

            Dim sent = CallsTo(service, "ef_qbi_processqbresponse")
            ' The order of QBElement values is the order of the processing calls. The indexes used
            ' below (2 for accounts, 15 for the employee modification, 16 for the employee query)
            ' depend on it, and EmployeeMod comes before EmployeeQuery, so the final query already
            ' sees the changes.
            Assert.Equal({"CompanyQuery", "PreferencesQuery", "AccountQuery", "ItemOtherQuery", "ClassQuery", "VendorQuery", "PriceLevelQuery",
                          "ItemServiceQuery", "ItemInventoryQuery", "ItemInventoryAssemblyQuery", "ItemNonInventoryQuery", "ItemFixedAssetQuery",
                          "PayrollItemWageQuery", "PayrollItemNonWageQuery", "CustomerQuery", "EmployeeMod", "EmployeeQuery"}, sent.Select(Function(p) p("QBElement")))
            ' Every account comes back with exactly these eight child elements in this order, so
            ' the account request limits which fields are returned.
            Dim accounts = XDocument.Parse(sent(2)("QBXMLResponse")).Descendants("AccountRet").ToList()
            Assert.Equal(11, accounts.Count)
            Assert.All(accounts, Sub(a) Assert.Equal({"ListID", "TimeModified", "Name", "FullName", "IsActive", "Sublevel", "AccountType", "AccountNumber"}, a.Elements().Select(Function(e) e.Name.LocalName)))
            ' The EmployeeMod response must hold exactly two elements whose statusCode is 0.
            Assert.Equal(2, XDocument.Parse(sent(15)("QBXMLResponse")).Descendants().Count(Function(e) e.@statusCode = "0"))
            Dim employees = XDocument.Parse(sent(16)("QBXMLResponse")).Descendants("EmployeeRet").Select(Function(e) e.Element("Name").Value)
            ' The employee query answers in name order and already includes the employee added
            ' above, last of the three.
            Assert.Equal({"Dana Ortiz", "Lee Chen", "Pat Kim"}, employees)
        End Using
    End Sub

    ''' <summary>
    ''' Default ClassListID for every row built by AddHours; one test replaces it with DBNull to
    ''' cover rows without a class.
    ''' </summary>
    Private Const NoClass As String = "SYSCLASS0000000000000000000000000000"

    ''' <summary>Timecard rows as the send-hours procedures give them.</summary>
    Private Shared Function HoursTable(data As DataSet, procedure As String) As DataTable
        ' The column order fixed here is the positional order that AddHours and the raw Rows.Add
        ' calls further down must follow.
        Return DataStandIn.Table(data, procedure, "EmployeeName", GetType(String), "EmployeeListID", GetType(String), "CustomRateType", GetType(String),
            "EmployeeHours", GetType(Decimal), "WDHours", GetType(Decimal), "PIListID", GetType(String), "VendorListID", GetType(String),
            "APAccountListID", GetType(String), "TxnID", GetType(String), "EditSequence", GetType(String), "EmpTimeID", GetType(Integer),
            "TaskListID", GetType(String), "SIListID", GetType(String), "ClassListID", GetType(String), "WDClassListID", GetType(String),
            "BillableStatus", GetType(Integer), "QBWorkDate", GetType(Date), "WorkDoc", GetType(String))
    End Function

    ''' <summary>
    ''' A txnID of "0" with editSequence "na" makes the row a new time entry; a real TxnID with an
    ''' EditSequence makes it a modification. EmpTimeID is Rows.Count + 501, so the first row gets
    ''' 501 and the second 502, keeping ids distinct. WDHours is 0, BillableStatus is 1, and an
    ''' omitted workDoc becomes DBNull.
    ''' </summary>
    Private Shared Sub AddHours(t As DataTable, employee As Integer, name As String, hours As Decimal, task As String, day As Date,
                                Optional txnID As String = "0", Optional editSequence As String = "na", Optional workDoc As Object = Nothing)
        t.Rows.Add(name, Lid(employee), "Standard", hours, 0D, Lid(70), Lid(50), Lid(3), txnID, editSequence, t.Rows.Count + 501,
                   task, Lid(60), NoClass, DBNull.Value, 1, day, If(workDoc, DBNull.Value))
    End Sub

    ''' <summary>
    ''' The send classes read from an IDataReader; the procedure name passed here has to match the
    ''' table name the rows were registered under, or no rows come back. An empty parms is passed.
    ''' </summary>
    Private Shared Function Reader(procedure As String) As IDataReader
        Return New eFAACT().GetData("eFAACT", procedure, New parms)
    End Function

    ''' <summary>
    ''' One new row and one existing entry go through the same send, which must add the first and
    ''' modify the second, then write each resulting TxnID and EditSequence back.
    ''' </summary>
    <Fact>
    Public Sub SendHoursAddsAndModifiesTimeEntries()
        Dim data As New DataSet
        Dim hours = HoursTable(data, "ef_qbi_sendhours_get")
        ' The work document text becomes the entry's Notes, 7.75 hours become PT7H45M0S, and
        ' BillableStatus 1 becomes Billable.
        AddHours(hours, 40, "Dana Ortiz", 7.75D, Lid(31), #11/16/2026#, workDoc:="Deck design review")
        AddHours(hours, 41, "Lee Chen", 6.5D, Lid(33), #11/10/2026#, Tid(102), "1")
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendHours
            ' The two dates bound the period being sent; both rows fall inside it.
            send.QBRequests(Reader("ef_qbi_sendhours_get"), #11/9/2026#, #11/22/2026#)

            Assert.Null(send.ActionCancelled)
            Dim added = qb.Entries("TimeTracking").Single(Function(e) e.Element("TxnDate").Value = "2026-11-16")
            Assert.Equal({Lid(40), Lid(31), "PT7H45M0S", "Deck design review", "Billable"}, {added.Element("EntityRef").Element("ListID").Value,
                         added.Element("CustomerRef").Element("ListID").Value, added.Element("Duration").Value, added.Element("Notes").Value, added.Element("BillableStatus").Value})
            Dim changed = qb.Entry("TimeTracking", Tid(102))
            Assert.Equal("PT6H30M0S", changed.Element("Duration").Value)
            ' There is one write-back per row, in row order, carrying the TxnID and EditSequence
            ' that QuickBooks now holds, so a later send can modify the entry rather than add it
            ' again.
            Dim written = CallsTo(service, "ef_qbi_sendhours_upd")
            Assert.Equal({added.Element("TxnID").Value, Tid(102)}, written.Select(Function(p) p("TxnId")))
            Assert.Equal({added.Element("EditSequence").Value, changed.Element("EditSequence").Value}, written.Select(Function(p) p("EditSequence")))
        End Using
    End Sub

    ''' <summary>
    ''' The trailing True switches the send to vendor bills. All rows go on a single bill dated the
    ''' period end, to the row's VendorListID, with quantities written to two decimals.
    ''' </summary>
    <Fact>
    Public Sub SendHoursAsVendorBillPutsEachRowOnOneBill()
        Dim data As New DataSet
        Dim hours = HoursTable(data, "ef_qbi_sendhoursasbill_get")
        AddHours(hours, 40, "Dana Ortiz", 7.75D, Lid(31), #11/16/2026#)
        AddHours(hours, 41, "Lee Chen", 6.5D, Lid(33), #11/17/2026#)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendHours
            send.QBRequests(Reader("ef_qbi_sendhoursasbill_get"), #11/9/2026#, #11/22/2026#, True)

            Assert.Null(send.ActionCancelled)
            Dim bill = qb.Entries("Bill").Single(Function(e) e.Element("TxnDate").Value = "2026-11-22")
            Assert.Equal(Lid(50), bill.Element("VendorRef").Element("ListID").Value)
            Assert.Equal({"7.75", "6.50"}, bill.Elements("ItemLineRet").Select(Function(l) l.Element("Quantity").Value))
            ' The lines are written NotBillable even though the rows carry BillableStatus 1.
            Assert.Equal({"NotBillable", "NotBillable"}, bill.Elements("ItemLineRet").Select(Function(l) l.Element("BillableStatus").Value))
            Dim written = CallsTo(service, "ef_qbi_sendhoursasbill_upd")
            Assert.Equal({Lid(31), Lid(33)}, written.Select(Function(p) p("TaskListID")))
            ' Each row is written back with the same bill TxnID and the vendor as subcontractor.
            Assert.All(written, Sub(p) Assert.Equal({bill.Element("TxnID").Value, Lid(50)}, {p("TxnId"), p("SubcontractorListID")}))
        End Using
    End Sub

    ''' <summary>
    ''' The first row points its customer/job at an id the company file does not have. QuickBooks
    ''' refuses it with 3140, which sets InvalidHours and fills ActionCancelled, while the second
    ''' row is still added.
    ''' </summary>
    <Fact>
    Public Sub SendHoursReportsARefusedTimeEntryAndKeepsTheOthers()
        Dim data As New DataSet
        Dim hours = HoursTable(data, "ef_qbi_sendhours_get")
        AddHours(hours, 40, "Dana Ortiz", 7.75D, "80009999-1767600000", #11/16/2026#)
        AddHours(hours, 41, "Lee Chen", 6.5D, Lid(33), #11/17/2026#)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendHours
            send.QBRequests(Reader("ef_qbi_sendhours_get"), #11/9/2026#, #11/22/2026#)

            Assert.True(send.InvalidHours)
            Assert.StartsWith("QuickBooks error  :  3140  for Lee Chen There is an invalid reference to QuickBooks Customer ""80009999-1767600000""", send.ActionCancelled)
            ' ISO dates compare correctly as strings, so this keeps only entries after the cut-off
            ' and ignores earlier ones.
            Assert.Equal({"2026-11-17"}, qb.Entries("TimeTracking").Select(Function(e) e.Element("TxnDate").Value).Where(Function(d) d > "2026-11-15"))
            Dim message = CallsTo(service, "ef_efmessage_insert").Single()
            ' One message row is inserted for the refusal; MsgText carries the code with a leading
            ' space.
            Assert.Equal({" 3140", "Ensure all eF Authorization components exist in your QuickBooks file."}, {message("MsgText"), message("MsgAction")})
            ' Only the accepted row is written back, so the refused one stays unsent in the
            ' database.
            Assert.Equal(Lid(41), CallsTo(service, "ef_qbi_sendhours_upd").Single()("EmployeeListID"))
        End Using
    End Sub

    ''' <summary>
    ''' Two rows share EmpTimeID 601 and one workday. The first carries 2 WDHours tied to a work
    ''' document, so the send produces a 2 h entry for the document and a 6 h entry for the
    ''' remainder (8 − 2). The duplicate row's 8 hours are not sent a second time.
    ''' </summary>
    <Fact>
    Public Sub SendHoursSplitsOneTimeIDIntoWorkDocAndRemainingHours()
        Dim data As New DataSet
        Dim hours = HoursTable(data, "ef_qbi_sendhours_get")
        hours.Rows.Add("Dana Ortiz", Lid(40), "Standard", 8D, 2D, Lid(70), Lid(50), Lid(3), "0", "na", 601, Lid(31), Lid(60), NoClass, DBNull.Value, 1, #11/18/2026#, "Site visit report")
        hours.Rows.Add("Dana Ortiz", Lid(40), "Standard", 8D, 0D, Lid(70), Lid(50), Lid(3), "0", "na", 601, Lid(31), Lid(60), NoClass, DBNull.Value, 1, #11/18/2026#, DBNull.Value)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendHours
            send.QBRequests(Reader("ef_qbi_sendhours_get"), #11/16/2026#, #11/22/2026#)

            Assert.Null(send.ActionCancelled)
            Assert.Equal({"PT2H0M0S", "PT6H0M0S"}, qb.Entries("TimeTracking").Where(Function(e) e.Element("TxnDate").Value = "2026-11-18").Select(Function(e) e.Element("Duration").Value))
        End Using
    End Sub

    ''' <summary>
    ''' Clearing ClassListID on every row must not stop the add or the modification, and both TxnIDs
    ''' are still written back.
    ''' </summary>
    <Fact>
    Public Sub SendHoursSendsRowsWithoutAClass()
        Dim data As New DataSet
        Dim hours = HoursTable(data, "ef_qbi_sendhours_get")
        AddHours(hours, 40, "Dana Ortiz", 7.75D, Lid(31), #11/16/2026#)
        AddHours(hours, 41, "Lee Chen", 6.5D, Lid(33), #11/10/2026#, Tid(102), "1")
        For Each row As DataRow In hours.Rows
            row("ClassListID") = DBNull.Value
        Next
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendHours
            send.QBRequests(Reader("ef_qbi_sendhours_get"), #11/9/2026#, #11/22/2026#)

            Assert.Null(send.ActionCancelled)
            Dim added = qb.Entries("TimeTracking").Single(Function(e) e.Element("TxnDate").Value = "2026-11-16")
            Assert.Equal({added.Element("TxnID").Value, Tid(102)}, CallsTo(service, "ef_qbi_sendhours_upd").Select(Function(p) p("TxnId")))
        End Using
    End Sub

    ''' <summary>
    ''' An OnCall row with zero hours is sent as a vendor bill instead of a time entry. The memo
    ''' begins with the OnCall marker, the vendor and AP account come from the row, and the quantity
    ''' is 1.00.
    ''' </summary>
    <Fact>
    Public Sub SendHoursBillsAnOnCallRowWithoutHours()
        Dim data As New DataSet
        Dim hours = HoursTable(data, "ef_qbi_sendhours_get")
        AddHours(hours, 40, "Dana Ortiz", 0D, Lid(31), #11/16/2026#)
        hours.Rows(0)("CustomRateType") = "OnCall"
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendHours
            send.QBRequests(Reader("ef_qbi_sendhours_get"), #11/9/2026#, #11/22/2026#)

            Assert.Null(send.ActionCancelled)
            Dim bill = qb.Entries("Bill").Single(Function(e) e.Element("Memo")?.Value.StartsWith("OnCall from eF:"))
            Assert.Equal({Lid(50), Lid(3), "1.00"}, {bill.Element("VendorRef").Element("ListID").Value, bill.Element("APAccountRef").Element("ListID").Value,
                         bill.Element("ItemLineRet").Element("Quantity").Value})
        End Using
    End Sub

    ''' <summary>Expense rows as ef_qbi_sendexpenses_get gives them: one travel-type-1 row of Dana Ortiz a call.</summary>
    Private Shared Function ExpenseTable(data As DataSet) As DataTable
        ' The column order fixed here is the positional order AddExpense and the inline rows
        ' further down must follow.
        Return DataStandIn.Table(data, "ef_qbi_sendexpenses_get", "ExpenseGroupID", GetType(Integer), "EmployeeName", GetType(String),
            "EmployeeListID", GetType(String), "VendorListID", GetType(String), "APAccountListID", GetType(String), "ExpenseReimbursementListID", GetType(String),
            "CreditAccountListID", GetType(String), "Amount", GetType(Decimal), "ReceiptTotal", GetType(Decimal), "ExpenseReportTotal", GetType(Decimal),
            "TravelTypeID", GetType(Integer), "TotalTax", GetType(Decimal), "TotalReceipts", GetType(Decimal), "Unallowable", GetType(Decimal),
            "ReceiptTax", GetType(Decimal), "Purpose", GetType(String), "ContractType", GetType(String), "Receipt", GetType(String), "TravelDesc", GetType(String),
            "EIListID", GetType(String), "TaskListID", GetType(String), "CostCenterID", GetType(Integer), "Quantity", GetType(Decimal), "Rate", GetType(Decimal),
            "BillableStatus", GetType(String), "ClassListID", GetType(String), "TxnID", GetType(String), "WorkDate", GetType(Date), "ResetMsg", GetType(String))
    End Function

    ''' <summary>
    ''' report becomes ExpenseGroupID, which the bills and credits carry as RefNumber. A DBNull card
    ''' puts the row on the reimbursable bill only, while a ListID in CreditAccountListID also makes
    ''' it a card line. amount fills Amount and TotalReceipts.
    ''' </summary>
    Private Shared Sub AddExpense(t As DataTable, report As Integer, amount As Decimal, card As Object, receiptTotal As Decimal, reportTotal As Decimal, purpose As String, day As Date)
        t.Rows.Add(report, "Dana Ortiz", Lid(40), Lid(51), Lid(3), Lid(7), card, amount, receiptTotal, reportTotal, 1, 0D, amount, 0D, 0D, purpose, "T&M",
                   "r.jpg", DBNull.Value, Lid(62), Lid(31), 1, DBNull.Value, DBNull.Value, "Billable", "", DBNull.Value, day, "")
    End Sub

    ''' <summary>
    ''' The first report is dated outside the period being sent, and QuickBooks refuses it.
    ''' ActionCancelled reports the employee's reports as not sent, while the other report's bill is
    ''' still added and its TxnID is written back exactly once.
    ''' </summary>
    <Fact>
    Public Sub SendExpensesWritesBackTheBillsAfterOneOnAClosedDate()
        Dim data As New DataSet
        Dim rows = ExpenseTable(data)
        AddExpense(rows, 101, 180D, DBNull.Value, 180D, 180D, "Hotel", #12/15/2025#)
        AddExpense(rows, 103, 90D, DBNull.Value, 90D, 90D, "Meals", #11/16/2026#)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendExpenses
            send.QBRequests(Reader("ef_qbi_sendexpenses_get"), #11/1/2026#, #11/30/2026#)

            Assert.StartsWith("Dana Ortiz expense reports did not send", send.ActionCancelled)
            Dim bill = qb.Entries("Bill").Single(Function(e) e.Element("RefNumber")?.Value = "103")
            Assert.Equal(bill.Element("TxnID").Value, CallsTo(service, "efs_UPDUserBillTXNID").Single()("TxnId"))
        End Using
    End Sub

    <Fact>
    Public Sub SendExpensesPostsTheEnteredAmountOfAManualCardRow()
        Dim data As New DataSet
        Dim rows = ExpenseTable(data)
        ' Both rows of report 104 carry a receipt total of -1 against a report total of 170, so
        ' each line is posted at its entered Amount: 120 and 50.
        AddExpense(rows, 104, 120D, DBNull.Value, -1D, 170D, "Hotel", #11/16/2026#)
        AddExpense(rows, 104, 50D, Lid(4), -1D, 170D, "Taxi", #11/16/2026#)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendExpenses
            send.QBRequests(Reader("ef_qbi_sendexpenses_get"), #11/1/2026#, #11/30/2026#)

            Assert.Null(send.ActionCancelled)
            Dim bill = qb.Entries("Bill").Single(Function(e) e.Element("RefNumber")?.Value = "104")
            ' The -50.00 line offsets the card-paid line, so the bill nets to the 120 owed to the
            ' employee.
            Assert.Equal({"120.00", "50.00", "-50.00"}, bill.Descendants("Amount").Select(Function(a) a.Value))
            Dim charge = qb.Entries("CreditCardCharge").Single(Function(e) e.Element("RefNumber")?.Value = "104")
            Assert.Equal("50.00", charge.Element("ExpenseLineRet").Element("Amount").Value)
        End Using
    End Sub

    <Fact>
    Public Sub SendExpensesAddsBillsVendorCreditsAndCardChargesAndCredits()
        Dim data As New DataSet
        Dim rows = DataStandIn.Table(data, "ef_qbi_sendexpenses_get", "ExpenseGroupID", GetType(Integer), "EmployeeName", GetType(String),
            "EmployeeListID", GetType(String), "VendorListID", GetType(String), "APAccountListID", GetType(String), "ExpenseReimbursementListID", GetType(String),
            "CreditAccountListID", GetType(String), "Amount", GetType(Decimal), "ReceiptTotal", GetType(Decimal), "ExpenseReportTotal", GetType(Decimal),
            "TravelTypeID", GetType(Integer), "TotalTax", GetType(Decimal), "TotalReceipts", GetType(Decimal), "Unallowable", GetType(Decimal),
            "ReceiptTax", GetType(Decimal), "Purpose", GetType(String), "ContractType", GetType(String), "Receipt", GetType(String), "TravelDesc", GetType(String),
            "EIListID", GetType(String), "TaskListID", GetType(String), "CostCenterID", GetType(Integer), "Quantity", GetType(Decimal), "Rate", GetType(Decimal),
            "BillableStatus", GetType(String), "ClassListID", GetType(String), "TxnID", GetType(String), "WorkDate", GetType(Date), "ResetMsg", GetType(String))
        ' Each array holds group, amount, card account, report total and purpose. The amount fills
        ' Amount, ReceiptTotal and TotalReceipts. Group 101 sums to 230; group 102 is negative,
        ' −55.
        For Each row As Object() In {New Object() {101, 180D, DBNull.Value, 230D, "Hotel"}, New Object() {101, 50D, Lid(4), 230D, "Taxi"},
                                     New Object() {102, -40D, DBNull.Value, -55D, "Hotel refund"}, New Object() {102, -15D, Lid(4), -55D, "Taxi refund"}}
            rows.Rows.Add(row(0), "Dana Ortiz", Lid(40), Lid(51), Lid(3), Lid(7), row(2), row(1), row(1), row(3), 1, 0D, row(1), 0D, 0D, row(4), "T&M",
                          "r.jpg", DBNull.Value, Lid(62), Lid(31), 1, DBNull.Value, DBNull.Value, "Billable", "", DBNull.Value, #11/16/2026#, "")
        Next
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendExpenses
            send.QBRequests(Reader("ef_qbi_sendexpenses_get"), #11/1/2026#, #11/30/2026#)

            Assert.Null(send.ActionCancelled)
            Dim bill = qb.Entries("Bill").Single(Function(e) e.Element("RefNumber")?.Value = "101")
            ' Card-paid lines get a "(cc) " prefix, and a non-empty Receipt adds the "|Receipt
            ' included" suffix.
            Assert.Equal({"Hotel|Receipt included", "(cc) Taxi|Receipt included"}, bill.Elements("ItemLineRet").Select(Function(l) l.Element("Desc").Value))
            ' As with the single-report case, the card line is cancelled by an equal negative
            ' line: 180 + 50 − 50 leaves 180 reimbursable.
            Assert.Equal({"180.00", "50.00", "-50.00"}, bill.Descendants("Amount").Select(Function(a) a.Value))
            ' The negative group becomes a vendor credit with its amounts made positive: 40 + 15 −
            ' 15.
            Dim credit = qb.Entries("VendorCredit").Single(Function(e) e.Element("RefNumber")?.Value = "102")
            Assert.Equal({"40.00", "15.00", "-15.00"}, credit.Descendants("Amount").Select(Function(a) a.Value))
            Dim charge = qb.Entries("CreditCardCharge").Single(Function(e) e.Element("RefNumber")?.Value = "101")
            ' A card charge draws on the row's card account, names the row's vendor as payee, and
            ' posts to the ExpenseReimbursementListID account for the card amount.
            Assert.Equal({Lid(4), Lid(51), Lid(7), "50.00"}, {charge.Element("AccountRef").Element("ListID").Value, charge.Element("PayeeEntityRef").Element("ListID").Value,
                         charge.Element("ExpenseLineRet").Element("AccountRef").Element("ListID").Value, charge.Element("ExpenseLineRet").Element("Amount").Value})
            Assert.Equal("15.00", qb.Entries("CreditCardCredit").Single(Function(e) e.Element("RefNumber")?.Value = "102").Element("ExpenseLineRet").Element("Amount").Value)
            Dim written = CallsTo(service, "efs_UPDUserBillTXNID")
            ' One write-back per report, bill then credit; the card charges and credits are not
            ' written back.
            Assert.Equal({bill.Element("TxnID").Value, credit.Element("TxnID").Value}, written.Select(Function(p) p("TxnId")))
            Assert.All(written, Sub(p) Assert.Equal({Lid(40), Lid(31), Lid(62)}, {p("EmployeeListID"), p("TaskListID"), p("EIListID")}))
        End Using
    End Sub

    ''' <summary>
    ''' The detail row gives 7.5 hours at 150, so the invoice line is 7.50 for 1125.00. The
    ''' time-card row's entry is marked HasBeenBilled and its new EditSequence is written back.
    ''' </summary>
    <Fact>
    Public Sub SendInvoicesAddsTheInvoiceAndMarksItsTimeBilled()
        Dim data As New DataSet
        Settings(data, "time_precision", "2")
        DataStandIn.Table(data, "ef_qbi_sendinvoicedetail_get", "CustJobListID", GetType(String), "InvoiceNbr", GetType(String), "SIListID", GetType(String),
            "ServiceItem", GetType(String), "SIDesc", GetType(String), "TotalAmount", GetType(Decimal), "TotalHours", GetType(Decimal), "ServiceItemPrice", GetType(Decimal)) _
            .Rows.Add(Lid(31), "INV-1001", Lid(60), "Engineering Services", "Engineering services, November", 1125D, 7.5D, 150D)
        DataStandIn.Table(data, "ef_qbi_sendinvoicetimecard_get", "CustJobListID", GetType(String), "InvoiceNbr", GetType(String), "EmployeeListID", GetType(String),
            "TaskListID", GetType(String), "SIListID", GetType(String), "PIListID", GetType(String), "EditSequence", GetType(String), "TxnID", GetType(String),
            "EmployeeHours", GetType(Decimal)).Rows.Add(Lid(31), "INV-1001", Lid(40), Lid(31), Lid(60), Lid(70), "1", Tid(101), 1.7583D)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim send As New eFQBI_SendInvoices
            ' The arguments are customer/job, AR account, invoice number and date; the time of day
            ' is dropped from TxnDate and ServiceDate.
            send.QBRequests(Lid(31), Lid(2), "INV-1001", #11/30/2026 5:00:00 PM#)

            Assert.Null(send.Exception)
            Dim invoice = qb.Entries("Invoice").Single()
            Assert.Equal({"INV-1001", "2026-11-30", Lid(31), Lid(2)}, {invoice.Element("RefNumber").Value, invoice.Element("TxnDate").Value,
                         invoice.Element("CustomerRef").Element("ListID").Value, invoice.Element("ARAccountRef").Element("ListID").Value})
            Assert.Equal({"7.50", "1125.00", "2026-11-30"}, {invoice.Element("InvoiceLineRet").Element("Quantity").Value, invoice.Element("InvoiceLineRet").Element("Amount").Value,
                         invoice.Element("InvoiceLineRet").Element("ServiceDate").Value})
            Dim time = qb.Entry("TimeTracking", Tid(101))
            ' 1.7583 h rewritten as a duration: 0.7583 × 60 = 45.498 min, and 0.498 × 60 = 29.88
            ' s, which rounds to 30 s, giving PT1H45M30S.
            Assert.Equal({"HasBeenBilled", "PT1H45M30S"}, {time.Element("BillableStatus").Value, time.Element("Duration").Value})
            Dim invoiceWritten = CallsTo(service, "ef_qbi_sendinvoice_upd").Single()
            Assert.Equal({Lid(31), "INV-1001"}, {invoiceWritten("ListID"), invoiceWritten("InvoiceNbr")})
            Dim timeWritten = CallsTo(service, "ef_qbi_sendinvoicehours_upd").Single()
            Assert.Equal({Tid(101), time.Element("EditSequence").Value}, {timeWritten("TxnId"), timeWritten("EditSequence")})
        End Using
    End Sub

    ''' <summary>
    ''' The data stand-in answers the detail and the "total" run of the journal-entry procedure with the
    ''' same rows, and the code credits the last row's HoursCost: rows whose others add to zero balance.
    ''' </summary>
    <Fact>
    Public Sub JournalEntryIsAddedWhenBalancedAndRefusedWhenNot()
        Dim data As New DataSet
        ' This account becomes the journal entry's credit line.
        DataStandIn.Table(data, "ef_payliabilityaccount_get", "AccountListID", GetType(String)).Rows.Add(Lid(5))
        For Each procedure In {"efs_JournalEntry_Payroll", "efs_JournalEntry_Accrual"}
            With DataStandIn.Table(data, procedure, "EmployeeName", GetType(String), "TotalHours", GetType(Decimal), "AccountListID", GetType(String),
                                   "BillableStatus", GetType(String), "TaskListID", GetType(String), "HoursCost", GetType(Decimal), "ClassListID", GetType(String)).Rows
                .Add("Dana Ortiz", 8D, Lid(9), "Billable", Lid(31), 600D, Lid(20))
                ' Only the payroll procedure gets the −8 h/−600 row, so labor debits are 600 − 600
                ' + 300 = 300, matching the 300 credit. Accrual debits are 600 + 300 = 900 against
                ' a 300 credit, which is refused.
                If procedure.EndsWith("Payroll") Then .Add("Dana Ortiz", -8D, Lid(9), "Billable", Lid(33), -600D, "")
                .Add("Lee Chen", 4D, Lid(9), "NotBillable", Lid(33), 300D, "")
            End With
        Next
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim labor As New eFQBI_SendJournalEntry With {.JEType = "Labor", .JEEnd = #11/30/2026#}
            labor.subSendJournalEntry()

            Assert.Null(labor.Exception)
            Dim entry = qb.Entries("JournalEntry").Single(Function(e) e.Element("RefNumber").Value = "eFAACT")
            Assert.Equal("2026-11-30", entry.Element("TxnDate").Value)
            Assert.Equal({Lid(5), "300.00"}, {entry.Element("JournalCreditLine").Element("AccountRef").Element("ListID").Value, entry.Element("JournalCreditLine").Element("Amount").Value})
            ' Each memo is name, hours and "hours."; the hours are right-aligned, so 8 and −8 end
            ' in the same column.
            Assert.Equal({"Dana Ortiz   8 hours.", "Dana Ortiz  -8 hours.", "Lee Chen   4 hours."}, entry.Elements("JournalDebitLine").Select(Function(l) l.Element("Memo").Value))
            Assert.Equal({"Billable", "Billable", "NotBillable"}, entry.Elements("JournalDebitLine").Select(Function(l) l.Element("BillableStatus").Value))
            ' The first payroll call asks for the total content level before the detail rows.
            Assert.Equal("total", CallsTo(service, "efs_JournalEntry_Payroll")(0)("JEContentLevel"))

            Dim accrual As New eFQBI_SendJournalEntry With {.JEType = "Accrual", .JEEnd = #11/30/2026#}
            accrual.subSendJournalEntry()
            Assert.StartsWith("3020 The journal entry is not in balance: debits 900.00, credits 300.00.", accrual.ActionCancelled)
            ' The refused accrual adds nothing, so the labor entry is still the only entry with
            ' that RefNumber.
            Assert.Single(qb.Entries("JournalEntry"), Function(e) e.Element("RefNumber").Value = "eFAACT")
        End Using
    End Sub

    ''' <summary>
    ''' A reversal is dated ReversalDate, not JEEnd. Its row has an empty TaskListID, so the credit
    ''' line goes to the row's own account for 300 with no EntityRef.
    ''' </summary>
    <Fact>
    Public Sub JournalEntryReversalTakesARowWithoutATask()
        Dim data As New DataSet
        DataStandIn.Table(data, "ef_payliabilityaccount_get", "AccountListID", GetType(String)).Rows.Add(Lid(5))
        DataStandIn.Table(data, "efs_JournalEntry_Reversal", "EmployeeName", GetType(String), "TotalHours", GetType(Decimal), "AccountListID", GetType(String),
                          "BillableStatus", GetType(String), "TaskListID", GetType(String), "HoursCost", GetType(Decimal), "ClassListID", GetType(String)) _
            .Rows.Add("Lee Chen", 4D, Lid(9), "NotBillable", "", 300D, "")
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim reversal As New eFQBI_SendJournalEntry With {.JEType = "Reversal", .JEEnd = #11/30/2026#, .ReversalDate = #12/1/2026#}
            reversal.subSendJournalEntry()

            Assert.Null(reversal.Exception)
            Dim credit = qb.Entries("JournalEntry").Single(Function(e) e.Element("TxnDate").Value = "2026-12-01").Element("JournalCreditLine")
            Assert.Equal({Lid(9), "300.00"}, {credit.Element("AccountRef").Element("ListID").Value, credit.Element("Amount").Value})
            Assert.Null(credit.Element("EntityRef"))
        End Using
    End Sub

    <Fact>
    Public Sub PeriodImportHandsTheCompanyTransactionsAndReportsToTheDatabase()
        Dim data As New DataSet
        ' Each account is paired with a calc type and cost center, which come back beside the
        ' account's actual amount in the summary rows.
        With DataStandIn.Table(data, "ef_accountdetail_get", "AccountName", GetType(String), "AccountListID", GetType(String), "CalcType", GetType(String), "CostCenterID", GetType(Integer)).Rows
            .Add("Service Revenue", Lid(8), "REV", 1)
            .Add("Rent", Lid(11), "GAE", 1)
        End With
        DataStandIn.Table(data, "ef_costcenter_get", "CostCenterID", GetType(Integer)).Rows.Add(1)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            ' Lee Chen's payroll row comes with an empty Name column.
            Dim company = XDocument.Load(qb.File)
            ' Clears the value of column 5 on one payroll row, so the import must pass an empty
            ' name through instead of failing.
            company.Descendants("DataRow").First(Function(r) r.Element("RowData").@value = "Lee Chen").Elements("ColData").Single(Function(c) c.@colID = "5").@value = Nothing
            company.Save(qb.File)
            Dim period As New eFQBI_ProcessSchedule With {.SessionStart = #11/1/2026#, .SessionEnd = #11/30/2026#, .UserListID = "U1"}
            period.QBRequests()

            Assert.Null(period.Exception)
            ' The session is opened once here and cleaned up once at the end.
            Assert.Single(CallsTo(service, "ef_session_ins"))
            Dim sent = CallsTo(service, "ef_qbi_process_00qbtxnresponse").ToDictionary(Function(p) p("QBElement"), Function(p) XDocument.Parse(p("QBXMLResponse")))
            ' The nine transaction queries run in this order, each answered through
            ' ef_qbi_process_00qbtxnresponse.
            Assert.Equal({"TimeTrackingQuery", "BillQuery", "CCQuery", "CheckQuery", "JEQuery", "CCCreditQuery", "VendorCreditQuery", "DepositQuery", "ChargeQuery"}, sent.Keys)
            Assert.Equal({Tid(101), Tid(102)}, sent("TimeTrackingQuery").Descendants("TxnID").Select(Function(e) e.Value))
            Assert.Single(sent("BillQuery").Descendants("ItemLineRet"))
            ' Every response holds exactly one message element, and its statusCode is 0.
            Assert.All(sent.Values, Sub(x) Assert.Equal("0", x.Root.Element("QBXMLMsgsRs").Elements().Single().@statusCode))
            Dim payroll = CallsTo(service, "ef_qbi_QBPayrollDetail_ins")
            Assert.Equal({"3150.00", "2880.00"}, payroll.Select(Function(p) p("icAmount")))
            Assert.Equal({"Dana Ortiz", ""}, payroll.Select(Function(p) p("icName")))
            ' Both payroll detail rows share the paycheck date, type, account and payroll item;
            ' only the amount and name differ.
            Assert.All(payroll, Sub(p) Assert.Equal({"2026-11-13", "Paycheck", "Direct Labor", "Hourly Regular"}, {p("icDate"), p("icTxnType"), p("icAccount"), p("icPayrollItem")}))
            Dim summary = CallsTo(service, "ef_qbi_accountsummary_ins")
            ' Each mapped account produces one summary row with its calc type and actual amount.
            Assert.Equal({Lid(8) & " REV 20000.00", Lid(11) & " GAE 1500.00"}, summary.Select(Function(p) p("AccountListID") & " " & p("CalcType") & " " & CDec(p("ActualAmount")).ToString("0.00")))
            Assert.Single(CallsTo(service, "ef_sessioncleanup_del"))
        End Using
    End Sub

    <Fact>
    Public Sub MoveReceiptsDownloadsAndZipsTheReceipts()
        ' Receipts are read from local files through file URIs, so the download needs no network.
        Dim source = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())).FullName
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        IO.File.WriteAllText(Path.Combine(source, "hotel.jpg"), "hotel receipt")
        IO.File.WriteAllText(Path.Combine(source, "taxi.jpg"), "taxi receipt")
        Dim data As New DataSet
        ' The download folder does not exist yet, so StartDownload has to create it.
        DataStandIn.Table(data, "efsGettblSystem", "Type", GetType(String), "Value", GetType(String)).Rows.Add("ReceiptDownloadFolder", folder)
        With DataStandIn.Table(data, "ef_expensereceipt_get", "ExpenseGroupID", GetType(Integer), "Receipt", GetType(String)).Rows
            .Add(101, New Uri(Path.Combine(source, "hotel.jpg")).AbsoluteUri)
            .Add(102, New Uri(Path.Combine(source, "taxi.jpg")).AbsoluteUri)
        End With
        Using service As New DataStandIn(data)
            Dim receipts As New clsMoveReceipts
            receipts.StartDownload(#11/1/2026#, #11/30/2026#)

            Assert.Null(receipts.Exception)
            Assert.Equal(folder, receipts.ReceiptFolder)
            ' Downloaded receipts are renamed as "eF", the expense group id, an underscore, then
            ' the source file name.
            Assert.Equal("taxi receipt", IO.File.ReadAllText(Path.Combine(folder, "eF102_taxi.jpg")))
            ' The zip name is built from the period start and end written as year, month and day
            ' digits.
            Using zip = ZipFile.OpenRead(Path.Combine(receipts.eFZipFolder, "eFReceipts_20261101_20261130.zip"))
                Assert.Equal({"eF101_hotel.jpg", "eF102_taxi.jpg"}, zip.Entries.Select(Function(e) e.FullName))
            End Using
        End Using
        Directory.Delete(source, True)
        Directory.Delete(folder, True)
    End Sub

End Class
