' Turns timesheet rows from a data reader into one batch of QuickBooks SDK requests, sends the
' batch in a single call, and writes the results back to the eFAACT database through stored
' procedures. QBRequests drives the run. It connects and loads company settings, then routes each
' row to a vendor bill line or to a time tracking add, modify or delete-and-add. It then hands the
' response list to SubResponse, which logs failures and lets SubInterpretTimeResponse record the
' returned transaction IDs. Most helpers do not rethrow; they store errors in the shared Exception
' field, and ActionCancelled and InvalidHours report the outcome to the caller. Text comparison
' mode makes string tests such as Like "SYS*" and TxnID > "0" case-insensitive.
Option Compare Text

Imports System.IO
Imports System.Data
Imports zalvilix.web.package
Imports QBFC15Lib

''' <summary>
''' Per-run options and result flags are public fields. A caller can set options such as
''' DeletedQBTime or SendHoursPerNote, calls QBRequests, and then reads Exception, ActionCancelled
''' and InvalidHours.
''' </summary>
Public Class eFQBI_SendHours

    Sub New()

    End Sub
    ''' <summary>
    ''' Shared last-error slot. Many methods reset it to Nothing on entry and store a caught
    ''' exception here instead of rethrowing, so callers check it right after the step they care
    ''' about.
    ''' </summary>
    Public Exception As Exception
    ''' <summary>
    ''' Readable reason a run or row failed. QBRequests clears it on entry, and later failures
    ''' overwrite it, so it holds the most recent one.
    ''' </summary>
    Public ActionCancelled As String = Nothing
    ''' <summary>
    ''' Progress text, raised before connecting, before reading rows, and once per time card row.
    ''' </summary>
    Public Event Status(ByVal Status As String)
    ''' <summary>
    ''' Connection wrapper. Its requestMsgSet collects every request appended during a run until
    ''' DoRequests sends them together.
    ''' </summary>
    Public QBInterface As New QBInterfaceActivity
    Public SQLHelpers As New clsSQLHelpers
    ''' <summary>
    ''' Set by SubResponse when QuickBooks rejects or errors on a request; cleared at the start of
    ''' each QBRequests call.
    ''' </summary>
    Public InvalidHours As Boolean = False
    ''' <summary>
    ''' Passed as HoursPerNote to the write-back procedure for each time tracking response.
    ''' </summary>
    Public SendHoursPerNote As Boolean = False
    ''' <summary>
    ''' Pay period bounds kept after QBRequests returns from its loop, because
    ''' SubInterpretTimeResponse stamps them on each bill line write-back.
    ''' </summary>
    Public SendStart As Date = Nothing
    Public SendEnd As Date = Nothing
    ''' <summary>
    ''' Loaded from the SendConHoursAsBill company setting. When True, rows with the SYSPI payroll
    ''' item become bill lines and the BillAfterHours argument is ignored.
    ''' </summary>
    Public SendConHoursAsOnlyBill As Boolean = False
    ''' <summary>
    ''' Loaded from the UseClass company setting; ORItemLine sets a class on bill lines only when it
    ''' holds.
    ''' </summary>
    Public UseClass As Boolean = False
    ''' <summary>
    ''' Handed to SubQBConnect on every connect attempt in this class.
    ''' </summary>
    Public processid As Integer = 7
    '******************
    Private EmpName As String
    ''' <summary>
    ''' Hold the current row's values. After the loop, EmpName names the last row's employee, and
    ''' that one name labels every message SubResponse writes for the whole batch.
    ''' </summary>
    Private EmployeeListID As String
    '******************
    Private TimeDecimal As Integer = 2
    ''' <summary>
    ''' Running total of WDHours lines already queued for the current EmpTimeID, used to work out
    ''' the remainder line.
    ''' </summary>
    Private HrsTot As Decimal
    ''' <summary>
    ''' EmpTimeID of the previous time card row; as an Integer, Nothing starts it at 0.
    ''' </summary>
    Private PresentTimeID As Integer = Nothing
    ''' <summary>
    ''' Once True it stays True, because nothing in this class sets it back to False. It switches
    ''' already-sent time card rows to delete-and-add and changes how SubResponse treats codes 3120,
    ''' 3200 and other nonzero statuses.
    ''' </summary>
    Public DeletedQBTime As Boolean = False

    ''' <summary>
    ''' The reader must expose every column read below. It is consumed once, and the batch is sent
    ''' only after the last row. BillAfterHours asks for ordinary rows to become bill lines instead
    ''' of time cards.
    ''' </summary>
    Public Sub QBRequests(dr As IDataReader, ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal BillAfterHours As Boolean = False)

        Try
            ' Run state is reset so flags and split totals from an earlier call on this instance
            ' do not leak into this one.
            SendStart = StartDate
            SendEnd = EndDate
            Exception = Nothing
            ActionCancelled = Nothing
            InvalidHours = False
            HrsTot = 0
            PresentTimeID = Nothing

            RaiseEvent Status("Validating QuickBooks connection...")
            ' A failed connect is turned into an exception; the outer catch logs it and reports it
            ' through ActionCancelled.
            QBInterface.SubQBConnect(processid)
            If QBInterface.QBConnectError = True Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If

            ' Leftover error recovery info from an earlier session is discarded before the new
            ' request set is built.
            If QBInterface.sessionManager.IsErrorRecoveryInfo Then
                QBInterface.sessionManager.ClearErrorRecovery()
            End If
            QBInterface.SetUpRequest()
            If QBInterface.QBConnectError = True Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If

            ' Settings must be loaded before the loop, because SendConHoursAsOnlyBill steers
            ' routing and UseClass shapes the bill lines.
            CompanySettings()
            ' The company setting wins. When it is on, BillAfterHours is forced off, so only SYSPI
            ' rows become bill lines.
            If SendConHoursAsOnlyBill = True And BillAfterHours = True Then
                BillAfterHours = False
            End If

            ' ConvertedVendorBill counts rows routed to a bill, across both bill branches. Only
            ' the first such row creates the BillAdd header, so a run yields at most one bill. Its
            ' vendor, date and AP account come from that first row, and every later bill row adds
            ' a line to it.
            Dim VendorListID As String = Nothing
            Dim ConvertedVendorBill As Integer = 0
            Dim TXNID As String
            Dim IBillAdd As IBillAdd
            Dim ModTX As Integer = 0
            Dim BillOnly As Boolean = False
            Dim Count As Integer = 0

            RaiseEvent Status("Preparing hours")

            While dr.Read

                EmpName = dr.GetValue(dr.GetOrdinal("EmployeeName"))
                EmployeeListID = dr.GetValue(dr.GetOrdinal("EmployeeListID"))


                ' OnCall rows with zero EmployeeHours are billed to the vendor as one unit
                ' (quantity 1) rather than as hours. An APAccountListID of "na" stops the whole
                ' run with an exception.
                If (dr.GetValue(dr.GetOrdinal("CustomRateType")) = "OnCall") And dr.GetValue(dr.GetOrdinal("EmployeeHours")) = 0 Then
                    If dr.GetValue(dr.GetOrdinal("APAccountListID")) <> "na" Then
                        ConvertedVendorBill = ConvertedVendorBill + 1
                        ' Only the first bill row builds the header. A VendorListID of "na" there
                        ' aborts the run, because a bill needs a vendor.
                        If ConvertedVendorBill = 1 Then
                            VendorListID = dr.GetValue(dr.GetOrdinal("VendorListID"))
                            If VendorListID <> "na" Then
                                TXNID = dr.GetValue(dr.GetOrdinal("TxnID"))
                                IBillAdd = QBInterface.requestMsgSet.AppendBillAddRq()

                                'need to append the date the transaction took place i.e. end of payperiod
                                IBillAdd.VendorRef.ListID.SetValue(dr.GetValue(dr.GetOrdinal("VendorListID")))

                                ' The bill is dated at the period end, and its memo carries the
                                ' start and end dates as text.
                                IBillAdd.TxnDate.SetValue(EndDate)
                                IBillAdd.Memo.SetValue("OnCall from eF: " & StartDate & " - " & EndDate)
                                IBillAdd.APAccountRef.ListID.SetValue(dr.GetValue(dr.GetOrdinal("APAccountListID")))
                            Else
                                Exception = New Exception(dr.GetValue(dr.GetOrdinal("EmployeeName")) & " must be connected to a Vendor to send an OnCall bill to QuickBooks.")
                                Throw Exception
                            End If
                        Else
                            ' Later OnCall rows reuse the existing header and pass "0" as their
                            ' TxnID.
                            TXNID = "0"
                        End If

                        ' EmployeeListID fills both the subcontractor and employee arguments, and
                        ' the quantity is fixed at 1.
                        SubSendHourstoQBAsBill(IBillAdd, dr.GetValue(dr.GetOrdinal("EmployeeListID")), dr.GetValue(dr.GetOrdinal("EmployeeListID")), dr.GetValue(dr.GetOrdinal("EmployeeName")), dr.GetValue(dr.GetOrdinal("TaskListID")), dr.GetValue(dr.GetOrdinal("SIListID")), 1, dr.GetValue(dr.GetOrdinal("ClassListID")), TXNID, dr.GetValue(dr.GetOrdinal("BillableStatus")))
                        BillOnly = True
                    Else
                        Exception = New Exception("Assign an Accounts Payable account for recording Bill in QuickBooks.")
                        Throw Exception
                    End If

                Else
                    ' A row goes to the bill in two cases: in only-bill mode when it carries the
                    ' SYSPI payroll item, or for every non-OnCall row when BillAfterHours holds.
                    ' For example, with the setting off and BillAfterHours True, a 6-hour row
                    ' becomes a bill line with quantity 6.
                    If (SendConHoursAsOnlyBill = True And dr.GetString(dr.GetOrdinal("PIListID")) = "SYSPI0000000000000000000000000000000") Or BillAfterHours = True Then

                        ConvertedVendorBill = ConvertedVendorBill + 1

                        If ConvertedVendorBill = 1 Then
                            VendorListID = dr.GetValue(dr.GetOrdinal("VendorListID"))
                            If VendorListID <> "na" Then
                                TXNID = dr.GetValue(dr.GetOrdinal("TxnID"))
                                IBillAdd = QBInterface.requestMsgSet.AppendBillAddRq()
                                'need to append the date the transaction took place i.e. end of payperiod
                                IBillAdd.VendorRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("VendorListID")))
                                IBillAdd.TxnDate.SetValue(EndDate)

                                ' In only-bill mode the memo holds just the date range; otherwise
                                ' it also notes that the timesheet keeps the billable status.
                                If SendConHoursAsOnlyBill = True Then
                                    IBillAdd.Memo.SetValue(StartDate & " - " & EndDate)
                                Else
                                    IBillAdd.Memo.SetValue("Timesheet reflects billable status for invoicing. " & StartDate & " - " & EndDate)
                                End If

                                IBillAdd.APAccountRef.ListID.SetValue(dr.GetValue(dr.GetOrdinal("APAccountListID")))
                            Else
                                Exception = New Exception(dr.GetValue(dr.GetOrdinal("EmployeeName")) & " must be connected to a Vendor to send a bill to QuickBooks.")
                                Throw Exception
                            End If
                        End If

                        ' Unlike the OnCall branch, the quantity here is the row's EmployeeHours,
                        ' and TXNID keeps whatever value the first bill row read.
                        SubSendHourstoQBAsBill(IBillAdd, dr.GetString(dr.GetOrdinal("EmployeeListID")), dr.GetString(dr.GetOrdinal("EmployeeListID")), dr.GetValue(dr.GetOrdinal("EmployeeName")), dr.GetString(dr.GetOrdinal("TaskListID")), dr.GetString(dr.GetOrdinal("SIListID")), dr.GetDecimal(dr.GetOrdinal("EmployeeHours")), dr.GetValue(dr.GetOrdinal("ClassListID")), TXNID, dr.GetValue(dr.GetOrdinal("BillableStatus")))

                    Else
                        ' Exception is cleared first, so a non-Nothing value afterwards can only
                        ' come from this row. The failure is recorded in ActionCancelled and the
                        ' loop goes on with the next row.
                        Exception = Nothing
                        SendHoursToQBasTimeCard(dr)
                        If Exception IsNot Nothing Then
                            ActionCancelled = dr.GetString(dr.GetOrdinal("EmployeeName")) & vbCrLf & Exception.Message
                        End If

                    End If
                    BillOnly = True

                End If

            End While

            'Send QuickBooks request
            Dim QBStr As String
            ' Reconnects if the session was lost while rows were being prepared.
            If QBInterface.sessionManager Is Nothing Then QBInterface.SubQBConnect(processid)
            QBStr = QBInterface.requestMsgSet.ToXMLString
            QBStr = Replace(QBStr, vbLf, vbCrLf)
            ' roeContinue makes QuickBooks keep processing the remaining requests after one fails,
            ' so each request gets its own response for SubResponse to inspect.
            QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue
            Dim QBResponse As IMsgSetResponse = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)
            Dim responseList As IResponseList = QBResponse.ResponseList
            Dim StrResp As String = QBResponse.ToXMLString
            StrResp = Replace(StrResp, vbLf, vbCrLf)

            If QBResponse IsNot Nothing Then
                If responseList IsNot Nothing Then
                    'interpret the QBList
                    SubResponse(responseList, EmpName)
                    'clear QB requests
                    QBInterface.requestMsgSet.ClearRequests()
                    ' SubResponse and its helpers reset Exception as they go. A non-Nothing value
                    ' here therefore reflects the latest failure in response handling, such as the
                    ' closing-date error SubResponse throws, and the run is reported as cancelled.
                    If Exception IsNot Nothing Then
                        ActionCancelled = EmpName & " " & Exception.Message & " See eFAACT for all messages"
                        Throw Exception
                    End If
                End If
            End If
            'clear QB requests
            QBInterface.requestMsgSet.ClearRequests()

        Catch ex As Exception
            ' Any failure in the run, connection errors included, is logged, flagged through
            ' QBConnectError and reported as ActionCancelled.
            Exception = ex
            SubErrHandler(Exception.Message, 0, "", "", False, True)
            QBInterface.QBConnectError = True
            ActionCancelled = Exception.Message
        End Try

    End Sub


    ''' <summary>
    ''' Appends time tracking requests for one row: an add for new time, a modify when the row
    ''' already holds a QuickBooks transaction, or delete requests for the old transactions followed
    ''' by an add. Errors are stored in Exception and ActionCancelled, not thrown, so QBRequests can
    ''' carry on with the next row.
    ''' </summary>
    Private Sub SendHoursToQBasTimeCard(rs As IDataReader)

        Try

            Dim TXNID As String
            Dim EmpTXNID As String
            Dim EmpName As String = rs.GetString(rs.GetOrdinal("EmployeeName"))
            Dim iTimeTrackingAdd As ITimeTrackingAdd
            Dim iTimeTrackingMod As ITimeTrackingMod

            Dim FineDuration As Double
            Dim HoursVar As Double
            Dim MinutesVar As Double
            Dim SecondsVar As Double
            Dim RemainsVar As Double
            Dim DurationString As String

            Dim ModTX As Boolean = True
            EmpTXNID = rs.GetString(rs.GetOrdinal("TxnID"))
            ' Rows that share an EmpTimeID are treated as one entry split into several lines.
            ' HrsTot and PresentTimeID carry the split across calls.
            Dim EmpTimeID As Integer = rs.GetValue(rs.GetOrdinal("EmpTimeID"))
            Dim LineHrs As Decimal
            '
            '       eF timecard hours splitting section / changes begin
            '
            '************************************************************

            If EmpTimeID = PresentTimeID Then  ' This record is for a new Consultant ID and also has WDHours > 0 (additional hours to charge to the same Consultant)
                LineHrs = rs.GetDecimal(rs.GetOrdinal("WDHours"))
                If LineHrs = 0 Then  ' For records with "normal hours"
                    LineHrs = rs.GetDecimal(rs.GetOrdinal("EmployeeHours")) - HrsTot
                Else
                    HrsTot += LineHrs
                End If
            Else
                ' A new EmpTimeID starts a fresh total: a WDHours row seeds HrsTot, while a plain
                ' row sends all its EmployeeHours and sets HrsTot to 0.
                If rs.GetDecimal(rs.GetOrdinal("WDHours")) > 0 Then
                    LineHrs = rs.GetDecimal(rs.GetOrdinal("WDHours"))
                    HrsTot = LineHrs
                Else
                    LineHrs = rs.GetDecimal(rs.GetOrdinal("EmployeeHours"))
                    HrsTot = 0
                End If
                PresentTimeID = EmpTimeID
            End If

            '************************************************************


            If LineHrs >= 0 Then
                Dim TimeTrackTXNID As String
                Dim EditTimeStr As String = Nothing
                Dim ModTimeTrackTXNID As Boolean = False


                'Insert iCopy of the original eFTimeCard as timecard for employee
                If rs.GetString(rs.GetOrdinal("TxnID")) > "0" Then
                    ' Delete-and-add applies when DeletedQBTime is already set or the row has no
                    ' edit sequence ("na"), since a modify needs one. Setting the flag here sends
                    ' every later row that has a TxnID down the same path for the rest of the run.
                    If (DeletedQBTime = True Or rs.GetString(rs.GetOrdinal("EditSequence")) = "na") And rs.GetString(rs.GetOrdinal("txnID")) > "0" Then
                        DeletedQBTime = True

                        'LineHrs Split here
                        '******************
                        DeleteLegacyTimeBeforeInsert(EmpTXNID, EmpTimeID)
                        '******************

                    Else
                        If DeletedQBTime = True Then
                            ModTimeTrackTXNID = False
                        Else
                            ModTimeTrackTXNID = True
                        End If
                    End If
                End If

                ' ModTimeTrackTXNID is True only for already-sent rows when DeletedQBTime is off;
                ' all other rows that reach here are appended as adds.
                If ModTimeTrackTXNID = True Then
                    'Set iTimeTrackingMod if record already exists in QB
                    iTimeTrackingMod = QBInterface.requestMsgSet.AppendTimeTrackingModRq
                Else
                    'Set iTimeTrackingAdd iCopy to new TimeTrackingTxn being insert into QB
                    iTimeTrackingAdd = QBInterface.requestMsgSet.AppendTimeTrackingAddRq()
                End If

                'LineHrs Split here

                Dim RoundTime As Integer
                Dim DurationDecimals As Integer
                ' LineHrs is decimal hours. The converted value feeds the duration split below.
                FineDuration = CDbl(LineHrs)
                RoundTime += FineDuration
                If ModTimeTrackTXNID = True Then
                    iTimeTrackingMod.TxnID.SetValue(EmpTXNID)
                    iTimeTrackingMod.EditSequence.SetValue(rs.GetString(rs.GetOrdinal("EditSequence")))
                    ' Rows with the SYSPI payroll item are booked against the vendor; all others
                    ' are booked against the employee.
                    If rs.GetString(rs.GetOrdinal("PIListID")) = "SYSPI0000000000000000000000000000000" Then
                        iTimeTrackingMod.EntityRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("VendorListID")))
                    Else
                        iTimeTrackingMod.EntityRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("EmployeeListID")))
                    End If
                    iTimeTrackingMod.CustomerRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("TaskListID")))

                    'only supports up tp 60 seconds in the QBFC constructor and hours is not transfered to QB correctly without breaking into these paramaters
                    FineDuration = Math.Round(FineDuration * 60, DurationDecimals)
                    HoursVar = (FineDuration - (FineDuration Mod 60)) / 60
                    MinutesVar = FineDuration - (HoursVar * 60)
                    SecondsVar = (MinutesVar - Int(MinutesVar)) * 60

                    iTimeTrackingMod.Duration.SetValue(Int(HoursVar), Int(MinutesVar), Int(SecondsVar))
                    iTimeTrackingMod.ItemServiceRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("SIListID")))
                    ' A BillableStatus of 1 marks the line billable; any other value marks it not
                    ' billable.
                    If rs.GetValue(rs.GetOrdinal("BillableStatus")) = 1 Then
                        iTimeTrackingMod.BillableStatus.SetValue(ENBillableStatus.bsBillable)
                    Else
                        iTimeTrackingMod.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
                    End If
                    ' Any SYS-prefixed payroll item, in any letter case, is left off the request.
                    ' Real items are trimmed of trailing spaces before being set.
                    If rs.GetString(rs.GetOrdinal("PIListID")) Like "SYS*" Then
                        'do nothing.  don't send a SYS PI to QB.
                    Else
                        iTimeTrackingMod.PayrollItemWageRef.ListID.SetValue(RTrim(rs.GetString(rs.GetOrdinal("PIListID"))))
                    End If
                    ' The transaction date is the row's own QBWorkDate, not the pay period end
                    ' used for bills.
                    iTimeTrackingMod.TxnDate.SetValue(rs.GetDateTime(rs.GetOrdinal("QBWorkDate")))
                    ' When WorkDoc is present it becomes the note, prefixed for SYSPI rows, and
                    ' its WDClassListID may set the class. Without WorkDoc, only SYSPI rows get a
                    ' note, naming the employee.
                    If IsDBNull(rs.GetValue(rs.GetOrdinal("WorkDoc"))) = False Then
                        Dim WorkDoc As String = rs.GetValue(rs.GetOrdinal("WorkDoc"))
                        If rs.GetString(rs.GetOrdinal("PIListID")) = "SYSPI0000000000000000000000000000000" Then
                            iTimeTrackingMod.Notes.SetValue("Consultant hours from eF TimeCard | " & WorkDoc)
                        Else
                            iTimeTrackingMod.Notes.SetValue(WorkDoc)
                        End If
                        If IsDBNull(rs.GetValue(rs.GetOrdinal("WDClassListID"))) = False Then
                            If rs.GetValue(rs.GetOrdinal("WDClassListID")) <> "SYSCLASS0000000000000000000000000000" Then
                                iTimeTrackingMod.ClassRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("WDClassListID")))
                            End If
                        End If

                    Else
                        If rs.GetString(rs.GetOrdinal("PIListID")) = "SYSPI0000000000000000000000000000000" Then
                            iTimeTrackingMod.Notes.SetValue(rs.GetString(rs.GetOrdinal("EmployeeName")) & "| consultant hours from eF TimeCard")
                        End If
                    End If
                    ' ClassListID is applied after the WorkDoc class, so for rows that carry both,
                    ' this one is set last. The SYSCLASS value and DBNull both leave the class
                    ' unset.
                    If (Not rs.GetValue(rs.GetOrdinal("ClassListID")) Is DBNull.Value) AndAlso rs.GetValue(rs.GetOrdinal("ClassListID")) <> "SYSCLASS0000000000000000000000000000" Then
                        iTimeTrackingMod.ClassRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("ClassListID")))
                    End If
                Else

                    'Insert iCopy of the original eFTimeCard as timecard for employee 
                    If rs.GetString(rs.GetOrdinal("PIListID")) = "SYSPI0000000000000000000000000000000" And IsNothing(rs.GetString(rs.GetOrdinal("VendorListID"))) = False Then
                        iTimeTrackingAdd.EntityRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("VendorListID")))
                    Else
                        iTimeTrackingAdd.EntityRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("EmployeeListID")))
                    End If
                    iTimeTrackingAdd.CustomerRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("TaskListID")))

                    'only supports up tp 60 seconds in the QBFC constructor and hours is not transfered to QB correctly without breaking into these paramaters
                    FineDuration = Math.Round(FineDuration * 60, DurationDecimals)
                    HoursVar = (FineDuration - (FineDuration Mod 60)) / 60
                    MinutesVar = FineDuration - (HoursVar * 60)
                    SecondsVar = (MinutesVar - Int(MinutesVar)) * 60

                    iTimeTrackingAdd.Duration.SetValue(Int(HoursVar), Int(MinutesVar), Int(SecondsVar))
                    iTimeTrackingAdd.ItemServiceRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("SIListID")))
                    If rs.GetValue(rs.GetOrdinal("BillableStatus")) = 1 Then
                        iTimeTrackingAdd.BillableStatus.SetValue(ENBillableStatus.bsBillable)
                    Else
                        iTimeTrackingAdd.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
                    End If
                    If rs.GetString(rs.GetOrdinal("PIListID")) Like "SYS*" Then
                        'do nothing.  don't send a SYS PI to QB.
                    Else
                        iTimeTrackingAdd.PayrollItemWageRef.ListID.SetValue(RTrim(rs.GetString(rs.GetOrdinal("PIListID"))))
                    End If
                    iTimeTrackingAdd.TxnDate.SetValue(rs.GetDateTime(rs.GetOrdinal("QBWorkDate")))
                    If IsDBNull(rs.GetValue(rs.GetOrdinal("WorkDoc"))) = False Then
                        Dim WorkDoc As String = rs.GetValue(rs.GetOrdinal("WorkDoc"))
                        If rs.GetString(rs.GetOrdinal("PIListID")) = "SYSPI0000000000000000000000000000000" Then
                            iTimeTrackingAdd.Notes.SetValue("Consultant hours from eF TimeCard | " & WorkDoc)
                        Else
                            iTimeTrackingAdd.Notes.SetValue(WorkDoc)
                        End If
                        If IsDBNull(rs.GetValue(rs.GetOrdinal("WDClassListID"))) = False Then
                            If rs.GetValue(rs.GetOrdinal("WDClassListID")) <> "SYSCLASS0000000000000000000000000000" Then
                                iTimeTrackingAdd.ClassRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("WDClassListID")))
                            End If
                        End If

                    Else
                        If rs.GetString(rs.GetOrdinal("PIListID")) = "SYSPI0000000000000000000000000000000" Then
                            iTimeTrackingAdd.Notes.SetValue(rs.GetString(rs.GetOrdinal("EmployeeName")) & "| consultant hours from eF TimeCard")
                        End If
                    End If
                    If (Not rs.GetValue(rs.GetOrdinal("ClassListID")) Is DBNull.Value) AndAlso rs.GetValue(rs.GetOrdinal("ClassListID")) <> "SYSCLASS0000000000000000000000000000" Then
                        iTimeTrackingAdd.ClassRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("ClassListID")))
                    End If

                End If
            End If

            ' Raised for every row that gets this far, including rows skipped by the
            ' negative-hours check.
            RaiseEvent Status("Sending hours for " & rs.GetString(rs.GetOrdinal("EmployeeName")) & " " & rs.GetDateTime(rs.GetOrdinal("QBWorkDate")))
        Catch ex As Exception
            ' Only this row's failure is recorded, and control returns to QBRequests, which copies
            ' the message into ActionCancelled with the employee name.
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            ActionCancelled = Exception.Message
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Reads three settings one after another through the same stored procedure. Each loop keeps
    ''' the last row's value, and a setting that returns no rows leaves its field as it was. A
    ''' failure stops at that setting, so the later ones keep their earlier values, and it is
    ''' recorded in Exception and ActionCancelled.
    ''' </summary>
    Private Sub CompanySettings()
        Try
            ' get settings
            Dim parms As New parms
            Dim drCS As IDataReader
            parms.Add(New parm("SettingType", SqlDbType.NVarChar, "SendConHoursAsBill"))
            drCS = eFAACT.GetData(DBName, "ef_companysettings_get", parms)
            While drCS.Read
                ' SettingValue is converted implicitly to the field's type, so a value that cannot
                ' convert lands in the catch.
                SendConHoursAsOnlyBill = drCS.GetValue(drCS.GetOrdinal("SettingValue"))
            End While
            parms.Clear()
            drCS.Close()
            parms.Add(New parm("SettingType", SqlDbType.NVarChar, "UseClass"))
            drCS = eFAACT.GetData(DBName, "ef_companysettings_get", parms)
            While drCS.Read
                UseClass = drCS.GetValue(drCS.GetOrdinal("SettingValue"))
            End While
            parms.Clear()
            drCS.Close()
            parms.Add(New parm("SettingType", SqlDbType.NVarChar, "time_precision"))
            drCS = eFAACT.GetData(DBName, "ef_companysettings_get", parms)
            While drCS.Read
                TimeDecimal = drCS.GetValue(drCS.GetOrdinal("SettingValue"))
            End While
            parms.Clear()
            drCS.Close()

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            ActionCancelled = Exception.Message
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Queues TxnDel requests for time tracking: first EmpTXNID, then each ID in the
    ''' semicolon-separated list from GetQBTXNIDForSameTimeID. Example: EmpTXNID "A1" with list
    ''' "B1;C1" queues deletes for A1, then B1, then C1. The add appended afterwards by the caller
    ''' follows them in the same batch.
    ''' </summary>
    Private Sub DeleteLegacyTimeBeforeInsert(ByVal EmpTXNID As String, ByVal EmpTimeID As Integer)

        Dim TXNID As String = EmpTXNID 'current TXNID to be deleted back to Next TXNID to be deleted, also current TXNID to check for COpies

        ' An empty list, when there are no legacy IDs or the lookup fails, means only EmpTXNID is
        ' deleted.
        Dim LegacyTXNIDs As String = GetQBTXNIDForSameTimeID(EmpTimeID)

        Dim ITxnDelRq As ITxnDel
        Dim hasSemicolon As Integer = 0

        While TXNID <> ""

            'Set Delete Request for existing TxnID            
            ITxnDelRq = QBInterface.requestMsgSet.AppendTxnDelRq
            ITxnDelRq.TxnID.SetValue(TXNID)
            ITxnDelRq.TxnDelType.SetValue(ENTxnDelType.tdtTimeTracking)

            ' Parsing rules: the text before the first semicolon is the next ID. An empty entry,
            ' as from ";;" or a trailing ";", ends the loop. A final entry of one character is not
            ' queued. Setting the list to "1" ends the loop after the last real ID.
            hasSemicolon = InStr(LegacyTXNIDs, ";", CompareMethod.Text)

            If hasSemicolon > 0 Then
                TXNID = Mid(LegacyTXNIDs, 1, hasSemicolon - 1)
                LegacyTXNIDs = Mid(LegacyTXNIDs, hasSemicolon + 1)
            Else
                If (Len(LegacyTXNIDs) > 1) And Not IsNothing(LegacyTXNIDs) Then
                    TXNID = LegacyTXNIDs
                    LegacyTXNIDs = "1"
                Else
                    TXNID = ""
                End If

            End If
        End While

    End Sub

    ''' <summary>
    ''' Returns QBTXNSTR from the last row for the EmpTimeID, with "na" mapped to an empty string.
    ''' On failure it returns what was read so far, normally "", and sets Exception.
    ''' </summary>
    Private Function GetQBTXNIDForSameTimeID(ByVal EmpTimeID As Integer) As String

        Dim QBStr As String = ""

        Exception = Nothing
        Try
            Dim parms As New parms
            Dim drHours As IDataReader
            ' The Integer EmpTimeID is sent as an NVarChar parameter.
            parms.Add(New parm("EmpTimeID", SqlDbType.NVarChar, EmpTimeID))

            drHours = eFAACT.GetData(DBName, "ef_qbi_sendhours_forlegacydelete_get", parms)

            While drHours.Read
                QBStr = drHours.GetValue(drHours.GetOrdinal("QBTXNSTR"))
            End While
            If QBStr = "na" Then
                QBStr = ""
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try

        Return QBStr

    End Function


    ''' <summary>
    ''' Walks the responses in request order and routes each by status code. Closing-date codes
    ''' abort. Code 3120 after deletes is logged and still recorded. Code 3200 without deletes warns
    ''' that the time was edited in QuickBooks. Other errors go through SubQBError, and the rest are
    ''' recorded by SubInterpretTimeResponse.
    ''' </summary>
    Public Sub SubResponse(ByVal responseList As IResponseList, ByVal EmpName As String)

        Exception = Nothing

        Try
            Dim RNbr As Integer
            Dim Response As IResponse

            Dim MessageText As String = Nothing
            Dim MessageAction As String = Nothing
            Dim MessageType As String = "TimeTrack"
            Dim MessageComponent As String = "Employee"
            ' Every message this method writes uses severity 10, type TimeTrack and component
            ' Employee.
            Dim MessageSeverity As Integer = 10 'Medium

            For RNbr = 0 To responseList.Count - 1
                Response = responseList.GetAt(RNbr)
                ' Codes 3171 and 3161 end processing. A message is stored, InvalidHours is set,
                ' and the throw lands in this method's catch, leaving Exception set so QBRequests
                ' cancels the run. Responses after this one are not recorded.
                If Response.StatusCode = 3171 Or Response.StatusCode = 3161 Then
                    RNbr = responseList.Count

                    MessageText = "User hours have been entered with a date that is on or before the QuickBooks closing date of the company."
                    MessageAction = "In QuickBooks, remove the password for editing transactions on or before the closing date, then try again."

                    Dim parms As New parms
                    Dim dr As IDataReader
                    parms.Add(New parm("MsgDate", SqlDbType.DateTime, Now))
                    parms.Add(New parm("MsgType", SqlDbType.NVarChar, MessageType))
                    parms.Add(New parm("MsgText", SqlDbType.NVarChar, MessageText))
                    parms.Add(New parm("MsgAction", SqlDbType.NVarChar, MessageAction))
                    parms.Add(New parm("MsgSeverity", SqlDbType.SmallInt, MessageSeverity))
                    parms.Add(New parm("MsgComponent", SqlDbType.NVarChar, MessageComponent))
                    parms.Add(New parm("MsgRead", SqlDbType.Bit, True))
                    parms.Add(New parm("MsgFrom", SqlDbType.NVarChar, "SYS000000000000000000000000000000000"))
                    parms.Add(New parm("MsgSubject", SqlDbType.NVarChar, "Send Hours Error"))
                    parms.Add(New parm("MsgUserID", SqlDbType.NVarChar, "Admin"))

                    dr = eFAACT.GetData(DBName, "ef_efmessage_insert", parms)

                    InvalidHours = True
                    Exception = New Exception(MessageText & " " & MessageAction)
                    Throw Exception

                ElseIf Response.StatusCode = 3120 And DeletedQBTime = True Then

                    Dim parms As New parms
                    Dim dr As IDataReader
                    parms.Add(New parm("MsgDate", SqlDbType.DateTime, Now))
                    parms.Add(New parm("MsgType", SqlDbType.NVarChar, MessageType))
                    parms.Add(New parm("MsgText", SqlDbType.NVarChar, "Original QuickBooks time entry not found for resend.  eFAACT resynched the audit trail."))
                    parms.Add(New parm("MsgAction", SqlDbType.NVarChar, "No action required."))
                    parms.Add(New parm("MsgSeverity", SqlDbType.SmallInt, MessageSeverity))
                    parms.Add(New parm("MsgComponent", SqlDbType.NVarChar, MessageComponent))
                    parms.Add(New parm("MsgRead", SqlDbType.Bit, True))
                    parms.Add(New parm("MsgFrom", SqlDbType.NVarChar, "SYS000000000000000000000000000000000"))
                    parms.Add(New parm("MsgSubject", SqlDbType.NVarChar, "Send Hours Notice"))
                    parms.Add(New parm("MsgUserID", SqlDbType.NVarChar, "Admin"))

                    dr = eFAACT.GetData(DBName, "ef_efmessage_insert", parms)
                    SubInterpretTimeResponse(Response)

                ElseIf Response.StatusCode = 3200 And DeletedQBTime = False Then

                    Dim parms As New parms
                    Dim dr As IDataReader
                    MessageText = "Time was edited in QuickBooks for " & EmpName & " after the original hours were sent from eFAACT."
                    MessageAction = "To override those changes and reset the eFAACT audit trail, check the Resend Hours option when sending hours for this time period."

                    parms.Add(New parm("MsgDate", SqlDbType.DateTime, Now))
                    parms.Add(New parm("MsgType", SqlDbType.NVarChar, MessageType))
                    parms.Add(New parm("MsgText", SqlDbType.NVarChar, MessageText))
                    parms.Add(New parm("MsgAction", SqlDbType.NVarChar, MessageAction))
                    parms.Add(New parm("MsgSeverity", SqlDbType.SmallInt, MessageSeverity))
                    parms.Add(New parm("MsgComponent", SqlDbType.NVarChar, MessageComponent))
                    parms.Add(New parm("MsgRead", SqlDbType.Bit, True))
                    parms.Add(New parm("MsgFrom", SqlDbType.NVarChar, "SYS000000000000000000000000000000000"))
                    parms.Add(New parm("MsgSubject", SqlDbType.NVarChar, "Send Hours Notice"))
                    parms.Add(New parm("MsgUserID", SqlDbType.NVarChar, "Admin"))

                    dr = eFAACT.GetData(DBName, "ef_efmessage_insert", parms)

                    Dim transLogMsg As String = MessageText & "  " & MessageAction
                    SubQBError(RNbr, transLogMsg, Response.StatusCode, EmpName)
                    InvalidHours = True

                ElseIf (QBInterface.sessionManager.IsErrorRecoveryInfo() = True And Response.StatusSeverity = "ERROR") Or (Not Response.StatusCode = 0 And DeletedQBTime = False) Then

                    ' MessageText and MessageAction keep the latest failure, so the
                    ' ActionCancelled summary below names only the last error.
                    If DeletedQBTime = False Then

                        Dim transLogMsg As String = Response.StatusMessage
                        SubQBError(RNbr, transLogMsg, Response.StatusCode, EmpName)
                        InvalidHours = True
                        MessageText = "QuickBooks error  :  " & Response.StatusCode & "  for " & EmpName
                        MessageAction = Response.StatusMessage
                    End If

                Else
                    ' Status 0 responses, and the cases noted above, are written back to the audit
                    ' trail.
                    SubInterpretTimeResponse(Response)
                End If
            Next

            If InvalidHours = True Then
                ActionCancelled = MessageText & " " & MessageAction
            End If

            ' Error recovery info is cleared after every batch so the next session starts without
            ' it; errors while clearing are ignored.
            Try

                If QBInterface.sessionManager.IsErrorRecoveryInfo Then
                    QBInterface.sessionManager.ClearErrorRecovery()
                End If
            Catch ex As Exception
                'suppress any errors assocaited with clearing the QuickBooks error log if it hasn't been cleared for some reason.
            End Try


        Catch ex As Exception
            ' Errors here, including the closing-date throw, leave Exception set for QBRequests
            ' after the recovery info is cleared.
            Exception = ex

            Try

                If QBInterface.sessionManager.IsErrorRecoveryInfo Then
                    QBInterface.sessionManager.ClearErrorRecovery()
                End If
            Catch ex2 As Exception
                'suppress any errors assocaited with clearing the QuickBooks error log if it hasn't been cleared for some reason.
            End Try
            SubErrHandler(Exception.Message, 0, "", "", False, True)

        End Try

    End Sub

    ''' <summary>
    ''' Calls ef_qbi_sendhours_reset for one employee and date range. The dates go as NVarChar, so
    ''' they pass through the default Date-to-String conversion. A failure is only recorded in
    ''' Exception and logged.
    ''' </summary>
    Public Sub ResetTimeExported(StartDate As Date, EndDate As Date, EmployeeListID As String, UserName As String)

        Dim parms As New parms
        Dim dr As IDataReader
        parms.Add(New parm("StartDate", SqlDbType.NVarChar, StartDate))
        parms.Add(New parm("EndDate", SqlDbType.NVarChar, EndDate))
        parms.Add(New parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))
        Try
            dr = eFAACT.GetData(DBName, "ef_qbi_sendhours_reset", parms)
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try

    End Sub

    ''' <summary>
    ''' Writes one QuickBooks response back to the database. Time tracking add or modify responses
    ''' update the exported row with the returned TxnID and EditSequence, and bill responses record
    ''' the bill per item line. Other response types, and responses without detail or a TxnID, write
    ''' nothing.
    ''' </summary>
    Public Sub SubInterpretTimeResponse(ByRef Response As IResponse)
        Exception = Nothing

        Try

            Dim TimeTrackTXNID As String
            Dim PITextID As String
            Dim HasNote As Boolean = False

            If Response.Type.GetAsString = "TimeTrackingAddRs" Or Response.Type.GetAsString = "TimeTrackingModRs" Then

                Dim tttr As ITimeTrackingRet = Response.Detail
                If tttr IsNot Nothing Then
                    If tttr.TxnID IsNot Nothing Then
                        ' A missing payroll item on the returned time is recorded as the SYSPI
                        ' value.
                        If tttr.PayrollItemWageRef Is Nothing Then
                            PITextID = "SYSPI0000000000000000000000000000000"  'this means the hours were billable but the PI was not recorded.  Default it to the standard VOL PI.
                        Else
                            PITextID = tttr.PayrollItemWageRef.ListID.GetValue  'If the original hours were Dock Time, this IDs the time as Dock Time in the Labor Module analysis Tables and Views
                        End If
                        If IsNothing(tttr.Notes) = False Then
                            HasNote = True
                        End If

                        Dim parms As New parms
                        Dim dr As IDataReader
                        ' Entity, task, service item and work date come from QuickBooks' copy of
                        ' the transaction, not from the reader row, so the write-back matches what
                        ' was actually stored.
                        parms.Add(New parm("EmployeeListID", SqlDbType.NVarChar, tttr.EntityRef.ListID.GetValue))
                        parms.Add(New parm("TaskListID", SqlDbType.NVarChar, tttr.CustomerRef.ListID.GetValue))
                        parms.Add(New parm("SIListID", SqlDbType.NVarChar, tttr.ItemServiceRef.ListID.GetValue))
                        parms.Add(New parm("PIListID", SqlDbType.NVarChar, PITextID))
                        parms.Add(New parm("EmployeeWorkDate", SqlDbType.DateTime, tttr.TxnDate.GetValue))
                        parms.Add(New parm("Exported", SqlDbType.NVarChar, "yes"))
                        parms.Add(New parm("DateLastExport", SqlDbType.DateTime, Now))
                        parms.Add(New parm("TxnId", SqlDbType.NVarChar, tttr.TxnID.GetValue))
                        parms.Add(New parm("HoursPerNote", SqlDbType.NVarChar, SendHoursPerNote))
                        parms.Add(New parm("NotesExist", SqlDbType.NVarChar, HasNote))
                        parms.Add(New parm("EditSequence", SqlDbType.NVarChar, tttr.EditSequence.GetValue))
                        dr = eFAACT.GetData(DBName, "ef_qbi_sendhours_upd", parms)
                    End If
                End If
            ElseIf Response.Type.GetAsString = "BillAddRs" Then

                ' One write-back per item line, using the SendStart and SendEnd saved by
                ' QBRequests. A line without CustomerRef reuses the previous line's task ID,
                ' because orirlrtaskid is reset only before the loop.
                Dim brr As IBillRet = Response.Detail

                Dim orirlrtaskid As String

                If brr IsNot Nothing Then
                    If brr.TxnID IsNot Nothing Then

                        Dim orirlr As IORItemLineRetList = brr.ORItemLineRetList
                        Dim orilr As IORItemLineRet
                        Dim ilr As IItemLineRet

                        Dim r As Integer
                        orirlrtaskid = Nothing

                        For r = 0 To orirlr.Count - 1
                            orilr = orirlr.GetAt(r)
                            ilr = orilr.ItemLineRet
                            If ilr.CustomerRef IsNot Nothing Then
                                orirlrtaskid = ilr.CustomerRef.ListID.GetValue
                            End If

                            Dim parms As New parms
                            Dim dr As IDataReader

                            parms.Add(New parm("SubcontractorListID", SqlDbType.NVarChar, brr.VendorRef.ListID.GetValue))
                            parms.Add(New parm("StartDate", SqlDbType.DateTime, SendStart))
                            parms.Add(New parm("EndDate", SqlDbType.DateTime, SendEnd))
                            parms.Add(New parm("TxnId", SqlDbType.NVarChar, brr.TxnID.GetValue))
                            parms.Add(New parm("TaskListID", SqlDbType.NVarChar, orirlrtaskid))
                            dr = eFAACT.GetData(DBName, "ef_qbi_sendhoursasbill_upd", parms)

                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try

    End Sub

    ''' <summary>
    ''' Appends one item line to the given bill request and hands it to ORItemLine to fill in.
    ''' Errors are stored in Exception rather than thrown.
    ''' </summary>
    Private Sub SubSendHourstoQBAsBill(ByVal BillAddRq As IBillAdd, ByVal SubcontractorListID As String, ByVal EmployeeListID As String, _
                                       ByVal EmployeeName As String, ByVal TaskListID As String, ByVal SIListID As String, _
                                       ByVal EmployeeHours As Decimal, ByVal ClassListID As String, ByVal TxnID As String, ByVal BillableStatus As String)
        Exception = Nothing

        Try

            Dim ITransLineAdd As IORItemLineAdd = BillAddRq.ORItemLineAddList.Append

            ORItemLine(ITransLineAdd, EmployeeListID, EmployeeName, TaskListID, SIListID, EmployeeHours, ClassListID, BillableStatus)

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try

    End Sub

    ''' <summary>
    ''' Fills one bill item line with quantity = hours, item = SIListID and customer = TaskListID.
    ''' It then sets the billable status and description by mode, and adds a class when UseClass is
    ''' on.
    ''' </summary>
    Sub ORItemLine(ByVal ORItemLineAddListElement As IORItemLineAdd, _
                    ByVal ConsultantListID As String, _
                    ByVal ConsultantName As String, _
                    ByVal TaskListID As String, _
                    ByVal SIListID As String, _
                    ByVal EmployeeHours As Decimal, _
                    ByVal ClassListID As String, _
                    ByVal BillableStatus As String)

        Try

            ORItemLineAddListElement.ItemLineAdd.Quantity.SetValue(EmployeeHours)

            ORItemLineAddListElement.ItemLineAdd.ItemRef.ListID.SetValue(SIListID)

            ORItemLineAddListElement.ItemLineAdd.CustomerRef.ListID.SetValue(TaskListID)

            ' The contract type is looked up from the database on every line. It only matters in
            ' only-bill mode when no BillableStatus is given.
            Dim ContractType As String = fnContractType(TaskListID)

            ' Only-bill mode: the description is the consultant name, and BillableStatus "1" means
            ' billable while any other value means not billable. Without a status, LOC and FFP
            ' tasks are not billable and all other types are billable. In the other mode every
            ' line is not billable and the description marks it as vendor payment only.
            If SendConHoursAsOnlyBill = True Then
                ORItemLineAddListElement.ItemLineAdd.Desc.SetValue(ConsultantName)
                If BillableStatus IsNot Nothing And BillableStatus IsNot DBNull.Value Then
                    If BillableStatus = "1" Then
                        ORItemLineAddListElement.ItemLineAdd.BillableStatus.SetValue(ENBillableStatus.bsBillable)
                    Else
                        ORItemLineAddListElement.ItemLineAdd.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
                    End If
                ElseIf ContractType = "LOC" Then 'Force Billable Option for converted LOC
                    ORItemLineAddListElement.ItemLineAdd.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
                ElseIf ContractType = "FFP" Then
                    ORItemLineAddListElement.ItemLineAdd.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
                Else
                    ORItemLineAddListElement.ItemLineAdd.BillableStatus.SetValue(ENBillableStatus.bsBillable)
                End If
            Else
                ORItemLineAddListElement.ItemLineAdd.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
                ORItemLineAddListElement.ItemLineAdd.Desc.SetValue("Hours from eF TimeCard.  This line for vendor payment only -" & ConsultantName)
            End If


            ' A class is set only when UseClass holds and the class is neither DBNull nor the
            ' SYSCLASS value.
            If UseClass = "1" Then
                If (ClassListID Is DBNull.Value = False) And ClassListID <> "SYSCLASS0000000000000000000000000000" Then
                    ORItemLineAddListElement.ItemLineAdd.ClassRef.ListID.SetValue(ClassListID)
                End If
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try

    End Sub


    ''' <summary>
    ''' Returns ContractType from the last row for the task. It returns Nothing when there are no
    ''' rows or the lookup fails, in which case Exception is set.
    ''' </summary>
    Private Function fnContractType(ByVal TaskListID As String) As String
        Dim ContractType As String = Nothing
        Exception = Nothing
        Try
            Dim parms As New parms
            Dim dr As IDataReader
            parms.Add(New parm("TaskListID", SqlDbType.NVarChar, TaskListID))
            dr = eFAACT.GetData(DBName, "ef_task_contracttype_get", parms)
            While dr.Read
                ContractType = dr.GetString(dr.GetOrdinal("ContractType"))
            End While

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
        Return ContractType
    End Function

#Region "SubQBError"


    ''' <summary>
    ''' Logs a failed request. It looks up the request at index RNbr in the saved error-recovery
    ''' message set to get the transaction date of a TimeTrackingAdd or BillAdd. For other request
    ''' types the date stays Nothing, and InsertMessage uses the current time. If no saved request
    ''' list exists, nothing is logged.
    ''' </summary>
    Public Sub SubQBError(ByRef RNbr As Integer, ByRef StatusMsg As String, ByVal StatusCode As Integer, ByVal EmpName As String)

        Exception = Nothing

        Try

            Dim iMsgSetRequest As IMsgSetRequest

            Dim TimeDate As String = Nothing

            Dim ITimeTrackingAdd As ITimeTrackingAdd
            Dim IBillAdd As IBillAdd
            Dim ErrorMsg As String
            Dim ErrTrans As Integer = 0

            If QBInterface.sessionManager.GetSavedMsgSetRequest.RequestList Is Nothing = False Then
                iMsgSetRequest = QBInterface.sessionManager.GetSavedMsgSetRequest

                If UCase(iMsgSetRequest.RequestList.GetAt(RNbr).Detail.Type.GetAsString) = "TIMETRACKINGADD" Then
                    ITimeTrackingAdd = iMsgSetRequest.RequestList.GetAt(RNbr).Detail
                    TimeDate = ITimeTrackingAdd.TxnDate.GetValue
                ElseIf UCase(iMsgSetRequest.RequestList.GetAt(RNbr).Detail.Type.GetAsString) = "BILLADD" Then
                    IBillAdd = iMsgSetRequest.RequestList.GetAt(RNbr).Detail
                    TimeDate = IBillAdd.TxnDate.GetValue
                End If

                ' Codes 3340, 3120 and 3140 get fixed advice text. Any other code passes through
                ' the QuickBooks status text along with the code and employee.
                Select Case StatusCode
                    Case 3340
                        ErrorMsg = "Reset the QuickBooks connection. Close QuickBooks and eFAACT, then retry Send Hours. Some environments may require a PC reboot."

                    Case 3120
                        ErrorMsg = "Run a Sync Lists and then review eFAACT Central Checkup button for details."
                    Case 3140
                        ErrorMsg = "Ensure all eF Authorization components exist in your QuickBooks file."
                    Case Else
                        ErrorMsg = "QuickBooks msg:  " & StatusMsg & " " & StatusCode & " Employee: " & EmpName
                End Select

                ' Str adds a leading space for positive numbers, so code 3200 becomes " 3200", and
                ' that string is stored as the message text.
                InsertMessage(EmpName, TimeDate, Str(StatusCode), ErrorMsg)
                Call SubLogEvent(StatusMsg, StatusCode, "QB", "")

            End If

        Catch ex As Exception
            ' Error recovery is cleared here too, so a failed log attempt does not leave recovery
            ' data for the next session; the inner message is passed along when present.
            Exception = ex
            Try
                If QBInterface.sessionManager.IsErrorRecoveryInfo Then
                    QBInterface.sessionManager.ClearErrorRecovery()
                End If
            Catch ex4 As Exception
                'suppress any errors assocaited with clearing the QuickBooks error log if it hasn't been cleared for some reason.

            End Try

            Dim InnerMessage As String = ""
            If Exception.InnerException IsNot Nothing Then
                InnerMessage = Exception.InnerException.Message
            End If
            SubErrHandler(Exception.Message, 0, Exception.Source, InnerMessage, False, True)

        End Try

    End Sub
    ''' <summary>
    ''' Stores one Send Hours message at severity 99 from sysuser, tagged with the employee. MsgDate
    ''' arrives as text; when it is Nothing, Now is converted to text and then back to the DateTime
    ''' parameter.
    ''' </summary>
    Private Sub InsertMessage(ByVal EmpName As String, ByVal MsgDate As String, ByVal StatusCode As String, ByVal MsgAction As String)
        Exception = Nothing
        Try
            If IsNothing(MsgDate) Then
                MsgDate = Now
            End If
            Dim parms As New parms
            Dim dr As IDataReader
            parms.Add(New parm("MsgDate", SqlDbType.DateTime, MsgDate))
            parms.Add(New parm("MsgType", SqlDbType.NVarChar, "TimeTrack"))
            parms.Add(New parm("MsgText", SqlDbType.NVarChar, StatusCode))
            parms.Add(New parm("MsgAction", SqlDbType.NVarChar, MsgAction))
            parms.Add(New parm("MsgSeverity", SqlDbType.SmallInt, 99))
            parms.Add(New parm("MsgComponent", SqlDbType.NVarChar, "Send Hours"))
            parms.Add(New parm("MsgRead", SqlDbType.Bit, True))
            parms.Add(New parm("MsgFrom", SqlDbType.NVarChar, "SYS000000000000000000000000000000000"))
            parms.Add(New parm("MsgSubject", SqlDbType.NVarChar, "Send Hours"))
            parms.Add(New parm("MsgUserID", SqlDbType.NVarChar, "sysuser"))
            parms.Add(New parm("MsgEntity", SqlDbType.NVarChar, EmpName))
            dr = eFAACT.GetData(DBName, "ef_efmessage_insert", parms)
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub

#End Region

End Class
