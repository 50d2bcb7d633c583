' Builds a QuickBooks journal entry from stored procedure results and sends it as one request.
' subSendJournalEntry connects and looks up the pay liability account. Depending on JEType, it has
' BuildJEReversalAddRq or BuildJEAddRq append a JournalEntryAdd whose first line puts the total
' from GetJETotalforCredit against the liability account, followed by one line per detail row. The
' request is sent, and InterpretJEAddRs run on the reply, only when at least one detail row was
' added. Each method clears the public Exception field on entry and sets it on failure, and the
' caller checks it after each step.
Option Compare Text

Imports QBFC15Lib

Public Class eFQBI_SendJournalEntry
    ''' <summary>
    ''' Supplies the transaction date for non-reversal entries and the EndDate parameter of every
    ''' query.
    ''' </summary>
    Public JEStart As Date
    Public JEEnd As Date
    ''' <summary>
    ''' Counts detail lines added by the build methods, and subSendJournalEntry sends only when it
    ''' is above zero.
    ''' </summary>
    Public JELinecnt As Integer = 0
    Public JEType As String = ""
    ''' <summary>
    ''' The string literal is converted to a Date. BuildJEReversalAddRq uses this value as the
    ''' transaction date, so callers set it before a reversal.
    ''' </summary>
    Public ReversalDate As Date = "1/1/1900"
    ''' <summary>
    ''' Receives the error message and full exception text when QuickBooks rejects the entry.
    ''' </summary>
    Public ActionCancelled As String = Nothing
    Public QBInterface As New QBInterfaceActivity
    Public processid As Integer = 7

    Public Exception As Exception
    Public Event Status(ByVal Status As String)

    Public Sub subSendJournalEntry()

        Exception = Nothing
        JELinecnt = 0

        RaiseEvent Status("Verifying QuickBooks connection...")

        Call QBInterface.SubQBConnect(processid)
        ' The connection and request setup run outside the Try, so the exceptions thrown here
        ' reach the caller rather than SubErrHandler.
        If QBInterface.QBConnectError Then
            Exception = New Exception(QBInterface.ListException.Message)
            Throw Exception
        End If

        QBInterface.SetUpRequest()
        If QBInterface.QBConnectError Then
            Exception = New Exception(QBInterface.ListException.Message)
            Throw Exception
        End If

        Try

            Dim LaborLiabilityAcccount As String
            LaborLiabilityAcccount = GetPayLiabilityAcccount()
            ' A failed lookup has already been passed to SubErrHandler, so the method just stops.
            If Exception IsNot Nothing Then Exit Sub

            ' Option Compare Text makes this comparison case-insensitive, so reversal and REVERSAL
            ' also select the reversal path.
            If JEType = "Reversal" Then
                BuildJEReversalAddRq(LaborLiabilityAcccount)
            Else
                BuildJEAddRq(LaborLiabilityAcccount)
            End If
            ' If bCancel, a flag shared with other code, is set, nothing is sent.
            If Exception IsNot Nothing Or bCancel Then Exit Sub

            ' With no detail rows the entry would hold only the total line, so nothing is sent.
            If JELinecnt > 0 Then

                Dim requestXML As String = QBInterface.requestMsgSet.ToXMLString
                requestXML = Replace(requestXML, vbLf, vbCrLf)

                ' Set onError attribute to continue
                QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue

                Dim responseMsgSet As IMsgSetResponse
                ' With roeContinue QuickBooks processes every request even when one fails, so the
                ' replies are checked in InterpretJEAddRs.
                responseMsgSet = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)

                Dim responseXML As String = responseMsgSet.ToXMLString()
                responseXML = Replace(responseXML, vbLf, vbCrLf)

                ' InterpretJournalEntryAddRs responseMsgSet (refer to below)
                ' process the response for the request that we just submitted
                If Not (responseMsgSet Is Nothing) Then
                    Call InterpretJEAddRs(responseMsgSet)
                    If Exception IsNot Nothing Then
                        ' The message is kept for the caller before the rethrow passes control to
                        ' the Catch below.
                        ActionCancelled = Exception.Message & " " & Exception.ToString
                        Throw Exception
                    End If
                End If
                ' Clearing the message set keeps this entry from being resent by a later call that
                ' reuses QBInterface.
                QBInterface.requestMsgSet.ClearRequests()
            End If


        Catch ex As Exception
            ' The method returns normally after an error, and Exception holds the cause for the
            ' caller.
            Exception = ex

            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Appends a JournalEntryAdd that credits the liability account with the total and debits one
    ''' account per detail row.
    ''' </summary>
    Public Sub BuildJEAddRq(ByVal LaborLiabilityAcccountListID As String)
        Exception = Nothing
        Dim procname As String = Nothing
        QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue

        Dim JERefNumber As String
        JERefNumber = "eFAACT"

        Try
            Dim JournalEntryAddRq As IJournalEntryAdd
            JournalEntryAddRq = QBInterface.requestMsgSet.AppendJournalEntryAddRq()

            ' Labor and Accrual use the liability account passed in, while LeaveAccrual replaces
            ' it with the leave liability account. All three date the entry JEEnd with the time
            ' dropped.
            If JEType = "Labor" Then
                procname = "efs_JournalEntry_Payroll"
                JournalEntryAddRq.TxnDate.SetValue(JEEnd.Date)
            ElseIf JEType = "Accrual" Then
                procname = "efs_JournalEntry_Accrual"
                JournalEntryAddRq.TxnDate.SetValue(JEEnd.Date)
            ElseIf JEType = "LeaveAccrual" Then
                procname = "efs_JournalEntry_LeaveAcc"
                LaborLiabilityAcccountListID = GetLeaveLiabilityAcccount()
                ' If the leave account lookup failed, the method stops before any lines are added,
                ' and the error stays in Exception for subSendJournalEntry.
                If Exception IsNot Nothing Then Exit Sub
                JournalEntryAddRq.TxnDate.SetValue(JEEnd.Date)

            End If

            JournalEntryAddRq.RefNumber.SetValue(JERefNumber)

            Dim JELineMemo As String = Nothing
            Dim JournalLine As IORJournalLine
            JournalLine = JournalEntryAddRq.ORJournalLineList.Append()

            JournalLine.JournalCreditLine.AccountRef.ListID.SetValue(LaborLiabilityAcccountListID)
            ' GetJETotalforCredit runs the same procedure with JEContentLevel total, so this
            ' single credit line offsets the per-row debit lines added below.
            JournalLine.JournalCreditLine.Amount.SetValue(GetJETotalforCredit(procname))

            Dim args As New zalvilix.web.package.parms
            ' The end date is sent as a string parameter.
            args.Add(New zalvilix.web.package.parm("EndDate", SqlDbType.NVarChar, JEEnd.Date))
            Dim dr As IDataReader
            dr = eFAACT.GetData(DBName, procname, args)

            Using dr
            Do While dr.Read

                JELinecnt = JELinecnt + 1
                ' Str puts a leading space before positive numbers, so with TotalHours 8 the memo
                ' is the employee name, three spaces, then 8 hours.
                JELineMemo = dr.GetString(dr.GetOrdinal("EmployeeName")) & "  " & Str(dr.GetValue(dr.GetOrdinal("TotalHours"))) & " hours."
                JournalLine = JournalEntryAddRq.ORJournalLineList.Append()

                JournalLine.JournalDebitLine.AccountRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("AccountListID")))

                ' IGNORE leaves BillableStatus unset. BILLABLE marks the line billable, and any
                ' other value marks it not billable, with case ignored.
                If UCase(dr.GetString(dr.GetOrdinal("BillableStatus"))) = "IGNORE" Then

                Else
                    If UCase(dr.GetString(dr.GetOrdinal("BillableStatus"))) = "BILLABLE" Then
                        JournalLine.JournalDebitLine.BillableStatus.SetValue(ENBillableStatus.bsBillable)
                    Else
                        JournalLine.JournalDebitLine.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
                    End If

                End If
                ' Only a non-empty task ID is set as the line's entity, and ClassListID below
                ' follows the same rule.
                If dr.GetString(dr.GetOrdinal("TaskListID")) > "" Then
                    JournalLine.JournalDebitLine.EntityRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("TaskListID")))

                End If

                JournalLine.JournalDebitLine.Amount.SetValue(dr.GetValue(dr.GetOrdinal("HoursCost")))

                JournalLine.JournalDebitLine.Memo.SetValue(JELineMemo)

                If dr.GetString(dr.GetOrdinal("ClassListID")) > "" Then
                    JournalLine.JournalDebitLine.ClassRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("ClassListID")))
                End If

            Loop
            dr.Close()
            End Using

        Catch ex As Exception
            ' Lines appended before the failure stay in the message set, and subSendJournalEntry
            ' sees Exception and returns without sending.
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors BuildJEAddRq with debits and credits swapped: the liability account is debited with
    ''' the total and each detail row is credited. The entry is dated ReversalDate instead of JEEnd.
    ''' </summary>
    Public Sub BuildJEReversalAddRq(ByVal LaborLiabilityAcccountListID As String)


        Exception = Nothing
        Dim procname As String = Nothing
        QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue

        Dim JERefNumber As String
        JERefNumber = "eFAACT"

        Try
            Dim JournalEntryAddRq As IJournalEntryAdd
            JournalEntryAddRq = QBInterface.requestMsgSet.AppendJournalEntryAddRq()

            procname = "efs_JournalEntry_Reversal"
            JournalEntryAddRq.TxnDate.SetValue(ReversalDate)

            JournalEntryAddRq.RefNumber.SetValue(JERefNumber)

            Dim JELineMemo As String = Nothing
            Dim JournalLine As IORJournalLine
            JournalLine = JournalEntryAddRq.ORJournalLineList.Append()

            JournalLine.JournalDebitLine.AccountRef.ListID.SetValue(LaborLiabilityAcccountListID)
            JournalLine.JournalDebitLine.Amount.SetValue(GetJETotalforCredit(procname))

            Dim args As New zalvilix.web.package.parms
            ' Detail rows are still selected by JEEnd; only the transaction date comes from
            ' ReversalDate.
            args.Add(New zalvilix.web.package.parm("EndDate", SqlDbType.NVarChar, JEEnd.Date))
            Dim dr As IDataReader
            dr = eFAACT.GetData(DBName, procname, args)

            Using dr
            Do While dr.Read

                JELinecnt = JELinecnt + 1
                JELineMemo = dr.GetString(dr.GetOrdinal("EmployeeName")) & "  " & Str(dr.GetValue(dr.GetOrdinal("TotalHours"))) & " hours."
                JournalLine = JournalEntryAddRq.ORJournalLineList.Append()

                JournalLine.JournalCreditLine.AccountRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("AccountListID")))

                If UCase(dr.GetString(dr.GetOrdinal("BillableStatus"))) = "IGNORE" Then

                Else
                    If UCase(dr.GetString(dr.GetOrdinal("BillableStatus"))) = "BILLABLE" Then
                        JournalLine.JournalCreditLine.BillableStatus.SetValue(ENBillableStatus.bsBillable)
                    Else
                        JournalLine.JournalCreditLine.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
                    End If

                End If

                If dr.GetString(dr.GetOrdinal("TaskListID")) > "" Then
                    JournalLine.JournalCreditLine.EntityRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("TaskListID")))
                End If

                JournalLine.JournalCreditLine.Amount.SetValue(dr.GetValue(dr.GetOrdinal("HoursCost")))

                JournalLine.JournalCreditLine.Memo.SetValue(JELineMemo)

                If dr.GetString(dr.GetOrdinal("ClassListID")) > "" Then
                    JournalLine.JournalCreditLine.ClassRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("ClassListID")))
                End If

            Loop
            dr.Close()
            End Using

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Raises nothing to its caller. A response with a positive status code is turned into
    ''' Exception and passed to SubErrHandler, and the check then stops.
    ''' </summary>
    Public Sub InterpretJEAddRs(ByVal responseMsgSet As IMsgSetResponse)
        If responseMsgSet Is Nothing Then Exit Sub

        Dim ctr As Integer
        Dim response As IResponse

        Try

            ' Get the ResponseList -- having Try and Catch for this block is important as we want to
            ' continue to send the next request even if we get a problem with this response

            Dim responseList As IResponseList
            responseList = responseMsgSet.ResponseList
            If responseList Is Nothing Then Exit Sub

            Dim idx As Integer

            ' Loop through each response in the response list
            For idx = 0 To responseList.Count - 1

                ' Get the response from the response list
                response = responseList.GetAt(ctr)

                ' Skip if the status code is negative
                ' if the status code is greater than zero then
                '   throw an error
                '   handle the error
                ' if the status code is 0 then this should be a successful response so
                '   interpret the results from the response
                '
                If response.StatusCode > 0 Then
                    Exception = New Exception(response.StatusCode & " " & response.StatusMessage)
                    Throw Exception
                End If

            Next

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the given procedure with JEContentLevel total and returns the HoursCost of the last row
    ''' read. If several rows come back, each overwrites the one before.
    ''' </summary>
    Public Function GetJETotalforCredit(ByVal SPName) As Decimal
        Exception = Nothing

        Dim TotalAmount As Decimal = 0
        Try
            Dim args As New zalvilix.web.package.parms
            args.Add(New zalvilix.web.package.parm("EndDate", SqlDbType.NVarChar, JEEnd.Date))
            args.Add(New zalvilix.web.package.parm("JEContentLevel", SqlDbType.NVarChar, "total"))
            Dim dr As IDataReader
            dr = eFAACT.GetData(DBName, SPName, args)

            Using dr
            Do While dr.Read
                TotalAmount = dr.GetDecimal(dr.GetOrdinal("HoursCost"))
            Loop
            dr.Close()
            End Using


        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
        ' With no rows or on an error the total stays 0, and in the error case Exception holds the
        ' cause.
        Return TotalAmount
    End Function

    ''' <summary>
    ''' Returns AccountListID from the last row of ef_payliabilityaccount_get, or Nothing when it
    ''' returns no rows or fails; Exception tells the two cases apart.
    ''' </summary>
    Public Function GetPayLiabilityAcccount() As String
        Exception = Nothing

        Dim LiabilityAccountList As String = Nothing

        Try
            Dim args As New zalvilix.web.package.parms
            Dim dr As IDataReader
            dr = eFAACT.GetData(DBName, "ef_payliabilityaccount_get", args)

            Using dr
            Do While dr.Read
                LiabilityAccountList = dr.GetString(dr.GetOrdinal("AccountListID"))
            Loop
            dr.Close()
            End Using


        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
        Return LiabilityAccountList
    End Function

    ''' <summary>
    ''' Same lookup against ef_leaveliabilityaccount_get, which BuildJEAddRq uses for LeaveAccrual
    ''' entries.
    ''' </summary>
    Public Function GetLeaveLiabilityAcccount() As String
        Exception = Nothing

        Dim LiabilityAccountList As String = Nothing

        Try
            Dim args As New zalvilix.web.package.parms
            Dim dr As IDataReader
            dr = eFAACT.GetData(DBName, "ef_leaveliabilityaccount_get", args)

            Using dr
            Do While dr.Read
                LiabilityAccountList = dr.GetString(dr.GetOrdinal("AccountListID"))
            Loop
            dr.Close()
            End Using


        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
        Return LiabilityAccountList
    End Function


End Class
