' Stand-in for Microsoft Excel, which is not available here.
' A worksheet keeps its cells in memory. Formulas in R1C1 form are kept as written; SUM and
' SUBTOTAL(9, ...) over R1C1 references are worked out when a value is read, and other formulas
' read back as their text. Inserting or deleting rows moves the cells and the row numbers in
' the formulas below.
Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace Microsoft.Office.Interop.Excel

    Public Class Worksheet
        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxColumns As Integer = 16384

        Private ReadOnly owner As Sheets
        Private sheetName As String
        Friend ReadOnly CellData As New Dictionary(Of (Row As Integer, Column As Integer), Cell)
        Friend ReadOnly HiddenColumns As New HashSet(Of Integer)
        Friend ReadOnly HiddenRows As New HashSet(Of Integer)
        Friend ReadOnly ColumnWidths As New Dictionary(Of Integer, Double)
        Friend ReadOnly BorderStore As New Dictionary(Of String, Border)
        Friend ReadOnly FilterDropDowns As New Dictionary(Of Integer, Boolean)
        Friend FilterRange As String

        Public ReadOnly Property PageSetup As New PageSetup

        Friend Sub New(owner As Sheets, name As String)
            Me.owner = owner
            sheetName = name
        End Sub

        ''' <summary>Up to 31 characters, none of : \ / ? * [ ], and unique in the workbook.</summary>
        Public Property Name As String
            Get
                Return sheetName
            End Get
            Set(value As String)
                If String.IsNullOrEmpty(value) OrElse value.Length > 31 OrElse value.IndexOfAny(":\/?*[]".ToCharArray()) >= 0 Then
                    Throw New ArgumentException("Not a valid sheet name: " & value)
                End If
                If owner.Contains(value, Me) Then Throw New ArgumentException("A sheet named " & value & " already exists.")
                sheetName = value
            End Set
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Cells)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxColumns, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>The block from one cell (or range) to another.</summary>
        Public ReadOnly Property Range(cell1 As Range, cell2 As Range) As Range
            Get
                Return New Range(Me, Math.Min(cell1.Top, cell2.Top), Math.Min(cell1.Left, cell2.Left),
                                 Math.Max(cell1.Bottom, cell2.Bottom), Math.Max(cell1.Right, cell2.Right), RangeKind.Cells)
            End Get
        End Property

        ''' <summary>The block from the first to the last cell written or formatted.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                If CellData.Count = 0 Then Return New Range(Me, 1, 1, 1, 1, RangeKind.Cells)
                Return New Range(Me, CellData.Keys.Min(Function(k) k.Row), CellData.Keys.Min(Function(k) k.Column),
                                 CellData.Keys.Max(Function(k) k.Row), CellData.Keys.Max(Function(k) k.Column), RangeKind.Cells)
            End Get
        End Property

        Friend Function GetCell(row As Integer, column As Integer, create As Boolean) As Cell
            Dim found As Cell = Nothing
            If Not CellData.TryGetValue((row, column), found) AndAlso create Then
                found = New Cell
                CellData((row, column)) = found
            End If
            Return found
        End Function

        Friend Function GetValue(row As Integer, column As Integer, Optional depth As Integer = 0) As Object
            Dim found = GetCell(row, column, False)
            If found Is Nothing Then Return Nothing
            If found.Formula Is Nothing Then Return found.Value
            Return Evaluate(found.Formula, depth)
        End Function

        Friend Function IsSubtotalRow(row As Integer) As Boolean
            Return CellData.Any(Function(kv) kv.Key.Row = row AndAlso IsSubtotal(kv.Value))
        End Function

        Friend Function IsGrandTotalRow(row As Integer) As Boolean
            Return IsSubtotalRow(row) AndAlso CellData.Any(Function(kv) kv.Key.Row = row AndAlso "Grand Total".Equals(kv.Value.Value))
        End Function

        Friend Shared Function IsSubtotal(c As Cell) As Boolean
            Return c.Formula IsNot Nothing AndAlso c.Formula.StartsWith("=SUBTOTAL(", StringComparison.OrdinalIgnoreCase)
        End Function

        Private Function Evaluate(formula As String, depth As Integer) As Object
            Dim m = Regex.Match(formula, "^=(SUM|SUBTOTAL)\((.*)\)$", RegexOptions.IgnoreCase)
            If Not m.Success OrElse depth > 50 Then Return formula
            Dim args = m.Groups(2).Value.Split(","c).Select(Function(a) a.Trim()).ToList()
            Dim skipSubtotals = m.Groups(1).Value.Equals("SUBTOTAL", StringComparison.OrdinalIgnoreCase)
            If skipSubtotals Then
                ' Only function 9 (sum) is known here.
                If args(0) <> "9" Then Return formula
                args.RemoveAt(0)
            End If
            Dim total As Double
            For Each arg In args
                Dim ref = Regex.Match(arg, "^R(\d+)C(\d+)(?::R(\d+)C(\d+))?$", RegexOptions.IgnoreCase)
                Dim number As Double
                If ref.Success Then
                    Dim r1 = CInt(ref.Groups(1).Value), c1 = CInt(ref.Groups(2).Value)
                    Dim r2 = If(ref.Groups(3).Success, CInt(ref.Groups(3).Value), r1)
                    Dim c2 = If(ref.Groups(4).Success, CInt(ref.Groups(4).Value), c1)
                    total += New Range(Me, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2), RangeKind.Cells).SumNumbers(skipSubtotals, depth + 1)
                ElseIf Double.TryParse(arg, NumberStyles.Float, CultureInfo.InvariantCulture, number) Then
                    total += number
                Else
                    Return formula
                End If
            Next
            Return total
        End Function

        ''' <summary>
        ''' Rows pushed past MaxRows stay in CellData under row numbers that no sheet row has. Excel
        ''' instead refuses an insert that would shift nonblank cells off the worksheet.
        ''' </summary>
        Friend Sub InsertRows(at As Integer, count As Integer)
            MoveRows(Function(row) If(row >= at, row + count, row))
        End Sub

        ''' <summary>
        ''' Excel turns a single-cell reference to a deleted row into #REF!. Here the reference
        ''' survives, pointing at the row that moves up into its place.
        ''' </summary>
        Friend Sub DeleteRows(at As Integer, count As Integer)
            For Each key In CellData.Keys.Where(Function(k) k.Row >= at AndAlso k.Row < at + count).ToList()
                CellData.Remove(key)
            Next
            ' A reference into the deleted rows is moved to the first row after them.
            MoveRows(Function(row) If(row >= at + count, row - count, If(row >= at, at, row)))
        End Sub

        Private Sub MoveRows(newRow As Func(Of Integer, Integer))
            Dim moved = CellData.ToList()
            CellData.Clear()
            For Each kv In moved
                CellData((newRow(kv.Key.Row), kv.Key.Column)) = kv.Value
                If kv.Value.Formula IsNot Nothing Then
                    kv.Value.Formula = Regex.Replace(kv.Value.Formula, "R(\d+)C", Function(m) "R" & newRow(CInt(m.Groups(1).Value)) & "C", RegexOptions.IgnoreCase)
                End If
            Next
            Dim hidden = HiddenRows.ToList()
            HiddenRows.Clear()
            For Each row In hidden
                HiddenRows.Add(newRow(row))
            Next
        End Sub
    End Class

    ''' <summary>What one cell holds.</summary>
    Friend Class Cell
        Public Value As Object
        Public Formula As String
        Public NumberFormat As String = "General"
        Public WrapText As Boolean
        Public Bold As Boolean
        Public FontSize As Double = 11
        Public FontName As String = "Calibri"
        Public ColorIndex As Integer
    End Class

End Namespace
