' Stand-in for Microsoft Excel, which is not available here.
' A Range is a block of cells on a worksheet. What is written through it is kept in the sheet.
Imports System.Globalization

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>How Item and Count see a range: by cell, by row or by column.</summary>
    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend Top, Left, Bottom, Right As Integer
        Private ReadOnly kind As RangeKind

        Friend Sub New(sheet As Worksheet, top As Integer, left As Integer, bottom As Integer, right As Integer, kind As RangeKind)
            Me.Sheet = sheet
            Me.Top = top
            Me.Left = left
            Me.Bottom = bottom
            Me.Right = right
            Me.kind = kind
        End Sub

        ''' <summary>The n-th row, column or cell (left to right, then down), counted from 1.</summary>
        Default Public ReadOnly Property Item(index As Integer) As Range
            Get
                Select Case kind
                    Case RangeKind.Rows
                        Return New Range(Sheet, Top + index - 1, Left, Top + index - 1, Right, RangeKind.Cells)
                    Case RangeKind.Columns
                        Return New Range(Sheet, Top, Left + index - 1, Bottom, Left + index - 1, RangeKind.Cells)
                    Case Else
                        Dim width = Right - Left + 1
                        Return Item((index - 1) \ width + 1, (index - 1) Mod width + 1)
                End Select
            End Get
        End Property

        ''' <summary>The cell at a row and column counted from this range's top left corner.</summary>
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Range
            Get
                Return New Range(Sheet, Top + row - 1, Left + column - 1, Top + row - 1, Left + column - 1, RangeKind.Cells)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right, RangeKind.Cells)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, Top, Left, Bottom, Right, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, Left, Worksheet.MaxRows, Right, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>The number of the range's first row.</summary>
        Public ReadOnly Property Row As Integer
            Get
                Return Top
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Select Case kind
                    Case RangeKind.Rows
                        Return Bottom - Top + 1
                    Case RangeKind.Columns
                        Return Right - Left + 1
                    Case Else
                        Return (Bottom - Top + 1) * (Right - Left + 1)
                End Select
            End Get
        End Property

        ''' <summary>
        ''' The cells of the range. A whole row or column is not filled cell by cell: only the
        ''' cells it already has are visited.
        ''' </summary>
        Friend Iterator Function EachCell(create As Boolean) As IEnumerable(Of Cell)
            If CLng(Bottom - Top + 1) * (Right - Left + 1) > 100000 OrElse Not create Then
                For Each kv In Sheet.CellData.Where(Function(k) Contains(k.Key.Row, k.Key.Column)).ToList()
                    Yield kv.Value
                Next
            Else
                For row As Integer = Top To Bottom
                    For column = Left To Right
                        Yield Sheet.GetCell(row, column, True)
                    Next
                Next
            End If
        End Function

        Private Function Contains(row As Integer, column As Integer) As Boolean
            Return row >= Top AndAlso row <= Bottom AndAlso column >= Left AndAlso column <= Right
        End Function

        Friend ReadOnly Property First As Cell
            Get
                Return If(Sheet.GetCell(Top, Left, False), New Cell)
            End Get
        End Property

        ''' <summary>
        ''' Like typing into the cells: numbers become numbers (text that reads as a number too),
        ''' text starting with = becomes a formula, and an empty or null value clears the cell.
        ''' </summary>
        Public Property Value As Object
            Get
                Return Sheet.GetValue(Top, Left)
            End Get
            Set(value As Object)
                Dim text = TryCast(value, String)
                If text IsNot Nothing AndAlso text.StartsWith("=") Then
                    FormulaR1C1 = text
                    Return
                End If
                Dim kept = Typed(value)
                For Each c In EachCell(True)
                    c.Value = kept
                    c.Formula = Nothing
                Next
            End Set
        End Property

        Private Shared Function Typed(value As Object) As Object
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return Nothing
            If TypeOf value Is String Then
                Dim number As Double
                If Double.TryParse(CStr(value), NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.CurrentCulture, number) Then Return number
                Return value
            End If
            If TypeOf value Is Boolean OrElse TypeOf value Is Date Then Return value
            If IsNumeric(value) Then Return Convert.ToDouble(value)
            Return Convert.ToString(value)
        End Function

        Public Property FormulaR1C1 As Object
            Get
                Dim c = First
                Return If(c.Formula, Convert.ToString(c.Value))
            End Get
            Set(value As Object)
                Dim text = Convert.ToString(value)
                If Not text.StartsWith("=") Then
                    Me.Value = text
                    Return
                End If
                For Each c In EachCell(True)
                    c.Formula = text
                    c.Value = Nothing
                Next
            End Set
        End Property

        Public Property NumberFormat As Object
            Get
                Return First.NumberFormat
            End Get
            Set(value As Object)
                For Each c In EachCell(True)
                    c.NumberFormat = Convert.ToString(value)
                Next
            End Set
        End Property

        Public Property WrapText As Boolean
            Get
                Return First.WrapText
            End Get
            Set(value As Boolean)
                For Each c In EachCell(True)
                    c.WrapText = value
                Next
            End Set
        End Property

        ''' <summary>Hides whole columns when the range spans every row, else its rows.</summary>
        Public Property Hidden As Boolean
            Get
                If Top = 1 AndAlso Bottom = Worksheet.MaxRows Then Return Sheet.HiddenColumns.Contains(Left)
                Return Sheet.HiddenRows.Contains(Top)
            End Get
            Set(value As Boolean)
                Dim spansRows = Top = 1 AndAlso Bottom = Worksheet.MaxRows
                Dim target = If(spansRows, Sheet.HiddenColumns, Sheet.HiddenRows)
                For i = If(spansRows, Left, Top) To If(spansRows, Right, Bottom)
                    If value Then target.Add(i) Else target.Remove(i)
                Next
            End Set
        End Property

        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public ReadOnly Property Address(Optional ReferenceStyle As XlReferenceStyle = XlReferenceStyle.xlA1) As String
            Get
                Dim corner = Function(row As Integer, column As Integer) As String
                                 If ReferenceStyle = XlReferenceStyle.xlR1C1 Then Return "R" & row & "C" & column
                                 Dim letters = ""
                                 Dim n = column
                                 Do While n > 0
                                     letters = ChrW(AscW("A"c) + (n - 1) Mod 26) & letters
                                     n = (n - 1) \ 26
                                 Loop
                                 Return "$" & letters & "$" & row
                             End Function
                If Top = Bottom AndAlso Left = Right Then Return corner(Top, Left)
                Return corner(Top, Left) & ":" & corner(Bottom, Right)
            End Get
        End Property

        ''' <summary>Removes the range's rows; the rows below move up.</summary>
        Public Sub Delete()
            Sheet.DeleteRows(Top, Bottom - Top + 1)
        End Sub

        ''' <summary>Puts as many blank rows above the range as it has; the range's rows move down.</summary>
        Public Sub Insert()
            Sheet.InsertRows(Top, Bottom - Top + 1)
        End Sub

        ''' <summary>Sets each column's width to its longest text.</summary>
        Public Sub AutoFit()
            For Each column In Sheet.CellData.Keys.Where(Function(k) Contains(k.Row, k.Column)).Select(Function(k) k.Column).Distinct().ToList()
                Sheet.ColumnWidths(column) = Sheet.CellData.Where(Function(kv) kv.Key.Column = column AndAlso Contains(kv.Key.Row, column)) _
                    .Max(Function(kv) Convert.ToString(Sheet.GetValue(kv.Key.Row, column)).Length)
            Next
        End Sub

        ''' <summary>Turns on filtering for the range and shows or hides one column's drop-down.</summary>
        Public Sub AutoFilter(Optional Field As Integer = 1, Optional Criteria1 As Object = Nothing, Optional [Operator] As XlAutoFilterOperator = XlAutoFilterOperator.xlAnd,
                              Optional Criteria2 As Object = Nothing, Optional VisibleDropDown As Boolean = True)
            Sheet.FilterRange = Address()
            Sheet.FilterDropDowns(Field) = VisibleDropDown
        End Sub

        ''' <summary>
        ''' The first row of the range is its heading. Below it, each run of rows with the same value
        ''' in column GroupBy gets a row after it reading "value Total" with a SUBTOTAL sum of each
        ''' TotalList column, and a "Grand Total" row ends the range, which grows by the rows added.
        ''' Rows already holding subtotals are removed first when Replace is True, else they close a run
        ''' and an earlier grand total stays the last row.
        ''' </summary>
        Public Sub Subtotal(GroupBy As Integer, [Function] As XlConsolidationFunction, TotalList As Integer(),
                            Optional Replace As Boolean = True, Optional PageBreaks As Boolean = False)
            If TotalList Is Nothing Then Throw New ArgumentNullException(NameOf(TotalList))
            Dim groupColumn = Left + GroupBy - 1
            If Replace Then
                For row As Integer = Bottom To Top + 1 Step -1
                    If Sheet.IsSubtotalRow(row) Then
                        Sheet.DeleteRows(row, 1)
                        Bottom -= 1
                    End If
                Next
            End If
            Dim runs As New List(Of (First As Integer, Last As Integer))
            Dim start = 0
            For row As Integer = Top + 1 To Bottom
                If Sheet.IsSubtotalRow(row) Then
                    If start > 0 Then runs.Add((start, row - 1))
                    start = 0
                ElseIf start = 0 Then
                    start = row
                ElseIf Not String.Equals(Convert.ToString(Sheet.GetValue(row, groupColumn)), Convert.ToString(Sheet.GetValue(row - 1, groupColumn)), StringComparison.OrdinalIgnoreCase) Then
                    runs.Add((start, row - 1))
                    start = row
                End If
            Next
            If start > 0 Then runs.Add((start, Bottom))
            If runs.Count = 0 Then Return
            Dim added = 0
            For Each run In runs
                Dim last = run.Last + added
                TotalRow(last + 1, groupColumn, Convert.ToString(Sheet.GetValue(last, groupColumn)) & " Total", run.First + added, last, TotalList)
                added += 1
            Next
            Bottom += added
            ' A grand total already at the end stays last: the new one goes above it.
            Dim grand = Bottom + 1
            Do While grand - 1 > Top AndAlso Sheet.IsGrandTotalRow(grand - 1)
                grand -= 1
            Loop
            TotalRow(grand, groupColumn, "Grand Total", Top + 1, grand - 1, TotalList)
            Bottom += 1
        End Sub

        Private Sub TotalRow(row As Integer, groupColumn As Integer, label As String, first As Integer, last As Integer, totalList As Integer())
            Sheet.InsertRows(row, 1)
            Sheet.GetCell(row, groupColumn, True).Value = label
            For Each offset In totalList
                Dim column = Left + offset - 1
                Sheet.GetCell(row, column, True).Formula = "=SUBTOTAL(9,R" & first & "C" & column & ":R" & last & "C" & column & ")"
            Next
        End Sub

        ''' <summary>The sum of the numbers in the range; SUBTOTAL cells are left out when asked.</summary>
        Friend Function SumNumbers(skipSubtotals As Boolean, Optional depth As Integer = 0) As Double
            Dim total As Double
            For Each kv In Sheet.CellData.Where(Function(k) Contains(k.Key.Row, k.Key.Column)).ToList()
                If skipSubtotals AndAlso Worksheet.IsSubtotal(kv.Value) Then Continue For
                Dim v = Sheet.GetValue(kv.Key.Row, kv.Key.Column, depth)
                If TypeOf v Is Double Then total += CDbl(v)
            Next
            Return total
        End Function
    End Class

    Public Class Font
        Private ReadOnly owner As Range

        Friend Sub New(owner As Range)
            Me.owner = owner
        End Sub

        Public Property Bold As Boolean
            Get
                Return owner.First.Bold
            End Get
            Set(value As Boolean)
                For Each c In owner.EachCell(True)
                    c.Bold = value
                Next
            End Set
        End Property

        Public Property Size As Double
            Get
                Return owner.First.FontSize
            End Get
            Set(value As Double)
                For Each c In owner.EachCell(True)
                    c.FontSize = value
                Next
            End Set
        End Property

        Public Property Name As String
            Get
                Return owner.First.FontName
            End Get
            Set(value As String)
                For Each c In owner.EachCell(True)
                    c.FontName = value
                Next
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly owner As Range

        Friend Sub New(owner As Range)
            Me.owner = owner
        End Sub

        Public Property ColorIndex As Integer
            Get
                Return owner.First.ColorIndex
            End Get
            Set(value As Integer)
                For Each c In owner.EachCell(True)
                    c.ColorIndex = value
                Next
            End Set
        End Property
    End Class

    ''' <summary>The edges and inner lines of a range, kept with the sheet under the range's address.</summary>
    Public Class Borders
        Private ReadOnly owner As Range

        Friend Sub New(owner As Range)
            Me.owner = owner
        End Sub

        Default Public ReadOnly Property Item(index As XlBordersIndex) As Border
            Get
                Dim key = owner.Address() & "|" & index.ToString()
                Dim found As Border = Nothing
                If Not owner.Sheet.BorderStore.TryGetValue(key, found) Then
                    found = New Border
                    owner.Sheet.BorderStore(key) = found
                End If
                Return found
            End Get
        End Property
    End Class

    Public Class Border
        Public Property LineStyle As XlLineStyle
        Public Property ColorIndex As Integer
        Public Property TintAndShade As Double
        Public Property Weight As XlBorderWeight
    End Class

End Namespace
