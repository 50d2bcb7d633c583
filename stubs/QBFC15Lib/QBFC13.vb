' QuickBooks stand-in: the first slice of the QBFC15Lib declarations (IORListQuery to IReportData),
' moved here from 002; QBFC15.vb declares the rest and QBNode answers them.
Imports eFD_QBHandler
Imports System.Runtime.InteropServices


Namespace Global.QBFC15Lib
''' <summary>
''' Declares a slice of the QBFC15Lib interfaces as COM imports with fixed GUIDs and dispatch IDs:
''' query and filter wrappers, report-data holders and basic value types. Each declares only a
''' handful of members, so its dispatch IDs skip numbers where the QuickBooks library itself
''' declares further members.
''' </summary>
<GuidAttribute("38400125-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORListQuery
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property ListIDList As QBFC15Lib.IBSTRList
    <DispId(6)> ReadOnly Property ListFilter As QBFC15Lib.IListFilter
End Interface

<GuidAttribute("38400156-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORListQueryWithOwnerIDAndClass
    Inherits QBFC15Lib.IQBBase
    <DispId(6)> ReadOnly Property ListWithClassFilter As QBFC15Lib.IListWithClassFilter
End Interface

<GuidAttribute("38400105-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORNameFilter
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property NameFilter As QBFC15Lib.INameFilter
End Interface

<GuidAttribute("38400184-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORPriceLevelQuery
    Inherits QBFC15Lib.IQBBase
    <DispId(6)> ReadOnly Property PriceLevelFilter As QBFC15Lib.IPriceLevelFilter
End Interface

<GuidAttribute("38400361-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORReportAccountFilter
    Inherits QBFC15Lib.IQBBase
    <DispId(5)> ReadOnly Property ListIDList As QBFC15Lib.IBSTRList
End Interface

<GuidAttribute("38400437-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORReportData
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property DataRow As QBFC15Lib.IDataRow
End Interface

<GuidAttribute("38401084-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORReportDataList
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> Function GetAt(<[In]()> index As Integer) As QBFC15Lib.IORReportData
    <DispId(5)> ReadOnly Property Count As Integer
End Interface

<GuidAttribute("38400365-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORReportPeriod
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property ReportPeriod As QBFC15Lib.IReportPeriod
End Interface

<GuidAttribute("38400278-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORTimeTrackingTxnQuery
    Inherits QBFC15Lib.IQBBase
    <DispId(5)> ReadOnly Property TimeTrackingTxnFilter As QBFC15Lib.ITimeTrackingTxnFilter
End Interface

<GuidAttribute("38400215-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORTxnDateRangeFilter
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property TxnDateFilter As QBFC15Lib.ITxnDateFilter
End Interface

<GuidAttribute("38400229-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORTxnQuery
    Inherits QBFC15Lib.IQBBase
    <DispId(7)> ReadOnly Property TxnFilter As QBFC15Lib.ITxnFilter
End Interface

<GuidAttribute("38400129-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IORVendorListQuery
    Inherits QBFC15Lib.IQBBase
    <DispId(6)> ReadOnly Property VendorListFilter As QBFC15Lib.IVendorListFilter
End Interface

<GuidAttribute("70A6A864-9483-4103-9C6D-E135FCD80552")> _
<ComImport()> _
Public Interface IObjectType
    <DispId(2)> Function GetAsString() As String
End Interface

<GuidAttribute("38400401-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IPayrollDetailReportQuery
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property PayrollDetailReportType As QBFC15Lib.IQBENPayrollDetailReportTypeType
    <DispId(6)> ReadOnly Property ORReportPeriod As QBFC15Lib.IORReportPeriod
    <DispId(7)> ReadOnly Property ReportAccountFilter As QBFC15Lib.IReportAccountFilter
    <DispId(15)> ReadOnly Property IncludeColumnList As QBFC15Lib.IENIncludeColumnList
End Interface

<GuidAttribute("38400173-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IPayrollItemWageQuery
    Inherits QBFC15Lib.IQBBase
    <DispId(5)> ReadOnly Property ORListQuery As QBFC15Lib.IORListQuery
End Interface

<GuidAttribute("38400183-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IPriceLevelFilter
    Inherits QBFC15Lib.IQBBase
    <DispId(5)> ReadOnly Property ActiveStatus As QBFC15Lib.IQBENActiveStatusType
End Interface

<GuidAttribute("38400185-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IPriceLevelQuery
    Inherits QBFC15Lib.IQBBase
    <DispId(5)> ReadOnly Property ORPriceLevelQuery As QBFC15Lib.IORPriceLevelQuery
End Interface

<GuidAttribute("02556BCB-4EE4-4A83-9740-5BC6656A24D2")> _
<ComImport()> _
Public Interface IQBAmountType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As Double)
    <DispId(6)> Function GetValue() As Double
End Interface

<GuidAttribute("D62EDFBB-80AB-444C-B074-9B710D4A4080")> _
<ComImport()> _
Public Interface IQBAuthPreferences
    <DispId(7)> Sub PutPersonalDataPref(<[In]()> personalDataPref As QBFC15Lib.ENPersonalDataPrefType)
End Interface

<GuidAttribute("7EB2273C-BFF9-4D34-BBAB-9D49D8503759")> _
<ComImport()> _
Public Interface IQBBase
    <DispId(1)> ReadOnly Property [Type] As QBFC15Lib.IObjectType
End Interface

<GuidAttribute("89096A95-F3DA-4B10-9472-C20A49176886")> _
<ComImport()> _
Public Interface IQBBaseRef
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property ListID As QBFC15Lib.IQBIDType
End Interface

<GuidAttribute("75691952-1C6F-41F6-8481-3DA0E6A80B4E")> _
<ComImport()> _
Public Interface IQBBoolType
    Inherits QBFC15Lib.IBasicPropertyType
    ''' <summary>
    ''' In this stub the Boolean property type can only be set. The QBFC library's Boolean type also
    ''' has GetValue to read the value back, which code built against this declaration cannot call.
    ''' </summary>
    <DispId(5)> Sub SetValue(<[In]()> val As Boolean)
End Interface

<GuidAttribute("D20ADB6F-D1DE-4D09-8F4E-B8488D8043DE")> _
<ComImport()> _
Public Interface IQBDateTimeType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(6)> Function GetValue() As DateTime
End Interface

<GuidAttribute("9D495E6B-8B1C-427D-939A-FF6B02E53CEB")> _
<ComImport()> _
Public Interface IQBDateType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As DateTime)
    <DispId(6)> Function GetValue() As DateTime
End Interface

<GuidAttribute("38400680-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENAccrualPeriodType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENAccrualPeriod)
End Interface

<GuidAttribute("38400108-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENActiveStatusType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENActiveStatus)
End Interface

<GuidAttribute("38400532-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENBillableStatusType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENBillableStatus)
End Interface

<GuidAttribute("38400370-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENGeneralSummaryReportTypeType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENGeneralSummaryReportType)
End Interface

<GuidAttribute("38400823-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENMatchCriterionType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENMatchCriterion)
End Interface

<GuidAttribute("38400402-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENPayrollDetailReportTypeType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENPayrollDetailReportType)
End Interface

<GuidAttribute("38400375-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENReturnRowsType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENReturnRows)
End Interface

<GuidAttribute("38400373-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENSummarizeColumnsByType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENSummarizeColumnsBy)
End Interface

<GuidAttribute("38400302-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IQBENTxnDelTypeType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As QBFC15Lib.ENTxnDelType)
End Interface

<GuidAttribute("A69EDD25-CA3D-41E6-8FDC-699109BFDE61")> _
<ComImport()> _
Public Interface IQBIDType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<MarshalAs(UnmanagedType.BStr)><[In]()> val As String)
    <DispId(6)> Function GetValue() As <MarshalAs(UnmanagedType.BStr)> String
End Interface

<GuidAttribute("5CFCDE09-D539-4140-AE98-48031BF7EE63")> _
<ComImport()> _
Public Interface IQBIntType
    Inherits QBFC15Lib.IBasicPropertyType
    ''' <summary>
    ''' In this stub the integer property type can only be read. The QBFC library's integer type
    ''' also has SetValue, so a request field of this type cannot be filled through this
    ''' declaration.
    ''' </summary>
    <DispId(6)> Function GetValue() As Integer
End Interface

<GuidAttribute("556D31D8-6C9F-42FB-A33C-AFB978D5A052")> _
<ComImport()> _
Public Interface IQBPriceType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As Double)
End Interface

<GuidAttribute("85E6AFF2-7C3C-4CD3-8EBF-76E711758223")> _
<ComImport()> _
Public Interface IQBQuanType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> val As Double)
End Interface

<GuidAttribute("51916454-0CE4-4E4E-9EC9-C9586517ACB2")> _
<ComImport()> _
Public Interface IQBStringType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<MarshalAs(UnmanagedType.BStr)><[In]()> val As String)
    <DispId(6)> Function GetValue() As <MarshalAs(UnmanagedType.BStr)> String
End Interface

<GuidAttribute("BCBAD79A-D09B-42E0-8E24-2140F7B87B04")> _
<ComImport()> _
Public Interface IQBTimeIntervalType
    Inherits QBFC15Lib.IBasicPropertyType
    <DispId(5)> Sub SetValue(<[In]()> hours As Short, <[In]()> minutes As Short, <[In]()> seconds As Short, <[In]()> Optional isNegative As Boolean = False)
End Interface

<GuidAttribute("38400827-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IReportAccountFilter
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property ORReportAccountFilter As QBFC15Lib.IORReportAccountFilter
End Interface

<GuidAttribute("38400592-CFF8-49F4-AFD0-34F53CB19496")> _
<ComImport()> _
Public Interface IReportData
    Inherits QBFC15Lib.IQBBase
    <DispId(4)> ReadOnly Property ORReportDataList As QBFC15Lib.IORReportDataList
End Interface

End Namespace
