Imports eFDesktop
Imports Xunit
Imports eFDesktop.Tests.QBTestCompany

''' <summary>
''' frmJournalEntry behind the login: Period Labor, Accrual with Reversal and Leave Accrual, each a
''' journal entry in a copy of the QuickBooks stand-in's company, from the rows the data stand-in
''' gives the entry's procedure.
''' </summary>
Public Class JournalEntryTests

    ''' <summary>
    ''' Pay periods ending 11/15 and 11/30 (the current one starts on the given day), month end 11/30,
    ''' the liability accounts, and rows for each procedure named: balanced ones (the last row's cost
    ''' is also the "total" run's credit) or, with "!" in front, rows that do not balance.
    ''' </summary>
    Private Shared Function PeriodData(periodStart As Date, ParamArray procedures() As String) As DataSet
        Dim data As New DataSet
        With DataStandIn.Table(data, "ef_payperiodendlist_get", "PPE", GetType(Date)).Rows
            .Add(#11/15/2026#)
            .Add(#11/30/2026#)
        End With
        DataStandIn.Table(data, "ef_payperiodstart_get", "PPS", GetType(Date)).Rows.Add(periodStart)
        DataStandIn.Table(data, "ef_payperiodend_get", "PPE", GetType(Date)).Rows.Add(#11/30/2026#)
        DataStandIn.Table(data, "ef_monthend_get", "EOM", GetType(Date)).Rows.Add(#11/30/2026#)
        DataStandIn.Table(data, "ef_payliabilityaccount_get", "AccountListID", GetType(String)).Rows.Add(Lid(5))
        DataStandIn.Table(data, "ef_leaveliabilityaccount_get", "AccountListID", GetType(String)).Rows.Add(Lid(6))
        For Each procedure In procedures
            With DataStandIn.Table(data, procedure.TrimStart("!"c), "EmployeeName", GetType(String), "TotalHours", GetType(Decimal), "AccountListID", GetType(String),
                                   "BillableStatus", GetType(String), "TaskListID", GetType(String), "HoursCost", GetType(Decimal), "ClassListID", GetType(String)).Rows
                .Add("Dana Ortiz", 8D, Lid(9), "Billable", Lid(31), 600D, "")
                If Not procedure.StartsWith("!") Then .Add("Dana Ortiz", -8D, Lid(9), "Billable", Lid(33), -600D, "")
                .Add("Lee Chen", 4D, Lid(9), "NotBillable", Lid(33), 300D, "")
            End With
        Next
        Return data
    End Function

    ''' <summary>The journal entries this test added, as "date credit-account debit-account".</summary>
    Private Shared Function Added(qb As QBTestCompany) As List(Of String)
        Return qb.Entries("JournalEntry").Where(Function(e) e.Element("TxnID").Value <> Tid(107)).Select(Function(e) e.Element("TxnDate").Value & " " &
            e.Element("JournalCreditLine").Element("AccountRef").Element("ListID").Value & " " & e.Element("JournalDebitLine").Element("AccountRef").Element("ListID").Value).ToList()
    End Function

    ''' <summary>
    ''' Period Labor posts the labor of the chosen pay period end to QuickBooks, crediting the pay
    ''' liability account, and tells when the pay period crosses months.
    ''' </summary>
    <Fact>
    Public Sub PeriodLaborPostsTheChosenPayPeriod()
        Using qb As New QBTestCompany(), service As New DataStandIn(PeriodData(#10/26/2026#, "efs_JournalEntry_Payroll")), dialogs As New Dialogs(), form = ShowScreen("frmJournalEntry")
            Ctl(Of ComboBox)(form, "cboPayPeriodEnd").SelectedValue = #11/30/2026#
            Application.DoEvents()
            Press(form, "btnPayroll")

            Assert.Empty(dialogs.Shown)
            Assert.Equal({"2026-11-30 " & Lid(5) & " " & Lid(9)}, Added(qb))
            Assert.Equal("Labor JE sent containing 4 lines dated " & #11/30/2026#.ToShortDateString() & ".", Ctl(Of Label)(form, "lblStatus").Text)
            Assert.StartsWith("Pay period " & #10/26/2026#.ToShortDateString() & " - " & #11/30/2026#.ToShortDateString() & " crosses months.", Ctl(Of Label)(form, "lblMessage").Text)
            Assert.All(CallsTo(service, "efs_JournalEntry_Payroll"), Sub(p) Assert.Equal(CStr(#11/30/2026#), p("EndDate")))
        End Using
    End Sub

    ''' <summary>
    ''' Accrue/Reverse posts the accrual on the accrual date and its reversal, liability debited, on
    ''' the reversal date, the day after.
    ''' </summary>
    <Fact>
    Public Sub AccrualIsPostedAndReversedTheNextDay()
        Using qb As New QBTestCompany(), service As New DataStandIn(PeriodData(#11/16/2026#, "efs_JournalEntry_Accrual", "efs_JournalEntry_Reversal")),
              dialogs As New Dialogs(), form = ShowScreen("frmJournalEntry")
            Assert.Equal(#11/30/2026#, Ctl(Of DateTimePicker)(form, "dtLaborAccrual").Value)
            Assert.Equal(#12/1/2026#, Ctl(Of DateTimePicker)(form, "dtReversalDate").Value)
            Press(form, "btnAccRev")

            Assert.Empty(dialogs.Shown)
            Assert.Equal({"2026-11-30 " & Lid(5) & " " & Lid(9), "2026-12-01 " & Lid(9) & " " & Lid(5)}, Added(qb))
            Assert.Equal("Reversal JE sent containing 4 lines dated " & #12/1/2026#.ToShortDateString() & ".", Ctl(Of Label)(form, "lblStatus").Text)
        End Using
    End Sub

    ''' <summary>The reversal is sent even when QuickBooks refuses the accrual, whose failure is told.</summary>
    <Fact>
    Public Sub RefusedAccrualIsToldAndTheReversalStillSent()
        Using qb As New QBTestCompany(), service As New DataStandIn(PeriodData(#11/16/2026#, "!efs_JournalEntry_Accrual", "efs_JournalEntry_Reversal")),
              dialogs As New Dialogs(), form = ShowScreen("frmJournalEntry")
            Press(form, "btnAccRev")

            Assert.Equal({"2026-12-01 " & Lid(9) & " " & Lid(5)}, Added(qb))
            Assert.Equal("Verify posting account setup found in top section of eFC Account Allocations", Ctl(Of Label)(form, "lblMessage").Text)
            Assert.StartsWith("Reversal JE sent", Ctl(Of Label)(form, "lblStatus").Text)
        End Using
    End Sub

    ''' <summary>A pay period ending after today can be chosen: the accrual date is its end.</summary>
    <Fact>
    Public Sub APayPeriodEndingAfterTodayCanBeChosen()
        Dim periodEnd = Today.AddDays(14)
        Dim data = PeriodData(#11/16/2026#)
        data.Tables("ef_payperiodendlist_get").Rows.Add(periodEnd)
        data.Tables("ef_monthend_get").Rows(0)("EOM") = periodEnd
        Using service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmJournalEntry")
            Ctl(Of ComboBox)(form, "cboPayPeriodEnd").SelectedValue = periodEnd
            Application.DoEvents()

            Assert.Empty(dialogs.Shown)
            Assert.Equal(periodEnd, Ctl(Of DateTimePicker)(form, "dtLaborAccrual").Value)
            Assert.Equal(periodEnd.AddDays(1), Ctl(Of DateTimePicker)(form, "dtReversalDate").Value)
        End Using
    End Sub

    ''' <summary>Leave Accrual posts the leave of the chosen pay period end against the leave liability account.</summary>
    <Fact>
    Public Sub LeaveAccrualPostsAgainstTheLeaveLiability()
        Using qb As New QBTestCompany(), service As New DataStandIn(PeriodData(#11/16/2026#, "efs_JournalEntry_LeaveAcc")), dialogs As New Dialogs(), form = ShowScreen("frmJournalEntry")
            Ctl(Of ComboBox)(form, "cboPayPeriodEnd").SelectedValue = #11/15/2026#
            Application.DoEvents()
            Press(form, "btnLeaveAccrual")

            Assert.Empty(dialogs.Shown)
            Assert.Equal({"2026-11-15 " & Lid(6) & " " & Lid(9)}, Added(qb))
            Assert.StartsWith("LeaveAccrual JE sent containing 4 lines", Ctl(Of Label)(form, "lblStatus").Text)
        End Using
    End Sub

End Class
