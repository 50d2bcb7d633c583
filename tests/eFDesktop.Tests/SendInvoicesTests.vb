Imports eFDesktop
Imports Xunit
Imports eFDesktop.Tests.QBTestCompany

''' <summary>
''' frmSendInvoices behind the login: the invoices listed and the ticked ones sent to a copy of the
''' QuickBooks stand-in's company, with what went back to the data stand-in.
''' </summary>
Public Class SendInvoicesTests

    ''' <summary>
    ''' The invoices listed (customer job, invoice number), each with one service line as 002's
    ''' invoice procedures give it; the first also has a time entry to mark billed.
    ''' </summary>
    Private Shared Function InvoiceData(ParamArray invoices() As String) As DataSet
        Dim data As New DataSet
        Settings(data, "BackPickupDays", "30", "time_precision", "2")
        Dim listed = DataStandIn.Table(data, "ef_qbi_sendinvoices_get", "FullName", GetType(String), "InvoiceStart", GetType(Date), "InvoiceEnd", GetType(Date),
            "InvoiceTotal", GetType(Decimal), "InvoiceNbr", GetType(String), "InvoiceSentToQB", GetType(Boolean), "ListID", GetType(String), "ARAccountListID", GetType(String))
        Dim detail = DataStandIn.Table(data, "ef_qbi_sendinvoicedetail_get", "CustJobListID", GetType(String), "InvoiceNbr", GetType(String), "SIListID", GetType(String),
            "ServiceItem", GetType(String), "SIDesc", GetType(String), "TotalAmount", GetType(Decimal), "TotalHours", GetType(Decimal), "ServiceItemPrice", GetType(Decimal))
        For i = 0 To invoices.Length - 1 Step 2
            listed.Rows.Add("Job " & invoices(i + 1), #11/1/2026#, #11/30/2026#, 1125D, invoices(i + 1), False, invoices(i), Lid(2))
            detail.Rows.Add(invoices(i), invoices(i + 1), Lid(60), "Engineering Services", "Engineering services, November", 1125D, 7.5D, 150D)
        Next
        DataStandIn.Table(data, "ef_qbi_sendinvoicetimecard_get", "CustJobListID", GetType(String), "InvoiceNbr", GetType(String), "EmployeeListID", GetType(String),
            "TaskListID", GetType(String), "SIListID", GetType(String), "PIListID", GetType(String), "EditSequence", GetType(String), "TxnID", GetType(String),
            "EmployeeHours", GetType(Decimal)).Rows.Add(invoices(0), invoices(1), Lid(40), invoices(0), Lid(60), Lid(70), "1", Tid(101), 1.75D)
        Return data
    End Function

    Private Shared Function Grid(form As Form) As DataGridView
        Return Ctl(Of DataGridView)(form, "grdInvoices")
    End Function

    ''' <summary>
    ''' Only the ticked invoice goes to QuickBooks (its customer job, AR account, number and end date),
    ''' it is reported to the database, and the list is filled again.
    ''' </summary>
    <Fact>
    Public Sub SendInvoicesSendsTheTickedInvoices()
        Using qb As New QBTestCompany(), service As New DataStandIn(InvoiceData(Lid(31), "INV-1001", Lid(33), "INV-1002")), dialogs As New Dialogs(),
              form = ShowScreen("frmSendInvoices")
            Assert.Equal(2, Grid(form).RowCount)
            Grid(form).Rows(1).Cells(0).Value = True
            Press(form, "btnSend")

            Assert.Empty(dialogs.Shown)
            Assert.Equal("Send of invoices complete.", Ctl(Of Label)(form, "lblStatus").Text)
            Dim invoice = qb.Entries("Invoice").Single()
            Assert.Equal({"INV-1002", "2026-11-30", Lid(33), Lid(2)}, {invoice.Element("RefNumber").Value, invoice.Element("TxnDate").Value,
                         invoice.Element("CustomerRef").Element("ListID").Value, invoice.Element("ARAccountRef").Element("ListID").Value})
            Assert.Equal("1125.00", invoice.Element("InvoiceLineRet").Element("Amount").Value)
            Dim written = CallsTo(service, "ef_qbi_sendinvoice_upd").Single()
            Assert.Equal({Lid(33), "INV-1002"}, {written("ListID"), written("InvoiceNbr")})
            Assert.Equal(2, CallsTo(service, "ef_qbi_sendinvoices_get").Count)
        End Using
    End Sub

    ''' <summary>
    ''' An invoice QuickBooks refuses stops the send there: it is told, and the ticked invoices after
    ''' it are not tried.
    ''' </summary>
    <Fact>
    Public Sub RefusedInvoiceStopsTheSend()
        Using qb As New QBTestCompany(), service As New DataStandIn(InvoiceData("80009999-1767600000", "INV-1001", Lid(33), "INV-1002")), dialogs As New Dialogs(),
              form = ShowScreen("frmSendInvoices")
            Grid(form).Rows(0).Cells(0).Value = True
            Grid(form).Rows(1).Cells(0).Value = True
            Press(form, "btnSend")

            Assert.Equal("Invoice to QuickBooks - Unsuccessful", Ctl(Of Label)(form, "lblStatus").Text)
            Assert.Single(dialogs.Shown)
            Assert.Empty(qb.Entries("Invoice"))
            Assert.DoesNotContain(CallsTo(service, "ef_qbi_sendinvoicedetail_get"), Function(p) p.ContainsValue("INV-1002"))
        End Using
    End Sub

    ''' <summary>
    ''' An invoice whose time entry was changed in QuickBooks is still sent, and so are the ticked
    ''' invoices after it; the status tells that the billable sync did not complete.
    ''' </summary>
    <Fact>
    Public Sub AnInvoiceWithAChangedTimeEntryDoesNotStopTheSend()
        Dim data = InvoiceData(Lid(31), "INV-1001", Lid(33), "INV-1002")
        data.Tables("ef_qbi_sendinvoicetimecard_get").Rows(0)("EditSequence") = "0"
        Using qb As New QBTestCompany(), service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendInvoices")
            Grid(form).Rows(0).Cells(0).Value = True
            Grid(form).Rows(1).Cells(0).Value = True
            Press(form, "btnSend")

            Assert.Equal({"INV-1001", "INV-1002"}, qb.Entries("Invoice").Select(Function(e) e.Element("RefNumber").Value))
            Assert.StartsWith("Send of invoices complete.  Billable status sync did NOT complete", Ctl(Of Label)(form, "lblStatus").Text)
        End Using
    End Sub

    ''' <summary>With nothing left to send the screen says so for the company's look-back days.</summary>
    <Fact>
    Public Sub EmptyListTellsTheLookBackDays()
        Dim data As New DataSet
        Settings(data, "BackPickupDays", "45")
        Using service As New DataStandIn(data), dialogs As New Dialogs(), form = ShowScreen("frmSendInvoices")
            Assert.Equal("All invoices within the past 45 days have been sent.", Ctl(Of Label)(form, "lblStatus").Text)
            Assert.Equal("BackPickupDays", CallsTo(service, "ef_companysettings_get").Single()("SettingType"))
        End Using
    End Sub

End Class
