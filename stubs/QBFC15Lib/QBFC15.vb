' QuickBooks stand-in: the rest of the QBFC15Lib declarations that part 002 uses (QBFC13.vb holds
' the first slice). Called members only; QBNode answers them all.
Namespace Global.QBFC15Lib

Public Interface IAccountListFilter
    Inherits IQBBase
    ReadOnly Property ActiveStatus As IQBENActiveStatusType
End Interface

Public Interface IAccountQuery
    Inherits IQBBase
    ReadOnly Property ORAccountListQuery As IORAccountListQuery
    ReadOnly Property IncludeRetElementList As IBSTRList
End Interface

Public Interface IAttributes
    Property OnError As ENRqOnError
End Interface

Public Interface IBSTRList
    Inherits IQBBase
    Sub Add(val As String)
End Interface

Public Interface IBasicPropertyType
End Interface

Public Interface IBillAdd
    Inherits IQBBase
    ReadOnly Property VendorRef As IQBBaseRef
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property Memo As IQBStringType
    ReadOnly Property RefNumber As IQBStringType
    ReadOnly Property APAccountRef As IQBBaseRef
    ReadOnly Property ORItemLineAddList As IORItemLineAddList
    ReadOnly Property ExpenseLineAddList As IExpenseLineAddList
End Interface

Public Interface IBillFilter
    Inherits IQBBase
    ReadOnly Property ORDateRangeFilter As IORDateRangeFilter
End Interface

Public Interface IBillQuery
    Inherits IQBBase
    ReadOnly Property ORBillQuery As IORBillQuery
    ReadOnly Property IncludeLineItems As IQBBoolType
End Interface

Public Interface IBillRet
    Inherits IQBBase
    ReadOnly Property ORItemLineRetList As IORItemLineRetList
    ReadOnly Property TxnID As IQBIDType
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property VendorRef As IQBBaseRef
End Interface

Public Interface IChargeFilter
    Inherits IQBBase
    ReadOnly Property ORDateRangeFilter As IORDateRangeFilter
End Interface

Public Interface IChargeQuery
    Inherits IQBBase
    ReadOnly Property ORChargeTxnQuery As IORChargeTxnQuery
End Interface

Public Interface ICheckQuery
    Inherits IQBBase
    ReadOnly Property ORTxnQuery As IORTxnQuery
    ReadOnly Property IncludeLineItems As IQBBoolType
End Interface

Public Interface IClassQuery
    Inherits IQBBase
    ReadOnly Property ORListQuery As IORListQuery
End Interface

Public Interface IColData
    Inherits IQBBase
    ReadOnly Property value As IQBStringType
End Interface

Public Interface IColDataList
    Inherits IQBBase
    ReadOnly Property Count As Integer
    Function GetAt(index As Integer) As IColData
End Interface

Public Interface IColDesc
    Inherits IQBBase
    ReadOnly Property ColTitleList As IColTitleList
End Interface

Public Interface IColDescList
    Inherits IQBBase
    Function GetAt(index As Integer) As IColDesc
End Interface

Public Interface IColTitle
    Inherits IQBBase
    ReadOnly Property value As IQBStringType
End Interface

Public Interface IColTitleList
    Inherits IQBBase
    Function GetAt(index As Integer) As IColTitle
End Interface

Public Interface ICompanyActivityRet
    Inherits IQBBase
    ReadOnly Property LastRestoreTime As IQBDateTimeType
End Interface

Public Interface ICompanyQuery
    Inherits IQBBase
End Interface

Public Interface ICompanyRet
    Inherits IQBBase
    ReadOnly Property EIN As IQBStringType
    ReadOnly Property CompanyName As IQBStringType
End Interface

Public Interface ICreditCardChargeAdd
    Inherits IQBBase
    ReadOnly Property PayeeEntityRef As IQBBaseRef
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property Memo As IQBStringType
    ReadOnly Property RefNumber As IQBStringType
    ReadOnly Property AccountRef As IQBBaseRef
    ReadOnly Property ExpenseLineAddList As IExpenseLineAddList
    ReadOnly Property ORItemLineAddList As IORItemLineAddList
End Interface

Public Interface ICreditCardChargeQuery
    Inherits IQBBase
    ReadOnly Property ORTxnQuery As IORTxnQuery
    ReadOnly Property IncludeLineItems As IQBBoolType
End Interface

Public Interface ICreditCardCreditAdd
    Inherits IQBBase
    ReadOnly Property PayeeEntityRef As IQBBaseRef
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property Memo As IQBStringType
    ReadOnly Property RefNumber As IQBStringType
    ReadOnly Property AccountRef As IQBBaseRef
    ReadOnly Property ExpenseLineAddList As IExpenseLineAddList
End Interface

Public Interface ICreditCardCreditQuery
    Inherits IQBBase
    ReadOnly Property ORTxnQuery As IORTxnQuery
    ReadOnly Property IncludeLineItems As IQBBoolType
End Interface

Public Interface ICustomerListFilter
    Inherits IQBBase
    ReadOnly Property ActiveStatus As IQBENActiveStatusType
End Interface

Public Interface ICustomerQuery
    Inherits IQBBase
    ReadOnly Property ORCustomerListQuery As IORCustomerListQuery
    ReadOnly Property IncludeRetElementList As IBSTRList
End Interface

Public Interface IDataRow
    Inherits IQBBase
    ReadOnly Property RowData As IRowData
    ReadOnly Property ColDataList As IColDataList
End Interface

Public Interface IDepositFilter
    Inherits IQBBase
    ReadOnly Property ORDateRangeFilter As IORDateRangeFilter
End Interface

Public Interface IDepositQuery
    Inherits IQBBase
    ReadOnly Property ORDepositQuery As IORDepositQuery
    ReadOnly Property IncludeLineItems As IQBBoolType
End Interface

Public Interface IENIncludeColumnList
    Inherits IQBBase
    Sub Add(val As ENIncludeColumn)
End Interface

Public Interface IEmployeeAdd
    Inherits IQBBase
    ReadOnly Property Name As IQBStringType
    ReadOnly Property FirstName As IQBStringType
    ReadOnly Property MiddleName As IQBStringType
    ReadOnly Property LastName As IQBStringType
    ReadOnly Property HiredDate As IQBDateType
    ReadOnly Property ReleasedDate As IQBDateType
    ReadOnly Property SSN As IQBStringType
    ReadOnly Property Mobile As IQBStringType
    ReadOnly Property IsActive As IQBBoolType
End Interface

Public Interface IEmployeeMod
    Inherits IQBBase
    ReadOnly Property ListID As IQBIDType
    ReadOnly Property EditSequence As IQBStringType
    ReadOnly Property EmployeePayrollInfoMod As IEmployeePayrollInfoMod
    ReadOnly Property IncludeRetElementList As IBSTRList
    ReadOnly Property Name As IQBStringType
    ReadOnly Property FirstName As IQBStringType
    ReadOnly Property MiddleName As IQBStringType
    ReadOnly Property LastName As IQBStringType
    ReadOnly Property HiredDate As IQBDateType
    ReadOnly Property ReleasedDate As IQBDateType
    ReadOnly Property SSN As IQBStringType
    ReadOnly Property Mobile As IQBStringType
    ReadOnly Property IsActive As IQBBoolType
End Interface

Public Interface IEmployeePayrollInfoMod
    Inherits IQBBase
    ReadOnly Property VacationHours As IVacationHours
End Interface

Public Interface IEmployeeQuery
    Inherits IQBBase
    ReadOnly Property ORListQuery As IORListQuery
    ReadOnly Property IncludeRetElementList As IBSTRList
End Interface

Public Interface IEmployeeRet
    Inherits IQBBase
    ReadOnly Property ListID As IQBIDType
    ReadOnly Property EditSequence As IQBStringType
    ReadOnly Property LastName As IQBStringType
    ReadOnly Property FirstName As IQBStringType
End Interface

Public Interface IEmployeeRetList
    Inherits IQBBase
    Function GetAt(index As Integer) As IEmployeeRet
End Interface

Public Interface IExpenseLineAdd
    Inherits IQBBase
    ReadOnly Property Memo As IQBStringType
    ReadOnly Property AccountRef As IQBBaseRef
    ReadOnly Property Amount As IQBAmountType
End Interface

Public Interface IExpenseLineAddList
    Inherits IQBBase
    Function Append() As IExpenseLineAdd
    Function GetAt(index As Integer) As IExpenseLineAdd
End Interface

Public Interface IGeneralSummaryReportQuery
    Inherits IQBBase
    ReadOnly Property GeneralSummaryReportType As IQBENGeneralSummaryReportTypeType
    ReadOnly Property ORReportPeriod As IORReportPeriod
    ReadOnly Property SummarizeColumnsBy As IQBENSummarizeColumnsByType
    ReadOnly Property ReturnRows As IQBENReturnRowsType
End Interface

Public Interface IHostQuery
    Inherits IQBBase
End Interface

Public Interface IHostRet
    Inherits IQBBase
    ReadOnly Property MajorVersion As IQBStringType
End Interface

Public Interface IInvoiceAdd
    Inherits IQBBase
    ReadOnly Property CustomerRef As IQBBaseRef
    ReadOnly Property ARAccountRef As IQBBaseRef
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property RefNumber As IQBStringType
    ReadOnly Property IsToBePrinted As IQBBoolType
    ReadOnly Property Memo As IQBStringType
    ReadOnly Property ORInvoiceLineAddList As IORInvoiceLineAddList
End Interface

Public Interface IInvoiceLineAdd
    Inherits IQBBase
    ReadOnly Property ItemRef As IQBBaseRef
    ReadOnly Property Desc As IQBStringType
    ReadOnly Property Quantity As IQBQuanType
    ReadOnly Property ServiceDate As IQBDateType
    ReadOnly Property Amount As IQBAmountType
End Interface

Public Interface IInvoiceRet
    Inherits IQBBase
    ReadOnly Property TxnID As IQBIDType
    ReadOnly Property TimeCreated As IQBDateTimeType
    ReadOnly Property TimeModified As IQBDateTimeType
    ReadOnly Property EditSequence As IQBStringType
    ReadOnly Property TxnNumber As IQBIntType
    ReadOnly Property CustomerRef As IQBBaseRef
    ReadOnly Property RefNumber As IQBStringType
End Interface

Public Interface IItemFixedAssetQuery
    Inherits IQBBase
    ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass
End Interface

Public Interface IItemInventoryAssemblyQuery
    Inherits IQBBase
    ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass
End Interface

Public Interface IItemInventoryQuery
    Inherits IQBBase
    ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass
End Interface

Public Interface IItemLineAdd
    Inherits IQBBase
    ReadOnly Property Desc As IQBStringType
    ReadOnly Property ItemRef As IQBBaseRef
    ReadOnly Property Amount As IQBAmountType
    ReadOnly Property CustomerRef As IQBBaseRef
    ReadOnly Property Quantity As IQBQuanType
    ReadOnly Property Cost As IQBPriceType
    ReadOnly Property BillableStatus As IQBENBillableStatusType
    ReadOnly Property ClassRef As IQBBaseRef
End Interface

Public Interface IItemLineRet
    Inherits IQBBase
    ReadOnly Property CustomerRef As IQBBaseRef
    ReadOnly Property ItemRef As IQBBaseRef
End Interface

Public Interface IItemNonInventoryQuery
    Inherits IQBBase
    ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass
End Interface

Public Interface IItemOtherChargeQuery
    Inherits IQBBase
    ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass
End Interface

Public Interface IItemServiceQuery
    Inherits IQBBase
    ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass
    ReadOnly Property IncludeRetElementList As IBSTRList
End Interface

Public Interface IJournalCreditLine
    Inherits IQBBase
    ReadOnly Property AccountRef As IQBBaseRef
    ReadOnly Property Amount As IQBAmountType
    ReadOnly Property BillableStatus As IQBENBillableStatusType
    ReadOnly Property EntityRef As IQBBaseRef
    ReadOnly Property Memo As IQBStringType
    ReadOnly Property ClassRef As IQBBaseRef
End Interface

Public Interface IJournalDebitLine
    Inherits IQBBase
    ReadOnly Property AccountRef As IQBBaseRef
    ReadOnly Property BillableStatus As IQBENBillableStatusType
    ReadOnly Property EntityRef As IQBBaseRef
    ReadOnly Property Amount As IQBAmountType
    ReadOnly Property Memo As IQBStringType
    ReadOnly Property ClassRef As IQBBaseRef
End Interface

Public Interface IJournalEntryAdd
    Inherits IQBBase
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property RefNumber As IQBStringType
    ReadOnly Property ORJournalLineList As IORJournalLineList
End Interface

Public Interface IJournalEntryQuery
    Inherits IQBBase
    ReadOnly Property ORTxnQuery As IORTxnQuery
    ReadOnly Property IncludeLineItems As IQBBoolType
End Interface

Public Interface IListFilter
    Inherits IQBBase
    ReadOnly Property ORNameFilter As IORNameFilter
    ReadOnly Property ActiveStatus As IQBENActiveStatusType
End Interface

Public Interface IListWithClassFilter
    Inherits IQBBase
    ReadOnly Property ActiveStatus As IQBENActiveStatusType
End Interface

Public Interface IMsgSet
    Function AppendTimeTrackingModRq() As ITimeTrackingMod
    Function AppendInvoiceAddRq() As IInvoiceAdd
End Interface

Public Interface IMsgSetRequest
    Inherits IMsgSet
    Sub ClearRequests()
    ReadOnly Property Attributes As IAttributes
    Function AppendCompanyQueryRq() As ICompanyQuery
    Function AppendHostQueryRq() As IHostQuery
    Function AppendEmployeeModRq() As IEmployeeMod
    Function AppendEmployeeQueryRq() As IEmployeeQuery
    Function AppendPreferencesQueryRq() As IPreferencesQuery
    Function AppendAccountQueryRq() As IAccountQuery
    Function AppendItemOtherChargeQueryRq() As IItemOtherChargeQuery
    Function AppendClassQueryRq() As IClassQuery
    Function AppendVendorQueryRq() As IVendorQuery
    Function AppendVendorTypeQueryRq() As IVendorTypeQuery
    Function AppendPriceLevelQueryRq() As IPriceLevelQuery
    Function AppendItemServiceQueryRq() As IItemServiceQuery
    Function AppendItemInventoryQueryRq() As IItemInventoryQuery
    Function AppendItemInventoryAssemblyQueryRq() As IItemInventoryAssemblyQuery
    Function AppendItemNonInventoryQueryRq() As IItemNonInventoryQuery
    Function AppendItemFixedAssetQueryRq() As IItemFixedAssetQuery
    Function AppendPayrollItemWageQueryRq() As IPayrollItemWageQuery
    Function AppendPayrollItemNonWageQueryRq() As IPayrollItemNonWageQuery
    Function AppendCustomerQueryRq() As ICustomerQuery
    Function AppendEmployeeAddRq() As IEmployeeAdd
    Function AppendVendorTypeAddRq() As IVendorTypeAdd
    Function AppendTimeTrackingQueryRq() As ITimeTrackingQuery
    Function AppendBillQueryRq() As IBillQuery
    Function AppendCreditCardChargeQueryRq() As ICreditCardChargeQuery
    Function AppendCheckQueryRq() As ICheckQuery
    Function AppendJournalEntryQueryRq() As IJournalEntryQuery
    Function AppendCreditCardCreditQueryRq() As ICreditCardCreditQuery
    Function AppendVendorCreditQueryRq() As IVendorCreditQuery
    Function AppendDepositQueryRq() As IDepositQuery
    Function AppendChargeQueryRq() As IChargeQuery
    Function AppendPayrollDetailReportQueryRq() As IPayrollDetailReportQuery
    Function AppendGeneralSummaryReportQueryRq() As IGeneralSummaryReportQuery
    Function AppendBillAddRq() As IBillAdd
    Function AppendVendorCreditAddRq() As IVendorCreditAdd
    Function AppendCreditCardChargeAddRq() As ICreditCardChargeAdd
    Function AppendCreditCardCreditAddRq() As ICreditCardCreditAdd
    Function ToXMLString() As String
    ReadOnly Property RequestList As IRequestList
    Function AppendTimeTrackingAddRq() As ITimeTrackingAdd
    Function AppendTxnDelRq() As ITxnDel
    Function AppendJournalEntryAddRq() As IJournalEntryAdd
End Interface

Public Interface IMsgSetResponse
    ReadOnly Property ResponseList As IResponseList
    Function ToXMLString() As String
End Interface

Public Interface INameFilter
    Inherits IQBBase
    ReadOnly Property MatchCriterion As IQBENMatchCriterionType
    ReadOnly Property Name As IQBStringType
End Interface

Public Interface IORAccountListQuery
    Inherits IQBBase
    ReadOnly Property AccountListFilter As IAccountListFilter
End Interface

Public Interface IORBillQuery
    Inherits IQBBase
    ReadOnly Property BillFilter As IBillFilter
End Interface

Public Interface IORChargeTxnQuery
    Inherits IQBBase
    ReadOnly Property ChargeFilter As IChargeFilter
End Interface

Public Interface IORCustomerListQuery
    Inherits IQBBase
    ReadOnly Property CustomerListFilter As ICustomerListFilter
    ReadOnly Property ListIDList As IBSTRList
End Interface

Public Interface IORDateRangeFilter
    Inherits IQBBase
    ReadOnly Property TxnDateRangeFilter As ITxnDateRangeFilter
End Interface

Public Interface IORDepositQuery
    Inherits IQBBase
    ReadOnly Property DepositFilter As IDepositFilter
End Interface

Public Interface IORInvoiceLineAdd
    Inherits IQBBase
    ReadOnly Property InvoiceLineAdd As IInvoiceLineAdd
End Interface

Public Interface IORInvoiceLineAddList
    Inherits IQBBase
    Function Append() As IORInvoiceLineAdd
End Interface

Public Interface IORItemLineAdd
    Inherits IQBBase
    ReadOnly Property ItemLineAdd As IItemLineAdd
End Interface

Public Interface IORItemLineAddList
    Inherits IQBBase
    Function Append() As IORItemLineAdd
    Function GetAt(index As Integer) As IORItemLineAdd
End Interface

Public Interface IORItemLineRet
    Inherits IQBBase
    ReadOnly Property ItemLineRet As IItemLineRet
End Interface

Public Interface IORItemLineRetList
    Inherits IQBBase
    ReadOnly Property Count As Integer
    Function GetAt(index As Integer) As IORItemLineRet
End Interface

Public Interface IORJournalLine
    Inherits IQBBase
    ReadOnly Property JournalCreditLine As IJournalCreditLine
    ReadOnly Property JournalDebitLine As IJournalDebitLine
End Interface

Public Interface IORJournalLineList
    Inherits IQBBase
    Function Append() As IORJournalLine
End Interface

Public Interface IPayrollItemNonWageQuery
    Inherits IQBBase
    ReadOnly Property ORListQuery As IORListQuery
End Interface

Public Interface IPreferencesQuery
    Inherits IQBBase
End Interface

Public Interface IQBENResponseTypeType
    Inherits IBasicPropertyType
    Function GetValue() As ENResponseType
    Function GetAsString() As String
End Interface

Public Interface IQBGUIDType
    Inherits IBasicPropertyType
    Sub SetValue(val As String)
End Interface

Public Interface IReportPeriod
    Inherits IQBBase
    ReadOnly Property FromReportDate As IQBDateType
    ReadOnly Property ToReportDate As IQBDateType
End Interface

Public Interface IReportRet
    Inherits IQBBase
    ReadOnly Property NumColTitleRows As IQBIntType
    ReadOnly Property ReportData As IReportData
    ReadOnly Property ColDescList As IColDescList
    ReadOnly Property NumRows As IQBIntType
End Interface

Public Interface IRequest
    ReadOnly Property Detail As IQBBase
End Interface

Public Interface IRequestList
    Function GetAt(index As Integer) As IRequest
End Interface

Public Interface IResponse
    ReadOnly Property StatusCode As Integer
    ReadOnly Property StatusMessage As String
    ReadOnly Property StatusSeverity As String
    ReadOnly Property Detail As IQBBase
    ReadOnly Property [Type] As IQBENResponseTypeType
End Interface

Public Interface IResponseList
    Function GetAt(index As Integer) As IResponse
    ReadOnly Property Count As Integer
End Interface

Public Interface IRowData
    Inherits IQBBase
    ReadOnly Property value As IQBStringType
End Interface

Public Interface ITimeTrackingAdd
    Inherits IQBBase
    ReadOnly Property EntityRef As IQBBaseRef
    ReadOnly Property CustomerRef As IQBBaseRef
    ReadOnly Property Duration As IQBTimeIntervalType
    ReadOnly Property ItemServiceRef As IQBBaseRef
    ReadOnly Property BillableStatus As IQBENBillableStatusType
    ReadOnly Property PayrollItemWageRef As IQBBaseRef
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property Notes As IQBStringType
    ReadOnly Property ClassRef As IQBBaseRef
End Interface

Public Interface ITimeTrackingMod
    Inherits IQBBase
    ReadOnly Property TxnID As IQBIDType
    ReadOnly Property EditSequence As IQBStringType
    ReadOnly Property EntityRef As IQBBaseRef
    ReadOnly Property CustomerRef As IQBBaseRef
    ReadOnly Property Duration As IQBTimeIntervalType
    ReadOnly Property ItemServiceRef As IQBBaseRef
    ReadOnly Property BillableStatus As IQBENBillableStatusType
    ReadOnly Property PayrollItemWageRef As IQBBaseRef
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property Notes As IQBStringType
    ReadOnly Property ClassRef As IQBBaseRef
End Interface

Public Interface ITimeTrackingQuery
    Inherits IQBBase
    ReadOnly Property ORTimeTrackingTxnQuery As IORTimeTrackingTxnQuery
End Interface

Public Interface ITimeTrackingRet
    Inherits IQBBase
    ReadOnly Property TxnID As IQBIDType
    ReadOnly Property PayrollItemWageRef As IQBBaseRef
    ReadOnly Property Notes As IQBStringType
    ReadOnly Property EntityRef As IQBBaseRef
    ReadOnly Property CustomerRef As IQBBaseRef
    ReadOnly Property ItemServiceRef As IQBBaseRef
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property EditSequence As IQBStringType
End Interface

Public Interface ITimeTrackingTxnFilter
    Inherits IQBBase
    ReadOnly Property ORDateRangeFilter As IORDateRangeFilter
End Interface

Public Interface ITxnDateFilter
    Inherits IQBBase
    ReadOnly Property FromTxnDate As IQBDateType
    ReadOnly Property ToTxnDate As IQBDateType
End Interface

Public Interface ITxnDateRangeFilter
    Inherits IQBBase
    ReadOnly Property ORTxnDateRangeFilter As IORTxnDateRangeFilter
End Interface

Public Interface ITxnDel
    Inherits IQBBase
    ReadOnly Property TxnID As IQBIDType
    ReadOnly Property TxnDelType As IQBENTxnDelTypeType
End Interface

Public Interface ITxnFilter
    Inherits IQBBase
    ReadOnly Property ORDateRangeFilter As IORDateRangeFilter
End Interface

Public Interface IVacationHours
    Inherits IQBBase
    ReadOnly Property HoursAccrued As IQBTimeIntervalType
    ReadOnly Property AccrualPeriod As IQBENAccrualPeriodType
End Interface

Public Interface IVendorCreditAdd
    Inherits IQBBase
    ReadOnly Property ExpenseLineAddList As IExpenseLineAddList
    ReadOnly Property VendorRef As IQBBaseRef
    ReadOnly Property TxnDate As IQBDateType
    ReadOnly Property Memo As IQBStringType
    ReadOnly Property RefNumber As IQBStringType
    ReadOnly Property APAccountRef As IQBBaseRef
    ReadOnly Property ORItemLineAddList As IORItemLineAddList
End Interface

Public Interface IVendorCreditQuery
    Inherits IQBBase
    ReadOnly Property ORTxnQuery As IORTxnQuery
    ReadOnly Property IncludeLineItems As IQBBoolType
End Interface

Public Interface IVendorCreditRet
    Inherits IQBBase
    ReadOnly Property ORItemLineRetList As IORItemLineRetList
    ReadOnly Property TxnID As IQBIDType
    ReadOnly Property TxnDate As IQBDateType
End Interface

Public Interface IVendorListFilter
    Inherits IQBBase
    ReadOnly Property ActiveStatus As IQBENActiveStatusType
End Interface

Public Interface IVendorQuery
    Inherits IQBBase
    ReadOnly Property ORVendorListQuery As IORVendorListQuery
End Interface

Public Interface IVendorTypeAdd
    Inherits IQBBase
    ReadOnly Property Name As IQBStringType
    ReadOnly Property IsActive As IQBBoolType
End Interface

Public Interface IVendorTypeQuery
    Inherits IQBBase
    ReadOnly Property ORListQuery As IORListQuery
End Interface

Public Enum ENAccrualPeriod
    apBeginningOfYear
    apEveryHourOnPaycheck
    apEveryPaycheck
End Enum

''' <summary>
''' QBFC's ENActiveStatus also has asInactiveOnly, but this stub offers only active-only and all.
''' </summary>
Public Enum ENActiveStatus
    asActiveOnly
    asAll
End Enum

Public Enum ENBillableStatus
    bsNotBillable
    bsBillable
    bsHasBeenBilled
End Enum

''' <summary>
''' QBFC's ENConnectionType also has remote and launch-UI variants, but this stub offers only a
''' local desktop connection.
''' </summary>
Public Enum ENConnectionType
    ctLocalQBD
End Enum

Public Enum ENGeneralSummaryReportType
    gsrtProfitAndLossStandard
End Enum

Public Enum ENIncludeColumn
    icDate
    icSourceName
    icPayrollItem
    icName
    icAmount
    icModifiedTime
    icTxnType
    icAccount
End Enum

''' <summary>
''' QBFC's ENMatchCriterion also has mcContains and mcEndsWith, but this stub offers only
''' starts-with matching.
''' </summary>
Public Enum ENMatchCriterion
    mcStartsWith
End Enum

''' <summary>
''' QBFC's ENOpenMode also has single-user and multi-user modes, but this stub offers only
''' omDontCare.
''' </summary>
Public Enum ENOpenMode
    omDontCare
End Enum

Public Enum ENPayrollDetailReportType
    pdrtPayrollTransactionDetail
    pdrtPayrollItemDetail
End Enum

Public Enum ENPersonalDataPrefType
    pdptRequired
End Enum

Public Enum ENReleaseLevel
    rlRelease
End Enum

''' <summary>
''' QBFC's ENResponseType has one member for each kind of response, but this stub names only these
''' two, so no other response kind can be expressed as this type.
''' </summary>
Public Enum ENResponseType
    rtEmployeeModRs
    rtInvoiceAddRs
End Enum

''' <summary>
''' QBFC's ENReturnRows also has rrActiveOnly and rrAll, but this stub offers only the non-zero
''' choice.
''' </summary>
Public Enum ENReturnRows
    rrNonZero
End Enum

''' <summary>
''' QBFC's ENRqOnError also has roeRollback, but this stub declares only roeStop and roeContinue, so
''' rollback-on-error cannot be requested through it.
''' </summary>
Public Enum ENRqOnError
    roeStop
    roeContinue
End Enum

Public Enum ENSummarizeColumnsBy
    scbClass
    scbTotalOnly
End Enum

Public Enum ENTxnDelType
    tdtTimeTracking
End Enum

End Namespace
