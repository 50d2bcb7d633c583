' Stand-in for the Crystal Reports viewer control, which is not available here.
' It draws no report: it shows, as text, the report's file name and the values of its parameters,
' so a run can be seen. The same text is the control's Text.
Imports System.Text
Imports System.Windows.Forms
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Namespace CrystalDecisions.Windows.Forms

    Public Class CrystalReportViewer
        Inherits UserControl

        Private ReadOnly page As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Both}
        Private source As Object

        ''' <summary>Raised when the report cannot be shown.</summary>
        Public Event [Error](source As Object, e As ExceptionEventArgs)

        Public Sub New()
            Controls.Add(page)
        End Sub

        Public Property ActiveViewIndex As Integer
        Public Property ShowTextSearchButton As Boolean
        Public Property EnableRefresh As Boolean
        Public Property ShowLogo As Boolean

        ''' <summary>The report shown: a ReportDocument.</summary>
        Public Property ReportSource As Object
            Get
                Return source
            End Get
            Set(value As Object)
                source = value
                ShowReport()
            End Set
        End Property

        Private Sub ShowReport()
            Try
                Dim text As New StringBuilder
                If source IsNot Nothing Then
                    Dim rpt As ReportDocument = CType(source, ReportDocument)
                    text.AppendLine("Report: " & rpt.DisplayName)
                    For Each field As ParameterField In rpt.ParameterFields
                        Dim values As New List(Of String)
                        For Each value In field.CurrentValues
                            values.Add(Convert.ToString(value))
                        Next
                        text.AppendLine(field.Name & " = " & String.Join(", ", values))
                    Next
                End If
                page.Text = text.ToString()
                Me.Text = page.Text
            Catch ex As Exception
                RaiseEvent [Error](Me, New ExceptionEventArgs(ex))
            End Try
        End Sub
    End Class

    Public Class ExceptionEventArgs
        Inherits EventArgs

        Public Sub New(ex As Exception)
            Exception = ex
        End Sub

        Public ReadOnly Property Exception As Exception
    End Class

End Namespace
