' Pulls one date range of QuickBooks transactions and a profit-and-loss summary through the QBFC
' request and response objects, and hands each result to database procedures. QBRequests drives
' the run: it connects, then for each query it appends a request to the shared message set, fills
' it in with a subBuild method and calls SendQBRequest. SendQBRequest sends the set, routes the
' response to one of three handlers and then clears the set for the next query. Failures move
' between methods through the public Exception field rather than by throwing, and QBRequests
' checks it after every send, cancelling the period on the first failure. SyncGLOnly cuts the run
' down to the profit-and-loss query alone. Option Compare Text makes every = and Select Case
' string test in this file case-insensitive, including the element names and the report column
' titles.
Option Compare Text

Imports zalvilix.web.package
Imports QBFC15Lib

''' <summary>
''' Callers set SessionStart, SessionEnd, UserListID and SyncGLOnly before calling QBRequests.
''' Afterwards Exception and ActionCancelled hold the outcome, and Status raises progress text while
''' the run is going.
''' </summary>
Public Class eFQBI_ProcessSchedule

    ''' <summary>
    ''' Shared error slot. Helpers store a caught exception here instead of rethrowing it, and the
    ''' code after each send reads it to decide whether to stop. Nothing means no failure has been
    ''' stored since the last reset.
    ''' </summary>
    Public Exception As Exception
    ''' <summary>
    ''' Receives the failure message when the run stops. QBRequests clears it once the session row
    ''' is written.
    ''' </summary>
    Public ActionCancelled As String = Nothing
    Public Event Status(ByVal Status As String)

    Public QBInterface As New QBInterfaceActivity
    ''' <summary>
    ''' The one date range used by every query and report request, and also written with each stored
    ''' summary amount.
    ''' </summary>
    Public SessionStart As Date = Nothing
    Public SessionEnd As Date = Nothing
    ''' <summary>
    ''' Used only for the session row that QBRequests inserts when SyncGLOnly is False.
    ''' </summary>
    Public UserListID As String = Nothing
    ''' <summary>
    ''' When True, only the profit-and-loss request runs. No session row is inserted, no cleanup
    ''' runs, and the status text is fixed.
    ''' </summary>
    Public SyncGLOnly As Boolean = False
    ''' <summary>
    ''' AccountListID, CalcType, CCID and ClassListID are written by GetAccountInfo and GetClassInfo
    ''' and read by the summary handler for the cell being stored. They carry over from one cell to
    ''' the next until they are overwritten.
    ''' </summary>
    Private AccountListID As String = Nothing
    Private CalcType As String = Nothing
    ''' <summary>
    ''' An Integer initialised with Nothing starts at 0. GetClassInfo can replace the value that
    ''' GetAccountInfo set.
    ''' </summary>
    Private CCID As Integer = Nothing
    Private ClassListID As String = Nothing

    ''' <summary>
    ''' Runs one full import for SessionStart to SessionEnd. The order is connect, set up the
    ''' message set, insert the session row, send the transaction queries one at a time, send the
    ''' profit-and-loss report, then clean up. The first stored failure skips every later step and
    ''' ends in PeriodCancel.
    ''' </summary>
    Public Sub QBRequests()

        ' Clears any failure left from an earlier call on this object, so the checks below react
        ' only to this run.
        Exception = Nothing
        Try

            ' The connecting status is raised only when ProcessingOpenedQB is False. The connect
            ' call itself always runs.
            If Not QBInterface.ProcessingOpenedQB Then RaiseEvent Status("Connecting to QuickBooks.")

            Dim Mode As Integer = 8

            ' The connect step reports failure through QBConnectError and ListException instead of
            ' throwing. Its message is rethrown here so that it reaches the Catch below.
            QBInterface.SubQBConnect(Mode)
            If QBInterface.QBConnectError Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If

            'Set up the message set
            QBInterface.SetUpRequest()
            ' SetUpRequest reports failure the same way as the connect step, so the same
            ' conversion to a throw is repeated.
            If QBInterface.QBConnectError Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If


            If Not SyncGLOnly Then

                ' The session row is written only for a full import, before any transaction query
                ' is sent.
                RaiseEvent Status("Preparing QuickBooks.")

                Dim parms As New parms
                With parms
                    .Add(New parm("SessionType", SqlDbType.NVarChar, "A"))
                    .Add(New parm("currentuserlistid", SqlDbType.NVarChar, UserListID))
                    .Add(New parm("sessionstart", SqlDbType.DateTime, SessionStart))
                    .Add(New parm("sessionend", SqlDbType.DateTime, SessionEnd))
                End With
                ' Passes session type "A", the current user and the date range to the session
                ' insert procedure.
                Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_session_ins", parms)

            End If

            ' Cleared here so that a message left from before this point does not describe this
            ' run.
            ActionCancelled = Nothing

            If Not SyncGLOnly Then

                Dim laborfromtimecard As String = Nothing
                ' The company setting decides whether time tracking is read from QuickBooks.
                ' Nothing or "0" sends the time tracking query; any other value, for example "1",
                ' goes straight to bills.
                laborfromtimecard = CompanySetting("laborfromeFAACTtimecard")

                If IsNothing(laborfromtimecard) Or laborfromtimecard = "0" Then
                    'Build Time Tracking Query
                    Dim TimeTrackingQuery As ITimeTrackingQuery
                    ' Each query is appended to the one shared message set. SendQBRequest clears
                    ' the set after it is sent, so each DoRequests call carries only the query
                    ' just built.
                    TimeTrackingQuery = QBInterface.requestMsgSet.AppendTimeTrackingQueryRq()
                    subBuildTimeRequest(TimeTrackingQuery, SessionStart, SessionEnd)
                    'Send Time Tracking Query, sets Exception if error occurred
                    SendQBRequest("TimeTrackingQuery")
                    ' The same check follows every send. The stored Exception becomes
                    ' ActionCancelled and is thrown to the Catch below, so no later query runs.
                    If Not Exception Is Nothing Then
                        ActionCancelled = Exception.Message
                        Throw Exception
                    End If

                End If

                'Build Bill Query
                Dim BillQuery As IBillQuery
                ' From here the fixed order is bills, credit card charges, checks, journal
                ' entries, credit card credits, vendor credits, deposits, statement charges, then
                ' the payroll detail report.
                BillQuery = QBInterface.requestMsgSet.AppendBillQueryRq()
                subBuildBillRequest(BillQuery, SessionStart, SessionEnd)
                'Send Bill Query, sets Exception if error occurred
                SendQBRequest("BillQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

                'Build Credit Card Transaction Query
                Dim CCQuery As ICreditCardChargeQuery
                CCQuery = QBInterface.requestMsgSet.AppendCreditCardChargeQueryRq()
                subBuildCCRequest(CCQuery, SessionStart, SessionEnd)
                'Send Credit Card Transaction Query, sets Exception if error occurred
                SendQBRequest("CCQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

                'Build Check Transaction Query
                Dim CheckQuery As ICheckQuery
                CheckQuery = QBInterface.requestMsgSet.AppendCheckQueryRq()
                subBuildCheckRequest(CheckQuery, SessionStart, SessionEnd)
                'Send Check Transaction Query, sets Exception if error occurred
                SendQBRequest("CheckQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

                'Build JE Transaction Query
                Dim JEQuery As IJournalEntryQuery
                JEQuery = QBInterface.requestMsgSet.AppendJournalEntryQueryRq()
                subBuildJERequest(JEQuery, SessionStart, SessionEnd)
                'Send JE Transaction Query, sets Exception if error occurred
                SendQBRequest("JEQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

                'Build Credit Card Credit Transaction Query
                Dim CCCreditQuery As ICreditCardCreditQuery
                CCCreditQuery = QBInterface.requestMsgSet.AppendCreditCardCreditQueryRq()
                subBuildCCCreditRequest(CCCreditQuery, SessionStart, SessionEnd)
                'Send Credit Card Credit Transaction Query, sets Exception if error occurred
                SendQBRequest("CCCreditQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

                'Build Vendor Credit Transaction Query
                Dim VendorCreditQuery As IVendorCreditQuery
                VendorCreditQuery = QBInterface.requestMsgSet.AppendVendorCreditQueryRq()
                subBuildVendorCreditRequest(VendorCreditQuery, SessionStart, SessionEnd)
                'Send Vendor Credit Transaction Query, sets Exception if error occurred
                SendQBRequest("VendorCreditQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

                'Build Deposit Transaction Query
                Dim DepositQuery As IDepositQuery
                DepositQuery = QBInterface.requestMsgSet.AppendDepositQueryRq()
                subBuildDepositRequest(DepositQuery, SessionStart, SessionEnd)
                'Send Deposit Transaction Query, sets Exception if error occurred
                SendQBRequest("DepositQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

                'Build Statement Charge Query
                Dim ChargeQuery As IChargeQuery
                ChargeQuery = QBInterface.requestMsgSet.AppendChargeQueryRq()
                subBuildChargeRequest(ChargeQuery, SessionStart, SessionEnd)
                'Send Statement Charge Query, sets Exception if error occurred
                SendQBRequest("ChargeQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

                'Build Payroll Detail Report Query
                Dim PayrollDetailreportQuery As IPayrollDetailReportQuery
                ' Unlike the transaction queries, the payroll report's response is parsed here,
                ' one report row per insert, and is not handed over as XML.
                PayrollDetailreportQuery = QBInterface.requestMsgSet.AppendPayrollDetailReportQueryRq()
                subBuildPayrollDetailreportRequest(PayrollDetailreportQuery, SessionStart, SessionEnd)
                'Send Payroll Detail Report Query, sets Exception if error occurred
                SendQBRequest("PayrollDetailreportQuery")
                If Not Exception Is Nothing Then
                    ActionCancelled = Exception.Message
                    Throw Exception
                End If

            End If

            'Build Profit and Loss Summary Query
            Dim PLAccountsQuery As IGeneralSummaryReportQuery
            ' The profit-and-loss request runs in both modes and is always the last request sent.
            PLAccountsQuery = QBInterface.requestMsgSet.AppendGeneralSummaryReportQueryRq()
            subBuildPLReportRequest(PLAccountsQuery, SessionStart, SessionEnd)
            'Send Profit and Loss Summary Query, sets Exception if error occurred
            SendQBRequest("PLAccountsQuery")
            If Not Exception Is Nothing Then
                ActionCancelled = Exception.Message
                Throw Exception
            End If

            ' Cleanup runs after the profit-and-loss step and only for a full import, matching the
            ' session insert above.
            If Not SyncGLOnly Then SessionCleanup()

            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////
            'End of Processes
            '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////////

        Catch ex As Exception
            ' Every failure path ends here. The catch logs the failure, raises QBConnectError,
            ' keeps the message in ActionCancelled and cancels the period through the stored
            ' procedure.
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
            QBInterface.QBConnectError = True
            ' This overwrites any longer message that SendQBRequest stored, so the caller sees
            ' only the exception text.
            ActionCancelled = Exception.Message
            PeriodCancel()

        End Try

    End Sub

    ''' <summary>
    ''' Calls the period cancel procedure with no parameters; the returned reader is not read.
    ''' </summary>
    Private Sub PeriodCancel()

        Dim parms As New parms
        Dim dr As IDataReader = eFAACT.GetData(DBName, "efs_ProcessPeriodCancel", parms)

    End Sub

    ''' <summary>
    ''' Sends whatever is in the shared message set and routes the response by element name. Errors
    ''' are stored in Exception and are not rethrown, so the caller must check Exception afterwards.
    ''' </summary>
    Public Sub SendQBRequest(QBElement As String)

        Try

            'Below Ret variables set to correct type
            Dim transactiontype As String = Nothing
            Dim QBElementRet As String = Nothing
            ' Maps the element name to a status label and a Ret name. For example, "BillQuery"
            ' gives "Bills" and "BillRet", and the status reads "Importing Bills" and then
            ' "Processing Bills". A name not listed leaves both values as Nothing, and the
            ' response goes to the XML handler.
            Select Case QBElement
                Case "TimeTrackingQuery"
                    transactiontype = "Time Tracking"
                    QBElementRet = "TimeTrackingRet"
                Case "BillQuery"
                    transactiontype = "Bills"
                    QBElementRet = "BillRet"
                Case "CCQuery"
                    transactiontype = "Credit Cards"
                    QBElementRet = "CCRet"
                Case "CheckQuery"
                    transactiontype = "Checks"
                    QBElementRet = "CheckRet"
                Case "JEQuery"
                    transactiontype = "Journal Entries"
                    QBElementRet = "JERet"
                Case "CCCreditQuery"
                    transactiontype = "CC Credits"
                    QBElementRet = "CCCreditRet"
                Case "PLAccountsQuery"
                    transactiontype = "PLAccounts"
                    QBElementRet = "PLAccountsRet"
                Case "VendorCreditQuery"
                    transactiontype = "Vendor Credits"
                    QBElementRet = "VendorCreditRet"
                Case "DepositQuery"
                    transactiontype = "Deposits"
                    QBElementRet = "DepositRet"
                Case "PayrollDetailreportQuery"
                    transactiontype = "Payroll Detail Report"
                    QBElementRet = "PayrollDetailreportRet"
                Case "ChargeQuery"
                    transactiontype = "Stmt Charges"
                    QBElementRet = "ChargeRet"
            End Select

            If SyncGLOnly Then
                RaiseEvent Status("Synchorinzing Indirect Expenses...")
            Else
                RaiseEvent Status("Importing " & transactiontype)
            End If

            ' DoRequests sends every request currently appended to the set and returns one
            ' response set for all of them.
            Dim response As IMsgSetResponse = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)

            If SyncGLOnly Then
                RaiseEvent Status("Synchorinzing Indirect Expenses...")
            Else
                RaiseEvent Status("Processing " & transactiontype)
            End If

            ' A Nothing response skips all processing, but the set is still cleared below.
            If Not response Is Nothing Then

                ' Three routes exist. The payroll report and the profit-and-loss report are parsed
                ' through their first response object, and every other element is passed on as the
                ' whole response XML string.
                If QBElementRet = "PayrollDetailreportRet" Then
                    Dim responseList As IResponseList
                    responseList = response.ResponseList
                    Dim oresponse As IResponse
                    oresponse = responseList.GetAt(0)
                    ' A first response with status code 3262 is not passed to the payroll handler.
                    ' Any other status, including error codes, goes to the handler, which reports
                    ' them itself.
                    If oresponse.StatusCode <> 3262 Then
                        SendQBPayrollReportResponseToeFAACT(QBElement, QBElementRet, oresponse, SyncGLOnly)
                    End If
                ElseIf QBElementRet = "PLAccountsRet" Then
                    Dim responseList As IResponseList
                    responseList = response.ResponseList
                    Dim oresponse As IResponse
                    oresponse = responseList.GetAt(0)
                    SendQBReportResponseToeFAACT(oresponse, SyncGLOnly)
                Else
                    ' Only the element name, the raw XML and the mode are sent, so the stored
                    ' procedure must parse the response by itself.
                    SendQBResponseToeFAACT(QBElement, QBElementRet, response.ToXMLString, SyncGLOnly)
                End If

                ' For example, a profit-and-loss response with an error status makes the report
                ' handler set Exception. ActionCancelled becomes "PLAccountsQuery", a new line and
                ' the message, and the throw lands in this method's own Catch.
                If Not Exception Is Nothing Then
                    ActionCancelled = QBElement & vbNewLine & Exception.Message
                    Throw Exception
                End If
            End If

            ' Emptying the set here lets the next Append start on a set that holds only one
            ' request.
            QBInterface.requestMsgSet.ClearRequests()

        Catch ex As Exception
            ' The exception is stored instead of rethrown. The QBRequests check after the send is
            ' what stops the run.
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Forwards one raw QBXML response to the processing procedure. Unlike the report handlers, it
    ''' does not clear Exception first.
    ''' </summary>
    Public Sub SendQBResponseToeFAACT(ByVal QBElement As String, ByVal QBElementRet As String, ByVal QBXMLresponse As String, Optional ByVal SyncGLOnly As Boolean = False)

        Try

            Dim parms As New parms
            With parms
                .Add(New parm("QBElement", SqlDbType.NVarChar, QBElement))
                .Add(New parm("QBXMLResponse", SqlDbType.NVarChar, QBXMLresponse))
                .Add(New parm("SyncGLOnly", SqlDbType.Bit, SyncGLOnly))
            End With
            ' The returned reader is not read; a failing call is caught below and stored in
            ' Exception.
            Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_qbi_process_00qbtxnresponse", parms)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the profit-and-loss report as one database row for each account and column amount.
    ''' Status 0 parses the report, status 1 returns quietly, and any other status sets Exception so
    ''' that the run stops.
    ''' </summary>
    Public Sub SendQBReportResponseToeFAACT(ByVal response As IResponse, ByVal SyncGLOnly As Boolean)

        ' Reset first, so Exception reflects only this response when SendQBRequest checks it.
        Exception = Nothing

        Try

            Dim statusCode As String = response.StatusCode
            Dim statusMessage As String = response.StatusMessage
            Dim statusSeverity As String = response.StatusSeverity
            Dim msg As String = " Status = " & statusCode & ", StatusMessage = " & statusMessage & ", Status Severity = " & statusSeverity
            If response.StatusCode = 0 Then

                Dim reportAmt As Decimal
                Dim reportDescription As String

                'If the status code reports success, then reportRet must have type IReportRet because the original request
                'was a report request
                Dim retReportRet As IReportRet
                Dim rowIndex As Integer
                Dim colIndex As Integer
                retReportRet = response.Detail
                ' Set the row index to start retrieving rows after the column title rows.
                Dim startColIndex As Integer = retReportRet.NumColTitleRows.GetValue()
                Dim reportData As IReportData = retReportRet.ReportData
                Dim oRReportDataList As IORReportDataList
                Dim oRReportData As IORReportData
                Dim oDataRow As IDataRow
                Dim oRowData As IRowData
                Dim oColDataList As IColDataList
                Dim oColData As IColData
                Dim oColDescList As IColDescList = retReportRet.ColDescList
                Dim oColDesc As IColDesc
                Dim oColTitleList As IColTitleList

                ' ClassCCOvr decides whether the column title is looked up as a class and whether
                ' Total columns are skipped. Only the value "1" turns this on.
                Dim CostCenterCount As Integer = modGlobal.CostCenterCount
                Dim ClassCoCenterOverride As String = CompanySetting("ClassCCOvr")
                oRReportDataList = reportData.ORReportDataList

                ' Iterate through each row in the report and drill down from the
                ' report to the need row data.
                For rowIndex = startColIndex To oRReportDataList.Count - 1

                    oRReportData = oRReportDataList.GetAt(rowIndex)
                    ' Entries that are not data rows, or data rows without a row label, are passed
                    ' over without an insert.
                    If Not oRReportData Is Nothing Then
                        oDataRow = oRReportData.DataRow
                        If Not oDataRow Is Nothing Then
                            oRowData = oRReportData.DataRow.RowData
                            If Not oRowData Is Nothing Then
                                oColDataList = oRReportData.DataRow.ColDataList
                                Dim colCount As Integer = oColDataList.Count

                                Dim dsr As IDataReader
                                ' Column 0 is not read as an amount, and the column description
                                ' list uses the same index. For example, with colCount 4 the loop
                                ' reads indexes 1, 2 and 3, so a row makes up to three inserts.
                                For colIndex = 1 To colCount - 1
                                    oColData = oColDataList.GetAt(colIndex)
                                    'Retrieve the column header for the column data
                                    oColDesc = oColDescList.GetAt(colIndex)
                                    oColTitleList = oColDesc.ColTitleList
                                    Dim coltitle As IColTitle = oColTitleList.GetAt(0)

                                    'if reporting by coscenter or class then skip summary total
                                    If ClassCoCenterOverride = "1" And UCase(coltitle.value.GetValue) = "TOTAL" Then
                                        Continue For
                                    End If

                                    ' The row label is treated as the account name, and each
                                    ' column value gives one amount for it.
                                    reportDescription = oRowData.value.GetValue
                                    reportAmt = oColData.value.GetValue()
                                    ' GetAccountInfo sets AccountListID, CalcType and CCID for
                                    ' this row label.
                                    GetAccountInfo(reportDescription)
                                    ' AccountListID is Nothing when the lookup returned no row.
                                    If IsNothing(AccountListID) Then
                                        ' The throw lands in this method's own Catch, which keeps
                                        ' this message in Exception. SendQBRequest then stops the
                                        ' run. Rows inserted for earlier cells are not removed
                                        ' here.
                                        Exception = New Exception("UNCHECK QuickBooks preference to 'Show lowest subaccount only'. If new account has been added run a Sync Lists.")
                                        Throw Exception
                                    End If

                                    If ClassCoCenterOverride = "1" Then
                                        ' The column title is looked up as a class. When a match
                                        ' is found it replaces CCID; when none is found, the
                                        ' account's CCID stays.
                                        GetClassInfo(coltitle.value.GetValue)

                                        ' Example: CCID 3, CostCenterCount 1 and CalcType "gae"
                                        ' (matched case-insensitively) change CalcType to "OHE"
                                        ' for this insert only. The next cell gets a fresh value
                                        ' from GetAccountInfo.
                                        If CCID > 0 And CostCenterCount = 1 And CalcType = "GAE" Then CalcType = "OHE"

                                    End If

                                    ' One insert is made for each account and column pair, with
                                    ' the session dates and the mode.
                                    Dim insparms As New parms
                                    With insparms
                                        .Add(New parm("AccountListID", SqlDbType.NVarChar, AccountListID))
                                        .Add(New parm("CalcType", SqlDbType.NVarChar, CalcType))
                                        .Add(New parm("ActualAmount", SqlDbType.Decimal, reportAmt))
                                        .Add(New parm("StartDate", SqlDbType.Date, SessionStart))
                                        .Add(New parm("EndDate", SqlDbType.Date, SessionEnd))
                                        .Add(New parm("CostCenterID", SqlDbType.Int, CCID))
                                        .Add(New parm("SyncGLOnly", SqlDbType.Bit, SyncGLOnly))
                                    End With
                                    dsr = eFAACT.GetData(DBName, "ef_qbi_accountsummary_ins", insparms)
                                Next
                            End If
                        End If
                    End If
                Next
            Else
                ' check to see if this is our custom error response for no transactions found (status code 1 and 'No transactions match the query criteria" message)
                If response.StatusCode = 1 Then
                    ' we dont have an error code to blow off, so jump out and allow an assignment or payment to be pulled.
                Else
                    ' Any other non-zero status shows a dialog and sets Exception, so the run
                    ' stops and the period is cancelled.
                    msg = "Error occured.  Status Code = " & response.StatusCode & ", Status Message = " & response.StatusMessage & ", Status Severity = " & response.StatusSeverity
                    MsgBox(msg, MsgBoxStyle.Exclamation, "Message from QuickBooks")
                    Exception = New Exception(msg)

                End If

                ' Both non-zero branches leave here. With status 1, Exception is still Nothing
                ' from the reset at the top, so the run goes on.
                Exit Sub
            End If

        Catch ex As Exception
            ' This also catches the unmatched-account throw above, so that message reaches
            ' SendQBRequest through Exception.
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)

        End Try



    End Sub

    ''' <summary>
    ''' Looks up the account by the report's row label. If it finds one or more rows, the last row
    ''' sets AccountListID, CalcType and CCID.
    ''' </summary>
    Private Sub GetAccountInfo(AccountName As String)

        Dim accountparms As New parms
        With accountparms
            .Add(New parm("AccountName", SqlDbType.NVarChar, AccountName))
        End With
        Dim accountdr As IDataReader = eFAACT.GetData(DBName, "ef_accountdetail_get", accountparms)
        ' With several rows the last one wins; with none AccountListID stays Nothing.
        AccountListID = Nothing
        While accountdr.Read
            ' Only AccountListID is reset before the loop. When no row matches, CalcType and CCID
            ' keep their earlier values, and the caller then stops on the Nothing AccountListID.
            AccountListID = accountdr.GetValue(accountdr.GetOrdinal("AccountListID"))
            CalcType = accountdr.GetValue(accountdr.GetOrdinal("CalcType"))
            CCID = accountdr.GetValue(accountdr.GetOrdinal("CostCenterID"))
        End While
        accountparms.Clear()
        ' The reader is closed after all rows are read, so the values above come only from this
        ' lookup.
        accountdr.Close()

    End Sub

    ''' <summary>
    ''' Looks up a class by the report column title. ClassListID is taken from the AccountListID
    ''' column, and CCID from CostCenterID.
    ''' </summary>
    Private Sub GetClassInfo(ClassName As String)

        Dim accountparms As New parms
        With accountparms
            .Add(New parm("ClassName", SqlDbType.NVarChar, ClassName))
        End With
        Dim accountdr As IDataReader = eFAACT.GetData(DBName, "ef_classinfo_get", accountparms)
        ' Nothing is reset, so when no row matches, both fields keep their previous values. In the
        ' caller this means CCID stays as GetAccountInfo set it.
        While accountdr.Read
            ClassListID = accountdr.GetValue(accountdr.GetOrdinal("AccountListID"))
            CCID = accountdr.GetValue(accountdr.GetOrdinal("CostCenterID"))
        End While
        accountparms.Clear()
        accountdr.Close()

    End Sub

    ''' <summary>
    ''' Stores each payroll detail report row as one insert of text fields, matched by column title.
    ''' A non-zero status other than 1 only shows a dialog and leaves Exception as Nothing, so the
    ''' run goes on.
    ''' </summary>
    Public Sub SendQBPayrollReportResponseToeFAACT(ByVal QBElement As String, ByVal QBElementRet As String, ByVal response As IResponse, Optional ByVal SyncGLOnly As Boolean = False)

        ' Reset so that SendQBRequest's check sees only failures from parsing this response.
        Exception = Nothing

        Try

            Dim statusCode As String = response.StatusCode
            Dim statusMessage As String = response.StatusMessage
            Dim statusSeverity As String = response.StatusSeverity
            Dim msg As String = " Status = " & statusCode & ", StatusMessage = " & statusMessage & ", Status Severity = " & statusSeverity

            If response.StatusCode = 0 Then
                Dim i_report_at As String
                Dim i_report_source_name As String
                Dim i_report_payroll_item As String
                Dim i_report_name As String
                Dim i_report_amount As String
                Dim i_report_account As String
                Dim i_report_type As String
                Dim i_report_modified As String
                Dim retReportRet As IReportRet
                Dim rowIndex As Integer
                Dim colIndex As Integer
                'Cast response detail to report return type
                retReportRet = response.Detail
                ' A report with zero rows stores nothing and returns without an error.
                If retReportRet.NumRows.GetValue > 0 Then
                    'Get report object from report return object
                    Dim startColIndex As Integer = retReportRet.NumColTitleRows.GetValue()
                    Dim reportData As IReportData = retReportRet.ReportData
                    'Get ORReportDataList from ReportData object
                    Dim oRReportDataList As IORReportDataList = reportData.ORReportDataList
                    Dim oRReportData As IORReportData
                    Dim oDataRow As IDataRow
                    Dim oRowData As IRowData
                    Dim oColDataList As IColDataList
                    Dim oColData As IColData
                    Dim oColDescList As IColDescList = retReportRet.ColDescList
                    Dim oColDesc As IColDesc
                    Dim oColTitleList As IColTitleList

                    ' Iterate through each row in the report and drill down from the
                    ' report to the need row data.
                    For rowIndex = startColIndex To oRReportDataList.Count - 1
                        ' Cleared for every row, so a column that is empty on a row is stored
                        ' empty, not with the value of an earlier row.
                        i_report_at = Nothing
                        i_report_source_name = Nothing
                        i_report_payroll_item = Nothing
                        i_report_name = Nothing
                        i_report_amount = Nothing
                        i_report_account = Nothing
                        i_report_type = Nothing
                        i_report_modified = Nothing
                        ' Entries that are not data rows, or have no row label, are skipped, so
                        ' they produce no insert.
                        oRReportData = oRReportDataList.GetAt(rowIndex)
                        If Not oRReportData Is Nothing Then
                            oDataRow = oRReportData.DataRow
                            If Not oDataRow Is Nothing Then
                                oRowData = oRReportData.DataRow.RowData
                                If Not oRowData Is Nothing Then
                                    oColDataList = oRReportData.DataRow.ColDataList
                                    Dim colCount As Integer = oColDataList.Count
                                    ' Unlike the summary handler, data columns are read from index
                                    ' 0 and paired with the description one index higher. For
                                    ' example, with colCount 3, data columns 0, 1 and 2 take their
                                    ' titles from descriptions 1, 2 and 3.
                                    For colIndex = 0 To colCount - 1
                                        'Match the column header to the column data
                                        oColDesc = oColDescList.GetAt(colIndex + 1)
                                        oColTitleList = oColDesc.ColTitleList
                                        Dim coltitle As IColTitle = oColTitleList.GetAt(0)

                                        oColData = oColDataList.GetAt(colIndex)
                                        ' An empty cell is skipped, so that field stays Nothing
                                        ' for this row.
                                        If Not IsNothing(oColData.value.GetValue) Then
                                            ' Titles are matched case-insensitively under Option
                                            ' Compare Text. A cell whose title is not in this
                                            ' chain is ignored.
                                            If coltitle.value.GetValue = "ModifiedTime" Then
                                                i_report_modified = oColData.value.GetValue
                                            ElseIf coltitle.value.GetValue = "Date" Then
                                                i_report_at = oColData.value.GetValue
                                            ElseIf coltitle.value.GetValue = "Source Name" Then
                                                i_report_source_name = oColData.value.GetValue
                                            ElseIf coltitle.value.GetValue = "Payroll Item" Then
                                                i_report_payroll_item = oColData.value.GetValue
                                            ElseIf coltitle.value.GetValue = "Amount" Then
                                                i_report_amount = oColData.value.GetValue
                                            ElseIf coltitle.value.GetValue = "Name" Then
                                                i_report_name = oColData.value.GetValue
                                            ElseIf coltitle.value.GetValue = "Type" Then
                                                i_report_type = oColData.value.GetValue
                                            ElseIf coltitle.value.GetValue = "Account" Then
                                                i_report_account = oColData.value.GetValue
                                            End If
                                        End If
                                    Next

                                    ' One insert is made per data row, and every field is sent as
                                    ' text. The date and amount are passed exactly as the report
                                    ' gave them, without conversion.
                                    Dim parms As New parms
                                    With parms
                                        .Add(New parm("icTxnType", SqlDbType.NVarChar, i_report_type))
                                        .Add(New parm("icDate", SqlDbType.NVarChar, i_report_at))
                                        .Add(New parm("icSourceName", SqlDbType.NVarChar, i_report_source_name))
                                        .Add(New parm("icPayrollItem", SqlDbType.NVarChar, i_report_payroll_item))
                                        .Add(New parm("icAmount", SqlDbType.NVarChar, i_report_amount))
                                        .Add(New parm("icName", SqlDbType.NVarChar, i_report_name))
                                        .Add(New parm("icAccount", SqlDbType.NVarChar, i_report_account))
                                    End With
                                    Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_qbi_QBPayrollDetail_ins", parms)

                                End If
                            End If
                        End If

                    Next

                End If
            Else
                ' Status 1 is ignored. Any other status shows a dialog but sets no Exception, so
                ' SendQBRequest does not stop the run.
                If response.StatusCode = 1 Then
                Else
                    msg = "Error occured.  Status Code = " & response.StatusCode & ", Status Message = " & response.StatusMessage & ", Status Severity = " & response.StatusSeverity
                    MsgBox(msg, MsgBoxStyle.Exclamation, "Message from QuickBooks")
                End If
            End If

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    'Determines if the session detail records are still needed and purges 
    Public Sub SessionCleanup()

        Try

            ' Calls the cleanup procedure with no parameters. QBRequests reaches this only after
            ' the profit-and-loss step has succeeded.
            Dim parms As New parms
            Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_sessioncleanup_del", parms)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Limits the deposit query to transaction dates from SessionStart to SessionEnd and asks for
    ''' line items. It clears Exception first, so an earlier stored failure no longer counts.
    ''' </summary>
    Public Sub subBuildDepositRequest(ByRef DepositQuery As IDepositQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)
        'Set the message request to the sessionManager
        Exception = Nothing

        Try

            Dim DepositFilter As IDepositFilter
            DepositFilter = DepositQuery.ORDepositQuery.DepositFilter
            DepositFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            DepositFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)
            ' Line items are requested so that the XML passed to the database carries the deposit
            ' lines, not only the headers.
            DepositQuery.IncludeLineItems.SetValue(True)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same transaction date range to the statement charge query. No line item option
    ''' is set here, unlike the other transaction queries.
    ''' </summary>
    Public Sub subBuildChargeRequest(ByRef ChargeQuery As IChargeQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)
        'Set the message request to the sessionManager
        Exception = Nothing

        Try

            Dim ChargeTxnQuery As IChargeFilter
            ChargeTxnQuery = ChargeQuery.ORChargeTxnQuery.ChargeFilter
            ChargeTxnQuery.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            ChargeTxnQuery.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Fills in a payroll report request with the transaction detail report type and the session
    ''' range as the report period. Exception is cleared first.
    ''' </summary>
    Public Sub subBuildPayrollRequest(ByRef PayrollQuery As IPayrollDetailReportQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)
        'Set the message request to the sessionManager
        Exception = Nothing

        Try

            ' Sets the transaction detail type. The payroll request QBRequests actually sends is
            ' built by subBuildPayrollDetailreportRequest with the item detail type.
            PayrollQuery.PayrollDetailReportType.SetValue(ENPayrollDetailReportType.pdrtPayrollTransactionDetail)
            PayrollQuery.ReportAccountFilter.ORReportAccountFilter.ListIDList.Add("DirectAccountListID")
            PayrollQuery.ORReportPeriod.ReportPeriod.FromReportDate.SetValue(SessionStart)
            PayrollQuery.ORReportPeriod.ReportPeriod.ToReportDate.SetValue(SessionEnd)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Asks for a standard profit-and-loss summary over the session range, returning only non-zero
    ''' rows. Columns are split by class when the cost-center class lookup returns any row, and
    ''' otherwise a single total column is returned.
    ''' </summary>
    Public Sub subBuildPLReportRequest(ByRef PLAccountsQuery As IGeneralSummaryReportQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)

        Try

            Dim ReportingClass As Boolean = False

            PLAccountsQuery.GeneralSummaryReportType.SetValue(ENGeneralSummaryReportType.gsrtProfitAndLossStandard)
            PLAccountsQuery.ORReportPeriod.ReportPeriod.FromReportDate.SetValue(SessionStart)
            PLAccountsQuery.ORReportPeriod.ReportPeriod.ToReportDate.SetValue(SessionEnd)

            'check to see if reporting by class
            Dim reportingparms As New parms
            ' Finding at least one row is what switches the report to class columns; the values in
            ' the rows are not read.
            Dim reportingdr As IDataReader = eFAACT.GetData(DBName, "ef_costcenterclass_get", reportingparms)
            While reportingdr.Read
                ReportingClass = True
            End While

            If ReportingClass Then
                ' With class columns, each class becomes one column, and the summary handler
                ' stores one row per class for each account.
                PLAccountsQuery.SummarizeColumnsBy.SetValue(ENSummarizeColumnsBy.scbClass)
            Else
                PLAccountsQuery.SummarizeColumnsBy.SetValue(ENSummarizeColumnsBy.scbTotalOnly)
            End If
            PLAccountsQuery.ReturnRows.SetValue(ENReturnRows.rrNonZero)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Limits the time tracking query to transaction dates from SessionStart to SessionEnd. Unlike
    ''' some builders, it does not clear Exception first.
    ''' </summary>
    Public Sub subBuildTimeRequest(ByRef TimeTrackingQuery As ITimeTrackingQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)
        'Set the message request to the sessionManager

        Try

            Dim TimeTrackingTxnFilter As ITimeTrackingTxnFilter
            TimeTrackingTxnFilter = TimeTrackingQuery.ORTimeTrackingTxnQuery.TimeTrackingTxnFilter
            TimeTrackingTxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            TimeTrackingTxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same date range to bills and requests line items.
    ''' </summary>
    Public Sub subBuildBillRequest(ByRef BillQuery As IBillQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)
        'Set the message request to the sessionManager

        Try

            Dim BillFilter As IBillFilter
            BillFilter = BillQuery.ORBillQuery.BillFilter
            BillFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            BillFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)
            BillQuery.IncludeLineItems.SetValue(True)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same date range to vendor credits and requests line items. A failure here is
    ''' stored in Exception only.
    ''' </summary>
    Public Sub subBuildVendorCreditRequest(ByRef VendorCreditQuery As IVendorCreditQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)

        Try

            Dim TxnFilter As ITxnFilter
            TxnFilter = VendorCreditQuery.ORTxnQuery.TxnFilter
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)
            VendorCreditQuery.IncludeLineItems.SetValue(True)

        Catch ex As Exception
            Exception = ex
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same date range to credit card charges and requests line items.
    ''' </summary>
    Public Sub subBuildCCRequest(ByRef CCQuery As ICreditCardChargeQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)

        Try

            Dim TxnFilter As ITxnFilter
            TxnFilter = CCQuery.ORTxnQuery.TxnFilter
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)
            CCQuery.IncludeLineItems.SetValue(True)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same date range to journal entries and requests line items.
    ''' </summary>
    Public Sub subBuildJERequest(ByRef JEQuery As IJournalEntryQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)

        Try

            Dim TxnFilter As ITxnFilter
            TxnFilter = JEQuery.ORTxnQuery.TxnFilter
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)

            JEQuery.IncludeLineItems.SetValue(True)
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same date range to checks and requests line items.
    ''' </summary>
    Public Sub subBuildCheckRequest(ByRef CheckQuery As ICheckQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)

        Try

            Dim TxnFilter As ITxnFilter
            TxnFilter = CheckQuery.ORTxnQuery.TxnFilter
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)
            CheckQuery.IncludeLineItems.SetValue(True)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Applies the same date range to credit card credits and requests line items.
    ''' </summary>
    Public Sub subBuildCCCreditRequest(ByRef CCCreditQuery As ICreditCardCreditQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)

        Try

            Dim TxnFilter As ITxnFilter
            TxnFilter = CCCreditQuery.ORTxnQuery.TxnFilter
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)
            CCCreditQuery.IncludeLineItems.SetValue(True)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the payroll item detail report for the session range. Exception is cleared first.
    ''' </summary>
    Public Sub subBuildPayrollDetailreportRequest(ByRef PayrollDetailreportQuery As IPayrollDetailReportQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)
        'Set the message request to the sessionManager
        Exception = Nothing

        Try

            With PayrollDetailreportQuery

                .PayrollDetailReportType.SetValue(ENPayrollDetailReportType.pdrtPayrollItemDetail)
                .ORReportPeriod.ReportPeriod.FromReportDate.SetValue(SessionStart)
                .ORReportPeriod.ReportPeriod.ToReportDate.SetValue(SessionEnd)
                ' The payroll handler matches returned columns by their title text. These eight
                ' columns are the ones its title checks look for.
                .IncludeColumnList.Add(ENIncludeColumn.icDate)
                .IncludeColumnList.Add(ENIncludeColumn.icSourceName)
                .IncludeColumnList.Add(ENIncludeColumn.icPayrollItem)
                .IncludeColumnList.Add(ENIncludeColumn.icName)
                .IncludeColumnList.Add(ENIncludeColumn.icAmount)
                .IncludeColumnList.Add(ENIncludeColumn.icModifiedTime)
                .IncludeColumnList.Add(ENIncludeColumn.icTxnType)
                .IncludeColumnList.Add(ENIncludeColumn.icAccount)

            End With

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, , Exception.Source)
        End Try

    End Sub

End Class
