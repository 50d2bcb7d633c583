' QuickBooks stand-in: the QBFC15Lib interface members that part 002 calls, each answered by
' QBNode (QBNode.vb) from the qbXML element it stands for. Generated from the member list; one
' member of this class serves every interface member with the same name and signature.
Namespace Global.QBFC15Lib

Partial Friend Class QBNode
    Implements IAccountListFilter, IAccountQuery, IAttributes, IBSTRList, IBasicPropertyType, IBillAdd,
        IBillFilter, IBillQuery, IBillRet, IChargeFilter, IChargeQuery, ICheckQuery, IClassQuery, IColData,
        IColDataList, IColDesc, IColDescList, IColTitle, IColTitleList, ICompanyActivityRet, ICompanyQuery,
        ICompanyRet, ICreditCardChargeAdd, ICreditCardChargeQuery, ICreditCardCreditAdd,
        ICreditCardCreditQuery, ICustomerListFilter, ICustomerQuery, IDataRow, IDepositFilter, IDepositQuery,
        IENIncludeColumnList, IEmployeeAdd, IEmployeeMod, IEmployeePayrollInfoMod, IEmployeeQuery,
        IEmployeeRet, IEmployeeRetList, IExpenseLineAdd, IExpenseLineAddList, IGeneralSummaryReportQuery,
        IHostQuery, IHostRet, IInvoiceAdd, IInvoiceLineAdd, IInvoiceRet, IItemFixedAssetQuery,
        IItemInventoryAssemblyQuery, IItemInventoryQuery, IItemLineAdd, IItemLineRet, IItemNonInventoryQuery,
        IItemOtherChargeQuery, IItemServiceQuery, IJournalCreditLine, IJournalDebitLine, IJournalEntryAdd,
        IJournalEntryQuery, IListFilter, IListWithClassFilter, IMsgSet, IMsgSetRequest, IMsgSetResponse,
        INameFilter, IORAccountListQuery, IORBillQuery, IORChargeTxnQuery, IORCustomerListQuery,
        IORDateRangeFilter, IORDepositQuery, IORInvoiceLineAdd, IORInvoiceLineAddList, IORItemLineAdd,
        IORItemLineAddList, IORItemLineRet, IORItemLineRetList, IORJournalLine, IORJournalLineList,
        IORListQuery, IORListQueryWithOwnerIDAndClass, IORNameFilter, IORPriceLevelQuery,
        IORReportAccountFilter, IORReportData, IORReportDataList, IORReportPeriod, IORTimeTrackingTxnQuery,
        IORTxnDateRangeFilter, IORTxnQuery, IORVendorListQuery, IObjectType, IPayrollDetailReportQuery,
        IPayrollItemNonWageQuery, IPayrollItemWageQuery, IPreferencesQuery, IPriceLevelFilter,
        IPriceLevelQuery, IQBAmountType, IQBBase, IQBBaseRef, IQBBoolType, IQBDateTimeType, IQBDateType,
        IQBENAccrualPeriodType, IQBENActiveStatusType, IQBENBillableStatusType,
        IQBENGeneralSummaryReportTypeType, IQBENMatchCriterionType, IQBENPayrollDetailReportTypeType,
        IQBENResponseTypeType, IQBENReturnRowsType, IQBENSummarizeColumnsByType, IQBENTxnDelTypeType,
        IQBGUIDType, IQBIDType, IQBIntType, IQBPriceType, IQBQuanType, IQBStringType, IQBTimeIntervalType,
        IReportAccountFilter, IReportData, IReportPeriod, IReportRet, IRequest, IRequestList, IResponse,
        IResponseList, IRowData, ITimeTrackingAdd, ITimeTrackingMod, ITimeTrackingQuery, ITimeTrackingRet,
        ITimeTrackingTxnFilter, ITxnDateFilter, ITxnDateRangeFilter, ITxnDel, ITxnFilter, IVacationHours,
        IVendorCreditAdd, IVendorCreditQuery, IVendorCreditRet, IVendorListFilter, IVendorQuery,
        IVendorTypeAdd, IVendorTypeQuery

    Private ReadOnly Property AccountListFilter As IAccountListFilter Implements IORAccountListQuery.AccountListFilter
        Get
            Return Nav("AccountListFilter")
        End Get
    End Property
    Private ReadOnly Property AccountRef As IQBBaseRef Implements ICreditCardChargeAdd.AccountRef,
            ICreditCardCreditAdd.AccountRef, IExpenseLineAdd.AccountRef, IJournalCreditLine.AccountRef,
            IJournalDebitLine.AccountRef
        Get
            Return Nav("AccountRef")
        End Get
    End Property
    Private ReadOnly Property AccrualPeriod As IQBENAccrualPeriodType Implements IVacationHours.AccrualPeriod
        Get
            Return Nav("AccrualPeriod")
        End Get
    End Property
    Private ReadOnly Property ActiveStatus As IQBENActiveStatusType Implements IPriceLevelFilter.ActiveStatus,
            IListWithClassFilter.ActiveStatus, IAccountListFilter.ActiveStatus, IVendorListFilter.ActiveStatus,
            ICustomerListFilter.ActiveStatus, IListFilter.ActiveStatus
        Get
            Return Nav("ActiveStatus")
        End Get
    End Property
    Private Sub Add_ENIncludeColumn(val As ENIncludeColumn) Implements IENIncludeColumnList.Add
        AddItem(EnumText(val))
    End Sub
    Private Sub Add_String(val As String) Implements IBSTRList.Add
        AddItem(val)
    End Sub
    Private ReadOnly Property Amount As IQBAmountType Implements IItemLineAdd.Amount, IExpenseLineAdd.Amount,
            IInvoiceLineAdd.Amount, IJournalCreditLine.Amount, IJournalDebitLine.Amount
        Get
            Return Nav("Amount")
        End Get
    End Property
    Private ReadOnly Property APAccountRef As IQBBaseRef Implements IBillAdd.APAccountRef, IVendorCreditAdd.APAccountRef
        Get
            Return Nav("APAccountRef")
        End Get
    End Property
    Private Function Append_ExpenseLineAdd() As IExpenseLineAdd Implements IExpenseLineAddList.Append
        Return AppendItem()
    End Function
    Private Function Append_ORInvoiceLineAdd() As IORInvoiceLineAdd Implements IORInvoiceLineAddList.Append
        Return AppendItem()
    End Function
    Private Function Append_ORItemLineAdd() As IORItemLineAdd Implements IORItemLineAddList.Append
        Return AppendItem()
    End Function
    Private Function Append_ORJournalLine() As IORJournalLine Implements IORJournalLineList.Append
        Return AppendItem()
    End Function
    Private Function AppendAccountQueryRq() As IAccountQuery Implements IMsgSetRequest.AppendAccountQueryRq
        Return AppendRq("AccountQuery")
    End Function
    Private Function AppendBillAddRq() As IBillAdd Implements IMsgSetRequest.AppendBillAddRq
        Return AppendRq("BillAdd")
    End Function
    Private Function AppendBillQueryRq() As IBillQuery Implements IMsgSetRequest.AppendBillQueryRq
        Return AppendRq("BillQuery")
    End Function
    Private Function AppendChargeQueryRq() As IChargeQuery Implements IMsgSetRequest.AppendChargeQueryRq
        Return AppendRq("ChargeQuery")
    End Function
    Private Function AppendCheckQueryRq() As ICheckQuery Implements IMsgSetRequest.AppendCheckQueryRq
        Return AppendRq("CheckQuery")
    End Function
    Private Function AppendClassQueryRq() As IClassQuery Implements IMsgSetRequest.AppendClassQueryRq
        Return AppendRq("ClassQuery")
    End Function
    Private Function AppendCompanyQueryRq() As ICompanyQuery Implements IMsgSetRequest.AppendCompanyQueryRq
        Return AppendRq("CompanyQuery")
    End Function
    Private Function AppendCreditCardChargeAddRq() As ICreditCardChargeAdd Implements IMsgSetRequest.AppendCreditCardChargeAddRq
        Return AppendRq("CreditCardChargeAdd")
    End Function
    Private Function AppendCreditCardChargeQueryRq() As ICreditCardChargeQuery Implements IMsgSetRequest.AppendCreditCardChargeQueryRq
        Return AppendRq("CreditCardChargeQuery")
    End Function
    Private Function AppendCreditCardCreditAddRq() As ICreditCardCreditAdd Implements IMsgSetRequest.AppendCreditCardCreditAddRq
        Return AppendRq("CreditCardCreditAdd")
    End Function
    Private Function AppendCreditCardCreditQueryRq() As ICreditCardCreditQuery Implements IMsgSetRequest.AppendCreditCardCreditQueryRq
        Return AppendRq("CreditCardCreditQuery")
    End Function
    Private Function AppendCustomerQueryRq() As ICustomerQuery Implements IMsgSetRequest.AppendCustomerQueryRq
        Return AppendRq("CustomerQuery")
    End Function
    Private Function AppendDepositQueryRq() As IDepositQuery Implements IMsgSetRequest.AppendDepositQueryRq
        Return AppendRq("DepositQuery")
    End Function
    Private Function AppendEmployeeAddRq() As IEmployeeAdd Implements IMsgSetRequest.AppendEmployeeAddRq
        Return AppendRq("EmployeeAdd")
    End Function
    Private Function AppendEmployeeModRq() As IEmployeeMod Implements IMsgSetRequest.AppendEmployeeModRq
        Return AppendRq("EmployeeMod")
    End Function
    Private Function AppendEmployeeQueryRq() As IEmployeeQuery Implements IMsgSetRequest.AppendEmployeeQueryRq
        Return AppendRq("EmployeeQuery")
    End Function
    Private Function AppendGeneralSummaryReportQueryRq() As IGeneralSummaryReportQuery Implements IMsgSetRequest.AppendGeneralSummaryReportQueryRq
        Return AppendRq("GeneralSummaryReportQuery")
    End Function
    Private Function AppendHostQueryRq() As IHostQuery Implements IMsgSetRequest.AppendHostQueryRq
        Return AppendRq("HostQuery")
    End Function
    Private Function AppendInvoiceAddRq() As IInvoiceAdd Implements IMsgSet.AppendInvoiceAddRq
        Return AppendRq("InvoiceAdd")
    End Function
    Private Function AppendItemFixedAssetQueryRq() As IItemFixedAssetQuery Implements IMsgSetRequest.AppendItemFixedAssetQueryRq
        Return AppendRq("ItemFixedAssetQuery")
    End Function
    Private Function AppendItemInventoryAssemblyQueryRq() As IItemInventoryAssemblyQuery Implements IMsgSetRequest.AppendItemInventoryAssemblyQueryRq
        Return AppendRq("ItemInventoryAssemblyQuery")
    End Function
    Private Function AppendItemInventoryQueryRq() As IItemInventoryQuery Implements IMsgSetRequest.AppendItemInventoryQueryRq
        Return AppendRq("ItemInventoryQuery")
    End Function
    Private Function AppendItemNonInventoryQueryRq() As IItemNonInventoryQuery Implements IMsgSetRequest.AppendItemNonInventoryQueryRq
        Return AppendRq("ItemNonInventoryQuery")
    End Function
    Private Function AppendItemOtherChargeQueryRq() As IItemOtherChargeQuery Implements IMsgSetRequest.AppendItemOtherChargeQueryRq
        Return AppendRq("ItemOtherChargeQuery")
    End Function
    Private Function AppendItemServiceQueryRq() As IItemServiceQuery Implements IMsgSetRequest.AppendItemServiceQueryRq
        Return AppendRq("ItemServiceQuery")
    End Function
    Private Function AppendJournalEntryAddRq() As IJournalEntryAdd Implements IMsgSetRequest.AppendJournalEntryAddRq
        Return AppendRq("JournalEntryAdd")
    End Function
    Private Function AppendJournalEntryQueryRq() As IJournalEntryQuery Implements IMsgSetRequest.AppendJournalEntryQueryRq
        Return AppendRq("JournalEntryQuery")
    End Function
    Private Function AppendPayrollDetailReportQueryRq() As IPayrollDetailReportQuery Implements IMsgSetRequest.AppendPayrollDetailReportQueryRq
        Return AppendRq("PayrollDetailReportQuery")
    End Function
    Private Function AppendPayrollItemNonWageQueryRq() As IPayrollItemNonWageQuery Implements IMsgSetRequest.AppendPayrollItemNonWageQueryRq
        Return AppendRq("PayrollItemNonWageQuery")
    End Function
    Private Function AppendPayrollItemWageQueryRq() As IPayrollItemWageQuery Implements IMsgSetRequest.AppendPayrollItemWageQueryRq
        Return AppendRq("PayrollItemWageQuery")
    End Function
    Private Function AppendPreferencesQueryRq() As IPreferencesQuery Implements IMsgSetRequest.AppendPreferencesQueryRq
        Return AppendRq("PreferencesQuery")
    End Function
    Private Function AppendPriceLevelQueryRq() As IPriceLevelQuery Implements IMsgSetRequest.AppendPriceLevelQueryRq
        Return AppendRq("PriceLevelQuery")
    End Function
    Private Function AppendTimeTrackingAddRq() As ITimeTrackingAdd Implements IMsgSetRequest.AppendTimeTrackingAddRq
        Return AppendRq("TimeTrackingAdd")
    End Function
    Private Function AppendTimeTrackingModRq() As ITimeTrackingMod Implements IMsgSet.AppendTimeTrackingModRq
        Return AppendRq("TimeTrackingMod")
    End Function
    Private Function AppendTimeTrackingQueryRq() As ITimeTrackingQuery Implements IMsgSetRequest.AppendTimeTrackingQueryRq
        Return AppendRq("TimeTrackingQuery")
    End Function
    Private Function AppendTxnDelRq() As ITxnDel Implements IMsgSetRequest.AppendTxnDelRq
        Return AppendRq("TxnDel")
    End Function
    Private Function AppendVendorCreditAddRq() As IVendorCreditAdd Implements IMsgSetRequest.AppendVendorCreditAddRq
        Return AppendRq("VendorCreditAdd")
    End Function
    Private Function AppendVendorCreditQueryRq() As IVendorCreditQuery Implements IMsgSetRequest.AppendVendorCreditQueryRq
        Return AppendRq("VendorCreditQuery")
    End Function
    Private Function AppendVendorQueryRq() As IVendorQuery Implements IMsgSetRequest.AppendVendorQueryRq
        Return AppendRq("VendorQuery")
    End Function
    Private Function AppendVendorTypeAddRq() As IVendorTypeAdd Implements IMsgSetRequest.AppendVendorTypeAddRq
        Return AppendRq("VendorTypeAdd")
    End Function
    Private Function AppendVendorTypeQueryRq() As IVendorTypeQuery Implements IMsgSetRequest.AppendVendorTypeQueryRq
        Return AppendRq("VendorTypeQuery")
    End Function
    Private ReadOnly Property ARAccountRef As IQBBaseRef Implements IInvoiceAdd.ARAccountRef
        Get
            Return Nav("ARAccountRef")
        End Get
    End Property
    Private ReadOnly Property Attributes As IAttributes Implements IMsgSetRequest.Attributes
        Get
            Return Me
        End Get
    End Property
    Private ReadOnly Property BillableStatus As IQBENBillableStatusType Implements IItemLineAdd.BillableStatus,
            ITimeTrackingAdd.BillableStatus, ITimeTrackingMod.BillableStatus, IJournalCreditLine.BillableStatus,
            IJournalDebitLine.BillableStatus
        Get
            Return Nav("BillableStatus")
        End Get
    End Property
    Private ReadOnly Property BillFilter As IBillFilter Implements IORBillQuery.BillFilter
        Get
            Return Nav("BillFilter")
        End Get
    End Property
    Private ReadOnly Property ChargeFilter As IChargeFilter Implements IORChargeTxnQuery.ChargeFilter
        Get
            Return Nav("ChargeFilter")
        End Get
    End Property
    Private ReadOnly Property ClassRef As IQBBaseRef Implements IItemLineAdd.ClassRef, ITimeTrackingAdd.ClassRef,
            ITimeTrackingMod.ClassRef, IJournalCreditLine.ClassRef, IJournalDebitLine.ClassRef
        Get
            Return Nav("ClassRef")
        End Get
    End Property
    Private Sub ClearRequests() Implements IMsgSetRequest.ClearRequests
        El.RemoveNodes()
    End Sub
    Private ReadOnly Property ColDataList As IColDataList Implements IDataRow.ColDataList
        Get
            Return Nav("ColDataList")
        End Get
    End Property
    Private ReadOnly Property ColDescList As IColDescList Implements IReportRet.ColDescList
        Get
            Return Nav("ColDescList")
        End Get
    End Property
    Private ReadOnly Property ColTitleList As IColTitleList Implements IColDesc.ColTitleList
        Get
            Return Nav("ColTitleList")
        End Get
    End Property
    Private ReadOnly Property CompanyName As IQBStringType Implements ICompanyRet.CompanyName
        Get
            Return Nav("CompanyName")
        End Get
    End Property
    Private ReadOnly Property Cost As IQBPriceType Implements IItemLineAdd.Cost
        Get
            Return Nav("Cost")
        End Get
    End Property
    Private ReadOnly Property Count As Integer Implements IORReportDataList.Count, IResponseList.Count,
            IColDataList.Count, IORItemLineRetList.Count
        Get
            Return ItemEls().Count()
        End Get
    End Property
    Private ReadOnly Property CustomerListFilter As ICustomerListFilter Implements IORCustomerListQuery.CustomerListFilter
        Get
            Return Nav("CustomerListFilter")
        End Get
    End Property
    Private ReadOnly Property CustomerRef As IQBBaseRef Implements IInvoiceRet.CustomerRef, IItemLineAdd.CustomerRef,
            ITimeTrackingAdd.CustomerRef, ITimeTrackingMod.CustomerRef, ITimeTrackingRet.CustomerRef,
            IItemLineRet.CustomerRef, IInvoiceAdd.CustomerRef
        Get
            Return Nav("CustomerRef")
        End Get
    End Property
    Private ReadOnly Property DataRow As IDataRow Implements IORReportData.DataRow
        Get
            Return Nav("DataRow")
        End Get
    End Property
    Private ReadOnly Property DepositFilter As IDepositFilter Implements IORDepositQuery.DepositFilter
        Get
            Return Nav("DepositFilter")
        End Get
    End Property
    Private ReadOnly Property Desc As IQBStringType Implements IItemLineAdd.Desc, IInvoiceLineAdd.Desc
        Get
            Return Nav("Desc")
        End Get
    End Property
    Private ReadOnly Property Detail As IQBBase Implements IResponse.Detail, IRequest.Detail
        Get
            Return DetailNode()
        End Get
    End Property
    Private ReadOnly Property Duration As IQBTimeIntervalType Implements ITimeTrackingAdd.Duration,
            ITimeTrackingMod.Duration
        Get
            Return Nav("Duration")
        End Get
    End Property
    Private ReadOnly Property EditSequence As IQBStringType Implements IEmployeeRet.EditSequence,
            IInvoiceRet.EditSequence, IEmployeeMod.EditSequence, ITimeTrackingMod.EditSequence,
            ITimeTrackingRet.EditSequence
        Get
            Return Nav("EditSequence")
        End Get
    End Property
    Private ReadOnly Property EIN As IQBStringType Implements ICompanyRet.EIN
        Get
            Return Nav("EIN")
        End Get
    End Property
    Private ReadOnly Property EmployeePayrollInfoMod As IEmployeePayrollInfoMod Implements IEmployeeMod.EmployeePayrollInfoMod
        Get
            Return Nav("EmployeePayrollInfoMod")
        End Get
    End Property
    Private ReadOnly Property EntityRef As IQBBaseRef Implements ITimeTrackingAdd.EntityRef,
            ITimeTrackingMod.EntityRef, ITimeTrackingRet.EntityRef, IJournalCreditLine.EntityRef,
            IJournalDebitLine.EntityRef
        Get
            Return Nav("EntityRef")
        End Get
    End Property
    Private ReadOnly Property ExpenseLineAddList As IExpenseLineAddList Implements IBillAdd.ExpenseLineAddList,
            IVendorCreditAdd.ExpenseLineAddList, ICreditCardChargeAdd.ExpenseLineAddList,
            ICreditCardCreditAdd.ExpenseLineAddList
        Get
            Return Nav("ExpenseLineAddList")
        End Get
    End Property
    Private ReadOnly Property FirstName As IQBStringType Implements IEmployeeRet.FirstName, IEmployeeMod.FirstName,
            IEmployeeAdd.FirstName
        Get
            Return Nav("FirstName")
        End Get
    End Property
    Private ReadOnly Property FromReportDate As IQBDateType Implements IReportPeriod.FromReportDate
        Get
            Return Nav("FromReportDate")
        End Get
    End Property
    Private ReadOnly Property FromTxnDate As IQBDateType Implements ITxnDateFilter.FromTxnDate
        Get
            Return Nav("FromTxnDate")
        End Get
    End Property
    Private ReadOnly Property GeneralSummaryReportType As IQBENGeneralSummaryReportTypeType Implements IGeneralSummaryReportQuery.GeneralSummaryReportType
        Get
            Return Nav("GeneralSummaryReportType")
        End Get
    End Property
    Private Function GetAsString() As String Implements IObjectType.GetAsString, IQBENResponseTypeType.GetAsString
        Return TypeName()
    End Function
    Private Function GetAt_ColData(index As Integer) As IColData Implements IColDataList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_ColDesc(index As Integer) As IColDesc Implements IColDescList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_ColTitle(index As Integer) As IColTitle Implements IColTitleList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_EmployeeRet(index As Integer) As IEmployeeRet Implements IEmployeeRetList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_ExpenseLineAdd(index As Integer) As IExpenseLineAdd Implements IExpenseLineAddList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_ORItemLineAdd(index As Integer) As IORItemLineAdd Implements IORItemLineAddList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_ORItemLineRet(index As Integer) As IORItemLineRet Implements IORItemLineRetList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_ORReportData(index As Integer) As IORReportData Implements IORReportDataList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_Request(index As Integer) As IRequest Implements IRequestList.GetAt
        Return Item(index)
    End Function
    Private Function GetAt_Response(index As Integer) As IResponse Implements IResponseList.GetAt
        Return Item(index)
    End Function
    Private Function GetValue_DateTime() As DateTime Implements IQBDateTimeType.GetValue, IQBDateType.GetValue
        Return Date.Parse(Text, Invariant)
    End Function
    Private Function GetValue_Double() As Double Implements IQBAmountType.GetValue
        Return Double.Parse(Text, Invariant)
    End Function
    Private Function GetValue_ENResponseType() As ENResponseType Implements IQBENResponseTypeType.GetValue
        Return ResponseType()
    End Function
    Private Function GetValue_nteger() As Integer Implements IQBIntType.GetValue
        Return Integer.Parse(Text, Invariant)
    End Function
    Private Function GetValue_String() As String Implements IQBIDType.GetValue, IQBStringType.GetValue
        Return Text
    End Function
    Private ReadOnly Property HiredDate As IQBDateType Implements IEmployeeMod.HiredDate, IEmployeeAdd.HiredDate
        Get
            Return Nav("HiredDate")
        End Get
    End Property
    Private ReadOnly Property HoursAccrued As IQBTimeIntervalType Implements IVacationHours.HoursAccrued
        Get
            Return Nav("HoursAccrued")
        End Get
    End Property
    Private ReadOnly Property IncludeColumnList As IENIncludeColumnList Implements IPayrollDetailReportQuery.IncludeColumnList
        Get
            Return Nav("IncludeColumnList")
        End Get
    End Property
    Private ReadOnly Property IncludeLineItems As IQBBoolType Implements IDepositQuery.IncludeLineItems,
            IBillQuery.IncludeLineItems, IVendorCreditQuery.IncludeLineItems, ICreditCardChargeQuery.IncludeLineItems,
            IJournalEntryQuery.IncludeLineItems, ICheckQuery.IncludeLineItems, ICreditCardCreditQuery.IncludeLineItems
        Get
            Return Nav("IncludeLineItems")
        End Get
    End Property
    Private ReadOnly Property IncludeRetElementList As IBSTRList Implements IAccountQuery.IncludeRetElementList,
            IItemServiceQuery.IncludeRetElementList, ICustomerQuery.IncludeRetElementList,
            IEmployeeQuery.IncludeRetElementList, IEmployeeMod.IncludeRetElementList
        Get
            Return Nav("IncludeRetElementList")
        End Get
    End Property
    Private ReadOnly Property InvoiceLineAdd As IInvoiceLineAdd Implements IORInvoiceLineAdd.InvoiceLineAdd
        Get
            Return Nav("InvoiceLineAdd")
        End Get
    End Property
    Private ReadOnly Property IsActive As IQBBoolType Implements IEmployeeMod.IsActive, IEmployeeAdd.IsActive,
            IVendorTypeAdd.IsActive
        Get
            Return Nav("IsActive")
        End Get
    End Property
    Private ReadOnly Property IsToBePrinted As IQBBoolType Implements IInvoiceAdd.IsToBePrinted
        Get
            Return Nav("IsToBePrinted")
        End Get
    End Property
    Private ReadOnly Property ItemLineAdd As IItemLineAdd Implements IORItemLineAdd.ItemLineAdd
        Get
            Return Nav("ItemLineAdd")
        End Get
    End Property
    Private ReadOnly Property ItemLineRet As IItemLineRet Implements IORItemLineRet.ItemLineRet
        Get
            Return Nav("ItemLineRet")
        End Get
    End Property
    Private ReadOnly Property ItemRef As IQBBaseRef Implements IItemLineAdd.ItemRef, IItemLineRet.ItemRef,
            IInvoiceLineAdd.ItemRef
        Get
            Return Nav("ItemRef")
        End Get
    End Property
    Private ReadOnly Property ItemServiceRef As IQBBaseRef Implements ITimeTrackingAdd.ItemServiceRef,
            ITimeTrackingMod.ItemServiceRef, ITimeTrackingRet.ItemServiceRef
        Get
            Return Nav("ItemServiceRef")
        End Get
    End Property
    Private ReadOnly Property JournalCreditLine As IJournalCreditLine Implements IORJournalLine.JournalCreditLine
        Get
            Return Nav("JournalCreditLine")
        End Get
    End Property
    Private ReadOnly Property JournalDebitLine As IJournalDebitLine Implements IORJournalLine.JournalDebitLine
        Get
            Return Nav("JournalDebitLine")
        End Get
    End Property
    Private ReadOnly Property LastName As IQBStringType Implements IEmployeeRet.LastName, IEmployeeMod.LastName,
            IEmployeeAdd.LastName
        Get
            Return Nav("LastName")
        End Get
    End Property
    Private ReadOnly Property LastRestoreTime As IQBDateTimeType Implements ICompanyActivityRet.LastRestoreTime
        Get
            Return Nav("LastRestoreTime")
        End Get
    End Property
    Private ReadOnly Property ListFilter As IListFilter Implements IORListQuery.ListFilter
        Get
            Return Nav("ListFilter")
        End Get
    End Property
    Private ReadOnly Property ListID As IQBIDType Implements IQBBaseRef.ListID, IEmployeeRet.ListID, IEmployeeMod.ListID
        Get
            Return Nav("ListID")
        End Get
    End Property
    Private ReadOnly Property ListIDList As IBSTRList Implements IORListQuery.ListIDList,
            IORReportAccountFilter.ListIDList, IORCustomerListQuery.ListIDList
        Get
            Return Nav("ListIDList")
        End Get
    End Property
    Private ReadOnly Property ListWithClassFilter As IListWithClassFilter Implements IORListQueryWithOwnerIDAndClass.ListWithClassFilter
        Get
            Return Nav("ListWithClassFilter")
        End Get
    End Property
    Private ReadOnly Property MajorVersion As IQBStringType Implements IHostRet.MajorVersion
        Get
            Return Nav("MajorVersion")
        End Get
    End Property
    Private ReadOnly Property MatchCriterion As IQBENMatchCriterionType Implements INameFilter.MatchCriterion
        Get
            Return Nav("MatchCriterion")
        End Get
    End Property
    Private ReadOnly Property Memo As IQBStringType Implements IBillAdd.Memo, IVendorCreditAdd.Memo,
            ICreditCardChargeAdd.Memo, ICreditCardCreditAdd.Memo, IExpenseLineAdd.Memo, IInvoiceAdd.Memo,
            IJournalCreditLine.Memo, IJournalDebitLine.Memo
        Get
            Return Nav("Memo")
        End Get
    End Property
    Private ReadOnly Property MiddleName As IQBStringType Implements IEmployeeMod.MiddleName, IEmployeeAdd.MiddleName
        Get
            Return Nav("MiddleName")
        End Get
    End Property
    Private ReadOnly Property Mobile As IQBStringType Implements IEmployeeMod.Mobile, IEmployeeAdd.Mobile
        Get
            Return Nav("Mobile")
        End Get
    End Property
    Private ReadOnly Property Name As IQBStringType Implements IEmployeeMod.Name, IEmployeeAdd.Name,
            IVendorTypeAdd.Name, INameFilter.Name
        Get
            Return Nav("Name")
        End Get
    End Property
    Private ReadOnly Property NameFilter As INameFilter Implements IORNameFilter.NameFilter
        Get
            Return Nav("NameFilter")
        End Get
    End Property
    Private ReadOnly Property Notes As IQBStringType Implements ITimeTrackingAdd.Notes, ITimeTrackingMod.Notes,
            ITimeTrackingRet.Notes
        Get
            Return Nav("Notes")
        End Get
    End Property
    Private ReadOnly Property NumColTitleRows As IQBIntType Implements IReportRet.NumColTitleRows
        Get
            Return Nav("NumColTitleRows")
        End Get
    End Property
    Private ReadOnly Property NumRows As IQBIntType Implements IReportRet.NumRows
        Get
            Return Nav("NumRows")
        End Get
    End Property
    Private Property OnError As ENRqOnError Implements IAttributes.OnError
        Get
            Return GetOnError()
        End Get
        Set(val As ENRqOnError)
            SetOnError(val)
        End Set
    End Property
    Private ReadOnly Property ORAccountListQuery As IORAccountListQuery Implements IAccountQuery.ORAccountListQuery
        Get
            Return Nav("ORAccountListQuery")
        End Get
    End Property
    Private ReadOnly Property ORBillQuery As IORBillQuery Implements IBillQuery.ORBillQuery
        Get
            Return Nav("ORBillQuery")
        End Get
    End Property
    Private ReadOnly Property ORChargeTxnQuery As IORChargeTxnQuery Implements IChargeQuery.ORChargeTxnQuery
        Get
            Return Nav("ORChargeTxnQuery")
        End Get
    End Property
    Private ReadOnly Property ORCustomerListQuery As IORCustomerListQuery Implements ICustomerQuery.ORCustomerListQuery
        Get
            Return Nav("ORCustomerListQuery")
        End Get
    End Property
    Private ReadOnly Property ORDateRangeFilter As IORDateRangeFilter Implements IDepositFilter.ORDateRangeFilter,
            IChargeFilter.ORDateRangeFilter, ITimeTrackingTxnFilter.ORDateRangeFilter, IBillFilter.ORDateRangeFilter,
            ITxnFilter.ORDateRangeFilter
        Get
            Return Nav("ORDateRangeFilter")
        End Get
    End Property
    Private ReadOnly Property ORDepositQuery As IORDepositQuery Implements IDepositQuery.ORDepositQuery
        Get
            Return Nav("ORDepositQuery")
        End Get
    End Property
    Private ReadOnly Property ORInvoiceLineAddList As IORInvoiceLineAddList Implements IInvoiceAdd.ORInvoiceLineAddList
        Get
            Return Nav("ORInvoiceLineAddList")
        End Get
    End Property
    Private ReadOnly Property ORItemLineAddList As IORItemLineAddList Implements IBillAdd.ORItemLineAddList,
            IVendorCreditAdd.ORItemLineAddList, ICreditCardChargeAdd.ORItemLineAddList
        Get
            Return Nav("ORItemLineAddList")
        End Get
    End Property
    Private ReadOnly Property ORItemLineRetList As IORItemLineRetList Implements IBillRet.ORItemLineRetList,
            IVendorCreditRet.ORItemLineRetList
        Get
            Return Nav("ORItemLineRetList")
        End Get
    End Property
    Private ReadOnly Property ORJournalLineList As IORJournalLineList Implements IJournalEntryAdd.ORJournalLineList
        Get
            Return Nav("ORJournalLineList")
        End Get
    End Property
    Private ReadOnly Property ORListQuery As IORListQuery Implements IPayrollItemWageQuery.ORListQuery,
            IClassQuery.ORListQuery, IVendorTypeQuery.ORListQuery, IPayrollItemNonWageQuery.ORListQuery,
            IEmployeeQuery.ORListQuery
        Get
            Return Nav("ORListQuery")
        End Get
    End Property
    Private ReadOnly Property ORListQueryWithOwnerIDAndClass As IORListQueryWithOwnerIDAndClass Implements IItemInventoryQuery.ORListQueryWithOwnerIDAndClass,
            IItemInventoryAssemblyQuery.ORListQueryWithOwnerIDAndClass,
            IItemNonInventoryQuery.ORListQueryWithOwnerIDAndClass, IItemFixedAssetQuery.ORListQueryWithOwnerIDAndClass,
            IItemOtherChargeQuery.ORListQueryWithOwnerIDAndClass, IItemServiceQuery.ORListQueryWithOwnerIDAndClass
        Get
            Return Nav("ORListQueryWithOwnerIDAndClass")
        End Get
    End Property
    Private ReadOnly Property ORNameFilter As IORNameFilter Implements IListFilter.ORNameFilter
        Get
            Return Nav("ORNameFilter")
        End Get
    End Property
    Private ReadOnly Property ORPriceLevelQuery As IORPriceLevelQuery Implements IPriceLevelQuery.ORPriceLevelQuery
        Get
            Return Nav("ORPriceLevelQuery")
        End Get
    End Property
    Private ReadOnly Property ORReportAccountFilter As IORReportAccountFilter Implements IReportAccountFilter.ORReportAccountFilter
        Get
            Return Nav("ORReportAccountFilter")
        End Get
    End Property
    Private ReadOnly Property ORReportDataList As IORReportDataList Implements IReportData.ORReportDataList
        Get
            Return Nav("ORReportDataList")
        End Get
    End Property
    Private ReadOnly Property ORReportPeriod As IORReportPeriod Implements IPayrollDetailReportQuery.ORReportPeriod,
            IGeneralSummaryReportQuery.ORReportPeriod
        Get
            Return Nav("ORReportPeriod")
        End Get
    End Property
    Private ReadOnly Property ORTimeTrackingTxnQuery As IORTimeTrackingTxnQuery Implements ITimeTrackingQuery.ORTimeTrackingTxnQuery
        Get
            Return Nav("ORTimeTrackingTxnQuery")
        End Get
    End Property
    Private ReadOnly Property ORTxnDateRangeFilter As IORTxnDateRangeFilter Implements ITxnDateRangeFilter.ORTxnDateRangeFilter
        Get
            Return Nav("ORTxnDateRangeFilter")
        End Get
    End Property
    Private ReadOnly Property ORTxnQuery As IORTxnQuery Implements IVendorCreditQuery.ORTxnQuery,
            ICreditCardChargeQuery.ORTxnQuery, IJournalEntryQuery.ORTxnQuery, ICheckQuery.ORTxnQuery,
            ICreditCardCreditQuery.ORTxnQuery
        Get
            Return Nav("ORTxnQuery")
        End Get
    End Property
    Private ReadOnly Property ORVendorListQuery As IORVendorListQuery Implements IVendorQuery.ORVendorListQuery
        Get
            Return Nav("ORVendorListQuery")
        End Get
    End Property
    Private ReadOnly Property PayeeEntityRef As IQBBaseRef Implements ICreditCardChargeAdd.PayeeEntityRef,
            ICreditCardCreditAdd.PayeeEntityRef
        Get
            Return Nav("PayeeEntityRef")
        End Get
    End Property
    Private ReadOnly Property PayrollDetailReportType As IQBENPayrollDetailReportTypeType Implements IPayrollDetailReportQuery.PayrollDetailReportType
        Get
            Return Nav("PayrollDetailReportType")
        End Get
    End Property
    Private ReadOnly Property PayrollItemWageRef As IQBBaseRef Implements ITimeTrackingAdd.PayrollItemWageRef,
            ITimeTrackingMod.PayrollItemWageRef, ITimeTrackingRet.PayrollItemWageRef
        Get
            Return Nav("PayrollItemWageRef")
        End Get
    End Property
    Private ReadOnly Property PriceLevelFilter As IPriceLevelFilter Implements IORPriceLevelQuery.PriceLevelFilter
        Get
            Return Nav("PriceLevelFilter")
        End Get
    End Property
    Private ReadOnly Property Quantity As IQBQuanType Implements IItemLineAdd.Quantity, IInvoiceLineAdd.Quantity
        Get
            Return Nav("Quantity")
        End Get
    End Property
    Private ReadOnly Property RefNumber As IQBStringType Implements IBillAdd.RefNumber, IVendorCreditAdd.RefNumber,
            ICreditCardChargeAdd.RefNumber, ICreditCardCreditAdd.RefNumber, IInvoiceRet.RefNumber,
            IInvoiceAdd.RefNumber, IJournalEntryAdd.RefNumber
        Get
            Return Nav("RefNumber")
        End Get
    End Property
    Private ReadOnly Property ReleasedDate As IQBDateType Implements IEmployeeMod.ReleasedDate,
            IEmployeeAdd.ReleasedDate
        Get
            Return Nav("ReleasedDate")
        End Get
    End Property
    Private ReadOnly Property ReportAccountFilter As IReportAccountFilter Implements IPayrollDetailReportQuery.ReportAccountFilter
        Get
            Return Nav("ReportAccountFilter")
        End Get
    End Property
    Private ReadOnly Property ReportData As IReportData Implements IReportRet.ReportData
        Get
            Return Nav("ReportData")
        End Get
    End Property
    Private ReadOnly Property ReportPeriod As IReportPeriod Implements IORReportPeriod.ReportPeriod
        Get
            Return Nav("ReportPeriod")
        End Get
    End Property
    Private ReadOnly Property RequestList As IRequestList Implements IMsgSetRequest.RequestList
        Get
            Return Nav("RequestList")
        End Get
    End Property
    Private ReadOnly Property ResponseList As IResponseList Implements IMsgSetResponse.ResponseList
        Get
            Return Nav("ResponseList")
        End Get
    End Property
    Private ReadOnly Property ReturnRows As IQBENReturnRowsType Implements IGeneralSummaryReportQuery.ReturnRows
        Get
            Return Nav("ReturnRows")
        End Get
    End Property
    Private ReadOnly Property RowData As IRowData Implements IDataRow.RowData
        Get
            Return Nav("RowData")
        End Get
    End Property
    Private ReadOnly Property ServiceDate As IQBDateType Implements IInvoiceLineAdd.ServiceDate
        Get
            Return Nav("ServiceDate")
        End Get
    End Property
    Private Sub SetValue_Boolean(val As Boolean) Implements IQBBoolType.SetValue
        Text = If(val, "true", "false")
    End Sub
    Private Sub SetValue_DateTime(val As DateTime) Implements IQBDateType.SetValue
        Text = val.ToString("yyyy-MM-dd", Invariant)
    End Sub
    Private Sub SetValue_Double(val As Double) Implements IQBAmountType.SetValue, IQBPriceType.SetValue,
            IQBQuanType.SetValue
        Text = val.ToString("0.00###", Invariant)
    End Sub
    Private Sub SetValue_ENAccrualPeriod(val As ENAccrualPeriod) Implements IQBENAccrualPeriodType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ENActiveStatus(val As ENActiveStatus) Implements IQBENActiveStatusType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ENBillableStatus(val As ENBillableStatus) Implements IQBENBillableStatusType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ENGeneralSummaryReportType(val As ENGeneralSummaryReportType) Implements IQBENGeneralSummaryReportTypeType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ENMatchCriterion(val As ENMatchCriterion) Implements IQBENMatchCriterionType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ENPayrollDetailReportType(val As ENPayrollDetailReportType) Implements IQBENPayrollDetailReportTypeType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ENReturnRows(val As ENReturnRows) Implements IQBENReturnRowsType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ENSummarizeColumnsBy(val As ENSummarizeColumnsBy) Implements IQBENSummarizeColumnsByType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ENTxnDelType(val As ENTxnDelType) Implements IQBENTxnDelTypeType.SetValue
        Text = EnumText(val)
    End Sub
    Private Sub SetValue_ShortShortShortBoolean(hours As Short, minutes As Short, seconds As Short, Optional isNegative As Boolean = False) Implements IQBTimeIntervalType.SetValue
        Text = If(isNegative, "-", "") & String.Format("PT{0}H{1}M{2}S", hours, minutes, seconds)
    End Sub
    Private Sub SetValue_String(val As String) Implements IQBIDType.SetValue, IQBStringType.SetValue,
            IQBGUIDType.SetValue
        Text = val
    End Sub
    Private ReadOnly Property SSN As IQBStringType Implements IEmployeeMod.SSN, IEmployeeAdd.SSN
        Get
            Return Nav("SSN")
        End Get
    End Property
    Private ReadOnly Property StatusCode As Integer Implements IResponse.StatusCode
        Get
            ' A response element without a statusCode attribute reads as 0 (success) here, because
            ' CInt of Nothing is 0. QBFC responses always carry a status code, so this stub does
            ' not check for the attribute.
            Return CInt(El.@statusCode)
        End Get
    End Property
    Private ReadOnly Property StatusMessage As String Implements IResponse.StatusMessage
        Get
            Return El.@statusMessage
        End Get
    End Property
    Private ReadOnly Property StatusSeverity As String Implements IResponse.StatusSeverity
        Get
            Return El.@statusSeverity
        End Get
    End Property
    Private ReadOnly Property SummarizeColumnsBy As IQBENSummarizeColumnsByType Implements IGeneralSummaryReportQuery.SummarizeColumnsBy
        Get
            Return Nav("SummarizeColumnsBy")
        End Get
    End Property
    Private ReadOnly Property TimeCreated As IQBDateTimeType Implements IInvoiceRet.TimeCreated
        Get
            Return Nav("TimeCreated")
        End Get
    End Property
    Private ReadOnly Property TimeModified As IQBDateTimeType Implements IInvoiceRet.TimeModified
        Get
            Return Nav("TimeModified")
        End Get
    End Property
    Private ReadOnly Property TimeTrackingTxnFilter As ITimeTrackingTxnFilter Implements IORTimeTrackingTxnQuery.TimeTrackingTxnFilter
        Get
            Return Nav("TimeTrackingTxnFilter")
        End Get
    End Property
    Private ReadOnly Property ToReportDate As IQBDateType Implements IReportPeriod.ToReportDate
        Get
            Return Nav("ToReportDate")
        End Get
    End Property
    Private ReadOnly Property ToTxnDate As IQBDateType Implements ITxnDateFilter.ToTxnDate
        Get
            Return Nav("ToTxnDate")
        End Get
    End Property
    Private Function ToXMLString() As String Implements IMsgSetRequest.ToXMLString, IMsgSetResponse.ToXMLString
        Return XmlText()
    End Function
    Private ReadOnly Property TxnDate As IQBDateType Implements IBillAdd.TxnDate, IVendorCreditAdd.TxnDate,
            ICreditCardChargeAdd.TxnDate, ICreditCardCreditAdd.TxnDate, IBillRet.TxnDate, IVendorCreditRet.TxnDate,
            ITimeTrackingAdd.TxnDate, ITimeTrackingMod.TxnDate, ITimeTrackingRet.TxnDate, IInvoiceAdd.TxnDate,
            IJournalEntryAdd.TxnDate
        Get
            Return Nav("TxnDate")
        End Get
    End Property
    Private ReadOnly Property TxnDateFilter As ITxnDateFilter Implements IORTxnDateRangeFilter.TxnDateFilter
        Get
            Return Nav("TxnDateFilter")
        End Get
    End Property
    Private ReadOnly Property TxnDateRangeFilter As ITxnDateRangeFilter Implements IORDateRangeFilter.TxnDateRangeFilter
        Get
            Return Nav("TxnDateRangeFilter")
        End Get
    End Property
    Private ReadOnly Property TxnDelType As IQBENTxnDelTypeType Implements ITxnDel.TxnDelType
        Get
            Return Nav("TxnDelType")
        End Get
    End Property
    Private ReadOnly Property TxnFilter As ITxnFilter Implements IORTxnQuery.TxnFilter
        Get
            Return Nav("TxnFilter")
        End Get
    End Property
    Private ReadOnly Property TxnID As IQBIDType Implements IInvoiceRet.TxnID, IBillRet.TxnID, IVendorCreditRet.TxnID,
            ITimeTrackingMod.TxnID, ITxnDel.TxnID, ITimeTrackingRet.TxnID
        Get
            Return Nav("TxnID")
        End Get
    End Property
    Private ReadOnly Property TxnNumber As IQBIntType Implements IInvoiceRet.TxnNumber
        Get
            Return Nav("TxnNumber")
        End Get
    End Property
    Private ReadOnly Property Type_ObjectType As IObjectType Implements IQBBase.Type
        Get
            Return Me
        End Get
    End Property
    Private ReadOnly Property Type_ENResponseTypeType As IQBENResponseTypeType Implements IResponse.Type
        Get
            Return Me
        End Get
    End Property
    Private ReadOnly Property VacationHours As IVacationHours Implements IEmployeePayrollInfoMod.VacationHours
        Get
            Return Nav("VacationHours")
        End Get
    End Property
    Private ReadOnly Property value As IQBStringType Implements IRowData.value, IColData.value, IColTitle.value
        Get
            Return Nav("value")
        End Get
    End Property
    Private ReadOnly Property VendorListFilter As IVendorListFilter Implements IORVendorListQuery.VendorListFilter
        Get
            Return Nav("VendorListFilter")
        End Get
    End Property
    Private ReadOnly Property VendorRef As IQBBaseRef Implements IBillAdd.VendorRef, IVendorCreditAdd.VendorRef,
            IBillRet.VendorRef
        Get
            Return Nav("VendorRef")
        End Get
    End Property

End Class

End Namespace
