' Prepares Crystal Reports files for loading. It points each table of a report, and of the
' subreports embedded in it, at one database connection, and it maps report IDs to .rpt files in
' the install folder. SetDBLogonForSubreports walks sections and report objects to find subreports
' and hands each one to SetDBLogonForReport, which rewrites the logon info of each table. The
' public Exception field is the error channel: SetDBLogonForReport and GetReportFile clear it on
' entry and store a caught error instead of throwing. The subreport walk leaves the main report's
' own tables alone, so the main report needs its own SetDBLogonForReport call.
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports System.IO

Public Class ClsReportsShared
    ''' <summary>
    ''' Holds the error from the latest SetDBLogonForReport or GetReportFile call, or Nothing. Each
    ''' of those calls resets it, so read it right after the call you care about.
    ''' </summary>
    Public Exception As Exception

    Public Sub SetDBLogonForReport(ByVal myConnectionInfo As ConnectionInfo,
                             ByVal myReportDocument As ReportDocument)

        ' This runs before the Try, so a failure reading Database.Tables, including one from a
        ' Nothing report, goes to the caller instead of into Exception.
        Dim myTables As Tables = myReportDocument.Database.Tables
        ' Apply the connection information to every table in the report.
        Exception = Nothing
        Try
            ' The first table that fails stops the loop. Tables before it keep the new connection,
            ' and tables after it keep their old one.
            For Each myTable As Table In myTables
                ' The info is changed on this local copy and is handed back through
                ' ApplyLogOnInfo, which applies it to the table.
                Dim myTableLogonInfo As TableLogOnInfo = myTable.LogOnInfo
                myTableLogonInfo.ConnectionInfo = myConnectionInfo
                myTable.ApplyLogOnInfo(myTableLogonInfo)
            Next
        Catch Ex As Exception
            Exception = Ex
        End Try
    End Sub

    Public Sub SetDBLogonForSubreports(ByVal myConnectionInfo As ConnectionInfo,
                                 ByVal myReportDocument As ReportDocument)
        ' This method has no Try, so errors from reading sections or opening a subreport go to the
        ' caller. SetDBLogonForReport clears Exception on each call, so afterwards Exception shows
        ' only the last subreport's outcome, and a report with no subreports leaves it as it was.
        Dim mySections As Sections = myReportDocument.ReportDefinition.Sections
        Dim mySection As Section
        Dim myReportObjects As ReportObjects
        Dim myReportObject As ReportObject
        Dim mySubreportObject As SubreportObject
        Dim mySubReportDocument As ReportDocument

        ' Loop through reports sections
        ' Each report section is stored in a CrystalReportEngine.Section object.
        ' Obtain the collection of sections
        For Each mySection In mySections

            '     Within each section there are report objects contained in the
            ' CrystalReportEngine.ReportObjects collection

            '     First obtain the collection of report objects within each section, and
            ' then search for the subreport objects within that collection.
            ' Obtain the collection of reportobjects from the section

            myReportObjects = mySection.ReportObjects

            ' Loop through all the report objects

            For Each myReportObject In myReportObjects
                ' Check if the report object is a subreport object.

                If myReportObject.Kind = ReportObjectKind.SubreportObject Then
                    ' You now have a subreport object. Typecast it and
                    ' use its SubreportName property to obtain the name
                    ' of the individual subreport for use with the OpenSubreport
                    ' method.
                    mySubreportObject = CType(myReportObject, SubreportObject)
                    ' OpenSubreport takes the name read from the object itself. Only
                    ' SetDBLogonForReport is called on the result, so the walk goes one level
                    ' deep.
                    mySubReportDocument = mySubreportObject.OpenSubreport(mySubreportObject.SubreportName)

                    ' Set the subreport's logon information and apply to each table
                    SetDBLogonForReport(myConnectionInfo, mySubReportDocument)

                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' Maps a report ID to a FileInfo for its .rpt file. An ID that matches no Case returns Nothing
    ''' with Exception left Nothing. Constructing a FileInfo does not check that the file exists, so
    ''' callers must test Exists before loading.
    ''' </summary>
    Public Function GetReportFile(ByVal RptID As Integer) As FileInfo
        Dim ri As FileInfo = Nothing
        ' This runs outside the Try, so a failure in FnGetInstallFolder or FnBackslashAdd goes to
        ' the caller. Each file name below is appended directly to this string, with no separator
        ' of its own.
        Dim FilePathInfo As String = FnBackslashAdd(FnGetInstallFolder())
        Exception = Nothing
        Try
            ' Cases are tested top to bottom and the first match wins, so a later Case whose value
            ' equals an earlier one is never reached. Example: RptID equal to
            ' eFAACTReports.Invoice gives this folder string followed by eF1500.rpt.
            Select Case RptID
                Case eFAACTReports.AccountInquiry
                    ri = New FileInfo(FilePathInfo & "eF0011.rpt")
                Case eFAACTReports.SessionListing
                    ri = New FileInfo(FilePathInfo & "eF0012.rpt")
                Case eFAACTReports.ReceivableInquiry
                    ri = New FileInfo(FilePathInfo & "eF0040.rpt")
                Case eFAACTReports.PayableInquiry
                    ri = New FileInfo(FilePathInfo & "eF0045.rpt")
                Case eFAACTReports.personnelInquiry
                    ri = New FileInfo(FilePathInfo & "eF0050.rpt")
                Case eFAACTReports.authorizationDetail
                    ri = New FileInfo(FilePathInfo & "eF0100.rpt")
                Case eFAACTReports.TotalTimeSheetAuthorization
                    ri = New FileInfo(FilePathInfo & "eF0110.rpt")
                Case eFAACTReports.Invoice
                    ri = New FileInfo(FilePathInfo & "eF1500.rpt")
                Case eFAACTReports.ContractTimesheet
                    ri = New FileInfo(FilePathInfo & "eF6000.rpt")
                Case eFAACTReports.ContractLaborPosting
                    ri = New FileInfo(FilePathInfo & "eF7510.rpt")
                Case eFAACTReports.ContractAuthorization
                    ri = New FileInfo(FilePathInfo & "eF7100.rpt")
                ' The literal IDs 16 and 46 through 50 all resolve to eF7500.rpt. The literal IDs
                ' 65 and 73 further down are matched the same way.
                Case 16, 46, 47, 48, 49, 50
                    ri = New FileInfo(FilePathInfo & "eF7500.rpt")
                Case eFAACTReports.AccountCrosswalk
                    ri = New FileInfo(FilePathInfo & "eF0910.rpt")
                Case eFAACTReports.invoiceexportlistbillable
                    ri = New FileInfo(FilePathInfo & "eF1510.rpt")
                Case eFAACTReports.ReportSetChanges
                    ri = New FileInfo(FilePathInfo & "ReportSetChanges.rpt")
                Case eFAACTReports.ReceivableInquiryNotSalesTax
                    ri = New FileInfo(FilePathInfo & "eF3005.rpt")
                Case eFAACTReports.SessionlistingsubreportAP
                    ri = New FileInfo(FilePathInfo & "eF0042.rpt")
                Case eFAACTReports.PayableInquiryClassCode
                    ri = New FileInfo(FilePathInfo & "eF3030.rpt")
                Case eFAACTReports.personnelcostsbyid
                    ri = New FileInfo(FilePathInfo & "eF3001.rpt")
                Case eFAACTReports.overheadsubcontractormaterials
                    ri = New FileInfo(FilePathInfo & "eF3002.rpt")
                Case eFAACTReports.overheadsubcontractormaterialseffort
                    ri = New FileInfo(FilePathInfo & "eF3003.rpt")
                Case eFAACTReports.revenuebreakdownbymonth
                    ri = New FileInfo(FilePathInfo & "eF3004.rpt")
                Case eFAACTReports.equipmentrentalbreakdownbyequipmentid
                    ri = New FileInfo(FilePathInfo & "eF3006.rpt")
                Case eFAACTReports.tmincurredcostbyperiod
                    ri = New FileInfo(FilePathInfo & "eF3050.rpt")
                Case eFAACTReports.incurredcost
                    ri = New FileInfo(FilePathInfo & "eF3200.rpt")
                Case eFAACTReports.incurredcostspreadsheet
                    ri = New FileInfo(FilePathInfo & "eF3210.rpt")
                Case eFAACTReports.PostingDetails
                    ri = New FileInfo(FilePathInfo & "eF1010.rpt")
                Case eFAACTReports.PostingDetailssubreportklname
                    ri = New FileInfo(FilePathInfo & "eF1011.rpt")
                Case eFAACTReports.PostingSummary
                    ri = New FileInfo(FilePathInfo & "eF1020.rpt")
                Case eFAACTReports.CFExport
                    ri = New FileInfo(FilePathInfo & "eF7000.rpt")
                Case eFAACTReports.PayableAccountInquiry
                    ri = New FileInfo(FilePathInfo & "eF0900.rpt")
                Case eFAACTReports.SSIPayableAccountInquiry
                    ri = New FileInfo(FilePathInfo & "eF0015.rpt")
                Case eFAACTReports.SanctionedVendorAccountListing
                    ri = New FileInfo(FilePathInfo & "eF7050.rpt")
                Case eFAACTReports.IncurredCostBudget
                    ri = New FileInfo(FilePathInfo & "eF3205.rpt")
                Case eFAACTReports.ContractSummary
                    ri = New FileInfo(FilePathInfo & "eF1100.rpt")
                Case eFAACTReports.WIPSummary
                    ri = New FileInfo(FilePathInfo & "eF1150.rpt")
                Case eFAACTReports.ApprovalforBillingSubcontractsdetail
                    ri = New FileInfo(FilePathInfo & "eF1200.rpt")
                Case eFAACTReports.ApprovalforBillingSubcontractssummary
                    ri = New FileInfo(FilePathInfo & "eF1250.rpt")
                Case eFAACTReports.InvoiceMaterialExportDetail
                    ri = New FileInfo(FilePathInfo & "eF1300.rpt")
                Case eFAACTReports.InvoiceMaterialExporttoExcel
                    ri = New FileInfo(FilePathInfo & "eF1400.rpt")
                Case eFAACTReports.ContractHeadings
                    ri = New FileInfo(FilePathInfo & "eF5000.rpt")
                Case eFAACTReports.BudgetsbyTask
                    ri = New FileInfo(FilePathInfo & "eF5100.rpt")
                Case eFAACTReports.WIPInvoice
                    ri = New FileInfo(FilePathInfo & "eF1550.rpt")
                Case eFAACTReports.ContractLaborPostingSummary
                    ri = New FileInfo(FilePathInfo & "eF7200.rpt")
                Case eFAACTReports.ApprovalforBillingTravel
                    ri = New FileInfo(FilePathInfo & "eF7210.rpt")
                Case 65
                    ri = New FileInfo(FilePathInfo & "eF3215.rpt")
                Case eFAACTReports.InvoiceMaterialExportSummary
                    ri = New FileInfo(FilePathInfo & "eF1350.rpt")
                Case eFAACTReports.InvoiceSummary
                    ri = New FileInfo(FilePathInfo & "eF1310.rpt")
                Case eFAACTReports.InvoiceDetail
                    ri = New FileInfo(FilePathInfo & "eF1600.rpt")
                Case eFAACTReports.Approvals
                    ri = New FileInfo(FilePathInfo & "eF1610.rpt")
                Case eFAACTReports.BillingLabor
                    ri = New FileInfo(FilePathInfo & "eF1800.rpt")
                Case eFAACTReports.Timesheet
                    ri = New FileInfo(FilePathInfo & "eF1801.rpt")
                Case eFAACTReports.EquipmentList
                    ri = New FileInfo(FilePathInfo & "eF1900.rpt")
                Case 73
                    ri = New FileInfo(FilePathInfo & "eF3211.rpt")
                Case eFAACTReports.InProcessBilling
                    ri = New FileInfo(FilePathInfo & "eF3000.rpt")
                Case eFAACTReports.SessionorderbyCustId
                    ri = New FileInfo(FilePathInfo & "eF0041.rpt")
                Case eFAACTReports.AccountList
                    ri = New FileInfo(FilePathInfo & "eF0000.rpt")
                Case eFAACTReports.InvoiceRegister
                    ri = New FileInfo(FilePathInfo & "eF1330.rpt")
                Case eFAACTReports.CountrySubreconciliation
                    ri = New FileInfo(FilePathInfo & "eF7070.rpt")
                Case eFAACTReports.UniqueToolsBilling
                    ri = New FileInfo(FilePathInfo & "eF1620.rpt")
                Case eFAACTReports.InvoiceSelection
                    ri = New FileInfo(FilePathInfo & "eF1805.rpt")
                Case eFAACTReports.SessionSubcontractorDetailDownload
                    ri = New FileInfo(FilePathInfo & "eF7150.rpt")
                Case eFAACTReports.UnitBillingTable
                    ri = New FileInfo(FilePathInfo & "eF1505.rpt")
            End Select
        Catch ex As Exception
            ' Reached when FileInfo rejects the combined path, for example one with invalid
            ' characters. ri stays Nothing, so only Exception tells a bad path apart from an
            ' unknown ID.
            Exception = ex
        End Try
        Return ri
    End Function
End Class
