' Decides whether a report may run by checking that the data it draws on exists. ReportVerified
' picks one existence check by report ID. Each check either runs a stored procedure on the shared
' connection Cn and passes when it returns any row, or reads a system value. On a failed check,
' fnGetErrorDescription looks up message text by a verify number, and ReportVerified turns that
' text into the public Exception field. Exception is the one error channel: ReportVerified clears
' it, checks and the lookup set it, and the lookup reads it to decide whether to skip, so this
' order must hold. Option Compare Text makes string comparisons in this file ignore case.
Option Compare Text
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Data

Public Class clsReportVerification
    ''' <summary>
    ''' Callers read this after ReportVerified returns False. fnGetErrorDescription also reads it,
    ''' to tell a check that threw apart from one that only found no data.
    ''' </summary>
    Public Exception As Exception
    ''' <summary>
    ''' Defaults to empty. Only the constructor sets it, and only the CompanyID property reads it.
    ''' </summary>
    Private proCompanyID As String = ""
    ''' <summary>
    ''' GetErrorDescription appends this after a line break for both failure codes. While it is
    ''' Nothing, the concatenation adds nothing after the break.
    ''' </summary>
    Private ErrorDescription As String
    ''' <summary>
    ''' Each stored-procedure check and the message lookup run their commands on this connection;
    ''' ExecuteReader needs it open, and any failure is caught by the calling method.
    ''' </summary>
    Private Cn As OleDbConnection
    ''' <summary>
    ''' The default constructor
    ''' </summary>
    Public Sub New(Optional ByVal CompanyID As String = "")
        ' An empty or omitted ID leaves proCompanyID at its empty default. Passing Nothing throws
        ' NullReferenceException here, because Length is read on a null string.
        If CompanyID.Length > 0 Then
            proCompanyID = CompanyID
        End If
    End Sub
    ''' <summary>
    ''' Returns the Company ID
    ''' </summary>
    Public ReadOnly Property CompanyID() As String
        Get
            Return proCompanyID
        End Get
    End Property
    ''' <summary>
    ''' Verify the given report
    ''' </summary>
    ''' <param name="RptID">a valid report ID from eFAACT</param>
    Public Function ReportVerified(ByVal RptID As Integer) As Boolean
        ' Starts as True, so a report ID that matches no Case needs no data and passes with
        ' Exception left Nothing.
        ReportVerified = True
        Dim ErrorNumber As String = ""
        ' Clearing Exception first matters: fnGetErrorDescription returns no message while
        ' Exception is set, so an error left from an earlier call would hide this call's failure
        ' text.
        Exception = Nothing
        Try
            ' Each group of report IDs shares one check and one verify number for
            ' fnGetErrorDescription: 1 lists, 2 A sessions, 3 A or PP, 4 T&M contracts, 5 time, 6
            ' authorizations, 7 budgets, 8 A, B, PP or PM, 9 PB. An ID listed in two Cases would
            ' only reach the first.
            Select Case RptID
                Case eFAACTReports.ReceivableInquiry, eFAACTReports.PayableInquiry, eFAACTReports.personnelInquiry, _
                    eFAACTReports.SessionsubreportReceivable, eFAACTReports.SessionsubreportPayable, eFAACTReports.SessionsubreportPersonnel, eFAACTReports.personnelcostsbyid, _
                    eFAACTReports.overheadsubcontractormaterials, eFAACTReports.overheadsubcontractormaterialseffort, eFAACTReports.revenuebreakdownbymonth, eFAACTReports.equipmentrentalbreakdownbyequipmentid, _
                    eFAACTReports.incurredcost, eFAACTReports.incurredcostspreadsheet, eFAACTReports.PostingDetails, eFAACTReports.PostingDetailssubreportklname, eFAACTReports.PostingSummary, _
                    eFAACTReports.CFExport, eFAACTReports.ContractLaborPosting, eFAACTReports.ContractAuthorization, eFAACTReports.SanctionedVendorAccountListing
                    ' Every check below returns False when it throws. A database error keeps
                    ' its own exception rather than a missing-data message.
                    If fnExportedLists = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(1)
                    End If
                Case eFAACTReports.SessionListing, eFAACTReports.ListingReport, eFAACTReports.AccountCrosswalk, eFAACTReports.SessionlistingsubreportAP, eFAACTReports.PayableInquiryClassCode, _
                    eFAACTReports.SessionorderbyCustId, eFAACTReports.Timesheet
                    If fnASessionsExist() = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(2)
                    End If
                Case eFAACTReports.PayableAccountInquiry, eFAACTReports.SSIPayableAccountInquiry
                    If fnAorPPSessionsExist() = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(3)
                    End If
                Case eFAACTReports.Invoice, eFAACTReports.Invoicelessexceptions, eFAACTReports.ContractSummary, eFAACTReports.WIPSummary
                    If fnTMContractsExist() = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(4)
                    End If
                Case eFAACTReports.ContractTimesheet, eFAACTReports.InProcessBilling
                    If fnTimeExists() = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(5)
                    End If
                Case eFAACTReports.authorizationDetail, eFAACTReports.TotalTimeSheetAuthorization, eFAACTReports.ApprovalforBillingSubcontractsdetail, eFAACTReports.ApprovalforBillingSubcontractssummary, eFAACTReports.ApprovalforBillingTravel, eFAACTReports.Approvals
                    If fnAuthsExist() = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(6)
                    End If
                Case eFAACTReports.tmincurredcostbyperiod, eFAACTReports.IncurredCostBudget
                    If fnBudgetsExported() = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(7)
                    End If
                ' The literal IDs 3303 and 3304 are matched as plain integers, the same way as the
                ' enum members above.
                Case 3303
                    If fnAorBorPPorPMSessionsExist() = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(8)
                    End If
                Case 3304
                    If fnPBSessionsExist() = False Then
                        ReportVerified = False
                        ErrorNumber = fnGetErrorDescription(9)
                    End If
            End Select

        Catch Ex As Exception
            ' The checks and the lookup catch their own errors, so their failures reach the caller
            ' through Exception rather than through this Catch.
            Exception = Ex
        End Try
        ' Despite its name, ErrorNumber holds message text. When it is non-empty it becomes the
        ' exception; a check that threw keeps its own exception, since no message is looked up
        ' for it. When a check fails but the lookup returns "", the result is
        ' False while Exception may be Nothing.
        If ErrorNumber.Length > 0 Then
            ' Example: RptID 3304 with no PB rows and a working lookup gives the stored message
            ' for verify number 9. If the lookup throws instead, the fallback "No 'PB' sessions
            ' exist." is used, and this line replaces the lookup's exception with one carrying
            ' that text.
            Exception = New Exception(ErrorNumber)
            ReportVerified = False
        End If
    End Function

    ''' <summary>
    ''' Passes when the value returned by FnGettblSystemValue for these arguments is non-empty. It
    ''' opens no reader on Cn and only sets Exception if that call throws.
    ''' </summary>
    Private Function fnExportedLists() As Boolean
        fnExportedLists = False
        Try
            If FnGettblSystemValue("LastQBLists", "", "eFAACT") <> "" Then
                fnExportedLists = True
            End If
        Catch ex As Exception
            Exception = ex
        End Try
    End Function

    ''' <summary>
    ''' Passes when efsSessionsExist_A returns at least one row. No parameters are sent, and HasRows
    ''' tests for existence without reading a row. The checks below repeat this shape, each with its
    ''' own procedure name.
    ''' </summary>
    Private Function fnASessionsExist() As Boolean
        Dim Cmd As OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        fnASessionsExist = False
        Try
            Cmd = Cn.CreateCommand()
            With Cmd
                .CommandText = "efsSessionsExist_A"
                .CommandType = CommandType.StoredProcedure
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                fnASessionsExist = True
            End If
            dr.Close()
        Catch ex As Exception
            Exception = ex
            ' The nested Try is needed because dr is still Nothing when CreateCommand or
            ' ExecuteReader threw, so Close would raise NullReferenceException. That second error
            ' is dropped, so the first one stays in Exception.
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Uses the same pattern against efsSessionsExist_AorPP, and gates PayableAccountInquiry and
    ''' SSIPayableAccountInquiry.
    ''' </summary>
    Private Function fnAorPPSessionsExist() As Boolean
        Dim Cmd As OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        fnAorPPSessionsExist = False
        Try
            Cmd = Cn.CreateCommand()
            With Cmd
                .CommandText = "efsSessionsExist_AorPP"
                .CommandType = CommandType.StoredProcedure
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                fnAorPPSessionsExist = True
            End If
            dr.Close()
        Catch ex As Exception
            Exception = ex
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Checks that 'A', 'B', 'PP' or 'PM' Sessions are available for export
    ''' </summary>
    Private Function fnAorBorPPorPMSessionsExist() As Boolean
        ' Reached only from the 3303 case of ReportVerified. It returns True as soon as the
        ' procedure yields any row.
        Dim Cmd As OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        fnAorBorPPorPMSessionsExist = False
        Try
            Cmd = Cn.CreateCommand()
            With Cmd
                .CommandText = "efsSessionsExist_AorBorPPorPM"
                .CommandType = CommandType.StoredProcedure
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                fnAorBorPPorPMSessionsExist = True
            End If
            dr.Close()
        Catch ex As Exception
            Exception = ex
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Row-existence check on efsContractsExist_TM that gates Invoice, Invoicelessexceptions,
    ''' ContractSummary and WIPSummary.
    ''' </summary>
    Private Function fnTMContractsExist() As Boolean
        Dim Cmd As OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        fnTMContractsExist = False
        Try
            Cmd = Cn.CreateCommand()
            With Cmd
                .CommandText = "efsContractsExist_TM"
                .CommandType = CommandType.StoredProcedure
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                fnTMContractsExist = True
            End If
            dr.Close()
        Catch ex As Exception
            Exception = ex
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Row-existence check on efsTimeExists that gates ContractTimesheet and InProcessBilling.
    ''' </summary>
    Private Function fnTimeExists() As Boolean
        Dim Cmd As OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        fnTimeExists = False
        Try
            Cmd = Cn.CreateCommand()
            With Cmd
                .CommandText = "efsTimeExists"
                .CommandType = CommandType.StoredProcedure
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                fnTimeExists = True
            End If
            dr.Close()
        Catch ex As Exception
            Exception = ex
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Row-existence check on efsAuthsExist that gates the authorization and approval reports.
    ''' </summary>
    Private Function fnAuthsExist() As Boolean
        Dim Cmd As OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        fnAuthsExist = False
        Try
            Cmd = Cn.CreateCommand()
            With Cmd
                .CommandText = "efsAuthsExist"
                .CommandType = CommandType.StoredProcedure
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                fnAuthsExist = True
            End If
            dr.Close()
        Catch ex As Exception
            Exception = ex
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Passes when efsBudgetsExported returns any row, and gates tmincurredcostbyperiod and
    ''' IncurredCostBudget.
    ''' </summary>
    Private Function fnBudgetsExported() As Boolean
        Dim Cmd As OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        fnBudgetsExported = False
        Try
            Cmd = Cn.CreateCommand()
            With Cmd
                .CommandText = "efsBudgetsExported"
                .CommandType = CommandType.StoredProcedure
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                fnBudgetsExported = True
            End If
            dr.Close()
        Catch ex As Exception
            Exception = ex
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Checks that 'PB' Sessions are available for export
    ''' </summary>
    Private Function fnPBSessionsExist() As Boolean
        ' Reached only from the 3304 case. It passes when efsSessionsExist_PB returns any row.
        Dim Cmd As OleDbCommand
        Dim dr As OleDbDataReader = Nothing
        fnPBSessionsExist = False
        Try
            Cmd = Cn.CreateCommand()
            With Cmd
                .CommandText = "efsSessionsExist_PB"
                .CommandType = CommandType.StoredProcedure
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                fnPBSessionsExist = True
            End If
            dr.Close()
        Catch ex As Exception
            Exception = ex
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' These are the codes for the public GetErrorDescription. They are separate from the verify
    ''' numbers 1 to 10 that fnGetErrorDescription takes.
    ''' </summary>
    Public Enum eFAACTReportErrors
        efrNoError = 0
        efrFailedVerification = 1
        efrReportNotFound = 2
    End Enum

    ''' <summary>
    ''' Gets the error description for a given error number
    ''' </summary>
    Public Function GetErrorDescription(ByVal ErrorNumber As eFAACTReportErrors) As String
        ' Starts empty, so a value outside the three members, such as an integer 5 cast to the
        ' enum, returns an empty string.
        GetErrorDescription = ""
        Select Case ErrorNumber
            Case eFAACTReportErrors.efrNoError
                GetErrorDescription = "No errors occured."
            Case eFAACTReportErrors.efrFailedVerification
                GetErrorDescription = "The verification process failed." & vbCrLf & ErrorDescription
            Case eFAACTReportErrors.efrReportNotFound
                GetErrorDescription = "The report was not found in the collection.  Update your client workstation via 'Auto Update'.  If this doesn't resolve the problem submit a trouble ticket through the 'Help Desk' indicating the report number." & vbCrLf & ErrorDescription
        End Select
    End Function

    ''' <summary>
    ''' Passes the verify number as the integer parameter RptVerifyID to
    ''' efsGetRptVerifyFailureMessage and takes column 0 of the first row. When there is no row it
    ''' returns an empty string, which ReportVerified treats as no message.
    ''' </summary>
    Private Function fnGetErrorDescription(ByVal RptVerifyID As Integer) As String
        Dim Cmd As OleDbCommand
        Dim prmEID As New OleDbParameter
        Dim dr As OleDbDataReader = Nothing
        fnGetErrorDescription = ""
        ' A check that threw keeps its own exception, so no message is returned for it.
        If Exception IsNot Nothing Then Return fnGetErrorDescription
        Try
            Cmd = Cn.CreateCommand()
            With prmEID
                .ParameterName = "RptVerifyID"
                .OleDbType = OleDbType.Integer
                .Value = RptVerifyID
            End With
            With Cmd
                .CommandText = "efsGetRptVerifyFailureMessage"
                .CommandType = CommandType.StoredProcedure
                .Parameters.Add(prmEID)
                dr = .ExecuteReader()
            End With
            If dr.HasRows Then
                dr.Read()
                ' CStr throws InvalidCastException on a DBNull column. That lands in the Catch,
                ' which yields the built-in fallback text instead.
                fnGetErrorDescription = CStr(dr.Item(0))
            End If
            dr.Close()
        Catch ex As Exception
            'if error in the message, use the following messages.
            Select Case RptVerifyID
                ' A number outside 1 to 10 leaves the result empty here as well.
                Case 1
                    fnGetErrorDescription = "List have not been exported."
                Case 2
                    fnGetErrorDescription = "No 'A' sessions exist."
                Case 3
                    fnGetErrorDescription = "No 'A' or 'PP' sessions exist."
                Case 4
                    fnGetErrorDescription = "There are no T&M contracts."
                Case 5
                    fnGetErrorDescription = "No time records exist."
                Case 6
                    fnGetErrorDescription = "No authorizations exist."
                Case 7
                    fnGetErrorDescription = "No budgets have been exported."
                Case 8
                    fnGetErrorDescription = "No 'A', 'B', 'PP', or 'PM' sessions exist."
                Case 9
                    fnGetErrorDescription = "No 'PB' sessions exist."
                Case 10
                    fnGetErrorDescription = "Incurred Cost Reports are processing."
            End Select
            ' ReportVerified overwrites this whenever the fallback text is non-empty, so the
            ' lookup's own error only reaches the caller for an unmapped number.
            Exception = ex
            Try
                dr.Close()
            Catch ex1 As Exception
            End Try
        End Try
    End Function

    ''' <summary>
    ''' Returns True unconditionally. It does no work and touches neither Cn nor Exception.
    ''' </summary>
    Public Function ExecuteProcedureComplete() As Boolean
        Return True
    End Function

End Class
