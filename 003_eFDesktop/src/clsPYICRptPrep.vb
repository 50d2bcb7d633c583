Imports System.Data.OleDb
Imports System.Data
''' <summary>
''' Runs the indirect-rate preparation procedure. Errors are stored in Exception, not thrown.
''' </summary>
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
                ' EndDate is sent as text, formatted by CStr with the current culture.
                .Add(New zalvilix.web.package.parm("EndDate", SqlDbType.NVarChar, CStr(EndDate)))
            End With
            Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_indirectrates_calcprep", ps)
            ' LastDateRun is recorded only after the procedure call returns without an error.
            LastDateRun = EndDate
            frmReports.lblStatus.Text = ""
            ' Lets the cleared status label repaint before control returns.
            My.Application.DoEvents()
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub
    Public Sub CleanUp()
        Exception = Nothing
        Try
            Dim ps As New zalvilix.web.package.parms
            ' Calls the same procedure with no parameters.
            Dim dr As IDataReader = eFAACT.GetData(DBName, "ef_indirectrates_calcprep", ps)
            ' The end picker is set first because the start is computed from its value.
            frmReports.dtpEnd.Value = frmReports.MaxSessionStartEnd("End", Date.Now())
            frmReports.dtpStart.Value = frmReports.MaxSessionStartEnd("Start", frmReports.dtpEnd.Value)
            LastDateRun = CDate(Nothing)
            frmReports.lblStatus.Text = ""
            My.Application.DoEvents()
        Catch ex As Exception
            Exception = ex
        End Try
    End Sub

End Class
