' Turns a numeric date-range choice into a concrete start and end date for reports, worked out
' once in the constructor and then exposed through read-only properties. Calendar choices (weeks,
' months, quarters, years) are computed from today's date, using the first day of week and
' fiscal-year start looked up for CompanyID. Other choices read the range from stored procedures
' through eFAACT.GetData. Errors are never thrown to the caller: the constructor and each
' data-reading helper catch them into the public Exception field, so callers must check it after
' construction before trusting the dates. A choice that sets nothing leaves both dates at their
' default.
Imports System.Data
Imports System.Data.OleDb
Public Class clsDateFormat
    ''' <summary>
    ''' Nothing after construction means no step caught an error; otherwise it holds the error from
    ''' the step that failed.
    ''' </summary>
    Public Exception As Exception = Nothing
    Dim Cn As OleDbConnection
    Dim proCompanyID As String
    Public ReadOnly Property CompanyID() As String
        Get
            Return proCompanyID
        End Get
    End Property
    Dim proFormatID As Integer
    Public ReadOnly Property FormatID() As Integer
        Get
            Return proFormatID
        End Get
    End Property
    Dim proEmployeeListID As String
    Public ReadOnly Property EmployeeListID() As String
        Get
            Return proEmployeeListID
        End Get
    End Property
    ''' <summary>
    ''' Nothing gives Date's default value (1 January of year 1), which both dates keep when a case
    ''' or a data read sets nothing.
    ''' </summary>
    Dim proStartDate As Date = Nothing
    Public ReadOnly Property StartDate() As Date
        Get
            Return proStartDate
        End Get
    End Property
    Dim proEndDate As Date = Nothing
    Public ReadOnly Property EndDate() As Date
        Get
            Return proEndDate
        End Get
    End Property
    Public Sub New(ByVal FormatID As Integer, Optional ByVal CompanyID As String = "", Optional ByVal EmployeeListID As String = "")
        Try
            proCompanyID = CompanyID
            proFormatID = FormatID
            proEmployeeListID = EmployeeListID
            Select Case FormatID
                Case 1 'most recent session.
                    Call GetRecentSession()
                Case 7 'YTD
                    proStartDate = GetFYStart()
                    ' The end is the date part of whatever MaxSessionStartEnd returns for the
                    ' current time, with the time of day dropped.
                    proEndDate = frmReports.MaxSessionStartEnd("End", Now()).Date
                Case 8 'MTD
                    proStartDate = GetFYStart()
                    ' If the fiscal year starts in the current month, the range ends today;
                    ' otherwise it ends on the last day of the previous month. Example: today 15
                    ' March 2024 with a fiscal start of 1 January gives 2/29/2024, since
                    ' DaysInMonth(2024, 2) is 29.
                    If StartDate.Month = Date.Today.Month Then
                        proEndDate = Date.Today
                    Else
                        proEndDate = CStr(Date.Today.AddMonths(-1).Month) & "/" & CStr(Date.DaysInMonth(Date.Today.AddMonths(-1).Year, Date.Today.AddMonths(-1).Month)) & "/" & CStr(Date.Today.AddMonths(-1).Year)
                    End If
                Case 9 'Since a year ago when the FYStart was January of this year this resulted in the same year for both start/end.  The start should be in the prior year.
                    ' Previous full fiscal year. Example: a fiscal start of 1 July 2024 gives 1
                    ' July 2023 through 30 June 2024.
                    proStartDate = GetFYStart.AddYears(-1)
                    proEndDate = proStartDate.AddYears(1).AddDays(-1)
                Case 10 'This Week
                    ' Days are numbered 1 (Sunday) to 7 (Saturday) here, so DayOfWeek, which runs
                    ' 0 to 6 from Sunday, gets 1 added before every comparison.
                    Dim iFirstDayOfWeek As Integer = Get1stDayOfWeek()
                    Select Case iFirstDayOfWeek
                        ' The first day of the week comes earlier in the numbering than today, so
                        ' step back by the difference. Example: today Wednesday (4) with a Monday
                        ' start (2) gives PriorDate 2, so the week starts two days ago.
                        Case Is < Date.Today.DayOfWeek + 1
                            Dim PriorDate As Integer = Date.Today.DayOfWeek + 1 - iFirstDayOfWeek
                            proStartDate = Date.Today.AddDays(PriorDate * -1)
                            proEndDate = proStartDate.AddDays(6)
                        ' The first day comes later in the numbering than today, so the week began
                        ' in the previous calendar week. Example: today Sunday (1) with a Monday
                        ' start (2) gives NextDate = 7 - (2 - 1) = 6, six days back to the prior
                        ' Monday.
                        Case Is > Date.Today.DayOfWeek + 1
                            Dim RevDays As Integer = 7
                            Dim NextDate As Integer = RevDays - (iFirstDayOfWeek - (Date.Today.DayOfWeek + 1))
                            proStartDate = Date.Today.AddDays(NextDate * -1)
                            proEndDate = proStartDate.AddDays(6)
                        Case Else
                            proStartDate = Date.Today
                            proEndDate = proStartDate.AddDays(6)
                    End Select
                Case 2, 11 'Last Week
                    Dim iFirstDayOfWeek As Integer = Get1stDayOfWeek()
                    Select Case iFirstDayOfWeek
                        Case Is < Date.Today.DayOfWeek + 1
                            Dim PriorDate As Integer = Date.Today.DayOfWeek + 1 - iFirstDayOfWeek
                            proStartDate = Date.Today.AddDays(PriorDate * -1)
                        Case Is > Date.Today.DayOfWeek + 1
                            Dim RevDays As Integer = 7
                            Dim NextDate As Integer = RevDays - (iFirstDayOfWeek - (Date.Today.DayOfWeek + 1))
                            proStartDate = Date.Today.AddDays(NextDate * -1)
                        Case Else
                            proStartDate = Date.Today
                    End Select
                    ' The current week's start is found exactly as in case 10 and then moved back
                    ' seven days. The end is six days after that.
                    proStartDate = proStartDate.AddDays(-7)
                    proEndDate = proStartDate.AddDays(6)
                Case 3, 12 'This Month
                    ' First and last day of the current month, built as month/day/year text and
                    ' converted to Date.
                    proStartDate = CDate(Date.Today.Month & "/01/" & Date.Today.Year)
                    proEndDate = CStr(Date.Today.Month) & "/" & CStr(Date.DaysInMonth(Date.Today.Year, Date.Today.Month)) & "/" & CStr(Date.Today.Year)
                Case 4, 13 'Last Month
                    Dim TmpDate As DateTime = Date.Today.AddMonths(-1)
                    proStartDate = CDate(TmpDate.Month & "/01/" & TmpDate.Year)
                    proEndDate = CDate(TmpDate.Month & "/" & CStr(Date.DaysInMonth(TmpDate.Year, TmpDate.Month)) & "/" & TmpDate.Year)
                Case 5, 14 'This Quarter
                    ' Quarters are three-month blocks counted from the fiscal-year start. Q1Start
                    ' to Q3Start mark the starts of the second to fourth quarters, and each End is
                    ' the day before the next start. Example: a fiscal start of 1 October 2023
                    ' with today 15 February 2024 matches the second test, giving 1 January to 31
                    ' March 2024.
                    Dim FYStart As Date = GetFYStart()
                    Dim Q1Start As Date = FYStart.AddMonths(3)
                    Dim Q2Start As Date = Q1Start.AddMonths(3)
                    Dim Q3Start As Date = Q2Start.AddMonths(3)
                    Dim Q1End As Date = Q1Start.AddDays(-1)
                    Dim Q2End As Date = Q2Start.AddDays(-1)
                    Dim Q3End As Date = Q3Start.AddDays(-1)
                    Dim FYEnd As Date = FYStart.AddYears(1).AddDays(-1)
                    ' If today lies outside FYStart to FYEnd, for example when the stored start is
                    ' in another year, no branch matches and both dates keep their defaults.
                    If Date.Today >= FYStart And Date.Today <= Q1End Then
                        proStartDate = FYStart : proEndDate = Q1End
                    Else
                        If Date.Today >= Q1Start And Date.Today <= Q2End Then
                            proStartDate = Q1Start : proEndDate = Q2End
                        Else
                            If Date.Today >= Q2Start And Date.Today <= Q3End Then
                                proStartDate = Q2Start : proEndDate = Q3End
                            Else
                                If Date.Today >= Q3Start And Date.Today <= FYEnd Then
                                    proStartDate = Q3Start : proEndDate = FYEnd
                                End If
                            End If
                        End If
                    End If
                Case 6, 15 'Last Quarter
                    Dim FYStart As Date = GetFYStart()
                    Dim Q1Start As Date = FYStart.AddMonths(3)
                    Dim Q2Start As Date = Q1Start.AddMonths(3)
                    Dim Q3Start As Date = Q2Start.AddMonths(3)
                    Dim Q1End As Date = Q1Start.AddDays(-1)
                    Dim Q2End As Date = Q2Start.AddDays(-1)
                    Dim Q3End As Date = Q3Start.AddDays(-1)
                    Dim FYEnd As Date = FYStart.AddYears(1).AddDays(-1)
                    ' In the first quarter, the previous quarter belongs to the prior fiscal year,
                    ' so every boundary is rebuilt a year earlier and that year's last quarter is
                    ' taken. Example: a fiscal start of 1 January 2024 with today 10 February 2024
                    ' gives 1 October to 31 December 2023.
                    If Date.Today >= FYStart And Date.Today <= Q1End Then
                        FYStart = FYStart.AddYears(-1)
                        Q1Start = FYStart.AddMonths(3)
                        Q2Start = Q1Start.AddMonths(3)
                        Q3Start = Q2Start.AddMonths(3)
                        Q1End = Q1Start.AddDays(-1)
                        Q2End = Q2Start.AddDays(-1)
                        Q3End = Q3Start.AddDays(-1)
                        FYEnd = FYStart.AddYears(1).AddDays(-1)
                        proStartDate = Q3Start : proEndDate = FYEnd
                    Else
                        ' Otherwise the quarter before the one holding today is used. For example,
                        ' today in the second quarter gives FYStart through Q1End.
                        If Date.Today >= Q1Start And Date.Today <= Q2End Then
                            proStartDate = FYStart : proEndDate = Q1End
                        Else
                            If Date.Today >= Q2Start And Date.Today <= Q3End Then
                                proStartDate = Q1Start : proEndDate = Q2End
                            Else
                                If Date.Today >= Q3Start And Date.Today <= FYEnd Then
                                    proStartDate = Q2Start : proEndDate = Q3End
                                End If
                            End If
                        End If
                    End If
                Case 16 'This Year
                    ' Calendar year, independent of the fiscal-year setting.
                    proStartDate = CDate("1/1/" & Date.Today.Year)
                    proEndDate = CDate("12/31/" & Date.Today.Year)
                Case 17 'Last Year
                    Dim iYear As Integer = Date.Today.AddYears(-1).Year
                    proStartDate = CDate("1/1/" & iYear)
                    proEndDate = CDate("12/31/" & iYear)
                Case 18 'Min and Max Session Dates
                Case 19 'From the current employee's work dates.
                    Call DatesFromWorkDates()
                Case 20 'From the set of employees for whom this employee is the supervisor.
                    Call DatesFromDirectReports()
            End Select
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
    Private Function Get1stDayOfWeek() As Integer
        Dim retval As Integer = 2  'Monday is the default first day of week.
        Dim tmp As String = FnGettblSystemValue("FirstDayOfWeek", proCompanyID, "eFAACT")
        ' A stored value must use the same 1 to 7 numbering. A non-numeric value makes CInt throw,
        ' and the constructor catches that into Exception.
        If tmp.Length > 0 Then
            retval = CInt(tmp)
        End If
        Return retval
    End Function
    Private Function GetFYStart() As Date
        ' When FYStartDate is empty, the fiscal year starts on 1 January of the current year. A
        ' stored value is a full date, so its own year is kept.
        Dim retval As Date = CDate("1/1/" & Date.Today.Year)
        Dim tmp As String = FnGettblSystemValue("FYStartDate", proCompanyID, "eFAACT")
        If tmp.Length > 0 Then
            retval = CDate(tmp)
        End If
        Return retval
    End Function
    Private Sub DatesFromWorkDates()
        Dim ds As OleDbDataReader = Nothing
        ' Cleared first so that Exception reflects only this query.
        Exception = Nothing
        Try
            Dim ps As New zalvilix.web.package.parms
            With ps
                .Add(New zalvilix.web.package.parm("EmployeeListID", SqlDbType.NVarChar, proEmployeeListID))
            End With
            Using dr As IDataReader = eFAACT.GetData(DBName, "efs_GetEmployeeWorkDatePeriod", ps)
            ' Every row overwrites both dates, so the last row wins; with no rows, the dates keep
            ' their earlier values. Columns 0 and 1 are read as start and end.
            While dr.Read
                proStartDate = dr.GetDateTime(0)
                proEndDate = dr.GetDateTime(1)
            End While
            End Using
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
    Private Sub GetRecentSession()
        Exception = Nothing
        Try
            Dim ps As New zalvilix.web.package.parms
            ' Called with an empty parameter set. The last row returned supplies SessionStart and
            ' SessionEnd.
            Using dr As IDataReader = eFAACT.GetData(DBName, "ef_session_mostrecent_get", ps)
            While dr.Read
                proStartDate = dr(dr.GetOrdinal("SessionStart"))
                proEndDate = dr(dr.GetOrdinal("SessionEnd"))
            End While
            End Using
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
    Private Sub DatesFromDirectReports()
        Exception = Nothing
        Try
            ' Preset to DefaultDate so that a query returning no rows leaves that value rather
            ' than the type default.
            proStartDate = DefaultDate
            proEndDate = DefaultDate
            Dim ps As New zalvilix.web.package.parms
            With ps
                .Add(New zalvilix.web.package.parm("SupervisorListID", SqlDbType.NVarChar, proEmployeeListID))
            End With
            Using dr As IDataReader = eFAACT.GetData(DBName, "efs_GetDirectReportsMin_And_MaxWorkDates", ps)
            While dr.Read
                ' Min and Max are assigned to Date fields. A value that can't convert raises an
                ' error, which ends up in Exception.
                proStartDate = dr(dr.GetOrdinal("Min"))
                proEndDate = dr(dr.GetOrdinal("Max"))
            End While
            End Using
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
End Class
