Option Compare Text
Imports System.Data.SqlClient
Imports System.Timers
Imports System.Text
Imports zalvilix.web.package
Imports QBFC15Lib

''' <summary>
''' Builds one QuickBooks request set from a reader of approved expense rows and sends it in a
''' single DoRequests call. It then writes the returned transaction ids back and logs rejections.
''' Report number, offsets and the current requests are kept in fields from row to row, so the order
''' of rows and of calls matters.
''' </summary>
Public Class eFQBI_SendExpenses
    Public Exception As Exception
    Public ActionCancelled As String = Nothing
    Public processid As Integer = 128
    Public QBInterface As New QBInterfaceActivity
    Public SQLHelpers As New clsSQLHelpers

    Public InvalidExpenses As Boolean
    Public InvalidBill As Boolean
    Public reimburseviapayroll_adv As String

    Public Event Status(ByVal Status As String)

    Private CurrentQBFileInfo As String

    'Notes on Expense processing
    'Each employee will have a journal entry txnid for the QB Employee 
    '       expense report (AP in eFAACT) when employee ApprovesAsIs with components, 
    '       and pay method is reimburse via advance or reimburse via payroll.
    '       This txnid will indicate that it has already been converted to a QB journal entry.   
    'Each qb employee will have a journal entry txnid for the QB Employee advance 
    '       when the Expense Approval and the Employee Advance are completed. 
    '       The amount of the eFAACT Employee Advance must equal the amount indicated 
    '       on the QB JE in order for the journal entry process to be triggered.
    'That field el_efemployeexml JournalEntryTXNID will be used to 
    '       track the transaction id of the JE done for the employee either as 
    '       an employee advance or as a reimburse via advance or reimburse via payroll.
    'After the QB JE is created, we will then all future CC credits and debits done 
    '       against Employee (Reimbursement Account) with the generic credit card, and export as VCs.

    Private EmpTXNID As String = Nothing
    Private EmpName As String = Nothing
    Private EmployeeListID As String = Nothing
    Private DeletedQBExpense As Boolean = False
    Private CONNotBillable As Boolean
    Private APAccountListID As String
    Private TXNReady As Boolean
    Private ExpAmount As Decimal
    Private PrevWorkDate As Date = "1/1/1900"
    Private eTotal As Decimal
    Private LastPaymentWasBill As Boolean = False
    Private LastPaymentWasVendorCredit As Boolean = False
    Private LastPaymentWasCC As Boolean = False
    Private LastPaymentWasCCCredit As Boolean = False
    Private ExpRptNbr As Integer = 0
    Private PrevExpRptNbr As Integer = 0
    Private eFExpensesNotVerified As Integer
    Private eFExpensesVerified As Integer
    Private TotalForOffset As Decimal
    Private ExpReimbursementAccount As String
    Private ExportedForJE As Boolean
    Private txntype As String
    Private OffSetVendorListID As String
    Private OffSetWorkDate As String
    Private OffSetExpRptNbr As String

    '--------------------------------------------------------
    'Create expense2 request message 
    '-------------------------------------------------------
    Sub subBuildBillRequest(ByRef BillQuery As IBillQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)
        Try
            'Set the TxnDate filters 
            Dim BillFilter As IBillFilter = BillQuery.ORBillQuery.BillFilter
            BillFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            BillFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub
    Sub subBuildCCRequest(ByRef CCQuery As ICreditCardChargeQuery, ByRef SessionStart As Date, ByRef SessionEnd As Date)
        Try
            'Set the TxnDate filters 
            Dim TxnFilter As ITxnFilter = CCQuery.ORTxnQuery.TxnFilter
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.FromTxnDate.SetValue(SessionStart)
            TxnFilter.ORDateRangeFilter.TxnDateRangeFilter.ORTxnDateRangeFilter.TxnDateFilter.ToTxnDate.SetValue(SessionEnd)
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' Rows must arrive grouped by ExpenseGroupID. A new report is detected only when
    ''' ExpenseGroupID differs from the previous row, so interleaved rows would open a second bill
    ''' or credit for the same report. EmpName and EmployeeListID keep the last row's values and are
    ''' used for every response, so one call should carry one employee's rows.
    ''' </summary>
    Public Sub QBRequests(dr As IDataReader, StartDate As Date, EndDate As Date)
        Exception = Nothing
        Try
            'Send QB expense
            Dim aseq As Integer
            ' This local shadows the ExpAmount field. BillExpenseLine and VendorCreditExpenseLine
            ' set the field, not this variable.
            Dim ExpAmount As Decimal = 0
            Dim eTax As Decimal = 0
            TotalForOffset = 0
            PrevExpRptNbr = 0
            ActionCancelled = Nothing

            Dim responseMsg As IMsgSetResponse
            Dim responseList As IResponseList
            Dim xmlstring As String
            Dim rsMsg As String
            Dim BillAddRq As IBillAdd
            Dim CCardAddRq As ICreditCardChargeAdd
            Dim VendorCreditAddRq As IVendorCreditAdd
            Dim CCardCreditAddRq As ICreditCardCreditAdd
            Dim TotalCCExpenseTabEntry As Decimal
            Dim VendorCreditTotal As Decimal
            Dim UnallowableExpense As Boolean

            RaiseEvent Status("Verifying QuickBooks connection...")
            QBInterface.SubQBConnect(processid)

            ' A failed connect throws at once with the interface's message, before any request is
            ' built.
            If QBInterface.QBConnectError Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If

            QBInterface.SetUpRequest()

            If QBInterface.QBConnectError Then
                Exception = New Exception(QBInterface.ListException.Message)
                Throw Exception
            End If
            QBInterface.requestMsgSet.ClearRequests()
            ' roeContinue lets QuickBooks process every request in the batch even when one is
            ' rejected. Each response is then checked on its own in SubResponseExpense.
            QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue

            CurrentQBFileInfo = QBInterface.CurrentQBFileInfo

            aseq = 0
            BillAddRq = Nothing
            CCardAddRq = Nothing
            VendorCreditAddRq = Nothing
            CCardCreditAddRq = Nothing
            TotalCCExpenseTabEntry = 0
            VendorCreditTotal = 0
            UnallowableExpense = False

            RaiseEvent Status("Preparing expenses")

            'Load all of Employee's approved expenses into QB
            While dr.Read()
                APAccountListID = CStr(dr.GetValue(dr.GetOrdinal("APAccountListID")))
                ExpRptNbr = CInt(dr.GetValue(dr.GetOrdinal("ExpenseGroupID")))
                EmpName = dr.GetString(dr.GetOrdinal("EmployeeName"))
                EmployeeListID = dr.GetString(dr.GetOrdinal("EmployeeListID"))
                ExpReimbursementAccount = CStr(dr.GetValue(dr.GetOrdinal("ExpenseReimbursementListID")))
                ExpAmount = 0
                eTotal = 0
                eTax = 0
                UnallowableExpense = False

                'the amount entered in the expense report
                ExpAmount = CDec(dr.GetValue(dr.GetOrdinal("Amount")))

                ' A non-null CreditAccountListID marks a card-paid row. The flag is passed on as
                ' the CCCharge argument, which prefixes "(cc) " to the line description and keeps
                ' the line out of TotalForOffset. Below, it also adds a card charge or credit
                ' request for the row.
                If Not IsDBNull(dr.GetValue(dr.GetOrdinal("CreditAccountListID"))) And Not IsNothing(dr.GetValue(dr.GetOrdinal("CreditAccountListID"))) Then
                    UnallowableExpense = True
                End If

                eTotal = CDec(dr.GetValue(dr.GetOrdinal("ReceiptTotal")))

                ' Order matters here. The card offset for the report just finished must be
                ' appended while VendorCreditTotal, BillAddRq and VendorCreditAddRq still refer to
                ' that report, before they are replaced below.
                If ExpRptNbr <> PrevExpRptNbr Then
                    If TotalCCExpenseTabEntry <> 0 Then
                        If VendorCreditTotal >= 0 Then
                            BillExpenseCCOffset(BillAddRq, TotalCCExpenseTabEntry)
                        Else
                            VendorCreditExpenseCCOffset(VendorCreditAddRq, TotalCCExpenseTabEntry)
                        End If
                    End If
                    VendorCreditTotal = CDec(dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")))
                    ' The sign of ExpenseReportTotal decides the document for the whole report:
                    ' zero or more gives a bill, negative gives a vendor credit. Only one of the
                    ' two request variables is replaced, so the other still points at an earlier
                    ' report's request.
                    If VendorCreditTotal >= 0 Then
                        BillAddRq = QBInterface.requestMsgSet.AppendBillAddRq
                    Else
                        VendorCreditAddRq = QBInterface.requestMsgSet.AppendVendorCreditAddRq
                    End If

                    ' This runs before PrevExpRptNbr is updated at the end of the row, so the
                    ' offset vendor credit gets the previous report's number as its RefNumber.
                    If TotalForOffset > 0 Then
                        VendorCreditExpenseLineForPayReimb(VendorCreditAddRq)
                    End If
                    TotalForOffset = 0
                    TotalCCExpenseTabEntry = 0

                End If
                'If the total of the receipts = -1 then the expense report was done manually.
                If eTotal = -1 Then
                    'Manually entered expense, unallowable item list is not included in the eFAACT invoice drill down, edited is handled in subsequent code.
                    'if a vender credit, can your userid be a vendor
                    If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                        BillExpenseLine(dr, ExpAmount, "Allowable", BillAddRq, UnallowableExpense)
                    Else
                        VendorCreditExpenseLine(dr, ExpAmount, "Allowable", VendorCreditAddRq, UnallowableExpense)
                    End If
                Else
                    'Write the allowable expenses
                    'If the travel type is Allowance or Mileage, then the total will include Tax and the eFAACT unallowable is sure set to zero in the expense report.
                    'This is required for the J.E. program that marks Allowance or Mileage, the "1" in position 60 of the GLDescription
                    If dr.GetValue(dr.GetOrdinal("TravelTypeID")) = 2 Or dr.GetValue(dr.GetOrdinal("TravelTypeID")) = 3 Then
                        eTax = CDec(dr.GetValue(dr.GetOrdinal("TotalTax")))
                        eTotal = CDec(dr.GetValue(dr.GetOrdinal("TotalReceipts")))
                        Dim eUnallowable As Decimal = CDec(dr.GetValue(dr.GetOrdinal("Unallowable")))
                        'In case a company changes the unallowable item list to unallowable items, no item is returned to the mobile by the EF00133 proc used by the Hand Held.
                        'In mid Sept 2020, in expensegroup table we are saving custlistid, itemlistid and customername
                        If eUnallowable >= 0 Then
                            'Write the allowable expenses
                            'if a vender credit, can your userid be a vendor
                            If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                                BillExpenseLine(dr, ExpAmount, "Allowable", BillAddRq, UnallowableExpense)
                            Else
                                VendorCreditExpenseLine(dr, ExpAmount, "Allowable", VendorCreditAddRq, UnallowableExpense)
                            End If
                            If eTax > 0 Then
                                'if a vender credit, can your userid be a vendor
                                If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                                    BillExpenseLine(dr, eTax, "Tax", BillAddRq, UnallowableExpense)
                                Else
                                    VendorCreditExpenseLine(dr, eTax, "Tax", VendorCreditAddRq, UnallowableExpense)
                                End If
                                If eUnallowable > 0 Then
                                    'if a vender credit, can your userid be a vendor
                                    If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                                        BillExpenseLine(dr, eUnallowable, "Unallowable", BillAddRq, UnallowableExpense)
                                    Else
                                        VendorCreditExpenseLine(dr, eUnallowable, "Unallowable", VendorCreditAddRq, UnallowableExpense)
                                    End If
                                End If
                            Else
                                If eUnallowable > 0 Then
                                    'if a vender credit, can your userid be a vendor
                                    If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                                        BillExpenseLine(dr, eUnallowable, "Unallowable", BillAddRq, UnallowableExpense)
                                    Else
                                        VendorCreditExpenseLine(dr, eUnallowable, "Unallowable", VendorCreditAddRq, UnallowableExpense)
                                    End If
                                End If
                            End If
                        Else
                            'Write the allowable expenses
                            'if a vender credit, can your userid be a vendor
                            If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                                BillExpenseLine(dr, ExpAmount, "Allowable", BillAddRq, UnallowableExpense)
                            Else
                                VendorCreditExpenseLine(dr, ExpAmount, "Allowable", VendorCreditAddRq, UnallowableExpense)
                            End If
                            If eTax > 0 Then
                                'if a vender credit, can your userid be a vendor
                                If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                                    BillExpenseLine(dr, eTax, "Tax", BillAddRq, UnallowableExpense)
                                Else
                                    VendorCreditExpenseLine(dr, eTax, "Tax", VendorCreditAddRq, UnallowableExpense)
                                End If
                            End If
                        End If
                    Else
                        'if a vender credit, can your userid be a vendor
                        If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                            BillExpenseLine(dr, Decimal.Subtract(eTotal, eTax), "Allowable", BillAddRq, UnallowableExpense)
                        Else
                            VendorCreditExpenseLine(dr, Decimal.Subtract(eTotal, eTax), "Allowable", VendorCreditAddRq, UnallowableExpense)
                        End If
                        'Write the tax item, if applicable
                        If eTax > 0 Then
                            'if a vender credit, can your userid be a vendor
                            If dr.GetValue(dr.GetOrdinal("ExpenseReportTotal")) >= 0 Then
                                BillExpenseLine(dr, eTax, "Tax", BillAddRq, UnallowableExpense)
                            Else
                                VendorCreditExpenseLine(dr, eTax, "Tax", VendorCreditAddRq, UnallowableExpense)
                            End If
                        End If
                    End If
                End If

                If UnallowableExpense Then
                    ' Card total for the report, later offset on its bill or credit. For travel
                    ' types 2 and 3, eTotal already holds TotalReceipts at this point.
                    TotalCCExpenseTabEntry = Decimal.Add(TotalCCExpenseTabEntry, If(eTotal = -1, ExpAmount, eTotal))
                    'One expense line for the expense report for the CC Charge offset
                    If ExpAmount >= 0 Then
                        CCardAddRq = QBInterface.requestMsgSet.AppendCreditCardChargeAddRq

                        If eTotal = -1 Then
                            CCExpenseLine(dr, ExpAmount, "Allowable", CCardAddRq)
                        Else
                            If dr.GetValue(dr.GetOrdinal("TravelTypeID")) = 2 Or dr.GetValue(dr.GetOrdinal("TravelTypeID")) = 3 Then
                                eTax = CDec(dr.GetValue(dr.GetOrdinal("TotalTax")))
                                eTotal = CDec(dr.GetValue(dr.GetOrdinal("TotalReceipts")))
                                Dim eUnallowable As Decimal = CDec(dr.GetValue(dr.GetOrdinal("Unallowable")))
                                If eUnallowable >= 0 Then
                                    ' The card charge splits the receipt total rather than using
                                    ' the entered Amount. TotalReceipts 120.00, TotalTax 10.00 and
                                    ' Unallowable 15.00 give lines of 95.00, 10.00 and 15.00,
                                    ' which add back to 120.00. The bill side gets the same three
                                    ' lines only when Amount equals 95.00.
                                    CCExpenseLine(dr, Decimal.Subtract(Decimal.Subtract(eTotal, eTax), eUnallowable), "Allowable", CCardAddRq)
                                    If eTax > 0 Then
                                        CCExpenseLine(dr, eTax, "Tax", CCardAddRq)
                                        If eUnallowable > 0 Then
                                            CCExpenseLine(dr, eUnallowable, "Unallowable", CCardAddRq)
                                        End If
                                    Else
                                        If eUnallowable > 0 Then
                                            CCExpenseLine(dr, eUnallowable, "Unallowable", CCardAddRq)
                                        End If
                                    End If
                                Else
                                    CCExpenseLine(dr, Decimal.Subtract(eTotal, eTax), "Allowable", CCardAddRq)
                                    If eTax > 0 Then
                                        CCExpenseLine(dr, eTax, "Tax", CCardAddRq)
                                    End If
                                End If
                            Else
                                CCExpenseLine(dr, eTotal, "Allowable", CCardAddRq)
                            End If
                        End If
                    Else
                        'One expense line for the expense report for the CC Charge offset
                        CCardCreditAddRq = QBInterface.requestMsgSet.AppendCreditCardCreditAddRq
                        If eTotal = -1 Then
                            CCCreditExpenseLine(dr, ExpAmount, "Allowable", CCardCreditAddRq, UnallowableExpense)
                        Else
                            eTax = CDec(dr.GetValue(dr.GetOrdinal("ReceiptTax")))
                            CCCreditExpenseLine(dr, eTotal, "Allowable", CCardCreditAddRq, UnallowableExpense)
                        End If
                        'end credit
                    End If
                End If

                PrevExpRptNbr = ExpRptNbr
            End While

            ' Flushes the card offset for the last report, which has no following report break to
            ' trigger it.
            If TotalCCExpenseTabEntry <> 0 Then
                If VendorCreditTotal >= 0 Then
                    BillExpenseCCOffset(BillAddRq, TotalCCExpenseTabEntry)
                Else
                    VendorCreditExpenseCCOffset(VendorCreditAddRq, TotalCCExpenseTabEntry)
                End If
            End If

            'One expense line for the expense report for the CC Charge offset
            If TotalForOffset > 0 Then
                VendorCreditExpenseLineForPayReimb(VendorCreditAddRq)
            End If

            'send the request once only to reduce connection time to QB
            xmlstring = QBInterface.requestMsgSet.ToXMLString
            QBInterface.requestMsgSet.Attributes.OnError = ENRqOnError.roeContinue
            ' All requests go in one round trip. Responses come back in request order, which
            ' SubQBError relies on to find the failing request by index.
            responseMsg = QBInterface.sessionManager.DoRequests(QBInterface.requestMsgSet)

            responseList = responseMsg.ResponseList

            rsMsg = responseMsg.ToXMLString
            rsMsg = Replace(rsMsg, vbLf, vbCrLf, 1, , CompareMethod.Text)
            If Not responseMsg Is Nothing Then
                'Save all the bills and expenses... 
                SubResponseExpense(responseList)
                ' Requests that succeeded in this batch are already in QuickBooks and their ids
                ' written back; throwing here does not undo them. Each helper clears Exception on
                ' entry, so it reflects only the last helper that ran, and InvalidExpenses is the
                ' flag that survives across responses.
                If Not (Exception Is Nothing) Or InvalidExpenses Then
                    'there were errors
                    ActionCancelled = EmpName & " expense reports did not send, check eFC Checkup messages for details."
                    Exception = New Exception(ActionCancelled)
                    Throw Exception
                End If
            End If

            QBInterface.requestMsgSet.ClearRequests()

        Catch ex As Exception
            ' Any failure, including a rejected expense, is reported to callers as a connection
            ' error, and ActionCancelled holds the message.
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            QBInterface.QBConnectError = True
            ActionCancelled = Exception.Message
        End Try
    End Sub
    Public Sub ORItemLine(dr As IDataReader, ExpAmount As Decimal, txntype As String, ORItemLineAddListElement2 As IORItemLineAdd, CCCharge As Boolean)
        'add bill line item for expense type.
        Dim sDesc2 As String = Nothing
        Dim sContractType As String

        ' Descriptions start with "(cc) " for card rows, then Purpose, then the receipt note. A
        ' null Receipt means no receipt.
        If CCCharge Then sDesc2 = "(cc) "
        If Not IsNothing(dr.GetValue(dr.GetOrdinal("Purpose"))) And Not IsDBNull(dr.GetValue(dr.GetOrdinal("Purpose"))) Then
            sDesc2 = sDesc2 & dr.GetValue(dr.GetOrdinal("Purpose"))
        End If
        sContractType = dr.GetString(dr.GetOrdinal("ContractType"))

        Select Case txntype
            Case "Allowable"
                If IsDBNull(dr.GetValue(dr.GetOrdinal("Receipt"))) Then
                    If IsDBNull(dr.GetValue(dr.GetOrdinal("TravelDesc"))) Then
                        ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(sDesc2 & "|No Receipt:")
                    Else
                        ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(sDesc2 & "|No Receipt: " & dr.GetValue(dr.GetOrdinal("TravelDesc")))
                    End If
                Else
                    If IsDBNull(dr.GetValue(dr.GetOrdinal("TravelDesc"))) Then
                        ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(sDesc2 & "|Receipt included")
                    Else
                        ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(sDesc2 & "|Receipt included |" & dr.GetValue(dr.GetOrdinal("TravelDesc")))
                    End If
                End If
                ORItemLineAddListElement2.ItemLineAdd.ItemRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("EIListID")))
            Case "Tax"
                If IsDBNull(dr.GetValue(dr.GetOrdinal("Receipt"))) Then
                    ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(txntype)
                Else
                    ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(txntype & " Receipt included ")
                End If
                ORItemLineAddListElement2.ItemLineAdd.ItemRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("EIListID")))
            Case "Unallowable"
                If sContractType = "LOC" Then
                    Dim UnallowableItemListID As String
                    UnallowableItemListID = GetUnallowableExpenseItem(dr.GetString(dr.GetOrdinal("TaskListID")), dr.GetInt32(dr.GetOrdinal("CostCenterID")))
                    ' When no unallowable item is found, the line keeps the expense item and its
                    ' description tells the user to change it by hand.
                    If UnallowableItemListID = "" Or IsNothing(UnallowableItemListID) Then
                        'orgetsales_item_get provides unallowable list item which is normally attached to all tasks, 
                        '   except eF Office Expense is not added to task internal
                        '   This issue has also been show for HT where an NE is change by a user to HT.
                        If IsDBNull(dr.GetValue(dr.GetOrdinal("Receipt"))) Then
                            ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(txntype & " | IMPORTANT: CHANGE TO AN UNALLOWABLE ITEM")
                        Else
                            ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(txntype & "|" & "Receipt(TOTAL $" & eTotal & ") IMPORTANT: CHANGE TO AN UNALLOWABLE ITEM")
                        End If
                        ORItemLineAddListElement2.ItemLineAdd.ItemRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("EIListID")))
                    Else
                        If IsDBNull(dr.GetValue(dr.GetOrdinal("Receipt"))) Then
                            ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(txntype)
                        Else
                            ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(txntype & "|" & "Receipt(TOTAL $" & eTotal & ")")
                        End If
                        ORItemLineAddListElement2.ItemLineAdd.ItemRef.ListID.SetValue(UnallowableItemListID)
                    End If
                Else
                    If IsDBNull(dr.GetValue(dr.GetOrdinal("Receipt"))) Then
                        ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(txntype)
                    Else
                        ORItemLineAddListElement2.ItemLineAdd.Desc.SetValue(txntype & "|" & "Receipt(TOTAL $" & eTotal & ")")
                    End If
                    ORItemLineAddListElement2.ItemLineAdd.ItemRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("EIListID")))
                End If
        End Select
        ORItemLineAddListElement2.ItemLineAdd.Amount.SetValue(ExpAmount)
        ORItemLineAddListElement2.ItemLineAdd.CustomerRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("TaskListID")))
        ' For travel type 3 the Allowable line also carries Quantity, with the Rate as Cost.
        If dr.GetValue(dr.GetOrdinal("TravelTypeID")) = 3 And txntype = "Allowable" Then
            If Not IsNothing(dr.GetValue(dr.GetOrdinal("Quantity"))) And Not IsDBNull(dr.GetValue(dr.GetOrdinal("Quantity"))) And Not IsDBNull(dr.GetValue(dr.GetOrdinal("Rate"))) Then
                Dim RateValue As Decimal
                RateValue = CDec(dr.GetValue(dr.GetOrdinal("Rate")))
                ORItemLineAddListElement2.ItemLineAdd.Quantity.SetValue(dr.GetValue(dr.GetOrdinal("Quantity")))
                ORItemLineAddListElement2.ItemLineAdd.Cost.SetValue(RateValue)
            End If
        End If

        ' Unallowable lines are always not billable. A BillableStatus of NotBillable, with or
        ' without a leading apostrophe, also counts.
        If txntype = "Unallowable" Or dr.GetValue(dr.GetOrdinal("BillableStatus")) = "'NotBillable" Or dr.GetValue(dr.GetOrdinal("BillableStatus")) = "NotBillable" Then
            ORItemLineAddListElement2.ItemLineAdd.BillableStatus.SetValue(ENBillableStatus.bsNotBillable)
        Else
            ORItemLineAddListElement2.ItemLineAdd.BillableStatus.SetValue(ENBillableStatus.bsBillable)
        End If
        ' The class ref is set only for a non-empty id other than the fixed SYSCLASS id.
        If dr.GetString(dr.GetOrdinal("ClassListID")) > "" And dr.GetString(dr.GetOrdinal("ClassListID")) <> "SYSCLASS0000000000000000000000000000" Then
            ORItemLineAddListElement2.ItemLineAdd.ClassRef.ListID.SetValue(dr.GetString(dr.GetOrdinal("ClassListID")))
        End If
        TXNReady = True
    End Sub
    Sub BillExpenseLine(rs As IDataReader, LineAmount As Decimal, txntype As String, BillAddRq As IBillAdd, ByVal CCCharge As Boolean)
        'Write the Credit header information.
        '10/02 Mod: Do not save the expense if it has been created as a QB Transaction
        If IsNothing(rs.GetValue(rs.GetOrdinal("TxnID"))) Or IsDBNull(rs.GetValue(rs.GetOrdinal("TxnID"))) Then
            'Save the transaction id and set Exported so that it is not loaded twice accidentally (these are errors that should be reported anyway)

            If txntype = "Allowable" And ExpRptNbr <> PrevExpRptNbr Then
                BillAddRq.VendorRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("VendorListID")))
                BillAddRq.TxnDate.SetValue(rs.GetDateTime(rs.GetOrdinal("WorkDate")))
                'The search in the reset component of the import looks for "eF Expense Web Report "
                ' and this text must also appear in the purge to eliminate the expense report
                ' data entry for invoices in the expense report that have been paid from
                ' processing as new input from the expense approval, it must also be used in the reset component.
                ' 
                ' As a result, the apostrophe can not be inserted if an approver has 
                ' entered an apostrophe when declining an invoice.
                '
                '08/02/21 fix error on send expenses is legacy data was



                BillAddRq.Memo.SetValue(rs.GetString(rs.GetOrdinal("ResetMsg")) & " eF Expense Web Report #" & ExpRptNbr)
                BillAddRq.RefNumber.SetValue(ExpRptNbr)
                BillAddRq.APAccountRef.ListID.SetValue(APAccountListID)

                PrevWorkDate = rs.GetDateTime(rs.GetOrdinal("WorkDate"))
            End If
            Dim ExpBillAddListElement2 As IORItemLineAdd = BillAddRq.ORItemLineAddList.Append
            'Write the debit lines from the expense report.
            ExpAmount = LineAmount

            ORItemLine(rs, ExpAmount, txntype, ExpBillAddListElement2, CCCharge)
            ' Only non-card lines count toward the offset, and only when reimburseviapayroll_adv
            ' is "1" and the reimbursement account is not "na". The running total is rounded to
            ' cents after each add, e.g. 100.00 plus 45.50 gives 145.50. The offset fields keep
            ' the vendor, date and report of the last counted line.
            If reimburseviapayroll_adv = "1" And ExpReimbursementAccount <> "na" Then
                If Not CCCharge Then
                    TotalForOffset = Math.Round(Decimal.Add(TotalForOffset, ExpAmount), 2)
                    OffSetVendorListID = rs.GetString(rs.GetOrdinal("VendorListID"))
                    OffSetWorkDate = rs.GetDateTime(rs.GetOrdinal("WorkDate"))
                    OffSetExpRptNbr = ExpRptNbr
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Worked example: a report with 200.00 of non-card lines and a 50.00 card line has item lines
    ''' of 250.00 and this expense line of -50.00, so the bill totals 200.00. The card charge posts
    ''' the 50.00 to the same reimbursement account.
    ''' </summary>
    Sub BillExpenseCCOffset(BillAddRq As IBillAdd, TotalCCExpenseTabEntry As Decimal)
        'Write the Credit offset for the expense.
        '10/02 Mod: Do not save the expense if it has been created as a QB Transaction
        TotalCCExpenseTabEntry = Decimal.Multiply(TotalCCExpenseTabEntry, -1)
        Dim ExpBillAddListElement1 As IExpenseLineAdd = BillAddRq.ExpenseLineAddList.Append
        ExpBillAddListElement1.Memo.SetValue("Expense report offset for credit card charges.")
        ExpBillAddListElement1.AccountRef.ListID.SetValue(ExpReimbursementAccount)
        'Write the Debit offset for the sum of the expenses.
        ExpBillAddListElement1.Amount.SetValue(TotalCCExpenseTabEntry)
    End Sub
    ''' <summary>
    ''' Unlike the bill offset, the total keeps its sign here, so a card total of -50.00 gives an
    ''' expense line of -50.00.
    ''' </summary>
    Sub VendorCreditExpenseCCOffset(VendorCreditAddRq As IVendorCreditAdd, TotalCCExpenseTabEntry As Decimal)
        'Write the credit offset for the entire expense report.
        '10/02 Mod: Do not save the expense if it has been created as a QB Transaction
        TotalCCExpenseTabEntry = TotalCCExpenseTabEntry
        Dim ExpBillCreditAddListElement1 As IExpenseLineAdd = VendorCreditAddRq.ExpenseLineAddList.Append
        ExpBillCreditAddListElement1.Memo.SetValue("Expense report offset for credit card credits.")
        ExpBillCreditAddListElement1.AccountRef.ListID.SetValue(ExpReimbursementAccount)
        'Write the credit offset for the sum of the credits.
        ExpBillCreditAddListElement1.Amount.SetValue(TotalCCExpenseTabEntry)
    End Sub
    ''' <summary>
    ''' Vendor credit lines carry the negated amount, so a report line of -25.00 becomes a credit
    ''' line of 25.00. TotalForOffset accumulates the negated value too.
    ''' </summary>
    Sub VendorCreditExpenseLine(rs As IDataReader, LineAmount As Decimal, txntype As String, VendorCreditAddRq As IVendorCreditAdd, ByVal CCCharge As Boolean)
        'Write the Debit lines from the expense report.
        '10/02 Mod: Do not save the expense if it has been created as a QB Transaction
        If IsNothing(rs.GetValue(rs.GetOrdinal("TxnID"))) Or IsDBNull(rs.GetValue(rs.GetOrdinal("TxnID"))) Then
            'Save the transaction id and set Exported so that it is not loaded twice accidentally (these are errors that should be reported anyway)

            If txntype = "Allowable" And ExpRptNbr <> PrevExpRptNbr Then
                VendorCreditAddRq.VendorRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("VendorListID")))
                VendorCreditAddRq.TxnDate.SetValue(rs.GetDateTime(rs.GetOrdinal("WorkDate")))
                VendorCreditAddRq.Memo.SetValue(rs.GetString(rs.GetOrdinal("ResetMsg")) & " eF Expense Web Report #" & ExpRptNbr)
                VendorCreditAddRq.RefNumber.SetValue(ExpRptNbr)
                VendorCreditAddRq.APAccountRef.ListID.SetValue(APAccountListID)

                PrevWorkDate = rs.GetDateTime(rs.GetOrdinal("WorkDate"))
            End If
            Dim ExpBillCreditAddListElement2 As IORItemLineAdd = VendorCreditAddRq.ORItemLineAddList.Append

            'Write the Credit lines from the credit card.
            ExpAmount = Decimal.Multiply(LineAmount, -1)

            ORItemLine(rs, ExpAmount, txntype, ExpBillCreditAddListElement2, CCCharge)
            If reimburseviapayroll_adv = "1" And ExpReimbursementAccount <> "na" Then
                If Not CCCharge Then
                    TotalForOffset = Math.Round(Decimal.Add(TotalForOffset, ExpAmount), 2)
                    OffSetVendorListID = rs.GetString(rs.GetOrdinal("VendorListID"))
                    OffSetWorkDate = rs.GetDateTime(rs.GetOrdinal("WorkDate"))
                    OffSetExpRptNbr = ExpRptNbr
                End If
            End If

        End If
    End Sub
    ''' <summary>
    ''' The argument is replaced at once, so this always appends a new vendor credit holding one
    ''' expense line for TotalForOffset against the reimbursement account. It has no item line, so
    ''' the ORItemLineRetList check in SubInterpretBillResponse skips it and nothing is written
    ''' back. The date round-trips through a string in the current culture.
    ''' </summary>
    Sub VendorCreditExpenseLineForPayReimb(VendorCreditAddRq As IVendorCreditAdd)
        VendorCreditAddRq = QBInterface.requestMsgSet.AppendVendorCreditAddRq
        VendorCreditAddRq.VendorRef.ListID.SetValue(OffSetVendorListID)
        VendorCreditAddRq.TxnDate.SetValue(CDate(OffSetWorkDate))
        VendorCreditAddRq.Memo.SetValue("eF Expense Web Report #" & OffSetExpRptNbr)
        VendorCreditAddRq.RefNumber.SetValue(PrevExpRptNbr)
        VendorCreditAddRq.APAccountRef.ListID.SetValue(APAccountListID)

        Dim ExpBillCreditAddListElement2 As IExpenseLineAdd = VendorCreditAddRq.ExpenseLineAddList.Append

        ExpBillCreditAddListElement2.Memo.SetValue("Expense report offset for travel adv or payroll reimburse.")
        ExpBillCreditAddListElement2.AccountRef.ListID.SetValue(ExpReimbursementAccount)


        ExpBillCreditAddListElement2.Amount.SetValue(TotalForOffset)
    End Sub
    ''' <summary>
    ''' Returns the EListID of the last row the procedure yields. It returns an empty string when
    ''' there is none or the call fails, and callers treat that as no unallowable item.
    ''' </summary>
    Private Function GetUnallowableExpenseItem(TaskListID As String, CostCenterID As Integer) As String
        Exception = Nothing

        GetUnallowableExpenseItem = ""
        Try
            Dim parms As New parms
            Dim drU As IDataReader
            With parms
                .Add(New parm("TaskListID", SqlDbType.NVarChar, TaskListID))
                .Add(New parm("CostCenterID", SqlDbType.Int, CostCenterID))
            End With
            drU = eFAACT.GetData(DBName, "ef_expenseitem_unallowable_get", parms)

            Do While drU.Read = True
                GetUnallowableExpenseItem = drU.GetString(drU.GetOrdinal("EListID"))
            Loop

        Catch ex As Exception
            GetUnallowableExpenseItem = ""
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Function
    ''' <summary>
    ''' Each call rewrites the header from the same row and appends one expense line. The card
    ''' account from CreditAccountListID is the charged account, and the reimbursement account takes
    ''' the line. A missing Purpose becomes a fixed memo.
    ''' </summary>
    Sub CCExpenseLine(rs As IDataReader, LineAmount As Decimal, txntype As String, ByVal CCardAddRq As ICreditCardChargeAdd)
        'Write the Credit header information.
        '10/02 Mod: Do not save the expense if it has been created as a QB Transaction
        If IsNothing(rs.GetValue(rs.GetOrdinal("TxnID"))) Or IsDBNull(rs.GetValue(rs.GetOrdinal("TxnID"))) Then
            'Save the transaction id and set Exported so that it is not loaded twice accidentally (these are errors that should be reported anyway)
            Dim Purpose As String = Nothing
            If IsNothing(rs.GetValue(rs.GetOrdinal("Purpose"))) Or IsDBNull(rs.GetValue(rs.GetOrdinal("Purpose"))) Then
                Purpose = "Vendor not entered in cc charge description."
            Else
                Purpose = rs.GetValue(rs.GetOrdinal("Purpose"))
            End If

            CCardAddRq.PayeeEntityRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("VendorListID")))
            CCardAddRq.TxnDate.SetValue(rs.GetDateTime(rs.GetOrdinal("WorkDate")))
            CCardAddRq.Memo.SetValue(Purpose)
            CCardAddRq.RefNumber.SetValue(ExpRptNbr)
            CCardAddRq.AccountRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("CreditAccountListID")))
            PrevWorkDate = rs.GetDateTime(rs.GetOrdinal("WorkDate"))

            'Write the debit lines from the expense report.
            Dim ExpAmount As Decimal = LineAmount
            Dim CCardAddListElement1 As IExpenseLineAdd = CCardAddRq.ExpenseLineAddList.Append
            CCardAddListElement1.Memo.SetValue(rs.GetString(rs.GetOrdinal("ResetMsg")) & " eF Expense Rpt #" & ExpRptNbr & " (" & txntype & ")")
            'Write the Debit offset for the sum of the expenses.
            CCardAddListElement1.AccountRef.ListID.SetValue(ExpReimbursementAccount)
            CCardAddListElement1.Amount.SetValue(ExpAmount)
        End If
    End Sub
    ''' <summary>
    ''' The amount is negated, so a receipt total of -40.00 posts a 40.00 credit line. Unlike the
    ''' charge line, this memo has no ResetMsg prefix.
    ''' </summary>
    Sub CCCreditExpenseLine(rs As IDataReader, LineAmount As Decimal, txntype As String, ByVal CCardCreditAddRq As ICreditCardCreditAdd, ByVal CCCharge As Boolean)
        'Credit cards can be set for negative amounts and will be handled in the normal manner to offset the
        'charges.
        'Write the Credit header information.
        '10/02 Mod: Do not save the expense if it has been created as a QB Transaction
        If IsNothing(rs.GetValue(rs.GetOrdinal("TxnID"))) Or IsDBNull(rs.GetValue(rs.GetOrdinal("TxnID"))) Then
            'Save the transaction id and set Exported so that it is not loaded twice accidentally (these are errors that should be reported anyway)
            Dim Purpose As String = Nothing
            If IsNothing(rs.GetValue(rs.GetOrdinal("Purpose"))) Or IsDBNull(rs.GetValue(rs.GetOrdinal("Purpose"))) Then
                Purpose = "Vendor not entered in cc charge description."
            Else
                Purpose = rs.GetValue(rs.GetOrdinal("Purpose"))
            End If
            CCardCreditAddRq.PayeeEntityRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("VendorListID")))
            CCardCreditAddRq.TxnDate.SetValue(rs.GetDateTime(rs.GetOrdinal("WorkDate")))
            CCardCreditAddRq.Memo.SetValue(Purpose)
            CCardCreditAddRq.RefNumber.SetValue(ExpRptNbr)
            CCardCreditAddRq.AccountRef.ListID.SetValue(rs.GetString(rs.GetOrdinal("CreditAccountListID")))
            PrevWorkDate = rs.GetDateTime(rs.GetOrdinal("WorkDate"))
            Dim ExpAmount As Decimal = Decimal.Multiply(LineAmount, -1)
            Dim CCardCreditAddListElement1 As IExpenseLineAdd = CCardCreditAddRq.ExpenseLineAddList.Append
            CCardCreditAddListElement1.Memo.SetValue("eF Expense Rpt #" & ExpRptNbr & " (" & txntype & ")")
            'Write the Debit offset for the sum of the expenses.
            CCardCreditAddListElement1.AccountRef.ListID.SetValue(ExpReimbursementAccount)
            CCardCreditAddListElement1.Amount.SetValue(ExpAmount)
        End If
    End Sub
    Sub SubResponseExpense(responseList As IResponseList)
        Exception = Nothing
        Try
            Dim responseValue As Integer
            Dim response As IResponse
            'Check the response to discover if the add customer call succeeded.
            Dim responseType As String
            Dim responseComponent As String
            Dim responseSeverity As Integer
            Dim responseMessage As String
            Dim responseAction As String
            responseType = "TimeTrack"
            responseComponent = "Employee"
            responseSeverity = 10
            InvalidExpenses = False
            'Write all responses to the response list and communicate with the user.
            For responseValue = 0 To responseList.Count - 1
                'Check each error 
                'If the error has to do with the date in QuickBooks, the error will have to be fixed, and the
                'process will have to be resumed, so the run is marked invalid
                'and returns an error back to the calling menu item.
                response = responseList.GetAt(responseValue)
                ' The loop goes on after this response, so ids of later successful requests are
                ' still written back in this run.
                If response.StatusCode = 3171 Or response.StatusCode = 3161 Then
                    responseMessage = "Expense report has been entered with a date that is on or before the QuickBooks closing date of the company."
                    responseAction = "In QuickBooks, remove the password for editing transactions on or before the closing date, then try again."
                    Dim parms As New parms
                    Dim drU As IDataReader
                    With parms
                        .Add(New parm("MsgDate", SqlDbType.DateTime, Now))
                        .Add(New parm("MsgType", SqlDbType.NVarChar, responseType))
                        .Add(New parm("MsgText", SqlDbType.NVarChar, responseMessage))
                        .Add(New parm("MsgAction", SqlDbType.NVarChar, responseAction))
                        .Add(New parm("MsgSeverity", SqlDbType.SmallInt, responseSeverity))
                        .Add(New parm("MsgComponent", SqlDbType.NVarChar, responseComponent))
                        .Add(New parm("MsgRead", SqlDbType.Bit, True))
                        .Add(New parm("MsgFrom", SqlDbType.NVarChar, "Admin"))
                        .Add(New parm("MsgSubject", SqlDbType.NVarChar, "Send Hours Error"))
                        .Add(New parm("MsgUserID", SqlDbType.NVarChar, "Admin"))
                    End With
                    drU = eFAACT.GetData(DBName, "ef_efmessage_insert", parms)
                    InvalidExpenses = True
                ElseIf QBInterface.sessionManager.IsErrorRecoveryInfo And response.StatusSeverity = "ERROR" Or response.StatusCode <> 0 Then 'attempt to catch and NO object info
                    SubQBError(responseValue, response.StatusMessage, response.StatusCode)
                    If DeletedQBExpense = False Then
                        InvalidExpenses = True
                    End If
                Else
                    'Is the transaction an Invoice or a Credit
                    SubInterpretBillResponse(EmployeeListID, response)
                End If
            Next responseValue
            ' Error recovery info is cleared at the end of every run, so the next run starts
            ' without it.
            If QBInterface.sessionManager.IsErrorRecoveryInfo Then QBInterface.sessionManager.ClearErrorRecovery()
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            If QBInterface.sessionManager.IsErrorRecoveryInfo Then QBInterface.sessionManager.ClearErrorRecovery()
        End Try
    End Sub
    ''' <summary>
    ''' Writes the new TxnID back, keyed by employee plus the task, item and date of the first item
    ''' line; other lines of the same document are not used as keys. Only bill and vendor credit
    ''' adds are handled, so card charge and credit responses change nothing here.
    ''' </summary>
    Public Sub SubInterpretBillResponse(EmployeeListID As String, ByVal Response As IResponse)
        'SUBROUTINE: A SUBROUTINE gets called when it wants to do something. A function gets called when it
        'wants to return some kind of data or other values.
        Exception = Nothing
        Try
            Dim BillRet As IBillRet
            Dim VendorCreditRet As IVendorCreditRet
            Dim ORItemLineRet As IORItemLineRet
            If Response.Type.GetAsString = "BillAddRs" Then
                BillRet = CType(Response.Detail, IBillRet)
                ORItemLineRet = BillRet.ORItemLineRetList.GetAt(0)
                If ORItemLineRet.ItemLineRet IsNot Nothing Then
                    If BillRet.TxnID IsNot Nothing Then
                        Dim parms As New parms
                        Dim drU As IDataReader
                        With parms
                            .Add(New parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))
                            .Add(New parm("TaskListID", SqlDbType.NVarChar, ORItemLineRet.ItemLineRet.CustomerRef.ListID.GetValue))
                            .Add(New parm("EIListID", SqlDbType.NVarChar, ORItemLineRet.ItemLineRet.ItemRef.ListID.GetValue))
                            .Add(New parm("WorkDate", SqlDbType.DateTime, BillRet.TxnDate.GetValue))
                            .Add(New parm("Exported", SqlDbType.NVarChar, "yes"))
                            .Add(New parm("DateLastExport", SqlDbType.DateTime, Now))
                            .Add(New parm("TxnId", SqlDbType.NVarChar, BillRet.TxnID.GetValue))
                            .Add(New parm("ExportedForJE", SqlDbType.NVarChar, ExportedForJE))
                        End With
                        drU = eFAACT.GetData(DBName, "efs_UPDUserBillTXNID", parms)
                    End If
                End If
            ElseIf Response.Type.GetAsString = "VendorCreditAddRs" Then
                VendorCreditRet = CType(Response.Detail, IVendorCreditRet)
                If VendorCreditRet.ORItemLineRetList IsNot Nothing Then
                    ORItemLineRet = VendorCreditRet.ORItemLineRetList.GetAt(0)
                    If ORItemLineRet.ItemLineRet IsNot Nothing Then
                        If VendorCreditRet.TxnID IsNot Nothing Then
                            Dim parms As New parms
                            Dim drU As IDataReader
                            With parms
                                .Add(New parm("EmployeeListID", SqlDbType.NVarChar, EmployeeListID))
                                .Add(New parm("TaskListID", SqlDbType.NVarChar, ORItemLineRet.ItemLineRet.CustomerRef.ListID.GetValue))
                                .Add(New parm("EIListID", SqlDbType.NVarChar, ORItemLineRet.ItemLineRet.ItemRef.ListID.GetValue))
                                .Add(New parm("WorkDate", SqlDbType.DateTime, VendorCreditRet.TxnDate.GetValue))
                                .Add(New parm("Exported", SqlDbType.NVarChar, "yes"))
                                .Add(New parm("DateLastExport", SqlDbType.DateTime, Now))
                                .Add(New parm("TxnId", SqlDbType.NVarChar, VendorCreditRet.TxnID.GetValue))
                                .Add(New parm("ExportedForJE", SqlDbType.NVarChar, ExportedForJE))
                            End With
                            drU = eFAACT.GetData(DBName, "efs_UPDUserBillTXNID", parms)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Exception = ex
            InvalidExpenses = True
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub
    Public Sub SubQBError(RNbr As Integer, StatusMsg As String, StatusCode As Integer)
        'catch unknown error
        Exception = Nothing

        Try
            Dim InvoiceDescription As String
            Dim sErrNbr As String
            Dim sErrorMsg As String = Nothing
            Dim RefNum As String = Nothing
            Dim sUserMsg As String = Nothing

            Dim requestMsgSet As IMsgSetRequest
            Dim BillAddRq As IBillAdd
            Dim CCardAddRq As ICreditCardChargeAdd

            Dim ExpBillAddListElement1 As IORItemLineAdd
            Dim ExpCCardAddListElement1 As IExpenseLineAdd

            ' RNbr indexes the saved request set because responses come back in the same order as
            ' the requests.
            If QBInterface.sessionManager.GetSavedMsgSetRequest.RequestList IsNot Nothing Then
                requestMsgSet = QBInterface.sessionManager.GetSavedMsgSetRequest

                If UCase(requestMsgSet.RequestList.GetAt(RNbr).Detail.Type.GetAsString) = "BILLADD" Then
                    'Results of an Add BillAdd request.
                    BillAddRq = CType(requestMsgSet.RequestList.GetAt(RNbr).Detail, IBillAdd)
                    ExpBillAddListElement1 = BillAddRq.ORItemLineAddList.GetAt(0)
                    'This section create messages to the user and takes action for the errors in the BILLADD message.
                    InvoiceDescription = "QuickBooks rejected expense FOR " & EmpName
                    'Complete the message that displays the invoice that caused the failure.
                    DeletedQBExpense = False
                    If Not BillAddRq Is Nothing Then
                        If Not BillAddRq.TxnDate Is Nothing Then
                            InvoiceDescription &= " DATE: " & BillAddRq.TxnDate.GetValue
                        End If
                        If Not ExpBillAddListElement1.ItemLineAdd.Amount Is Nothing Then
                            InvoiceDescription &= " AMT: " & ExpBillAddListElement1.ItemLineAdd.Amount.GetValue
                        End If
                    End If
                    sErrorMsg = StatusMsg & ": Validate Expense components including UNAllowable Item when applicable."
                    ' Descriptions are cut to 128 characters.
                    If Len(InvoiceDescription) > 128 Then InvoiceDescription = Left(InvoiceDescription, 128)

                    sUserMsg = InvoiceDescription
                    'write to event log too 
                    Select Case StatusCode
                        Case 3340
                            sErrorMsg = "Reset the QuickBooks connection. Close QuickBooks and eFAACT, then retry Send Hours. Some environments may require a PC reboot."
                        Case 3140
                            sErrorMsg = "Ensure all eF Authorization components exist in your QuickBooks file. Send eF Diagnostics (eF Nav > Tools > Diagnostics) for further assistance."
                        Case Else
                            sErrorMsg = "QuickBooks msg:  " & StatusMsg & " " & CStr(StatusCode)
                    End Select
                    SubLogEvent(InvoiceDescription & StatusMsg, StatusCode, "QB", "")

                ElseIf UCase(requestMsgSet.RequestList.GetAt(RNbr).Detail.Type.GetAsString) = "CreditCardChargeAdd" Then
                    CCardAddRq = CType(requestMsgSet.RequestList.GetAt(RNbr).Detail, ICreditCardChargeAdd)
                    ExpCCardAddListElement1 = CCardAddRq.ExpenseLineAddList.GetAt(0)
                    InvoiceDescription = "QuickBooks rejected expense FOR " & EmpName
                    'Complete the message that displays the invoice that caused the failure.
                    DeletedQBExpense = False
                    If Not CCardAddRq Is Nothing Then

                        If Not CCardAddRq.TxnDate Is Nothing Then
                            InvoiceDescription &= " DATE: " & CCardAddRq.TxnDate.GetValue
                        End If
                        If Not ExpCCardAddListElement1.Amount Is Nothing Then
                            InvoiceDescription &= " AMT: " & ExpCCardAddListElement1.Amount.GetValue
                        End If
                    End If
                    sErrorMsg = StatusMsg & ": Validate Expense components including UNAllowable Item when applicable."
                    If Len(InvoiceDescription) > 128 Then InvoiceDescription = Left(InvoiceDescription, 128)

                    sUserMsg = InvoiceDescription

                    Select Case StatusCode
                        Case 3340
                            sErrorMsg = "Reset the QuickBooks connection. Close QuickBooks and eFAACT, then retry Send Hours. Some environments may require a PC reboot."
                        Case 3140
                            sErrorMsg = "Ensure all eF Authorization components exist in your QuickBooks file. Send eF Diagnostics (eF Nav > Tools > Diagnostics) for further assistance."
                        Case Else
                            sErrorMsg = "Expense Rpt: " & RNbr & " QuickBooks msg:  " & StatusMsg & " " & CStr(StatusCode)
                    End Select
                    SubLogEvent(InvoiceDescription & StatusMsg, StatusCode, "QB", "")

                Else
                    sErrNbr = requestMsgSet.RequestList.GetAt(RNbr).Detail.Type.GetAsString
                    'Results of some other Response.
                    sUserMsg = "QuickBooks error: " & StatusMsg
                    sErrorMsg = "Employee: " & EmpName
                    DeletedQBExpense = False
                End If
            End If
            InvalidExpenses = True
            ' RefNum stays Nothing and fills the MsgDate slot, so the message is stamped with Now.
            InsertMessage(EmpName, RefNum, sUserMsg, sErrorMsg)
            'Write to the session log
            SubLogEvent(StatusMsg, StatusCode, "QB", "")
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
            If QBInterface.sessionManager.IsErrorRecoveryInfo Then QBInterface.sessionManager.ClearErrorRecovery()
        End Try
    End Sub
    Private Sub InsertMessage(ByVal EmpName As String, MsgDate As String, MsgText As String, MsgAction As String)
        Exception = Nothing

        Try
            'Put the error into the system messages table to be displayed along with other system export error messages.
            If IsNothing(MsgDate) Then MsgDate = Now

            Dim sp As New parms
            Dim dr As IDataReader
            With sp
                .Add(New parm("MsgDate", SqlDbType.DateTime, MsgDate))
                .Add(New parm("MsgType", SqlDbType.NVarChar, "ExpenseWeb"))
                .Add(New parm("MsgText", SqlDbType.NVarChar, MsgText))
                .Add(New parm("MsgAction", SqlDbType.NVarChar, MsgAction))
                .Add(New parm("MsgSeverity", SqlDbType.SmallInt, 99))
                .Add(New parm("MsgComponent", SqlDbType.NVarChar, "Send Hours"))
                .Add(New parm("MsgRead", SqlDbType.Bit, True))
                .Add(New parm("MsgFrom", SqlDbType.NVarChar, "SYS000000000000000000000000000000000"))
                .Add(New parm("MsgSubject", SqlDbType.NVarChar, "Send Expenses"))
                .Add(New parm("MsgUserID", SqlDbType.NVarChar, "exampleuser"))
                .Add(New parm("MsgEntity", SqlDbType.NVarChar, EmpName))
            End With
            dr = eFAACT.GetData(DBName, "ef_efmessage_insert", sp)
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", False, True)
        End Try
    End Sub
    ''' <summary>
    ''' True when the procedure returns at least one row; an empty result gives False. Rows are only
    ''' counted, not read.
    ''' </summary>
    Public Function CCAuthorized() As Boolean
        CCAuthorized = False
        Dim parms As New parms
        Dim drcc As IDataReader = eFAACT.GetData(DBName, "ef_paymentmethod_credit_get", parms)
        Dim CtrCC As Integer = 0
        Do While drcc.Read = True
            CtrCC += 1
        Loop
        If CtrCC > 0 Then
            CCAuthorized = True
        End If
    End Function
End Class
