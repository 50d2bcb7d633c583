' Pushes vacation accrual settings from the local database into QuickBooks employee records in two
' round trips. subSendEmployeeAccrual connects and has BuildEmployeeQueryForEditSeq queue one
' employee query per accrual policy row. It sends these to learn each employee's current
' EditSequence. InterpretEmployeeQryResponseAndBuildEmployeeMod then calls BuildEmployeeModRq for
' each returned employee, queuing EmployeeMod requests that carry that EditSequence, and
' InterpretEmployeeModRs checks the second batch. The methods share the public Exception field and
' the global bCancel flag: each step clears or sets them, and the caller checks both before
' sending the next batch.
Imports QBFC15Lib

Public Class clsUpdateEmployeeAccrual

    ''' <summary>
    ''' Holds the QuickBooks session and the request message set that every method of this class
    ''' appends to or sends.
    ''' </summary>
    Public QBInterface As New QBInterfaceActivity
    ''' <summary>
    ''' Last error from any step; methods reset it on entry, so after a call it reflects only that
    ''' call's outcome.
    ''' </summary>
    Public Exception As Exception

    Public Event Status(ByVal Status As String)

    Public Sub subSendEmployeeAccrual()

        Exception = Nothing

        Try

            ' Call SubQBConnect which should establish a connection to QuickBooks
            Dim processid As Integer
            processid = 156
            QBInterface.SubQBConnect(processid)
            ' A connection failure is reported through ListException rather than thrown, so it is
            ' rethrown here to reach the Catch below, which ends the session.
            If QBInterface.ListException IsNot Nothing Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If


            ' Starts from an empty message set so that only the employee queries built next are
            ' sent.
            QBInterface.requestMsgSet.ClearRequests()

            BuildEmployeeQueryForEditSeq()
            If Exception IsNot Nothing Or bCancel Then Throw Exception

            ' Send request
            Dim EmployeeResponseMsgSet As IMsgSetResponse
            EmployeeResponseMsgSet = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)

            Dim EmployeeResponseList As IResponseList
            EmployeeResponseList = EmployeeResponseMsgSet.ResponseList
            ' With no responses there is nothing to update, so the run ends without sending any
            ' modification.
            If EmployeeResponseList Is Nothing Then Exit Sub

            ' The queries have been answered, and clearing them lets the same message set carry
            ' only the EmployeeMod requests.
            QBInterface.requestMsgSet.ClearRequests()

            ' Set onError attribute to continue
            QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue

            InterpretEmployeeQryResponseAndBuildEmployeeMod(EmployeeResponseList)

            If Exception IsNot Nothing Or bCancel Then
                Throw Exception
            End If

            ' Send request
            EmployeeResponseMsgSet = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)

            ' InterpretEmployeeModRs records problems in Exception and bCancel instead of throwing
            ' back to this method.
            InterpretEmployeeModRs(EmployeeResponseMsgSet)

        Catch ex As Exception
            ' Any failure sets bCancel, is passed to SubErrHandler, and ends the QuickBooks
            ' session and connection opened above.
            Exception = ex
            bCancel = True
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            QBInterface.sessionManager.EndSession()
            QBInterface.sessionManager.CloseConnection()
        End Try
    End Sub

    ''' <summary>
    ''' Queues one EmployeeQuery per row of wrs_EmpAccrualPolicy, called with no parameters, and
    ''' asks only for ListID and EditSequence so the responses stay small.
    ''' </summary>
    Public Sub BuildEmployeeQueryForEditSeq()
        Exception = Nothing
        ' With roeContinue QuickBooks keeps processing the remaining queries after one fails, so
        ' each response has to be checked on its own.
        QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue

        Dim dr As IDataReader = Nothing
        Try
            Dim args As New zalvilix.web.package.parms
            dr = eFAACT.GetData(DBName, "wrs_EmpAccrualPolicy", args)

            Dim EmployeeRq As IEmployeeQuery
            Do While dr.Read
                EmployeeRq = QBInterface.requestMsgSet.AppendEmployeeQueryRq()
                ' Each query names a single ListID, so each response describes at most one
                ' employee.
                EmployeeRq.ORListQuery.ListIDList.Add(dr.GetString(dr.GetOrdinal("EmployeeListID")))
                EmployeeRq.IncludeRetElementList.Add("ListID")
                EmployeeRq.IncludeRetElementList.Add("EditSequence")
            Loop


        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            bCancel = True
        Finally
            ' The reader is closed even when building a query fails partway.
            If dr IsNot Nothing Then dr.Close()
        End Try
    End Sub


    ''' <summary>
    ''' Walks the query responses in order and builds the modification requests for each employee
    ''' found. The first failure stops the loop and sets bCancel.
    ''' </summary>
    Public Sub InterpretEmployeeQryResponseAndBuildEmployeeMod(ByVal responselist As IResponseList)
        Exception = Nothing
        Try

            Dim resultcode As String, resultmessage As String, severity As String
            Dim response As IResponse

            Dim listcount As Integer
            listcount = responselist.Count()

            Dim ctr As Integer

            For ctr = 0 To listcount - 1
                response = responselist.GetAt(ctr)
                resultcode = response.StatusCode
                resultmessage = response.StatusMessage
                severity = response.StatusSeverity

                Dim employeeRetList As IEmployeeRetList
                ' A response without detail leaves employeeRetList Nothing, and the next line then
                ' raises an exception that the Catch turns into bCancel, so no modification batch
                ' is sent.
                employeeRetList = response.Detail

                ' Only the first entry is used because each query asked for one ListID.
                Dim employeeRet As IEmployeeRet = employeeRetList.GetAt(0)
                BuildEmployeeModRq(employeeRet)

                ' BuildEmployeeModRq reports errors only through Exception, so it is rethrown here
                ' to stop at the first employee that fails.
                If Not IsNothing(Exception) Then Throw Exception
            Next

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            bCancel = True
        End Try

    End Sub

    ''' <summary>
    ''' Appends one EmployeeMod request per accrual policy row for this employee, copying the
    ''' EditSequence from the query response.
    ''' </summary>
    Public Sub BuildEmployeeModRq(ByRef EmployeeRet As IEmployeeRet)
        Exception = Nothing
        QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue

        Dim dr As IDataReader = Nothing
        Try

            Dim HoursAccrued As Decimal
            Dim Hours As Short
            Dim Minutes As Decimal
            Dim ConvertedMinutes As Short

            Dim args As New zalvilix.web.package.parms
            ' The same ListID is passed under both parameter names.
            args.Add(New zalvilix.web.package.parm("tcwEmpListID", SqlDbType.NVarChar, EmployeeRet.ListID.GetValue()))
            args.Add(New zalvilix.web.package.parm("EmployeeListID", SqlDbType.NVarChar, EmployeeRet.ListID.GetValue()))
            dr = eFAACT.GetData(DBName, "wrs_EmpAccrualPolicy", args)


            Dim EmployeeRq As IEmployeeMod


            Do While dr.Read
                Dim EmployeeListID As String
                Dim AccrualPeriod As String

                EmployeeListID = dr.GetString(dr.GetOrdinal("EmployeeListID"))
                HoursAccrued = CDec(dr.GetValue(dr.GetOrdinal("PolicyHoursAccrued")))
                AccrualPeriod = CStr(dr.GetValue(dr.GetOrdinal("PolicyAccrualPeriod")))

                ' Hours is the whole part of the decimal hours: for 7.76, Hours is 7, Minutes is
                ' 45.6, and the split below gives 45 minutes 36 seconds.
                Hours = System.Convert.ToInt16(Math.Truncate(HoursAccrued))
                ' Rounding to five places absorbs long fractions: 7.3333333 hours gives 19.999998
                ' minutes, which rounds to 20 and yields 20 minutes 0 seconds instead of 19
                ' minutes 59 seconds.
                Minutes = Math.Round((HoursAccrued - Hours) * 60, 5)

                ' Minutes are truncated and the remainder becomes seconds. For example, 7.6
                ' minutes becomes 7 minutes and 36 seconds.
                ConvertedMinutes = Convert.ToInt16(Math.Truncate(Minutes))
                Dim ConvertedSeconds As Short
                ' Fractions of a second are dropped. Convert.ToInt16 throws for values outside the
                ' Short range, and the Catch then handles that.
                ConvertedSeconds = Convert.ToInt16(Math.Truncate((Minutes - ConvertedMinutes) * 60))


                EmployeeRq = QBInterface.requestMsgSet.AppendEmployeeModRq()
                EmployeeRq.ListID.SetValue(EmployeeListID)
                ' QuickBooks refuses a modification whose EditSequence is no longer current, and
                ' InterpretEmployeeModRs treats status 3200 as the record having changed in
                ' QuickBooks.
                EmployeeRq.EditSequence.SetValue(EmployeeRet.EditSequence.GetValue())

                EmployeeRq.EmployeePayrollInfoMod.VacationHours.HoursAccrued.SetValue(Hours, ConvertedMinutes, ConvertedSeconds, False)

                EmployeeRq.EmployeePayrollInfoMod.VacationHours.AccrualPeriod.SetValue(AccrualPeriod)

                ' Only the names are requested back, which gives InterpretEmployeeModRs what it
                ' needs for its error messages.
                EmployeeRq.IncludeRetElementList.Add("FirstName")
                EmployeeRq.IncludeRetElementList.Add("LastName")
            Loop


        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            bCancel = True
        Finally
            If dr IsNot Nothing Then dr.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Checks each EmployeeMod response and records a failure in Exception. It never throws to its
    ''' caller, because the Catch absorbs the error and sets bCancel.
    ''' </summary>
    Public Sub InterpretEmployeeModRs(ByVal responseMsgSet As IMsgSetResponse)
        If responseMsgSet Is Nothing Then Exit Sub

        Dim ctr As Integer
        Dim response As IResponse
        Try

            ' Get the ResponseList -- having Try and Catch for this block is important as we want to
            ' continue to send the next request even if we get a problem with this response

            Dim responseList As IResponseList
            responseList = responseMsgSet.ResponseList
            If responseList Is Nothing Then Exit Sub

            ' Loop through each response in the response list
            For ctr = 0 To responseList.Count - 1

                ' Get the next response from the response list
                response = responseList.GetAt(ctr)

                ' Skip if the status code is negative
                ' if the status code is greater than zero then
                '   throw an error
                '   handle the error
                ' if the status code is 0 then this should be a successful response so
                '   interpret the results from the response
                '
                If response.StatusCode >= 0 Then

                    ' check that the detail-type actually exists in the response
                    ' otherwise skip processing this response
                    If Not (response.Detail Is Nothing) Then
                        Dim responseType As ENResponseType
                        responseType = response.Type.GetValue()
                        If responseType = ENResponseType.rtEmployeeModRs Then
                            Dim EmployeerRet As IEmployeeRet
                            EmployeerRet = response.Detail
                            ' Success needs no action. In this branch the exception is stored
                            ' without a Throw, so the loop continues and a later failure replaces
                            ' an earlier one.
                            If response.StatusCode = 0 Then
                            ElseIf response.StatusCode = 3200 Then
                                Exception = New Exception(response.StatusCode & " Employee accrual update rejected, accrual changed in QuickBooks after initial sync.")
                            Else
                                Exception = New Exception(EmployeerRet.FirstName.GetValue() & " " & EmployeerRet.LastName.GetValue() & response.StatusCode & " " & response.StatusMessage)
                            End If
                        End If
                    Else
                        ' Trying to modify a record that does not exist.
                        If response.StatusCode = 3120 Then

                            Exception = New Exception(response.StatusCode & " Employee accrual update rejected, Employee no longer exists in QuickBooks.")
                        Else
                            Exception = New Exception(response.StatusCode & " " & response.StatusMessage)
                        End If
                        ' A response without detail stops the loop at once, unlike the branch
                        ' above.
                        Throw Exception
                    End If
                End If
            Next

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            bCancel = True
        End Try
    End Sub


End Class
