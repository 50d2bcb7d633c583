' Hosts a Crystal Reports viewer that uses a connection handed in through SetDbConnection. On
' closing, it disposes the report's tables, then closes and disposes the report source, with each
' step in its own Try so a failure is logged and the next step still runs.
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared

Public Class frmReport
  Public rptid As Integer
  Public formatid As Integer
  '
  Private Cn As Data.SqlClient.SqlConnection
  ''' <summary>
  ''' Becomes True when the viewer raises an error and is never reset.
  ''' </summary>
  Private ErrorExists As Boolean = False
  '
  Public Sub SetDbConnection(ByRef Cnn As SqlClient.SqlConnection)
    Cn = Cnn
    crvReport.ShowLogo = False
  End Sub

  Private Sub frmReport_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Dim Table As CrystalDecisions.CrystalReports.Engine.Table

    Try
      For Each Table In crvReport.ReportSource.Database.Tables
        Table.Dispose()
      Next
    Catch ex As Exception
      SubLogEvent(ex.ToString, 0, "", "")
    End Try

    Try
      crvReport.ReportSource.Close()
    Catch ex As Exception
      SubLogEvent(ex.ToString, 0, "", "")
    End Try

    Try
      crvReport.ReportSource.Dispose()
    Catch ex As Exception
      SubLogEvent(ex.ToString, 0, "", "")
    End Try

    ' Forces a garbage collection once the report objects are disposed.
    System.GC.Collect()
  End Sub

  Private Sub crvReport_Error(ByVal source As Object, ByVal e As CrystalDecisions.Windows.Forms.ExceptionEventArgs) Handles crvReport.Error
    ErrorExists = True
  End Sub
End Class
