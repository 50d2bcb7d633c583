' Sends one invoice to QuickBooks through QBFC and then marks the timecards behind it as billed.
' QBRequests drives the sequence: it connects through the shared QBInterface and sets up its
' request set. It then calls BuildInvoiceAddRq and sends, and InterpretInvoiceAddRs writes the
' result back to the database. After that it calls BuildTimeTrackingMod and sends, and
' InterpretTimeTrackingRs stores each timecard's new TxnID and EditSequence. The builders only
' append requests to QBInterface.requestMsgSet, so they must run after SetUpRequest and before
' DoRequests. Errors travel through the public Exception field, which each step sets and
' QBRequests checks before going on.
Option Compare Text

Imports eFAACTQBD
Imports zalvilix.web.package

Public Class eFQBI_SendInvoices
    Public Exception As Exception
    ''' <summary>
    ''' Holds the message of the last failure caught in QBRequests, so callers can read why the send
    ''' stopped without catching anything.
    ''' </summary>
    Public ActionCancelled As String = Nothing
    Public Event Status(ByVal Status As String)
    Public QBInterface As New QBInterfaceActivity
    ''' <summary>
    ''' Set by BuildTimeTrackingMod when at least one timecard row exists, and read by QBRequests to
    ''' decide whether a second DoRequests round trip is needed.
    ''' </summary>
    Public TimeExists As Boolean = False
    ''' <summary>
    ''' Passed to every SubQBConnect call in this class.
    ''' </summary>
    Public processid As Integer = 129

    ''' <summary>
    ''' Exceptions from a failed connect or SetUpRequest propagate to the caller. Anything thrown
    ''' inside the Try is caught at its end, so for those failures callers must check Exception,
    ''' ActionCancelled and QBInterface.QBConnectError rather than expect a throw.
    ''' </summary>
    Public Sub QBRequests(ByVal CustJobListID As String, ByVal ARAccountListID As String, ByVal InvoiceNbr As String, ByVal InvoiceEnd As DateTime)
        Exception = Nothing
        ActionCancelled = Nothing
        RaiseEvent Status("Verifying QuickBooks connection...")
        QBInterface.SubQBConnect(processid)
        If QBInterface.QBConnectError Then
            Exception = New Exception(QBInterface.ListException.Message)
            Throw Exception
        Else
            QBInterface.SetUpRequest()
            If QBInterface.QBConnectError Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            Else
                Try
                    BuildInvoiceAddRq(CustJobListID, ARAccountListID, InvoiceNbr, InvoiceEnd)
                    ' BuildInvoiceAddRq never throws; it reports failure only by leaving Exception
                    ' set, and the global bCancel flag also aborts here.
                    If Not Exception Is Nothing Or bCancel Then
                        Exception = New Exception("Invoice Nbr " & InvoiceNbr & " could not be sent.   " & Exception.Message)
                        Throw Exception
                    Else
                        If QBInterface.sessionManager Is Nothing Then
                            QBInterface.SubQBConnect(processid)
                        End If

                        Dim strRequestXML As String = QBInterface.requestMsgSet.ToXMLString
                        ' roeContinue lets QuickBooks keep processing later requests in the set
                        ' after one fails, so every response must be inspected.
                        QBInterface.requestMsgSet.Attributes.OnError = QBFC15Lib.ENRqOnError.roeContinue
                        Dim responseMsgSet As QBFC15Lib.IMsgSetResponse = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)
                        Dim responseList As QBFC15Lib.IResponseList = responseMsgSet.ResponseList
                        Dim responseXMLStr As String = responseMsgSet.ToXMLString
                        If Not responseMsgSet Is Nothing Then
                            InterpretInvoiceAddRs(responseMsgSet)
                            If Not Exception Is Nothing Then
                                ActionCancelled = (Exception.Message & " " & Exception.ToString)
                                Throw Exception
                            End If
                        End If
                        ' Clearing the invoice request is required before the time-tracking
                        ' requests are appended to the same message set, otherwise the InvoiceAdd
                        ' would be sent twice.
                        QBInterface.requestMsgSet.ClearRequests()
                    End If

                    ' This runs only after the invoice was accepted, so timecards are marked
                    ' billed only for an invoice QuickBooks created.
                    BuildTimeTrackingMod(CustJobListID, InvoiceNbr)
                    If TimeExists Then
                        If QBInterface.sessionManager Is Nothing Then
                            QBInterface.SubQBConnect(processid)
                        End If

                        Dim strRequestXML As String = QBInterface.requestMsgSet.ToXMLString
                        QBInterface.requestMsgSet.Attributes.OnError = QBFC15Lib.ENRqOnError.roeContinue
                        Dim responseMsgSet As QBFC15Lib.IMsgSetResponse = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)
                        Dim responseList As QBFC15Lib.IResponseList = responseMsgSet.ResponseList
                        Dim responseXMLStr As String = responseMsgSet.ToXMLString
                        If Not responseMsgSet Is Nothing Then
                            InterpretTimeTrackingRs(responseMsgSet)
                            ' InterpretTimeTrackingRs sets Exception on any non-zero status, so
                            ' the invoice stays sent but the caller is told the timecard sync
                            ' failed.
                            If Not Exception Is Nothing Then
                                ActionCancelled = (Exception.Message & " " & Exception.ToString)
                                Throw Exception
                            End If
                        End If
                    End If
                    QBInterface.requestMsgSet.ClearRequests()

                Catch ex As Exception
                    Exception = ex
                    SubErrHandler(ex.Message, 0, ex.Source, , , True)
                    QBInterface.QBConnectError = True
                    ActionCancelled = ex.Message

                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Appends one TimeTrackingMod per timecard row returned for the customer/job and invoice
    ''' number. Each one carries the stored TxnID and EditSequence, which QuickBooks needs to accept
    ''' a modify, and sets the billable status to has-been-billed.
    ''' </summary>
    Public Sub BuildTimeTrackingMod(ByVal CustJobListID As String, ByVal InvoiceNbr As String)
        ' CompanySetting returns an untyped value; a missing setting converts to 0 decimal places
        ' for the minute rounding below.
        Dim time_precision As Integer = CompanySetting("time_precision")
        Dim requestMsgSet As QBFC15Lib.IMsgSet
        Dim oTimeTrackingMod As QBFC15Lib.ITimeTrackingMod
        Dim Hours As Double
        Dim Minutes As Double
        Dim Seconds As Double
        Dim HourRemainder As Double
        Dim oParms0 As New Parms
        With oParms0
            .Add(New Parm("CustJobListID", SqlDbType.NVarChar, CustJobListID))
            .Add(New Parm("InvoiceNbr", SqlDbType.NVarChar, InvoiceNbr))
        End With
        Dim idr As IDataReader
        ' Reset before reading so a previous invoice's rows cannot trigger a send when this query
        ' returns none.
        TimeExists = False
        idr = eFAACT.GetData(DBName, "ef_qbi_sendinvoicetimecard_get", oParms0)
        While idr.Read
            Minutes = 0
            HourRemainder = 0
            Seconds = 0
            TimeExists = True

            requestMsgSet = QBInterface.requestMsgSet
            'Build request  
            oTimeTrackingMod = requestMsgSet.AppendTimeTrackingModRq()
            oTimeTrackingMod.EntityRef.ListID.SetValue(idr.GetString(idr.GetOrdinal("EmployeeListID")))

            oTimeTrackingMod.CustomerRef.ListID.SetValue(idr.GetString(idr.GetOrdinal("TaskListID")))
            oTimeTrackingMod.ItemServiceRef.ListID.SetValue(idr.GetString(idr.GetOrdinal("SIListID")))
            ' A PIListID equal to this fixed ListID leaves PayrollItemWageRef unset; any other
            ' value is trimmed of trailing spaces first.
            If idr.GetString(idr.GetOrdinal("PIListID")) = "SYSPI0000000000000000000000000000000" Then
                'don't set the PIListID
            Else
                oTimeTrackingMod.PayrollItemWageRef.ListID.SetValue(RTrim(idr.GetString(idr.GetOrdinal("PIListID"))))
            End If
            oTimeTrackingMod.EditSequence.SetValue(idr.GetString(idr.GetOrdinal("EditSequence")))
            oTimeTrackingMod.TxnID.SetValue(idr.GetString(idr.GetOrdinal("TxnID")))
            oTimeTrackingMod.BillableStatus.SetValue(QBFC15Lib.ENBillableStatus.bsHasBeenBilled)

            ' EmployeeHours is converted to minutes and split into hours, whole minutes and
            ' seconds. Example with 0.5125 hours and time_precision 2: Minutes = 30.75, Minutes
            ' Mod 60 = 30.75 so Hours = 0, HourRemainder = 30.75, Seconds = 0.75*60 = 45, giving a
            ' duration of 0h 30m 45s. With 1.75 hours: Minutes = 105, Hours = 1, HourRemainder =
            ' 45, Seconds = 0.
            Minutes = Math.Round((idr.GetDecimal(idr.GetOrdinal("EmployeeHours")) * 60), time_precision)
            Hours = Minutes - Minutes Mod 60
            Hours = Hours / 60
            HourRemainder = Minutes - (Hours * 60)
            Seconds = HourRemainder - Int(HourRemainder)
            Seconds = Seconds * 60
            ' Int truncates each part before CShort, so fractions of a second are dropped rather
            ' than rounded.
            oTimeTrackingMod.Duration.SetValue(CShort(Int(Hours)), CShort(Int(HourRemainder)), CShort(Int(Seconds)), False)
        End While
        idr.Close()
    End Sub

    ''' <summary>
    ''' Only responses with status 0 are written back, through ef_qbi_sendinvoicehours_upd with the
    ''' returned TxnID and EditSequence, so the next modify uses the current sequence. Any other
    ''' status sets Exception but the loop keeps going, so later timecards are still saved and the
    ''' last failing status is the one reported.
    ''' </summary>
    Public Sub InterpretTimeTrackingRs(ByVal responseMsgSet As QBFC15Lib.IMsgSetResponse)
        'Check for an existing TimeTracking record in QuickBooks
        If responseMsgSet Is Nothing Then Exit Sub
        Try
            Dim responseList As QBFC15Lib.IResponseList = responseMsgSet.ResponseList
            If Not responseList Is Nothing Then
                Dim i As Integer
                'loop through the response list.
                For i = 0 To responseList.Count - 1
                    Dim response As QBFC15Lib.IResponse
                    response = responseList.GetAt(i)
                    'check the status code of the response, 0=ok, >0 is warning
                    If response.StatusCode = 0 Then
                        Dim TimeTrackingRet As QBFC15Lib.ITimeTrackingRet = response.Detail
                        If Not TimeTrackingRet Is Nothing Then
                            If Not TimeTrackingRet.TxnID Is Nothing Then
                                Dim oParms0 As New Parms
                                With oParms0
                                    .Add(New Parm("TxnId", SqlDbType.NVarChar, TimeTrackingRet.TxnID.GetValue))
                                    .Add(New Parm("EditSequence", SqlDbType.NVarChar, TimeTrackingRet.EditSequence.GetValue))
                                End With
                                Dim idr0 As IDataReader
                                idr0 = eFAACT.GetData(DBName, "ef_qbi_sendinvoicehours_upd", oParms0)
                                idr0.Close()
                            End If
                        End If
                    Else
                        'sound alarm to Notify User of change.
                        Exception = New Exception("Invoice sent, although timesheet billable status sync did NOT complete.  This occurs when timesheets are manually changed in QuickBooks, see eF user manual for details.  [code:" & response.StatusCode & "]")
                    End If
                Next i
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(ex.Message, 0, ex.Source, , , True)
        End Try
    End Sub
    ''' <summary>
    ''' Appends an InvoiceAdd to the shared request set with one line per service item row from
    ''' ef_qbi_sendinvoicedetail_get. Each line uses TotalHours as Quantity and TotalAmount as
    ''' Amount, and the invoice end date serves as both the transaction date and each line's service
    ''' date. Failures are not rethrown: the reader is closed, Exception is set and the error is
    ''' logged.
    ''' </summary>
    Public Sub BuildInvoiceAddRq(ByVal CustJobListID As String, ByVal ARAccountListID As String, ByVal InvoiceNbr As String, ByVal InvoiceEnd As DateTime)
        Dim requestMsgSet As QBFC15Lib.IMsgSet
        Dim oInvoiceAdd As QBFC15Lib.IInvoiceAdd
        Dim ORInvoiceLineAdd As QBFC15Lib.IORInvoiceLineAdd
        Exception = Nothing

        Dim strListTypeAction As String = "InvoiceLineAdd"
        Dim idr0 As IDataReader = Nothing
        Dim ListID As String, SIDesc As String, Amount As Decimal, Hours As Decimal, HourlyRate As Decimal, ServiceItem As String
        Try
            requestMsgSet = QBInterface.requestMsgSet
            'Build request  
            oInvoiceAdd = requestMsgSet.AppendInvoiceAddRq()
            oInvoiceAdd.CustomerRef.ListID.SetValue(CustJobListID)
            oInvoiceAdd.ARAccountRef.ListID.SetValue(ARAccountListID)
            oInvoiceAdd.TxnDate.SetValue(InvoiceEnd.Date)
            oInvoiceAdd.RefNumber.SetValue(InvoiceNbr)
            oInvoiceAdd.IsToBePrinted.SetValue(True)
            oInvoiceAdd.Memo.SetValue("Amounts include indirect burdens when applicable.")
            Dim oParms0 As New Parms
            With oParms0
                .Add(New Parm("CustJobListID", SqlDbType.NVarChar, CustJobListID))
                .Add(New Parm("InvoiceNbr", SqlDbType.NVarChar, InvoiceNbr))
            End With
            idr0 = eFAACT.GetData(DBName, "ef_qbi_sendinvoicedetail_get", oParms0)
            While idr0.Read
                ListID = idr0.GetString(idr0.GetOrdinal("SIListID"))
                ServiceItem = idr0.GetString(idr0.GetOrdinal("ServiceItem"))
                SIDesc = idr0.GetString(idr0.GetOrdinal("SIDesc"))
                Amount = idr0.GetValue(idr0.GetOrdinal("TotalAmount"))
                Hours = idr0.GetValue(idr0.GetOrdinal("TotalHours"))
                HourlyRate = idr0.GetValue(idr0.GetOrdinal("ServiceItemPrice"))

                'Do Service Item Invoiceline for each serviceitem.

                ORInvoiceLineAdd = oInvoiceAdd.ORInvoiceLineAddList.Append()
                ORInvoiceLineAdd.InvoiceLineAdd.ItemRef.ListID.SetValue(ListID)
                ORInvoiceLineAdd.InvoiceLineAdd.Desc.SetValue(SIDesc)
                ORInvoiceLineAdd.InvoiceLineAdd.Quantity.SetValue(Hours)
                ORInvoiceLineAdd.InvoiceLineAdd.ServiceDate.SetValue(InvoiceEnd.Date)
                ORInvoiceLineAdd.InvoiceLineAdd.Amount.SetValue(Amount)
            End While
            idr0.Close()


        Catch ex As Exception
            If idr0 IsNot Nothing Then idr0.Close()
            Exception = ex
            SubErrHandler(ex.Message, 0, ex.Source, , , True)
        End Try
    End Sub
    ''' <summary>
    ''' Responses with a negative status are skipped entirely; only rtInvoiceAddRs details are
    ''' passed on to ProcessInvoiceRet.
    ''' </summary>
    Public Sub InterpretInvoiceAddRs(ByVal responseMsgSet As QBFC15Lib.IMsgSetResponse)
        If responseMsgSet Is Nothing Then Exit Sub
        'Check for an existing invoice in QuickBooks
        Try
            Dim responseList As QBFC15Lib.IResponseList = responseMsgSet.ResponseList
            If responseList Is Nothing Then Exit Sub
            Dim i As Integer
            'loop through the response list.
            For i = 0 To responseList.Count - 1
                Dim response As QBFC15Lib.IResponse
                response = responseList.GetAt(i)
                'check the status code of the response, 0=ok, >0 is warning
                If response.StatusCode >= 0 Then
                    If Not response.Detail Is Nothing Then
                        Dim responseType As QBFC15Lib.ENResponseType
                        responseType = response.Type.GetValue()
                        If responseType = QBFC15Lib.ENResponseType.rtInvoiceAddRs Then
                            'upon modify may not contain all data
                            Dim InvoiceRet As QBFC15Lib.IInvoiceRet = response.Detail
                            ProcessInvoiceRet(InvoiceRet)
                        End If
                    Else
                        ' Status 3120 gets a customer-facing message; any other status with no
                        ' detail reports QuickBooks' own status message.
                        If response.StatusCode = 3120 Then
                            Exception = New Exception(response.StatusCode & " Invoice cannot be sent, Customer/Job no longer exists in QuickBooks.")

                        Else
                            Exception = New Exception(response.StatusCode & " " & response.StatusMessage)
                        End If
                        ' This throw is caught by the Catch below, which logs it and leaves
                        ' Exception set for QBRequests to check.
                        Throw Exception
                    End If
                End If
            Next i
        Catch ex As Exception
            Exception = ex
            SubErrHandler(ex.Message, 0, ex.Source, , , True)
        End Try

    End Sub


    ''' <summary>
    ''' Records the created invoice against the customer ListID and invoice RefNumber through
    ''' ef_qbi_sendinvoice_upd. It passes TimeCreated as the transaction time, and it writes only
    ''' when the returned invoice has a TxnNumber.
    ''' </summary>
    Public Sub ProcessInvoiceRet(ByVal InvoiceRet As QBFC15Lib.IInvoiceRet)
        If InvoiceRet Is Nothing Then Exit Sub
        Try
            Dim TxnID As String = InvoiceRet.TxnID.GetValue
            Dim TimeCreated As DateTime = InvoiceRet.TimeCreated.GetValue
            Dim TimeModified As DateTime = InvoiceRet.TimeModified.GetValue
            Dim EditSequence As String = InvoiceRet.EditSequence.GetValue
            If InvoiceRet.TxnNumber IsNot Nothing Then

                Dim oParms0 As New Parms
                With oParms0
                    .Add(New Parm("ListID", SqlDbType.NVarChar, InvoiceRet.CustomerRef.ListID.GetValue))
                    .Add(New Parm("InvoiceNbr", SqlDbType.NVarChar, InvoiceRet.RefNumber.GetValue))
                    ' The date goes in as a string under the DateTime parameter type.
                    .Add(New Parm("TXNDateTime", SqlDbType.DateTime, CStr(TimeCreated)))
                End With
                Dim idr0 As IDataReader
                idr0 = eFAACT.GetData(DBName, "ef_qbi_sendinvoice_upd", oParms0)
                idr0.Close()
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(ex.Message, 0, ex.Source, , , True)
        End Try
    End Sub
End Class
