Imports System.IO
Imports System.Reflection
Imports eFDesktop
Imports Xunit

''' <summary>
''' Period processing (frmProcessingSchedule) behind the login, as frmMain opens it: its default
''' instance, with the user login would have set, against the sample data and QuickBooks company.
''' </summary>
Public Class ProcessingScheduleTests
    Implements IDisposable

    <Fact>
    Public Sub OpeningLogsTheUserAndShowsTheScheduleAndPreferences()
        ' The sample data has three schedule periods, and the tests rely on their order: row 0 is
        ' not yet processed, row 1 is QB Import Complete and row 2 is Processed.
        Using service As New DataStandIn(Sample())
            Dim form = Open("frmProcessingSchedule")
            ' The single user-log entry joins the EmployeeListID and user name that Open writes
            ' onto frmLogin, with ProcessPeriod as the process name.
            Assert.Equal({"80000001-1111 ProcessPeriod demo"}, QBTestCompany.CallsTo(service, "ef_userlog_ins").Select(Function(p) p("UserListID") & " " & p("ProcessName") & " " & p("UserName")))
            Assert.Equal(3, Part(form, "grdProcessingSchedule").RowCount)
            ' Cells(5) is the status column of the second period, the one Check(form, 1) ticks in
            ' the step 1 tests.
            Assert.Equal("QB Import Complete", Part(form, "grdProcessingSchedule").Rows(1).Cells(5).Value)
            Assert.Equal(2, Part(form, "grdProcessingPreferences").RowCount)
            Assert.Equal("Fiscal Year 01/01/2026 - 12/31/2026", Part(form, "lblFY").Text)
            ' An end-of-month schedule exists in the sample, an end-of-week one does not.
            Assert.False(Part(form, "btnAddEOM").Visible)
            Assert.True(Part(form, "btnAddEOW").Visible)
            ' Nothing is ticked yet, so step 2 is off; Check turns the buttons on by calling
            ' SetStepButtons after ticking.
            Assert.False(Part(form, "btn2_TxnDetails").Enabled)
            Done()
        End Using
    End Sub

    <Fact>
    Public Sub ARunningJob46DisablesTheForm()
        Dim data = Sample()
        ' DataStandIn.Table gives the named result table with that column. The one row makes the
        ' active-job query return job 46, the same job id that step 3 queues for the commit, so a
        ' commit still running locks the grid and the step buttons.
        DataStandIn.Table(data, "ef_JobHist_Active_GET", "jobID", GetType(Integer)).Rows.Add(46)
        Using service As New DataStandIn(data)
            Dim form = Open("frmProcessingSchedule")
            Assert.False(Part(form, "grdProcessingSchedule").Enabled)
            Assert.False(Part(form, "btn1_QBTxns").Enabled)
            Assert.Equal("Processing Schedule is disabled: The job to complete your last activity is running.", Part(form, "lblStatus").Text)
            Done()
        End Using
    End Sub

    <Fact>
    Public Sub Step1SyncsTheListsAndImportsThePeriodFromQuickBooks()
        ' SampleWithAccounts is needed because the import reads the account details; both objects
        ' in the Using are disposed at its end, in reverse order.
        Using qb As New QBTestCompany(), service As New DataStandIn(SampleWithAccounts())
            Dim form = Open("frmProcessingSchedule")
            ' Row 1 is the period whose dates, 11/16 to 11/30, come back below in ef_session_ins.
            Check(form, 1)
            Part(form, "btn1_QBTxns").PerformClick()
            ' DoEvents runs the window messages still queued after the click, so any work posted
            ' back to the form has finished before the asserts read the status.
            Application.DoEvents()

            Assert.Equal("Importing TRANSACTIONS from QuickBooks - COMPLETE", Part(form, "lblStatus").Text)
            Assert.NotEmpty(QBTestCompany.CallsTo(service, "ef_qbi_processqbresponse"))
            ' Each status is PeriodStatus then PreviousStatus. The period passes through QB
            ' Importing - Transactions to QB Import Complete, and both updates carry the status it
            ' had before the step.
            Assert.Equal({"QB Importing - Transactions QB Import Complete", "QB Import Complete QB Import Complete"}, Statuses(service))
            ' Expected dates go through CStr so they use the current culture's format, as the
            ' recorded parameters do; Single also proves exactly one session was opened.
            Assert.Equal(CStr(#11/16/2026#) & " " & CStr(#11/30/2026#), QBTestCompany.CallsTo(service, "ef_session_ins").Select(Function(p) p("SessionStart") & " " & p("SessionEnd")).Single())
            ' The transaction id QBTestCompany.Tid(&H6D) must appear in a vendor-credit response
            ' handed to ef_qbi_process_00qbtxnresponse, so that query's result reaches the
            ' database.
            Assert.Contains(QBTestCompany.CallsTo(service, "ef_qbi_process_00qbtxnresponse"), Function(p) p("QBElement") = "VendorCreditQuery" And p("QBXMLResponse").Contains(QBTestCompany.Tid(&H6D)))
            ' A completed import makes no call to the cancel procedure.
            Assert.Empty(QBTestCompany.CallsTo(service, "efs_ProcessPeriodCancel"))
            Done()
        End Using
    End Sub

    ''' <summary>A profit and loss account that eFAACT does not hold stops the import; it is not filed under the account before it.</summary>
    <Fact>
    Public Sub Step1StopsAtAnAccountNotInEFAACT()
        Dim data = SampleWithAccounts()
        ' Drops the second account-detail row, the Rent account as SampleWithAccounts adds it, so
        ' QuickBooks reports a profit and loss account the database lacks.
        data.Tables("ef_accountdetail_get").Rows.RemoveAt(1)
        Using qb As New QBTestCompany(), service As New DataStandIn(data)
            Dim form = Open("frmProcessingSchedule")
            Check(form, 1)
            Part(form, "btn1_QBTxns").PerformClick()
            Application.DoEvents()

            ' Only the revenue account, Lid(8), gets a summary, shown here as 20000.00 with two
            ' decimals; the missing account's amount is neither inserted nor filed under the row
            ' before it.
            Assert.Equal({QBTestCompany.Lid(8) & " 20000.00"}, QBTestCompany.CallsTo(service, "ef_qbi_accountsummary_ins").Select(Function(p) p("AccountListID") & " " & CDec(p("ActualAmount")).ToString("0.00")))
            ' The stop is reported in the status label with the remedy the user must take; Done
            ' with no arguments proves no dialog was shown.
            Assert.Equal("UNCHECK QuickBooks preference to 'Show lowest subaccount only'. If new account has been added run a Sync Lists.", Part(form, "lblStatus").Text)
            Done()
        End Using
    End Sub

    <Fact>
    Public Sub Step2BuildsTheDetailsOfTheCheckedPeriods()
        Using service As New DataStandIn(Sample())
            Dim form = Open("frmProcessingSchedule")
            Check(form, 1)
            ' Only the QB Import Complete period is ticked, so Commit stays off: step 3 needs a
            ' period that has been through step 2.
            Assert.False(Part(form, "btn3_Commit").Enabled)
            Part(form, "btn2_TxnDetails").PerformClick()

            ' Step 2 runs without a QuickBooks company. It makes one status update and one call to
            ' the backend procedure without CTD.
            Assert.Equal({"BUILDING DETAILS Processed"}, Statuses(service))
            Assert.Single(QBTestCompany.CallsTo(service, "ef_processschedulebackend_withoutCTD"))
            Done()
        End Using
    End Sub

    ''' <summary>The steps follow the least processed of the checked periods, not the last one checked.</summary>
    <Fact>
    Public Sub Step3StaysOffWhileACheckedPeriodIsOnlyImported()
        Using service As New DataStandIn(Sample())
            Dim form = Open("frmProcessingSchedule")
            Check(form, 1)
            ' Ticking both an imported and a processed period enables step 2 and not step 3,
            ' whichever row is ticked last.
            Check(form, 2)
            Assert.True(Part(form, "btn2_TxnDetails").Enabled)
            Assert.False(Part(form, "btn3_Commit").Enabled)
            Done()
        End Using
    End Sub

    <Fact>
    Public Sub Step3QueuesTheCommitJob()
        Using service As New DataStandIn(Sample())
            Dim form = Open("frmProcessingSchedule")
            ' Row 2 is the processed period, the case in which Commit is enabled.
            Check(form, 2)
            Part(form, "btn3_Commit").PerformClick()

            Assert.Equal({"COMMIT PENDING Processed"}, Statuses(service))
            ' Single proves only one job is queued. It records job id 46, the user "admin" rather
            ' than the login's employee id, and the backend procedure with CTD as its other info.
            Dim job = QBTestCompany.CallsTo(service, "ef_JobQueue_INS").Single()
            Assert.Equal({"46", "admin", "ef_processschedulebackend_CTD"}, {job("jobid"), job("userlistid"), job("otherinfo")})
            ' Calls() is a DataTable of the calls made, so Select takes a filter expression; this
            ' one shows the job insert goes to the eFAACTSystem database.
            Assert.Equal("eFAACTSystem", service.Calls().Select("procedure = 'ef_JobQueue_INS'")(0)("database"))
            ' StartsWith checks only the opening of the message that tells the user the job is
            ' queued.
            Assert.StartsWith("eFAACT Admins will be notified", Part(form, "lblStatus").Text)
            Done()
        End Using
    End Sub

    <Fact>
    Public Sub FullYearGLResyncImportsEveryProcessedPeriodGLOnly()
        Using qb As New QBTestCompany(), service As New DataStandIn(SampleWithAccounts())
            Dim form = Open("frmProcessingSchedule")
            ' The full-year box is ticked through UserClick; no schedule row is ticked before the
            ' resync.
            UserClick(Part(form, "chkSyncIndirectsFullFY"))
            Part(form, "btn4_ReSyncFY").PerformClick()

            Assert.Equal("QuickBooks GL Accounts Resync - COMPLETE", Part(form, "lblStatus").Text)
            ' The period not yet processed is left out; the others are marked complete though none was checked.
            Assert.Equal({"GL Account Resync QB Import Complete", "GL Account Resync Processed", "GL Resync Complete QB Import Complete", "GL Resync Complete Processed"}, Statuses(service))
            ' Periods are visited in grid order, the 11/16 period before the 11/1 one, and each
            ' gets one GL account-summary sync.
            Assert.Equal({CStr(#11/16/2026#), CStr(#11/1/2026#)}, QBTestCompany.CallsTo(service, "ef_qbi_GLsync_accountsummary").Select(Function(p) p("SessionStart")))
            ' The calculation history is rebuilt once after all periods, not once per period.
            Assert.Single(QBTestCompany.CallsTo(service, "efs_RebuildASessiontblCalcHist"))
            ' The resync clears the full-year box when it completes.
            Assert.False(Part(form, "chkSyncIndirectsFullFY").Checked)
            Done()
        End Using
    End Sub

    ''' <summary>Zip Receipts zips the receipts of each ticked processed period and says how many and where.</summary>
    <Fact>
    Public Sub ZipReceiptsZipsTheReceiptsOfTheTickedProcessedPeriods()
        ' A fresh temporary folder holds the receipt file and, later, the eFZip folder with the
        ' archive; it is removed recursively at the end.
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim receipt = Path.Combine(Directory.CreateDirectory(folder).FullName, "hotel.jpg")
        File.WriteAllText(receipt, "hotel receipt")
        Dim data = Sample()
        ' Select must find each setting in sample.xml's system table, or index 0 throws;
        ' ShowReceiptButton = 1 makes the Zip Receipts button visible.
        data.Tables("efsGettblSystem").Select("Type = 'ShowReceiptButton'")(0)("Value") = "1"
        data.Tables("efsGettblSystem").Select("Type = 'ReceiptDownloadFolder'")(0)("Value") = folder
        ' The receipt is given as a file URI to the local file, for expense group 101.
        DataStandIn.Table(data, "ef_expensereceipt_get", "ExpenseGroupID", GetType(Integer), "Receipt", GetType(String)).Rows.Add(101, New Uri(receipt).AbsoluteUri)
        Using service As New DataStandIn(data)
            Dim form = Open("frmProcessingSchedule")
            ' Row 2 is the processed period 11/1 to 11/15. Its dates name the zip and are the
            ' range asked of ef_expensereceipt_get.
            Check(form, 2)
            Assert.True(Part(form, "btnZipInvoiceReceipts").Visible)
            Part(form, "btnZipInvoiceReceipts").PerformClick()

            ' The message joins the count and the folder, with a backslash before eFZip.
            Dim zipped = "1 receipt(s) zipped. " & folder & "\eFZip"
            Assert.Equal(zipped, Part(form, "lblStatus").Text)
            Assert.True(Part(form, "lblStatus").Visible)
            Assert.Equal({CStr(#11/1/2026#) & " " & CStr(#11/15/2026#)}, QBTestCompany.CallsTo(service, "ef_expensereceipt_get").Select(Function(p) p("StartDate") & " " & p("EndDate")))
            ' The zip is named eFReceipts_ followed by the start and end dates as yyyyMMdd.
            Assert.True(File.Exists(Path.Combine(folder, "eFZip", "eFReceipts_20261101_20261115.zip")))
            ' A second click over the existing zip still reports one receipt, so the count is not
            ' carried over between clicks.
            Part(form, "btnZipInvoiceReceipts").PerformClick()
            Assert.Equal(zipped, Part(form, "lblStatus").Text)
            Done()
        End Using
        ' The folder is deleted only after the Using block has ended.
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub AddEOWRebuildsTheScheduleOnlyOnYes()
        Using service As New DataStandIn(Sample())
            ' The answers feed the dialogs in order: the first Add EOW prompt gets No, the second
            ' Yes.
            Dim form = Open("frmProcessingSchedule", "No", "Yes")
            Part(form, "btnAddEOW").PerformClick()
            ' After No, the schedule is not rebuilt.
            Assert.Empty(QBTestCompany.CallsTo(service, "efs_BuildProcessingSchedule_IncludeEOW"))
            Part(form, "btnAddEOW").PerformClick()
            Assert.Single(QBTestCompany.CallsTo(service, "efs_BuildProcessingSchedule_IncludeEOW"))
            Assert.Equal("Your processing schedule now includes End of Week.", Part(form, "lblStatus").Text)
            ' One confirmation dialog per click, and none after the rebuild.
            Assert.Equal(2, Boxes.Shown.Count)
            Done(Boxes.Shown.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub AddEOMRebuildsTheSchedule()
        Dim data = Sample()
        ' Emptying the end-of-month result shows btnAddEOM, which is hidden with the sample as
        ' loaded.
        data.Tables("ef_processingschedule_eom_get").Rows.Clear()
        Using service As New DataStandIn(data)
            ' The single Yes answers the confirmation the click raises.
            Dim form = Open("frmProcessingSchedule", "Yes")
            Assert.True(Part(form, "btnAddEOM").Visible)
            Part(form, "btnAddEOM").PerformClick()
            Assert.Single(QBTestCompany.CallsTo(service, "efs_BuildProcessingSchedule_IncludeEOM"))
            Assert.Equal("Your processing schedule now includes End of Month.", Part(form, "lblStatus").Text)
            Done(Boxes.Shown.ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub ApplyChangesSchedulesTheTickedContractsAndRemovesTheUnticked()
        Dim data = Sample()
        ' Adds a third contract, 8000A003-1, unticked and not processed; the values follow the
        ' column order of that table in sample.xml.
        data.Tables("ef_invoiceschedule_get").Rows.Add("false", "false", "Lakeside Clinic:Roof Study", "8000A003-1", "8000C003-1", 3, #12/1/2026#, #12/15/2026#, "Not Processed", "false")
        Using service As New DataStandIn(data)
            Dim form = Open("frmProcessingSchedule")
            Dim contracts = Part(form, "grdContracts")
            Assert.Equal(3, contracts.RowCount)
            ' Selecting schedule row 0 picks the period the changes apply to. Its end date,
            ' 12/15/2026, is passed with each contract below.
            Part(form, "grdProcessingSchedule").Rows(0).Selected = True
            contracts.Rows(0).Cells(0).Value = False
            ' Unticks the first contract (8000A001-1) and ticks the new third one (8000A003-1),
            ' leaving the second as it was.
            contracts.Rows(2).Cells(0).Value = True
            Part(form, "btnApplyContractChanges").PerformClick()

            Dim day = CStr(#12/15/2026#)
            ' Only the newly ticked contract gets a manual invoice date, with the login's employee
            ' id as its user.
            Assert.Equal({"8000A003-1 " & day & " 80000001-1111"}, QBTestCompany.CallsTo(service, "efs_INStblContractInvoiceDatesManual").Select(Function(p) p("ContractListID") & " " & p("InvoiceEndDate") & " " & p("eUserID")))
            ' Both changed contracts are maintained, with UpdateSchedule True for the ticked one
            ' and False for the unticked one; the untouched second contract is not. The strings
            ' are sorted, so call order does not matter.
            Assert.Equal({"False 8000A001-1 " & day & " 8000C001-1 0", "True 8000A003-1 " & day & " 8000C003-1 0"},
                         QBTestCompany.CallsTo(service, "efs_MaintainContractInvoiceDatesFromProcessing").Select(Function(p) p("UpdateSchedule") & " " & p("ContractListID") & " " & p("EndDate") & " " & p("CNListID") & " " & p("FPAMount")).OrderBy(Function(s) s))
            ' After the changes, the schedule is rebuilt once from the contract dates.
            Assert.Single(QBTestCompany.CallsTo(service, "efs_BuildProcessingScheduleFromContractDates"))
            Assert.Equal("Invoice Schedule update completed for " & day & ".", Part(form, "LblStatusContract").Text)
            Done()
        End Using
    End Sub

    <Fact>
    Public Sub ClickingAPreferenceTogglesTheCompanySetting()
        Using service As New DataStandIn(Sample())
            Dim form = Open("frmProcessingSchedule")
            Dim preferences As DataGridView = Part(form, "grdProcessingPreferences")
            preferences.CurrentCell = preferences.Rows(1).Cells(2)
            ' Column 2 of row 1 is made current, and then the protected OnCellClick is invoked by
            ' reflection to raise CellClick for that cell.
            GetType(DataGridView).GetMethod("OnCellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(preferences, {New DataGridViewCellEventArgs(2, 1)})

            Dim update = QBTestCompany.CallsTo(service, "ef_companysettings_upd").Single()
            ' Row 1 is the SyncInactive setting, and this single click sends True.
            Assert.Equal({"SyncInactive", "True"}, {update("SettingType"), update("SettingValue")})
            Assert.Equal("Period processing setting update complete.", Part(form, "lblStatus").Text)
            Done()
        End Using
    End Sub

    ''' <summary>A period with no contracts shows none, not the contracts of the period shown before.</summary>
    <Fact>
    Public Sub APeriodWithNoContractsShowsNoContracts()
        Dim data = Sample()
        Dim contracts = data.Tables("ef_invoiceschedule_get")
        ' Every contract row gets the StartDate 12/1/2026, the period shown at open, so a query
        ' for another period's start date is expected to match none.
        contracts.Columns.Add("StartDate", GetType(String))
        For Each row As DataRow In contracts.Rows
            row("StartDate") = CStr(#12/1/2026#)
        Next
        Using service As New DataStandIn(data)
            Dim form = Open("frmProcessingSchedule")
            Assert.Equal(2, Part(form, "grdContracts").RowCount)
            ' The protected OnCellMouseClick is invoked by reflection with a left click on column
            ' 2 of row 1, the 11/16 period.
            GetType(DataGridView).GetMethod("OnCellMouseClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Part(form, "grdProcessingSchedule"), {New DataGridViewCellMouseEventArgs(2, 1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})

            ' The contracts are asked for again with that period's start date.
            Assert.Equal(CStr(#11/16/2026#), QBTestCompany.CallsTo(service, "ef_invoiceschedule_get").Last()("StartDate"))
            ' The grid is emptied rather than left holding the contracts of the period shown
            ' before.
            Assert.Equal(0, Part(form, "grdContracts").RowCount)
            Done()
        End Using
    End Sub

    ''' <summary>A click on the preferences' column header changes no setting.</summary>
    <Fact>
    Public Sub ClickingThePreferencesHeaderChangesNoSetting()
        Using service As New DataStandIn(Sample())
            Dim form = Open("frmProcessingSchedule")
            Dim preferences As DataGridView = Part(form, "grdProcessingPreferences")
            preferences.CurrentCell = preferences.Rows(1).Cells(2)
            ' A header click raises CellClick with row -1 (the Mono grid raises none, so the handler is called as it would be).
            form.GetType().GetMethod("grdProcessingPreferences_CellClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(form, {preferences, New DataGridViewCellEventArgs(2, -1)})

            ' A click with row -1 sends no setting update.
            Assert.Empty(QBTestCompany.CallsTo(service, "ef_companysettings_upd"))
            Done()
        End Using
    End Sub

    ''' <summary>The sample data with the QuickBooks company's profit and loss accounts (revenue, rent) among the account details the period import reads.</summary>
    Private Shared Function SampleWithAccounts() As DataSet
        Dim data = Sample()
        ' Two accounts with CalcType REV and GAE, both in cost center 1, keyed by the QuickBooks
        ' list ids Lid(8) and Lid(11).
        With DataStandIn.Table(data, "ef_accountdetail_get", "AccountName", GetType(String), "AccountListID", GetType(String), "CalcType", GetType(String), "CostCenterID", GetType(Integer)).Rows
            .Add("Service Revenue", QBTestCompany.Lid(8), "REV", 1)
            .Add("Rent", QBTestCompany.Lid(11), "GAE", 1)
        End With
        Return data
    End Function

    ''' <summary>The data stand-in's sample data.</summary>
    Friend Shared Function Sample() As DataSet
        Dim data As New DataSet
        ' ReadSchema keeps the column types declared in the file. The file is read on each call,
        ' so every test gets its own copy to edit.
        data.ReadXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sample.xml"), XmlReadMode.ReadSchema)
        Return data
    End Function

    ''' <summary>The program's default form instance of that name (My.Forms), as its menu opens it.</summary>
    Friend Shared Function Program(name As String) As Object
        ' My.Forms lives on the non-public My.MyProject type, so it is fetched by reflection from
        ' the program's assembly; that gives the same default instances the program itself uses.
        Dim forms = GetType(frmLogin).Assembly.GetType("eFDesktop.My.MyProject").GetProperty("Forms", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        ' A My.Forms property creates a new form when its instance is Nothing or disposed, so
        ' after Close each test gets a fresh form.
        Return forms.GetType().GetProperty(name).GetValue(forms)
    End Function

    ''' <summary>A control or item of a form, by its designer name.</summary>
    Friend Shared Function Part(form As Object, name As String) As Object
        ' Designer controls declared WithEvents are properties in Visual Basic, so GetProperty
        ' finds them, and IgnoreCase lets names match however they are cased. An unknown name
        ' gives Nothing, and the call throws.
        Return form.GetType().GetProperty(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase).GetValue(form)
    End Function

    ''' <summary>The dialogs shown since Open, answered in turn with its answers.</summary>
    Friend Shared Boxes As Dialogs

    ''' <summary>Sets what login leaves behind (the user) and opens the screen.</summary>
    Friend Shared Function Open(screen As String, ParamArray answers() As String) As Object
        ' Each Open starts a new Dialogs with these answers, so Shown holds only the dialogs since
        ' this call.
        Boxes = New Dialogs(answers)
        Dim login = Program("frmLogin")
        ' These late-bound sets on Object leave the login state that the screens read, such as the
        ' user log's employee id and name.
        login.EmployeeListID = "80000001-1111"
        Part(login, "username").Text = "demo"
        ' The SwitchCustID value written here reappears as the customer id and SessionID 41 in the
        ' report tests.
        SaveSetting("zalvilix", "efaact", "SwitchCustID", "41")
        Dim form = Program(screen)
        ' Show raises Load, and DoEvents runs what it queued before the test looks at the form.
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>The dialogs shown must be those expected.</summary>
    Friend Shared Sub Done(ParamArray expected() As String)
        ' Assert.Equal compares the texts in order, so a call with no arguments requires that no
        ' dialog was shown.
        Assert.Equal(expected, Boxes.Shown)
    End Sub

    ''' <summary>After each test, pass or fail: the open forms are disposed.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Close()
    End Sub

    Friend Shared Sub Close()
        ' ToList copies the forms first, since disposing a form removes it from OpenForms while it
        ' is being enumerated.
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            form.Dispose()
        Next
        ' DoEvents lets messages left by the disposed forms run before the dialogs are released.
        Application.DoEvents()
        ' Boxes is Nothing until the first Open, hence the null-conditional call.
        Boxes?.Dispose()
    End Sub

    Private Shared Sub Check(form As Object, row As Integer)
        Dim grid As DataGridView = Part(form, "grdProcessingSchedule")
        grid.Rows(row).Cells(0).Value = True
        ' Setting the cell in code raises no user event, so SetStepButtons is called late-bound to
        ' update the buttons as a tick would.
        form.SetStepButtons()
    End Sub

    ''' <summary>Each status update as "PeriodStatus PreviousStatus", in order.</summary>
    Private Shared Function Statuses(service As DataStandIn) As String()
        ' Calls come back in the order they were made, so the statuses can be compared as a
        ' sequence.
        Return QBTestCompany.CallsTo(service, "efs_UPDProcessingScheduleStatus").Select(Function(p) p("PeriodStatus") & " " & p("PreviousStatus")).ToArray()
    End Function

End Class
