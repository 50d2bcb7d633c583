' Runs a report launcher form: report groups read from the database become tool strip buttons, and
' choosing one fills either a checkable report list or, for type 5, a tree of invoices and
' vouchers grouped by year and period. Checked list items open as Crystal Reports viewers
' (RunReports_1) or go to Excel (SendSchedule, SendReport). Checked tree leaves are gathered in
' CheckedNodes and printed by RunReports_2. Every run or export first calls Cninfo, which fills
' the shared connection fields that each ConnectionInfo copies. Type 3 depends on an IC period
' that clsPYICRptPrep prepares for the chosen end date; ICCleanupRequired marks that this period
' must be reset when the user switches groups or closes the form.
Option Compare Text
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.IO
Imports eFD_QBHandler.eFAACT
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports CrystalDecisions.Shared.TableLogOnInfo
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports
Imports CrystalDecisions.Windows.Forms
Imports Microsoft.Office.Interop
Imports eFD_QBHandler

Public Class frmReports
    Dim Cn As SqlConnection
    ''' <summary>
    ''' Never shown; serves as a keyed list of the checked leaves of trvInvVchr, keyed by each
    ''' leaf's Name string, which RunReports_2 walks to print reports.
    ''' </summary>
    Dim CheckedNodes As New TreeView
    ''' <summary>
    ''' True while RunReports_2 runs, so trvInvVchr_AfterCheck neither removes nor cascades when the
    ''' tree is unchecked after printing.
    ''' </summary>
    Dim CheckedNodesBeingReset As Boolean = False
    ''' <summary>
    ''' Guards CheckChildren so that only the outermost checked parent starts a cascade; nested
    ''' parents reached by that cascade skip it, because CheckChildren already recurses.
    ''' </summary>
    Dim CheckingChildren As Boolean = False
    ''' <summary>
    ''' Set from the Tag of the group button whose text matches; decides which run and export path
    ''' the form takes.
    ''' </summary>
    Dim RptTypeID As Integer
    ''' <summary>
    ''' Holds the ExcelExport system value; the Excel button shows only when it is "1".
    ''' </summary>
    Dim ExcelExport As String = vbNullString
    ''' <summary>
    ''' Sheet counter passed to the Excel export routines and raised after each sheet; it restarts
    ''' at 1 when a new Excel instance is made or the shared instance is hidden.
    ''' </summary>
    Dim ExcelCount As Integer = 1
    ''' <summary>
    ''' When False, the IC end date picker shows only month and year, and the chosen date is moved
    ''' to the month's end before use.
    ''' </summary>
    Dim ICSByEndDay As Boolean = False
    Public CustID As Integer = 0
    ''' <summary>
    ''' Set when type 3 is shown or its end date or date format is touched. While True, a run
    ''' prepares the IC period again for a new end date, and switching groups or closing runs the
    ''' cleanup and clears the flag.
    ''' </summary>
    Public ICCleanupRequired As Boolean = False
    Public UserName As String
    ''' <summary>
    ''' Connection values filled by Cninfo; each run copies them into a Crystal ConnectionInfo, so
    ''' Cninfo must run first.
    ''' </summary>
    Public cnstring As String = Nothing
    Public credsdb As String = Nothing
    Public credsu As String = Nothing
    Public credsp As String = Nothing

    Private Sub frmReports_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Resets an IC period left prepared by a run before the form goes. DoEvents lets the
        ' status text paint before the blocking cleanup.
        If ICCleanupRequired Then
            Me.Cursor = Cursors.WaitCursor
            Me.lblStatus.Text = "Resetting IC reporting period..."
            My.Application.DoEvents()
            Dim icCleanup As clsPYICRptPrep = Nothing
            icCleanup = New clsPYICRptPrep()
            icCleanup.proCleanUpRequired = True
            icCleanup.CleanUp()
            Me.Cursor = Cursors.Default
            ICCleanupRequired = False
        End If
    End Sub

    Private Sub frmReports_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Me.WindowState = FormWindowState.Maximized
        Me.lblStatus.ForeColor = Color.Teal
        Me.Cursor = Cursors.WaitCursor
        ' The date panel stays collapsed until btnRptGrp_Click shows a group.
        Me.SplitContainer3.Panel1Collapsed = True
        Me.mnuRun.Enabled = False
        ' Customer id kept in the registry settings; Cninfo reads the same setting.
        CustID = CInt(GetSetting("zalvilix", "efaact", "SwitchCustID"))
        Me.UserName = frmLogin.username.Text
        Exception = Nothing
        Try
            Dim tsButton As System.Windows.Forms.ToolStripButton
            Dim p = New zalvilix.web.package.parms
            ' One row per report type. Each row becomes a button on the group strip in reader
            ' order, with its RptTypeID in Tag, so btnRptGrp_Click can find the type from the
            ' button text.
            Dim reader = eFAACT.GetData(DBName, "efs_GettblReportTypes", p)
            While reader.Read
                tsButton = New System.Windows.Forms.ToolStripButton(reader("RptType"),
                                                                ImageList1.Images.Item(0), AddressOf btnRptGrp_Click)
                With tsButton
                    .TextAlign = ContentAlignment.MiddleLeft
                    .ImageAlign = ContentAlignment.MiddleLeft
                    .ToolTipText = ""
                    .Tag = reader("RptTypeID")
                End With
                ' All three branches add the button the same way, so every row gets exactly one
                ' button.
                Select Case tsButton.Tag
                    Case 5 '5-IC
                        Me.tsRptGrps.Items.AddRange(New System.Windows.Forms.ToolStripItem() {tsButton})
                    Case 9
                        Me.tsRptGrps.Items.AddRange(New System.Windows.Forms.ToolStripItem() {tsButton})
                    Case Else
                        Me.tsRptGrps.Items.AddRange(New System.Windows.Forms.ToolStripItem() {tsButton})
                End Select
            End While
            reader.Close()
            ' The left pane follows the strip: the group box is 5 pixels wider than the strip, and
            ' the splitter sits 5 pixels beyond the box.
            Me.GroupBox1.Width = Me.tsRptGrps.Width + 5
            Me.SplitContainer1.SplitterDistance = Me.GroupBox1.Width + 5
            Me.lsvReports.Focus()
            Dim productCode As String = GetSetting("zalvilix", "efaact", "productcode")
            lblEnd.Text = "End Date"
            lblStart.Text = "Start Date"
            lblEnd.Visible = True
            lblStart.Visible = True
            With dtpStart
                .Format = DateTimePickerFormat.Short
                .ShowUpDown = False
                .Width = 108
                .Visible = True
                .CustomFormat = ""
            End With
            With dtpEnd
                .Format = DateTimePickerFormat.Short
                .CustomFormat = ""
                .ShowUpDown = False
                .Visible = True
                ' The end date defaults to the session end returned for today, and the start to
                ' that session's start. Either falls back to Now if the lookup fails or returns no
                ' row.
                .Value = Me.MaxSessionStartEnd("End", Now)
            End With
            dtpStart.Value = Me.MaxSessionStartEnd("Start", dtpEnd.Value)

            ' Selects a group by its text. The handler only uses sender.ToString, so passing a
            ' string works. If no button has this text, RptTypeID keeps its current value.
            Call Me.btnRptGrp_Click("Incurred Cost Schedules", e)
        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub ControlExcelButton()

        ' Shows the Excel button only when the system value is exactly "1"; any other value,
        ' including empty, hides it.
        ExcelExport = FnGettblSystemValue("ExcelExport")
        If ExcelExport = "1" Then
            Me.SendToExcel.Visible = True
        Else
            Me.SendToExcel.Visible = False
        End If
    End Sub
    Public Sub btnRptGrp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRptGrp.Click
        Exception = Nothing
        ' Static, so the invoice and voucher tree is built only on the first visit to type 5 for
        ' this form instance.
        Static blnInvVchrLoaded As Boolean
        Try
            Me.gbReports.Text = sender.ToString
            Dim itm As ToolStripItem
            ' Finds the button whose text matches; under Option Compare Text the match ignores
            ' case. With no match, the previous RptTypeID stays.
            For Each itm In Me.tsRptGrps.Items
                If itm.Text = sender.ToString Then
                    Me.RptTypeID = itm.Tag
                    Exit For
                End If
            Next
            ' A negative type falls back to 3.
            If Me.RptTypeID < 0 Then Me.RptTypeID = 3
            lblStatus.Text = ""
            Select Case Me.RptTypeID
                ' Type 5 replaces the report list with the invoice and voucher tree and hides the
                ' end date and the Excel button. It then returns before the list and date setup
                ' below.
                Case 5 '5-IC
                    Me.lblEnd.Visible = False
                    Me.dtpEnd.Visible = False
                    Me.trvInvVchr.Visible = True
                    Me.lsvReports.Visible = False
                    If blnInvVchrLoaded = False Then
                        lblStatus.Text = "Information, Loading all invoice and voucher information..."
                        My.Application.DoEvents()
                        Call LoadInvoiceTree()
                        blnInvVchrLoaded = True
                        lblStatus.Text = ""
                    End If
                    ExcelExport = FnGettblSystemValue("ExcelExport")
                    Me.SendToExcel.Visible = False
                    My.Application.DoEvents()
                    Exit Sub
                Case Else
            End Select

            ' Type 8 hides Run and relies on the Excel button. Other types show Run and hide
            ' Excel, and types 3 and 8 then show it again through ControlExcelButton when
            ' ExcelExport is "1".
            If Me.RptTypeID = 8 Then
                Me.btnRun.Visible = False
            Else
                Me.btnRun.Visible = True
                Me.SendToExcel.Visible = False
            End If
            If Me.RptTypeID = 3 Or Me.RptTypeID = 8 Then
                Call ControlExcelButton()
            End If
            lblStatus.Text = ""
            Me.trvInvVchr.Visible = False
            Me.lsvReports.Visible = True
            Me.lsvReports.BeginUpdate()
            ' BeginUpdate and EndUpdate around the clear and refill stop the list from repainting
            ' for each row.
            Me.lsvReports.Items.Clear()
            Dim p = New zalvilix.web.package.parms
            With p
                .Add(New zalvilix.web.package.parm("RptTypeID", SqlDbType.NVarChar, Me.RptTypeID))
                .Add(New zalvilix.web.package.parm("EmployeeListID", SqlDbType.NVarChar, frmLogin.EmployeeListID))
            End With

            Dim reader = eFAACT.GetData(DBName, "efs_GettblReportsByTypeByEmployee", p)
            While reader.Read
                Dim rptNbr As String
                Dim webRptNbr As String
                Dim AltRptNbr As String
                Dim lvi As System.Windows.Forms.ListViewItem
                If reader("AltRptTitle") Is System.DBNull.Value Then
                    rptNbr = "na"
                Else
                    rptNbr = CStr(reader("AltRptTitle"))
                End If
                ' Column layout that other methods read by index: 0 report number (the item text),
                ' 1 title, 2 description, 3 RptID, 4 report file name, 5 stored procedure, 6
                ' alternate title or "na", 7 web report number or "na".
                lvi = New System.Windows.Forms.ListViewItem
                With lvi
                    .ImageIndex = 1
                    .Text = CStr(reader("RptNumber"))
                    .SubItems.Add(reader("RptTitle"))
                    .SubItems.Add(reader("RptDesc"))
                    .SubItems.Add(reader("RptID"))
                    .SubItems.Add(reader("RptName"))
                    .SubItems.Add(reader("eFStoredProcedure"))
                    .SubItems.Add(rptNbr)

                    ' Only web numbers from 1 through 9999 are kept. For example, 0 or 10000 shows
                    ' "na", which lsvReports_ItemMouseHover treats as no tooltip.
                    If (reader("WebRptNbr") > 0 And reader("WebRptNbr") < 10000) Then
                        .SubItems.Add(reader("WebRptNbr"))
                    Else
                        .SubItems.Add("na")
                    End If

                End With
                Me.lsvReports.Items.Add(lvi)
            End While
            Me.lsvReports.EndUpdate()
            reader.Close()
            ' The parameter list is reused, so it is cleared first and then sends only RptTypeID.
            p.Clear()
            With p
                .Add(New zalvilix.web.package.parm("RptTypeID", SqlDbType.NVarChar, Me.RptTypeID))
            End With
            reader = eFAACT.GetData(DBName, "efs_RptDateDD", p)
            Me.SplitContainer3.Panel1Collapsed = False
            Me.lblStart.Visible = True
            Me.dtpStart.Visible = True
            Me.lblEnd.Visible = True
            Me.dtpEnd.Visible = True
            Me.dtpEnd.CustomFormat = ""
            Me.dtpEnd.Format = DateTimePickerFormat.Short
            Me.dtpEnd.ShowUpDown = False
            ' Every group visit recomputes the end date from the session returned for today, which
            ' replaces any earlier choice.
            Me.dtpEnd.Value = Me.MaxSessionStartEnd("End", Now)
            Select Case Me.RptTypeID
                Case 2
                    Me.dtpStart.Value = Me.MaxSessionStartEnd("Start", dtpEnd.Value)
                ' Type 3 marks the IC period for preparation and hides the start date, which
                ' RunReports_1 sets from the fiscal year start. Unless ICSByEndDay is set, the end
                ' picker becomes a month and year spinner.
                Case 3
                    Me.ICCleanupRequired = True
                    Me.dtpStart.Value = Me.MaxSessionStartEnd("Start", dtpEnd.Value)
                    Me.dtpStart.Visible = False
                    Me.lblStart.Visible = False
                    Me.ICSByEndDay = FnGettblSystemValue("ICSByEndDay") 'will determine if date UI will show "End by Day" or "End by Month"
                    If Me.ICSByEndDay = False Then
                        With Me.dtpEnd
                            .Format = DateTimePickerFormat.Custom
                            .CustomFormat = "MMM yyyy"
                            .ShowUpDown = True
                        End With
                    End If
            End Select
            reader.Close()

        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)
        End Try
    End Sub
    Private Sub cboDateFormat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDateFormat.SelectedIndexChanged
        ' Restores day-level date pickers. For type 3 it also marks the IC period for preparation
        ' on the next run.
        lblEnd.Text = "End Date"
        lblStart.Text = "Start Date"
        lblEnd.Visible = True
        lblStart.Visible = True
        dtpEnd.Visible = True
        With dtpStart
            .Format = DateTimePickerFormat.Short
            .ShowUpDown = False
            .Width = 108
            .Visible = True
        End With

        If Me.RptTypeID = 3 Then
            Me.ICCleanupRequired = True
        End If

    End Sub
    Private Sub lsvReports_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles lsvReports.ItemChecked

        ' Run is enabled while any list item is checked. The Excel button follows the same rule,
        ' but only when it is visible.
        btnRun.Enabled = (lsvReports.CheckedItems.Count > 0)
        mnuRun.Enabled = (lsvReports.CheckedItems.Count > 0)

        lblStatus.Text = ""
        If Me.SendToExcel.Visible = True Then
            Me.SendToExcel.Enabled = (lsvReports.CheckedItems.Count > 0)
            'FYI: the 8300 series is spreadsheets which are overloaded to the fy so forcing
            'the use of the dates to make the user think they are running a report different
            'than the FY actual so notify the user.
            If CInt(e.Item.Text) >= 8300 And CInt(e.Item.Text) <= 8399 Then
                lblStatus.Text = "8300 series - FY spreadsheets report fiscal year (date selection not applied)."
            End If
        End If

        ' Colours are set again on every check so they match the enabled state just set: RGB(32,
        ' 65, 123) when enabled, dark gray when disabled.
        btnRun.BackColor = Color.FromArgb(32, 65, 123)
        SendToExcel.BackColor = Color.FromArgb(32, 65, 123)
        If btnRun.Enabled = False Then
            btnRun.BackColor = Color.DarkGray
        End If
        If SendToExcel.Enabled = False Then
            SendToExcel.BackColor = Color.DarkGray
        End If

    End Sub
    Private Sub LoadInvoiceTree()
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim p As New zalvilix.web.package.parms
            ' The rows build three levels under each of the Invoices and Vouchers roots: year,
            ' then period, then one checkable leaf per contract row.
            Dim reader = eFAACT.GetData(DBName, "efsGetInvoicedPeriods", p)
            trvInvVchr.BeginUpdate()
            Dim nInv As TreeNode = Nothing
            Dim nVchr As TreeNode = Nothing
            Dim nInvYear As TreeNode = Nothing
            Dim nVchrYear As TreeNode = Nothing
            Dim nPeriodInv As TreeNode = Nothing
            Dim nPeriodVchr As TreeNode = Nothing
            nInv = trvInvVchr.Nodes.Add("InvoicesRoot", "Invoices")
            nVchr = trvInvVchr.Nodes.Add("VouchersRoot", "Vouchers")
            Dim CurrentYear As String = ""
            Dim aptType As String
            Dim CurrentSessionStart As Date
            Dim CurrentSessionEnd As Date
            Dim vchrAptType As String
            While reader.Read
                Dim InvNbr As String = ""
                Dim VchrNbr As String = ""
                aptType = ""
                ' A null invoice or voucher number leaves an empty value in the leaf key, for
                ' example "InvoiceNbr=;".
                If Not reader.IsDBNull(reader.GetOrdinal("InvoiceNbr")) Then InvNbr = reader("InvoiceNbr")
                If Not reader.IsDBNull(reader.GetOrdinal("VoucherNbr")) Then VchrNbr = reader("VoucherNbr")
                ' A pair of year nodes is added whenever the SessionEnd year differs from the
                ' previous row's. The first row always adds one because CurrentYear starts empty.
                ' Rows of one year must therefore arrive together, or that year appears as more
                ' than one node.
                If CurrentYear <> CStr(Year(reader("SessionEnd"))) Then
                    CurrentYear = Year(reader("SessionEnd"))
                    nInvYear = nInv.Nodes.Add("InvoiceYear=" & CurrentYear, "Invoices - Year " & CurrentYear)
                    nVchrYear = nVchr.Nodes.Add("VoucherYear=" & CurrentYear, "Vouchers - Year " & CurrentYear)
                    nInvYear.EnsureVisible()
                    nVchrYear.EnsureVisible()
                End If
                ' A new pair of period nodes is made only when both start and end differ from the
                ' previous row. Example: after 1/1–1/31, a row with 1/1–2/28 shares the start, so
                ' it is added under the 1/1–1/31 period. The first row always qualifies because
                ' both dates start at the Date default.
                If CurrentSessionStart <> reader("SessionStart") And CurrentSessionEnd <> reader("SessionEnd") Then
                    CurrentSessionStart = reader("SessionStart")
                    CurrentSessionEnd = reader("SessionEnd")
                    nPeriodInv = nInvYear.Nodes.Add("All invoices for period " & CurrentSessionStart.Date & " - " & CurrentSessionEnd.Date)
                    nPeriodVchr = nVchrYear.Nodes.Add("All vouchers for period " & CurrentSessionStart.Date & " - " & CurrentSessionEnd.Date)

                    ' A non-null AdjSessionID adds " - RA" to the invoice leaf text. aptType is
                    ' reset for each row, so the mark does not carry over.
                    If reader.IsDBNull(reader.GetOrdinal("AdjSessionID")) = False Then
                        aptType = " - RA"
                    End If

                    ' The leaf key is a semicolon list, such as
                    ' "Type=Invoice;ContractListID=7;SessionID=12;InvoiceNbr=A1;".
                    ' clsInvoiceVoucher parses it, and RunReports_2 tests it with Like
                    ' "Type=Invoice;*". Image index 1 is the leaf icon.
                    nPeriodInv.Nodes.Add("Type=Invoice;ContractListID=" & reader("ContractListID") & ";SessionID=" & reader("SessionID") & ";" & "InvoiceNbr=" & InvNbr & ";",
                                        reader("ContractDesc") & aptType, 1)

                    nPeriodVchr.Nodes.Add("Type=Voucher;ContractListID=" & reader("ContractListID") & ";SessionID=" & reader("SessionID") & ";" & "VoucherNbr=" & VchrNbr & ";",
                                        reader("ContractDesc") & vchrAptType, 1)
                Else
                    ' Same period as the previous row, so the leaves join the current period
                    ' nodes.
                    If reader.IsDBNull(reader.GetOrdinal("AdjSessionID")) = False Then
                        aptType = " - RA"
                    End If
                    nPeriodInv.Nodes.Add("Type=Invoice;ContractListID=" & reader("ContractListID") & ";SessionID=" & reader("SessionID") & ";" & "InvoiceNbr=" & InvNbr & ";",
                                        reader("ContractDesc") & aptType, 1)

                    nPeriodVchr.Nodes.Add("Type=Voucher;ContractListID=" & reader("ContractListID") & ";SessionID=" & reader("SessionID") & ";" & "VoucherNbr=" & VchrNbr & ";",
                                        reader("ContractDesc") & vchrAptType, 1)
                End If
            End While
            trvInvVchr.EndUpdate()
        Catch ex As Exception
            lblStatus.Text = ""
            My.Application.DoEvents()
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)
        End Try
        Me.Cursor = Cursors.Default
    End Sub
    Sub Cninfo()
        'gets server credentials for a Customer
        Dim s As String = GetSetting("zalvilix", "efaact", "SwitchCustID")

        ' Reads the customer's report connection from the support database, using the customer id
        ' in the registry settings. With several rows the last one wins; with none, the fields
        ' keep their earlier values.
        Dim p = New zalvilix.web.package.parms
        With p
            .Add(New zalvilix.web.package.parm("customerid", SqlDbType.NVarChar, s))
        End With
        Dim reader = eFAACT.GetData("eFAACTSupport", "ef_customerreportaccess_validate", p)
        While reader.Read
            cnstring = reader.GetString(reader.GetOrdinal("ConnectionString"))
            credsdb = reader.GetString(reader.GetOrdinal("DBname"))
            credsu = reader.GetString(reader.GetOrdinal("credsu"))
            credsp = reader.GetString(reader.GetOrdinal("credsp"))
        End While
        reader.Close()
    End Sub
    Function GetFYS(ByVal EndDate As Date) As Date
        'get fiscal year start
        GetFYS = Nothing
        Dim p = New zalvilix.web.package.parms
        With p
            .Add(New zalvilix.web.package.parm("inputdate", SqlDbType.DateTime, EndDate))
        End With
        ' Returns the FYS column of the last row, or the Date default when the procedure returns
        ' no rows.
        Dim reader = eFAACT.GetData(DBName, "ef_fiscalyearstart_get", p)
        While reader.Read
            GetFYS = reader.GetValue(reader.GetOrdinal("FYS"))
        End While
        reader.Close()
    End Function
    Private Sub RunReports_1() 'not invoices or vouchers


        Me.Cursor = Cursors.WaitCursor
        Dim e As Exception = Nothing
        Try
            Dim clsICrpt As clsPYICRptPrep = Nothing
            Dim clsDateF As clsDateFormat = Nothing
            Dim paramFields As ParameterFields
            Dim paramField As ParameterField
            Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim rptfrm As frmReport
            Dim fi As FileInfo
            Dim ci As CrystalDecisions.Shared.ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo()
            Dim cReportVerification As ClsReportsShared = New ClsReportsShared
            Dim curDir As String = FnBackslashAdd(FnGetInstallFolder)
            Dim oenc As New zalvilix.security.clsEncryption
            ' The Crystal connection is built from the Cninfo fields and uses a SQL logon rather
            ' than Windows integrated security.
            With ci
                .ServerName = cnstring
                .UserID = credsu
                .Password = credsp
                .DatabaseName = credsdb
                .IntegratedSecurity = False
            End With
            If RptTypeID = 3 Then 'IC
                'first check to see if we need to run IC procs to create dataset based on reporting period
                If ICSByEndDay = False Then
                    ' Moves the day to the month's last day. For example, any day in February of a
                    ' leap year becomes the 29th. The date is built from its parts, so the
                    ' workstation's date culture does not affect it.
                    dtpEnd.Value = New DateTime(dtpEnd.Value.Year, dtpEnd.Value.Month, DateTime.DaysInMonth(dtpEnd.Value.Year, dtpEnd.Value.Month))
                End If
                ' od is the session end returned for the chosen end date. It becomes the end date
                ' and GetFYS(od) becomes the start, so IC reports span from the fiscal year start
                ' to that session end.
                Dim od As Date = MaxSessionStartEnd("End", dtpEnd.Value).Date
                ' Preparation runs only when flagged and when the end date differs from
                ' LastDateRun, so repeating a run for the same date reuses the prepared period.
                If ICCleanupRequired = True And DateTime.Compare(LastDateRun, dtpEnd.Value) <> 0 Then

                    Me.lblStatus.Text = "Establishing IC reporting period..."
                    My.Application.DoEvents()
                    clsICrpt = New clsPYICRptPrep()
                    clsICrpt.Prep(od)
                End If
                dtpStart.Value = GetFYS(od)
                dtpEnd.Value = od
            End If
            ' Each checked item opens in its own frmReport window and is then unchecked. A missing
            ' file throws out of the loop, so later checked items stay checked.
            For Each lvi As ListViewItem In lsvReports.Items
                If lvi.Checked Then
                    ' Report files are in LegacyReports under the install folder and are named by
                    ' column 4.
                    fi = New FileInfo(curDir & "\LegacyReports\" & lvi.SubItems(4).Text)
                    If fi.Exists = False Then
                        e = New Exception("The report file " & lvi.SubItems(4).Text & " is missing.  Please close eFAACT and reopen.  When prompted to get updates select ‘Yes’.  If the problem persists open a HelpDesk ticket, see Help|HelpDesk.")
                        Throw e
                    End If
                    rpt = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                    rpt.PrintOptions.PaperOrientation = PaperOrientation.DefaultPaperOrientation
                    rpt.Load(fi.FullName)
                    ' The first data source connection is pointed at the customer's server and
                    ' database before the logons for the report and its subreports are applied.
                    rpt.DataSourceConnections.Item(0).SetConnection("", ci.DatabaseName, "", "")
                    rpt.DataSourceConnections.Item(0).SetConnection(ci.ServerName, ci.DatabaseName, "", ci.Password)
                    rptfrm = New frmReport
                    cReportVerification.SetDBLogonForReport(ci, rpt)
                    cReportVerification.SetDBLogonForSubreports(ci, rpt)

                    'Prompts to user to pass into the server
                    Dim ParamFields_1 = New ParameterFields
                    ParamFields_1.Clear()
                    ' Works on the report's own parameter collection, so the values set below are
                    ' the ones the viewer uses.
                    ParamFields_1 = rpt.ParameterFields
                    For Each PF As ParameterField In ParamFields_1
                        PF.CurrentValues.Clear()
                        ' Parameter names are matched without regard to case (Option Compare
                        ' Text). Several spellings map to the same start or end date, and any
                        ' other name is left with no current value.
                        Select Case PF.Name
                            Case "UserName"
                                PF.CurrentValues.AddValue(UserName)
                            Case "Session Start Date", "Start Date", "BeginningDate"
                                PF.CurrentValues.AddValue(dtpStart.Value.Date)
                            Case "Session End Date", "End Date", "EndingDate"
                                PF.CurrentValues.AddValue(dtpEnd.Value.Date)
                        End Select

                    Next
                    With rptfrm
                        .Text = lvi.SubItems(1).Text
                        ' The window caption is the title column, and rptid is the RptID column.
                        .rptid = lvi.SubItems(3).Text
                        .crvReport.ReportSource = rpt
                        With .crvReport
                            .ReportSource = rpt
                            .ShowTextSearchButton = True
                            ' Refresh is turned off in the viewer, so the report keeps the data
                            ' loaded with these parameter values.
                            .EnableRefresh = False
                            .ShowLogo = False
                            .Show()
                        End With
                        .Show()

                    End With
                    lvi.Checked = False
                End If
            Next

        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)
        End Try
        Me.Cursor = Cursors.Default

    End Sub
    Private Sub RunReports_2() 'Invoice & Vchr
        Me.Cursor = Cursors.WaitCursor
        ' Set for the whole run so that the final uncheck of the tree does not change
        ' CheckedNodes.
        Me.CheckedNodesBeingReset = True
        Dim e As Exception = Nothing
        Dim enc As New zalvilix.security.clsEncryption
        Try
            Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument = Nothing
            Dim rptfrm As frmReport = Nothing
            Dim paramFields As ParameterFields
            Dim paramField As ParameterField
            Dim rptFileName As FileInfo = Nothing
            Dim reportVerification As New clsReportVerification(GetSetting("Zalvilix", "eFAACT", "CompanyID"))
            Dim ci As CrystalDecisions.Shared.ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo()
            Dim cReportVerification As ClsReportsShared = New ClsReportsShared
            Dim curDir As String = FnBackslashAdd(FnGetInstallFolder)
            With ci
                .ServerName = cnstring
                .UserID = credsu
                .Password = credsp
                .DatabaseName = credsdb
                .IntegratedSecurity = False
            End With
            Dim verified As Boolean = False
            Dim rptTitle As String = ""
            ' One report per entry in CheckedNodes, in the order the leaves were added there.
            For Each n As TreeNode In Me.CheckedNodes.Nodes
                Dim invvchr As New clsInvoiceVoucher(n.Name)
                ' Keys that begin "Type=Invoice;" are invoices, and ExecuteInvoicesPrep runs for
                ' them before their report loads. Any other key is printed with the voucher
                ' report.
                If n.Name Like "Type=Invoice;*" Then
                    'verify Invoice Report
                    verified = reportVerification.ReportVerified(eFAACTReports.Invoice)
                    rptFileName = New FileInfo(curDir & "\LegacyReports\eF5000.rpt")
                    rptTitle = "Invoice For " & n.Text
                    Call ExecuteInvoicesPrep(invvchr)
                Else
                    rptFileName = New FileInfo(curDir & "\LegacyReports\eF5100.rpt")
                    rptTitle = "Voucher For " & n.Text
                End If
                If rptFileName.Exists() = False Then
                    e = New Exception("The report file " & rptFileName.Name & " Is missing.  Please close eFAACT And reopen.  When prompted To Get updates Select 'Yes’.  If the problem persists open a HelpDesk ticket, see Help|HelpDesk.")
                    Throw e
                End If
                rptfrm = New frmReport
                rpt = New CrystalDecisions.CrystalReports.Engine.ReportDocument
                rpt.PrintOptions.PaperOrientation = PaperOrientation.DefaultPaperOrientation
                rpt.Load(rptFileName.FullName)
                ' The database name is fixed to "eFAACT" here rather than taken from credsdb.
                rpt.DataSourceConnections.Item(0).SetConnection("", "eFAACT", "", "")
                rpt.DataSourceConnections.Item(0).SetConnection(ci.ServerName, "eFAACT", "", ci.Password)
                cReportVerification.SetDBLogonForReport(ci, rpt)
                cReportVerification.SetDBLogonForSubreports(ci, rpt)

                If n.Name Like "Type=Invoice;*" Then
                    ' Invoice reports also receive ComputerName and UserID, the same user and
                    ' computer pair that ExecuteInvoicesPrep sends.
                    rpt.ParameterFields.Item("ComputerName").CurrentValues.AddValue(My.Computer.Name)
                    rpt.ParameterFields.Item("ContractListID").CurrentValues.AddValue(invvchr.ContractListID)
                    rpt.ParameterFields.Item("UserID").CurrentValues.AddValue(UserName)
                    rpt.ParameterFields.Item("SessionID").CurrentValues.AddValue(invvchr.SessionID)
                Else
                    rpt.ParameterFields.Item("ContractListID").CurrentValues.AddValue(invvchr.ContractListID)
                    rpt.ParameterFields.Item("SessionID").CurrentValues.AddValue(invvchr.SessionID)
                    rpt.ParameterFields.Item("UserID").CurrentValues.AddValue(UserName)
                End If
                With rptfrm
                    .Text = rptTitle
                    With .crvReport
                        .ReportSource = rpt
                        .EnableRefresh = False
                        .ShowLogo = False
                        .Show()
                    End With
                    .Show()
                End With
            Next
            ' After all reports open, the list is emptied and every tree node is unchecked.
            ' CheckedNodesBeingReset keeps AfterCheck from acting on these changes.
            Me.CheckedNodes.Nodes.Clear()
            For Each n As TreeNode In Me.trvInvVchr.Nodes
                Me.CheckChildren(n, False)
            Next

        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)
        End Try
        Me.Cursor = Cursors.Default
        Me.CheckedNodesBeingReset = False
    End Sub
    Public Sub RemoveUsersInvoiceRecords()
        Try
            ' Called at the start of every Run with the current user and computer name, the same
            ' pair that ExecuteInvoicesPrep passes. Errors are reported, not rethrown.
            Dim p = New zalvilix.web.package.parms
            With p
                .Add(New zalvilix.web.package.parm("eUserID", SqlDbType.NVarChar, UserName))
                .Add(New zalvilix.web.package.parm("ComputerName", SqlDbType.NVarChar, My.Computer.Name))
            End With
            Dim reader = eFAACT.GetData(DBName, "efs_RemoveUserInvoiceRecords", p)

        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)

        End Try
    End Sub

    Public Sub ExecuteInvoicesPrep(ByRef iv As clsInvoiceVoucher)
        Try
            Dim p = New zalvilix.web.package.parms
            With p
                .Add(New zalvilix.web.package.parm("ContractListID", SqlDbType.NVarChar, iv.ContractListID))
                ' SessionID is converted with CInt. A value that cannot convert raises an error,
                ' which is reported here, and RunReports_2 then goes on to load the report.
                .Add(New zalvilix.web.package.parm("SessionID", SqlDbType.Int, CInt(iv.SessionID)))
                .Add(New zalvilix.web.package.parm("eUserID", SqlDbType.NVarChar, UserName))
                .Add(New zalvilix.web.package.parm("ComputerName", SqlDbType.NVarChar, My.Computer.Name))
            End With
            Dim reader = eFAACT.GetData(DBName, "efsInvoicesPrep", p)

        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)
        End Try
    End Sub

    Private Sub trvInvVchr_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvInvVchr.AfterCheck

        Dim proceed As Boolean = True

        ' Case proceed is the True branch, because proceed is never changed from True.
        Select Case e.Node.Checked
            Case False

                ' On an uncheck outside a reset, a leaf leaves CheckedNodes, and a parent unchecks
                ' its whole subtree. Any error from RemoveByKey is ignored.
                If Me.CheckedNodesBeingReset = False Then
                    Select Case e.Node.Nodes.Count
                        Case Is = 0
                            Try
                                Me.CheckedNodes.Nodes.RemoveByKey(e.Node.Name)
                            Catch ex As Exception
                            End Try
                        Case Is > 0
                            If Me.CheckingChildren = False Then
                                Me.CheckingChildren = True
                                ' CheckChildren sets Checked on each descendant, which raises this
                                ' handler for each one. The flag stops nested parents from
                                ' starting their own cascades, while leaves are still added or
                                ' removed.
                                Call CheckChildren(e.Node, e.Node.Checked)
                                Me.CheckingChildren = False
                            End If
                    End Select
                End If

            Case proceed
                Select Case e.Node.Nodes.Count
                    Case Is = 0
                        ' A checked leaf is copied into CheckedNodes under its Name key and
                        ' becomes SelectedContract. Checking a parent reaches its leaves through
                        ' the cascade.
                        Me.CheckedNodes.Nodes.Add(e.Node.Name, e.Node.Text)
                        SelectedContract = e.Node.Text
                    Case Is > 0
                        If Me.CheckingChildren = False Then
                            Me.CheckingChildren = True
                            Call CheckChildren(e.Node, e.Node.Checked)
                            Me.CheckingChildren = False
                        End If
                End Select
        End Select
        ' Run depends on the CheckedNodes count: checking one leaf gives a count of 1 and enables
        ' it, and unchecking it gives 0 and disables it.
        Me.btnRun.Enabled = (Me.CheckedNodes.Nodes.Count > 0)
        Me.mnuRun.Enabled = (Me.CheckedNodes.Nodes.Count > 0)
        If Me.btnRun.Enabled = True Then
            Me.btnRun.BackColor = Color.FromArgb(32, 65, 123)
        Else
            Me.btnRun.BackColor = Color.DarkGray
        End If
    End Sub
    Private Sub mnuRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuRun.Click
        Call btnRun_Click(sender, e)
    End Sub
    Private Sub CheckChildren(ByRef Node As TreeNode, ByVal Check As Boolean)
        ' Depth-first: each child is set, which raises AfterCheck, and then its own children are
        ' set. The node is only read, even though it is passed ByRef.
        For Each n As TreeNode In Node.Nodes
            n.Checked = Check
            Call CheckChildren(n, Check)
        Next
    End Sub
    Public Function MaxSessionStartEnd(ByVal Datetype As String, ByVal SelectedEndDate As DateTime) As Date
        ' Defaults to Now, and a failing call also yields Now rather than an error. With several
        ' rows, the last row read wins.
        MaxSessionStartEnd = Date.Now
        Dim Exception As Exception = Nothing
        Try
            Dim p = New zalvilix.web.package.parms
            With p
                .Add(New zalvilix.web.package.parm("inputdate", SqlDbType.DateTime, SelectedEndDate))
            End With
            Dim reader = eFAACT.GetData(DBName, "ef_session_mostrecent_get", p)
            While reader.Read
                ' Any Datetype other than "End" (matched without regard to case here) returns
                ' SessionStart.
                If Datetype = "End" Then
                    MaxSessionStartEnd = reader.GetDateTime(reader.GetOrdinal("SessionEnd"))
                Else
                    MaxSessionStartEnd = reader.GetDateTime(reader.GetOrdinal("SessionStart"))
                End If
            End While

        Catch ex As Exception
            MaxSessionStartEnd = Date.Now
        End Try
    End Function
    Public Function fnGetMinSessionAPPStartWithinParmDate(ByVal SelectedStartDate As DateTime) As Date
        ' Returns the SessionStart of the last row for the date, or Now when there is none. Errors
        ' are reported with an exclamation icon.
        fnGetMinSessionAPPStartWithinParmDate = Date.Now
        Try
            Dim p = New zalvilix.web.package.parms
            With p
                .Add(New zalvilix.web.package.parm("inputdate", SqlDbType.DateTime, SelectedStartDate))
            End With
            Dim reader = eFAACT.GetData(DBName, "ef_sessionstart", p)
            While reader.Read
                fnGetMinSessionAPPStartWithinParmDate = reader.GetDateTime(reader.GetOrdinal("SessionStart"))
            End While

        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, "", MessageBoxIcon.Exclamation, True)

        End Try
    End Function

    Private Sub RunReports_3() 'fiscal year statement

        Me.Cursor = Cursors.WaitCursor
        Dim e As Exception = Nothing
        Try
            Dim clsICrpt As clsPYICRptPrep = Nothing
            Dim clsDateF As clsDateFormat = Nothing
            Dim paramFields As ParameterFields
            Dim paramField As ParameterField
            Dim rpt As CrystalDecisions.CrystalReports.Engine.ReportDocument
            Dim rptfrm As frmReport
            Dim fi As FileInfo
            Dim cReportVerification As New clsReportVerification(GetSetting("Zalvilix", "eFAACT", "CompanyID"))
            Dim ci As CrystalDecisions.Shared.ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo()
            Dim cReportProject As ClsReportsShared = New ClsReportsShared
            Dim curDir As String = FnBackslashAdd(FnGetInstallFolder)
            Dim oenc As New zalvilix.security.clsEncryption
            With ci
                .ServerName = cnstring
                .UserID = credsu
                .Password = credsp
                .DatabaseName = credsdb
                .IntegratedSecurity = False
            End With
        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)
        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Public Function CalcRates() As String
        ' Returns an empty string when efsCalcRates runs and the exception text when it fails, so
        ' callers test for empty.
        CalcRates = String.Empty
        Try
            Dim p = New zalvilix.web.package.parms
            Dim reader = eFAACT.GetData(DBName, "efsCalcRates", p)
        Catch ex As Exception
            CalcRates = ex.ToString
        End Try

    End Function

    Private Sub tsRptGrps_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsRptGrps.Click
        ' Switching report groups resets a prepared IC period, as closing the form does.
        If Me.ICCleanupRequired = True Then
            Me.Cursor = Cursors.WaitCursor
            Dim icCleanup As clsPYICRptPrep = Nothing
            icCleanup = New clsPYICRptPrep()
            icCleanup.proCleanUpRequired = True
            icCleanup.CleanUp()
            Me.Cursor = Cursors.Default
            ICCleanupRequired = False

        End If

    End Sub

    Private Sub dtpEnd_Enter(sender As Object, e As EventArgs) Handles dtpEnd.Enter
        ' Entering the type 3 end date marks the period for preparation, so the next run or export
        ' prepares it if the date differs from LastDateRun.
        If Me.RptTypeID = 3 Then Me.ICCleanupRequired = True
    End Sub
    Private Sub SendSchedule()
        Me.Cursor = Cursors.WaitCursor
        Dim e As Exception = Nothing
        Dim clsICrpt As clsPYICRptPrep = Nothing
        'IC doesn't require the to/from dates, needs year and period ending
        If Me.ICCleanupRequired = True And DateTime.Compare(LastDateRun, dtpEnd.Value) <> 0 Then
            If ICSByEndDay = False Then
                ' Moves the end date to the month's last day by parsing a month/day/year string;
                ' for example, a date in February 2024 becomes "2/29/2024".
                dtpEnd.Value = DateTime.Parse(dtpEnd.Value.Month & "/" & DateTime.DaysInMonth(dtpEnd.Value.Year, dtpEnd.Value.Month) & "/" & dtpEnd.Value.Year)
            End If
            Me.lblStatus.Text = "Establishing IC reporting period..."
            My.Application.DoEvents()
            clsICrpt = New clsPYICRptPrep()
            ' As in RunReports_1, od becomes the end date and GetFYS(od) becomes the start.
            Dim od As Date = MaxSessionStartEnd("End", dtpEnd.Value).Date
            clsICrpt.Prep(od)
            dtpStart.Value = GetFYS(od)
            dtpEnd.Value = od
        End If
        Try
            ' One Excel instance, held in the shared Excel variable, is created on the first
            ' export and reused after that. ExcelCount restarts at 1 with a new instance. If
            ' creation fails, the export stops after the message.
            If Excel Is Nothing Then
                ExcelCount = 1
                Me.lblStatus.Text = "Connecting to Excel..."
                My.Application.DoEvents()
                Try
                    Excel = New Excel.Application()
                    'put excel in invisible mode
                    Excel.ScreenUpdating = False
                Catch
                    MsgBox("Microsoft Excel is not available, request has been cancelled.", MsgBoxStyle.Critical)
                    Exit Sub
                End Try
            End If
            Dim clsDateF As clsDateFormat = Nothing
            Dim cReportVerification As New clsReportVerification(GetSetting("Zalvilix", "eFAACT", "CompanyID"))
            Dim ci As CrystalDecisions.Shared.ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo()
            Dim cReportProject As ClsReportsShared = New ClsReportsShared
            Dim curDir As String = FnBackslashAdd(FnGetInstallFolder)
            Dim oenc As New zalvilix.security.clsEncryption

            With ci
                .ServerName = cnstring
                .UserID = credsu
                .Password = credsp
                .DatabaseName = credsdb
                .IntegratedSecurity = False
            End With

            'hard coded cr report type 3, value 2 = beg + end dates for label
            ' 4 = only final end for label
            Dim arrCount As Integer = 1
            ' A VB array bound of 1 gives two entries, 0 and 1; only entry 0, the session end
            ' date, is filled.
            Dim ExcelArray(arrCount) As String
            Dim RptLabel As Integer
            RptLabel = 4 'this means that the report is only showing one period in the data 0 start and 1 end  revised send export proc to use label
            If ICSByEndDay = False Then
                dtpEnd.Value = DateTime.Parse(dtpEnd.Value.Month & "/" & DateTime.DaysInMonth(dtpEnd.Value.Year, dtpEnd.Value.Month) & "/" & dtpEnd.Value.Year)
            End If
            Dim od As Date = MaxSessionStartEnd("End", dtpEnd.Value).Date
            ExcelArray(0) = od


            Me.lblStatus.Text = "Building Excel workbook..."
            My.Application.DoEvents()

            ' When the shared Excel instance is hidden, sheet numbering restarts at 1.
            If Excel.Visible = False And ExcelCount > 1 Then
                ExcelCount = 1
            End If
            Dim chartName As String
            ' Walks the list from last to first, so checked reports are sent bottom-up, each
            ' numbered by ExcelCount.
            For i As Integer = Me.lsvReports.Items.Count - 1 To 0 Step -1
                Dim x As ListViewItem = Me.lsvReports.Items.Item(i)
                If x.Checked Then
                    ' Column 5 holds the stored procedure, and export needs a non-empty value.
                    ' Otherwise the item stays checked and the status shows a warning.
                    If x.SubItems(5).Text > "" Then
                        chartName = x.SubItems(5).Text
                        SendRecordSetToExcel(chartName, RptLabel, ExcelArray, ExcelCount, x.SubItems(6).Text)
                        ExcelCount += 1
                        x.Checked = False
                        'IC reports have set end dates passed to them, so the dtpicker needs to reset for subsequent chart
                        If chartName = "efs_ProvisionalRate" Then ExcelArray(0) = MaxSessionStartEnd("End", dtpEnd.Value).Date
                    Else
                        lblStatus.Text = "Reports still checked are not yet available in Excel."
                    End If
                End If
                x = Nothing
            Next
            ' The completion message appears only when no checked report lacked a procedure.
            If lblStatus.Text <> "Reports still checked are not yet available in Excel." Then
                lblStatus.Text = "Excel Workbook is complete."
            End If
        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)

        End Try
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub SendReport() 'basic report not schedule, prior version sent to a module now in form

        Me.Cursor = Cursors.WaitCursor
        Dim e As Exception = Nothing
        Try
            If Excel Is Nothing Then
                ExcelCount = 1
                Try
                    Excel = New Excel.Application()
                    'put excel in invisible mode
                    Excel.ScreenUpdating = False
                Catch
                    MsgBox("Microsoft Excel is not available, request has been cancelled.", MsgBoxStyle.Critical)
                    Exit Sub
                End Try
            End If
            Dim clsDateF As clsDateFormat = Nothing
            Dim cReportVerification As New clsReportVerification(GetSetting("Zalvilix", "eFAACT", "CompanyID"))
            Dim ci As CrystalDecisions.Shared.ConnectionInfo = New CrystalDecisions.Shared.ConnectionInfo()
            Dim cReportProject As ClsReportsShared = New ClsReportsShared
            Dim curDir As String = FnBackslashAdd(FnGetInstallFolder)
            Dim oenc As New zalvilix.security.clsEncryption
            With ci
                .ServerName = cnstring
                .UserID = credsu
                .Password = credsp
                .DatabaseName = credsdb
                .IntegratedSecurity = False
            End With

            Dim arrLen As Integer = 2 'default for 2 parms
            Dim RptLabel As Integer = 4
            Me.lblStatus.Text = "Building Excel worksheet..."
            My.Application.DoEvents()
            If Excel.Visible = False And ExcelCount > 1 Then
                ExcelCount = 1
            End If
            Dim webRptNbr As Integer
            Dim reportName As String
            For i As Integer = Me.lsvReports.Items.Count - 1 To 0 Step -1
                Dim x As ListViewItem = Me.lsvReports.Items.Item(i)
                If x.Checked Then
                    If x.SubItems(5).Text > "" Then
                        webRptNbr = CInt(x.SubItems(0).Text)
                        reportName = x.SubItems(5).Text

                        ' The date array size depends on the report number in column 0: 8210–8213
                        ' use bound 5 (six slots), 8300 uses bound 1 (two slots), and all others
                        ' use bound 2 (three slots). Only slots 0 and 1, the start and end dates,
                        ' are filled here.
                        If webRptNbr >= 8210 And webRptNbr <= 8213 Then
                            arrLen = 5
                        ElseIf webRptNbr = 8300 Then
                            arrLen = 1
                        Else
                            arrLen = 2 'default parm length
                        End If

                        Dim DateArray(arrLen) As String
                        DateArray(0) = dtpStart.Value.Date
                        DateArray(1) = dtpEnd.Value.Date
                        ' Passes the procedure name, label 4, the dates, the sheet number and the
                        ' title column.
                        SendRecordSetToExcelBASIC(reportName, RptLabel, DateArray, ExcelCount, x.SubItems(1).Text, webRptNbr)
                        ExcelCount += 1
                        x.Checked = False
                    End If
                End If
                x = Nothing
            Next
            lblStatus.Text = "Excel Worksheet is complete."

        Catch ex As Exception
            SubErrHandler(ex.Message, , ex.Source, ex.StackTrace)

        End Try
        Me.Cursor = Cursors.Default
    End Sub

    Private Sub lsvReports_ItemMouseHover(sender As Object, e As ListViewItemMouseHoverEventArgs) Handles lsvReports.ItemMouseHover
        ' The tooltip shows the web report number from column 7 only when that column is not "na".
        If e.Item.ListView.Items.Item(e.Item.Index).SubItems(7).Text <> "na" Then
            e.Item.ToolTipText = "eF Web Rpt " & e.Item.ListView.Items.Item(e.Item.Index).SubItems(7).Text
        End If
    End Sub

    Private Sub frmReports_Closing(ByVal sender As Object, ByVal e As CancelEventArgs) Handles Me.Closing

        ' Shows the main form again whenever this form closes.
        frmMain.Show()

    End Sub
    Private Sub btnmenuClose_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Me.Close()

    End Sub
    Private Sub btnRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRun.Click
        ' Clears staged invoice rows for this user and computer and reloads the connection fields
        ' before any run, because every run path reads them.
        Call RemoveUsersInvoiceRecords()
        Call Cninfo()
        lblStatus.Text = ""
        ' Type 5 prints from the tree, and type 9 goes to RunReports_3. Type 3 runs only when
        ' ProcessPeriod is not reported running. All other types open list reports.
        Select Case Me.RptTypeID
            Case 5

                Call RunReports_2()
            Case 3

                If Not ProcessIsRunning("ProcessPeriod") Then
                    If Not ProcessIsRunning("ICPrep") Then
                        Call RunReports_1() 'IC
                    Else
                        Call RunReports_1() 'IC
                    End If
                Else
                    lblStatus.Text = "These reports are not available while period processing is being run, please try again later."
                End If
            Case 9
                Call RunReports_3()
            Case Else
                Call RunReports_1()

        End Select
    End Sub
    Private Sub SendToExcel_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles SendToExcel.Click
        ' The connection fields are loaded before either export.
        Call Cninfo()

        ' Type 8 exports the basic report. The schedule export is refused while ProcessPeriod or
        ' ICPrep is running; after it runs, Excel is made visible and screen updating is turned
        ' back on.
        If Me.RptTypeID = 8 Then 'basic
            Call SendReport()
        Else
            If ProcessIsRunning("ProcessPeriod") Then
                Me.lblStatus.Text = "These reports are not available while period processing is being run, please try again later."
            Else
                If ProcessIsRunning("ICPrep") Then
                    Me.lblStatus.Text = "These reports are not available while being run by another user.  To view/reset this user click System > Reset Process."
                Else
                    Call SendSchedule()
                    Excel.ScreenUpdating = True
                    Excel.Visible = True
                End If
            End If
        End If

    End Sub
    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub HelpURL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HelpURL.Click
        ' Opens the help link that HelpLink returns for the index passed.
        System.Diagnostics.Process.Start(HelpLink(74))
    End Sub
End Class
