' Builds a one-month calendar keyed by date, where each day holds five numbered event slots, and
' fills those slots from schedule rows queried for that month. The constructor must add every day
' first, because the query's date range comes from GetKey(1) and GetKey(Count), the first and last
' dates added. Each schedule row goes into the lowest free slot of its start day. A row spanning
' several days writes the same slot number on each later day that falls inside the month. A slot
' counts as free while its ScheduleId is -1, so once a day's five slots are taken, further rows
' starting that day are not placed.
Imports System.Data.SqlClient
Imports System.Drawing
Imports zalvilix.sql.Connection
Imports zalvilix.sql
Imports zalvilix.security

Public Class clsCalendar
    Inherits Dictionary(Of DateTime, clsCalendarDay)
    '
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Placeholder date; the constructor replaces it with the requested month.
    ''' </summary>
    Private proMonth As DateTime = #1/1/1800#
    '
    Public TrngScheule As clstblTrngSchedule
    '
    Public Sub New(ByVal Month As Date, ByVal ShowAll As Boolean, Optional ByVal TrainingTypeId As Integer = -1, Optional ByVal Filter As String = "")
        '
        Me.proMonth = Month
        '
        For d As Integer = 1 To DateTime.DaysInMonth(Me.proMonth.Year, Me.proMonth.Month)
            ' Keys use the date part only, at midnight, so later lookups through StartDate.Date
            ' match these entries.
            Dim _day As clsCalendarDay = New clsCalendarDay(New DateTime(Me.proMonth.Year, Me.proMonth.Month, d))
            Me.Add(_day.Day.Date, _day)
        Next d
        '
        If TrainingTypeId = -1 Then
            If ShowAll Then
                ' Without a training type, ShowAll decides only whether the status filter in the
                ' other branch is added; both branches exclude TrngTypeId 1.
                Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId <> 1) ORDER BY StartDate, EndDate")
            Else
                Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId <> 1 AND TrngStatusId IN (1, 2, 3, 5)) ORDER BY StartDate, EndDate")
            End If
        Else
            '
            'EVENT TYPE: SITE VISIT
            If Filter.Length > 0 Then
                ' A filter of "-" ignores both TrainingTypeId and ShowAll and runs the same query
                ' as the unfiltered ShowAll case.
                If Filter = "-" Then
                    Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId <> 1) ORDER BY StartDate, EndDate")
                ElseIf TrainingTypeId = 5 Then
                    ' Doubling single quotes lets a state value containing an apostrophe stay
                    ' inside its SQL string literal.
                    Dim state As String = Filter.Replace("'", "''")
                    If ShowAll Then
                        Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId = " & TrainingTypeId & " AND State = '" & state & "') ORDER BY StartDate, EndDate")
                    Else
                        Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId = " & TrainingTypeId & " AND State = '" & state & "' AND TrngStatusId IN (1, 2, 3, 5)) ORDER BY StartDate, EndDate")
                    End If
                Else
                    '
                    'EVENT TYPE: GROUPED EVENTS
                    Dim eventTypeId As Integer = 0
                    ' A non-numeric filter leaves eventTypeId at 0, so the query then matches
                    ' EventTypeId = 0.
                    Integer.TryParse(Filter, eventTypeId)
                    If ShowAll Then
                        Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId = " & TrainingTypeId & " AND EventTypeId = " & eventTypeId & ") ORDER BY StartDate, EndDate")
                    Else
                        Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId = " & TrainingTypeId & " AND EventTypeId = " & eventTypeId & " AND TrngStatusId IN (1, 2, 3, 5)) ORDER BY StartDate, EndDate")
                    End If
                End If
            Else
                ' With a type id but no filter, only the type and, unless ShowAll is set, the
                ' status list narrow the month's rows.
                If ShowAll Then
                    Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId = " & TrainingTypeId & ") ORDER BY StartDate, EndDate")
                Else
                    Me.TrngScheule = New clstblTrngSchedule("SELECT tblTrngSchedule.* FROM tblTrngSchedule WHERE (StartDate >= '" & Me.GetKey(1).ToString("yyyyMMdd") & " 00:00:00' AND StartDate <= '" & Me.GetKey(Me.Count).ToString("yyyyMMdd") & " 23:59:59' AND TrngTypeId = " & TrainingTypeId & " AND TrngStatusId IN (1, 2, 3, 5)) ORDER BY StartDate, EndDate")
                End If
            End If
        End If
        '
        Dim _trngtype As New clstblTrngType
        Dim _colors As New clstblWebColors("")
        '
        For Each _s As Integer In Me.TrngScheule.Keys
            '
            If DateAndTime.DateDiff(DateInterval.Day, Me.TrngScheule(_s).StartDate.Date, Me.TrngScheule(_s).EndDate.Date) > 0 Then
                ' The slot is chosen on the start day only; -1 means that day is full, and the
                ' loop then runs without writing anything.
                Dim i As Integer = Me(Me.TrngScheule(_s).StartDate.Date).GetNextAvailableIndex
                ' The colour name is found through two lookups: the row's training type gives a
                ' key into the web colour table, whose entry gives the name.
                Dim c As Color = Color.FromName(_colors(_trngtype(Me.TrngScheule(_s).TrngTypeId).BackgroundColor).Color)
                Dim scheduleId As Integer = Me.TrngScheule(_s).ScheduleId
                Dim loop_count As Integer = 0
                Do
                    ' Dates past the month's end are not keys and are skipped. For a row from Jan
                    ' 30 to Feb 2 on a January calendar, loop_count runs 0 to 3, but only Jan 30
                    ' and 31 get the slot.
                    If i <> -1 AndAlso Me.ContainsKey(DateAdd(DateInterval.Day, loop_count, Me.TrngScheule(_s).StartDate.Date)) Then
                        With Me.Item(DateAdd(DateInterval.Day, loop_count, Me.TrngScheule(_s).StartDate.Date)).Item(i)
                            .ScheduleId = scheduleId
                            .BackgroundColor = c
                        End With
                    End If
                    '
                    loop_count += 1
                Loop Until DateAdd(DateInterval.Day, loop_count, Me.TrngScheule(_s).StartDate.Date) > Me.TrngScheule(_s).EndDate.Date
            ElseIf Me(Me.TrngScheule(_s).StartDate.Date).GetNextAvailableIndex <> -1 Then
                ' Single-day rows take the first free slot of their start day. The query keeps
                ' StartDate inside the month, so that day's key exists.
                With Me.Item(Me.TrngScheule(_s).StartDate.Date).Item(Me(Me.TrngScheule(_s).StartDate.Date).GetNextAvailableIndex)
                    .ScheduleId = Me.TrngScheule(_s).ScheduleId
                    .BackgroundColor = Color.FromName(_colors(_trngtype(Me.TrngScheule(_s).TrngTypeId).BackgroundColor).Color)
                End With
            End If
        Next _s
    End Sub
    '
    Public Function GetKey(ByVal Index As Integer) As DateTime
        ' Returned unchanged when Index is below 1 or above Count.
        Dim d As DateTime = #1/1/1800#
        Dim c As Integer = 0
        '
        For Each k As DateTime In Me.Keys
            ' Index is 1-based and counts keys in enumeration order.
            c += 1
            If c = Index Then
                d = k
                Exit For
            End If
        Next k
        '
        Return d
    End Function
End Class
'
Public Class clsCalendarDay
    Inherits Dictionary(Of Integer, clsCalendarEvent)
    '
    Public Exception As Exception = Nothing
    Private proDay As DateTime = #1/1/1800#
    '
    Public Sub New(ByVal Day As DateTime)
        ' Each day starts with five empty slots keyed 1 to 5.
        Me.proDay = Day
        For x As Integer = 1 To 5
            Dim event_ As New clsCalendarEvent
            Me.Add(x, event_)
        Next
    End Sub
    '
    Public Property Day() As DateTime
        Get
            Return Me.proDay
        End Get
        Set(ByVal value As DateTime)
            Me.proDay = value
        End Set
    End Property
    '
    Public Function GetNextAvailableIndex() As Integer
        ' Returns the lowest slot key whose ScheduleId is still -1, or -1 when all five are used.
        Dim id As Integer = -1
        '
        For x As Integer = 1 To 5
            If Me(x).ScheduleId = -1 Then
                id = x
                Exit For
            End If
        Next x
        '
        Return id
    End Function
End Class
'
Public Class clsCalendarEvent
    '
    Private proBackgroundColor As Color
    ''' <summary>
    ''' -1 marks an empty slot; GetNextAvailableIndex relies on this default.
    ''' </summary>
    Private proScheduleId As Integer = -1
    '
    Public Property BackgroundColor() As Color
        Get
            Return Me.proBackgroundColor
        End Get
        Set(ByVal value As Color)
            Me.proBackgroundColor = value
        End Set
    End Property
    '
    Public Property ScheduleId() As Integer
        Get
            Return Me.proScheduleId
        End Get
        Set(ByVal value As Integer)
            Me.proScheduleId = value
        End Set
    End Property

End Class
