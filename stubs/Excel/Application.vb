' Stand-in for Microsoft Excel, which is not available here.
' An Application holds workbooks of worksheets in memory: the values, formulas and formats the
' program writes. Nothing is drawn or saved.
Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks
        Public ReadOnly Property WorksheetFunction As New WorksheetFunction
        Public Property ScreenUpdating As Boolean = True
        Public Property Visible As Boolean

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return Workbooks.Active
            End Get
        End Property

        ''' <summary>The sheets of the active workbook.</summary>
        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveWorkbook.Sheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Worksheet
            Get
                Return ActiveWorkbook.Sheets.Active
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return ActiveSheet.Cells
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return ActiveSheet.Columns
            End Get
        End Property

        Public Function InchesToPoints(inches As Double) As Double
            Return inches * 72
        End Function
    End Class

    Public Class Workbooks
        Implements IEnumerable

        Private ReadOnly list As New List(Of Workbook)
        Friend Property Active As Workbook

        ''' <summary>A new workbook with one sheet; it becomes the active workbook.</summary>
        Public Function Add() As Workbook
            Dim book As New Workbook
            list.Add(book)
            Active = book
            Return book
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return list.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Sheets As New Sheets

        Friend Sub New()
            Sheets.Add()
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable

        Private ReadOnly list As New List(Of Worksheet)
        Private added As Integer
        Friend Property Active As Worksheet

        ''' <summary>A new sheet placed before the active one; it becomes the active sheet.</summary>
        Public Function Add() As Worksheet
            added += 1
            Dim sheet As New Worksheet(Me, "Sheet" & added)
            list.Insert(If(Active Is Nothing, 0, list.IndexOf(Active)), sheet)
            Active = sheet
            Return sheet
        End Function

        Friend Function Contains(name As String, except As Worksheet) As Boolean
            Return list.Exists(Function(sheet) sheet IsNot except AndAlso String.Equals(sheet.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class WorksheetFunction
        ''' <summary>Adds the numbers in the given ranges and values; text and empty cells count nothing.</summary>
        Public Function Sum(ParamArray args As Object()) As Double
            Dim total As Double
            For Each arg In args
                If TypeOf arg Is Range Then
                    total += DirectCast(arg, Range).SumNumbers(False)
                ElseIf arg IsNot Nothing AndAlso IsNumeric(arg) Then
                    total += CDbl(arg)
                End If
            Next
            Return total
        End Function
    End Class

    Public Class PageSetup
        Public Property CenterHeader As String = ""
        Public Property PrintHeadings As Boolean
        Public Property PrintGridlines As Boolean
        Public Property TopMargin As Double
        Public Property BottomMargin As Double
        Public Property HeaderMargin As Double
        Public Property FooterMargin As Double
        ''' <summary>1 portrait, 2 landscape.</summary>
        Public Property Orientation As Integer = 1
    End Class

    Public Enum XlConsolidationFunction
        ''' <summary>
        ''' Excel's own xlSum is -4157, not 1. Code that names the member is unaffected, but a raw
        ''' number meant for Excel would not match here.
        ''' </summary>
        xlSum = 1
    End Enum

    Public Enum XlReferenceStyle
        xlA1 = 1
        ''' <summary>
        ''' In Excel, xlR1C1 is -4150, not 2.
        ''' </summary>
        xlR1C1 = 2
    End Enum

    Public Enum XlAutoFilterOperator
        xlAnd = 1
    End Enum

    Public Enum XlBordersIndex
        ''' <summary>
        ''' Excel numbers these from 7 (xlEdgeLeft) to 12 (xlInsideHorizontal), not from 1.
        ''' </summary>
        xlEdgeLeft = 1
        xlEdgeTop
        xlEdgeBottom
        xlEdgeRight
        xlInsideVertical
        xlInsideHorizontal
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        ''' <summary>
        ''' In Excel, xlDouble is -4119, not 2.
        ''' </summary>
        xlDouble = 2
    End Enum

    Public Enum XlBorderWeight
        ''' <summary>
        ''' In Excel, xlThin is 2; 1 is xlHairline there.
        ''' </summary>
        xlThin = 1
    End Enum

End Namespace
