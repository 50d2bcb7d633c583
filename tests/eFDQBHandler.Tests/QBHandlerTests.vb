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

    <Fact>
    Public Sub FirstConnectBindsTheCompanyEIN()
        Dim data As New DataSet
        Settings(data, "ProductRegistrationCode", "PC-777")
        Using qb As New QBTestCompany(registeredEIN:=""), service As New DataStandIn(data)
            Dim activity As New QBInterfaceActivity
            activity.SubQBConnect(1)

            Assert.Null(activity.ListException)
            Assert.False(activity.QBConnectError)
            Assert.Equal(Path.GetFullPath(qb.File), activity.CurrentQBFileInfo)
            Assert.Equal(EIN, GetSetting("zalvilix", "efaact", "QBCompanyEIN"))
            Assert.Equal(qb.File, CallsTo(service, "ef_companysettings_upd").Single()("SettingValue"))
            Dim bind = CallsTo(service, "efs_UPDtblCustomer_CompanyEIN_FirstTimeOnly").Single()
            Assert.Equal({"PC-777", EIN, "41"}, {bind("ProductCode"), bind("CompanyEIN"), bind("customerid")})
            Dim company = CallsTo(service, "ef_company_update").Single()
            Assert.Equal({"Harbor Point Engineering", EIN}, {company("QBCompanyName"), company("QBCompanyEIN")})
        End Using
    End Sub

    <Fact>
    Public Sub ConnectRefusesAnotherCompanyAndAMissingFile()
        Dim data As New DataSet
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
            Assert.Empty(CallsTo(service, "ef_company_update"))

            Environment.SetEnvironmentVariable("QBFC_COMPANY_FILE", qb.File & ".missing")
            Dim second As New QBInterfaceActivity
            second.SubQBConnect(1)
            Assert.True(second.QBConnectError)
            Assert.Equal("QuickBooks connection not available, ensure  your QuickBooks company file is open", second.ListException.Message)
        End Using
    End Sub

    <Fact>
    Public Sub SyncListsHandsEachListToTheDatabaseWithExternalEmployeesAndAccruals()
        Dim data As New DataSet
        Settings(data, "ExternalEmployeeSource", "1", "QBUpdateAccrual", "1")
        With DataStandIn.Table(data, "ef_qbi_employee_get", "EmployeeListID", GetType(String), "EmployeeName", GetType(String), "FirstName", GetType(String),
                               "MiddleName", GetType(String), "LastName", GetType(String), "HireDate", GetType(Date), "ReleaseDate", GetType(Date),
                               "SSN", GetType(String), "MobileNumber", GetType(String), "IsActive", GetType(Integer), "EditSequence", GetType(String)).Rows
            .Add(DBNull.Value, "Pat Kim", "Pat", DBNull.Value, "Kim", #11/2/2026#, DBNull.Value, "222-33-4444", DBNull.Value, 1, DBNull.Value)
            .Add(Lid(41), "Lee Chen", "Lee", DBNull.Value, "Chen", #3/1/2024#, DBNull.Value, DBNull.Value, "217-555-0199", 1, "1")
        End With
        DataStandIn.Table(data, "wrs_EmpAccrualPolicy", "EmployeeListID", GetType(String), "PolicyHoursAccrued", GetType(Decimal),
                          "PolicyAccrualPeriod", GetType(Integer)).Rows.Add(Lid(40), 6.75D, 2)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim lists As New eFQBI_ProcessList
            lists.QBRequests()

            Assert.Null(lists.Exception)
            Assert.Equal({"eF_Expense", "eF_TimeCard"}, qb.Entries("VendorType").Select(Function(e) e.Element("Name").Value))
            Assert.Equal("Kim", qb.Entries("Employee").Single(Function(e) e.Element("Name").Value = "Pat Kim").Element("LastName").Value)
            Assert.Equal("217-555-0199", qb.Entry("Employee", Lid(41)).Element("Mobile").Value)
            Dim vacation = qb.Entry("Employee", Lid(40)).Element("EmployeePayrollInfo").Element("VacationHours")
            Assert.Equal({"PT6H45M0S", "EveryPaycheck", "PT40H0M0S"}, {vacation.Element("HoursAccrued").Value, vacation.Element("AccrualPeriod").Value, vacation.Element("HoursAvailable").Value})

            Dim sent = CallsTo(service, "ef_qbi_processqbresponse")
            Assert.Equal({"CompanyQuery", "PreferencesQuery", "AccountQuery", "ItemOtherQuery", "ClassQuery", "VendorQuery", "PriceLevelQuery",
                          "ItemServiceQuery", "ItemInventoryQuery", "ItemInventoryAssemblyQuery", "ItemNonInventoryQuery", "ItemFixedAssetQuery",
                          "PayrollItemWageQuery", "PayrollItemNonWageQuery", "CustomerQuery", "EmployeeMod", "EmployeeQuery"}, sent.Select(Function(p) p("QBElement")))
            Dim accounts = XDocument.Parse(sent(2)("QBXMLResponse")).Descendants("AccountRet").ToList()
            Assert.Equal(11, accounts.Count)
            Assert.All(accounts, Sub(a) Assert.Equal({"ListID", "TimeModified", "Name", "FullName", "IsActive", "Sublevel", "AccountType", "AccountNumber"}, a.Elements().Select(Function(e) e.Name.LocalName)))
            Assert.Equal(2, XDocument.Parse(sent(15)("QBXMLResponse")).Descendants().Count(Function(e) e.@statusCode = "0"))
            Dim employees = XDocument.Parse(sent(16)("QBXMLResponse")).Descendants("EmployeeRet").Select(Function(e) e.Element("Name").Value)
            Assert.Equal({"Dana Ortiz", "Lee Chen", "Pat Kim"}, employees)
        End Using
    End Sub

End Class
