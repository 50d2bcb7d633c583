' Runs the database preparation step behind the PY-IC reports and then resets state on the reports
' form. Prep calls ef_indirectrates_calcprep with an end date and records that date in
' LastDateRun. CleanUp calls the same procedure with no parameters, restores the form's date
' pickers and clears LastDateRun. Both methods catch errors into the public Exception field
' instead of throwing.
Imports System.Data.OleDb
Imports System.Data
Imports System.Globalization
Public Class clsPYICRptPrep
    Public proCleanUpRequired As Boolean = False
    Dim Cn As OleDbConnection
    Public Exception As Exception = Nothing
    ''' <summary>
    ''' Prepares the data used by PY-IC reports.
    ''' </summary>
    Public Sub Prep(ByVal EndDate As Date)
        Exception = Nothing
        Try
            Dim ps As New zalvilix.web.package.parms
            With ps
                ' EndDate is sent as text in a culture-independent ISO 8601 format.
                .Add(New zalvilix.web.package.parm("EndDate", SqlDbType.NVarChar, EndDate.ToString("yyyy-MM-dd'T'HH:mm:ss", CultureInfo.InvariantCulture)))
            End With
            ' The reader is opened only to run the procedure and is disposed at once; no rows are
            ' read.
            Using dr As IDataReader = eFAACT.GetData(DBName, "ef_indirectrates_calcprep", ps)
            End Using
            LastDateRun = EndDate
            frmReports.lblStatus.Text = ""
            ' DoEvents lets the form repaint the cleared status label before control returns.
            My.Application.DoEvents()
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
    Public Sub CleanUp()
        Exception = Nothing
        Try
            Dim ps As New zalvilix.web.package.parms
            Using dr As IDataReader = eFAACT.GetData(DBName, "ef_indirectrates_calcprep", ps)
            End Using
            frmReports.dtpEnd.Value = frmReports.MaxSessionStartEnd("End", Date.Now())
            ' The start picker is computed from the end picker's new value, so the end must be set
            ' first.
            frmReports.dtpStart.Value = frmReports.MaxSessionStartEnd("Start", frmReports.dtpEnd.Value)
            ' CDate(Nothing) yields Date's default value.
            LastDateRun = CDate(Nothing)
            frmReports.lblStatus.Text = ""
            My.Application.DoEvents()
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub

End Class
