' Lists invoices returned by a stored procedure in a grid, lets the user tick rows, and passes
' each ticked invoice to QuickBooks through the eFQBI_SendInvoices object. On load, the form reads
' a back-days company setting for its status text and fills the grid. The date pickers and the
' resend checkbox refill the grid whenever they change. The public Exception field is the shared
' error channel: SubSendInvoicestoQB sets it after each QuickBooks request, and btnSend_Click
' checks it after every row and throws it to stop the batch. Option Compare Text makes the Like
' tests in SubSendInvoicestoQB case-insensitive.
Option Compare Text
Imports eFAACTQBD
Imports eFD_QBHandler
Imports zalvilix
Imports zalvilix.web.convert
Imports zalvilix.web.package
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Forms
Public Class frmSendInvoices

    ''' <summary>
    ''' Shared error slot. The catch blocks in BackDays and FillGrid store errors here,
    ''' SubSendInvoicestoQB sets or clears it, and the Load handler and btnSend_Click read it
    ''' afterwards.
    ''' </summary>
    Public Exception As Exception
    Public WithEvents QBSendInvoices As New eFQBI_SendInvoices
    ''' <summary>
    ''' Overwritten on load by BackDays, so this value only lasts until the form loads. It appears
    ''' only in the "all invoices sent" status message.
    ''' </summary>
    Public MyBackDays As String = "90"
    ''' <summary>
    ''' Reset at the start of each send batch and set when QuickBooks replies "Invoice sent...". It
    ''' picks the final status message.
    ''' </summary>
    Private BillableNotUpdated As Boolean = False

    Private Sub frmSendInvoices_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Me.Cursor = Cursors.AppStarting
            MyBackDays = BackDays()
            lblStatus.Text = ""
            FillGrid()
            Me.Cursor = Cursors.Default


            ' An error stored by BackDays or FillGrid is rethrown here so the catch below records
            ' it and reports it through SubErrHandler.
            If Exception Is Nothing Then
                If (grdInvoices.RowCount = 0) Then

                    lblStatus.Text = "All invoices within the past " & MyBackDays & " days have been sent."
                End If
            Else
                Exception = New Exception(Exception.Message)
                Throw Exception

            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Error, True, True)
        End Try
    End Sub

    Function BackDays() As String
        Dim result As String = False
        Try

            Dim myParms As New parms
            With myParms
                .Add(New parm("SettingType", SqlDbType.NVarChar, "BackPickupDays"))

            End With
            Dim dr As IDataReader

            dr = eFAACT.GetData(DBName, "ef_companysettings_get", myParms)
            ' If the procedure returns several rows, the last row's SettingValue wins.
            While dr.Read()
                result = dr.GetValue(dr.GetOrdinal("SettingValue"))
            End While
            myParms.Clear()

            dr.Close()

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Warning, True, True)
        End Try

        Return result
    End Function
    Sub FillGrid()

        Try
            Dim myparms As New parms
            With myparms
                ' An unchecked picker adds no parameter, so that side of the date range is not
                ' sent to the procedure.
                If DPStartDate.Checked Then .Add(New parm("@startdate", SqlDbType.DateTime, DPStartDate.Value))
                If DPEndDate.Checked Then .Add(New parm("@enddate", SqlDbType.DateTime, DPEndDate.Value))
                If chkIncludeSentInvoices.Checked Then .Add(New parm("resend", SqlDbType.Bit, "1"))
            End With
            Dim dr As IDataReader
            dr = eFAACT.GetData(DBName, "ef_qbi_sendinvoices_get", myparms)

            Dim dt As DataTable
            dt = New DataTable
            ' Load drains the reader into the table, which then becomes the grid's data source.
            dt.Load(dr)
            grdInvoices.DataSource = dt
            btnSend.Enabled = True

            ' Column 5 holds the invoice number sent to QuickBooks. Only the first number longer
            ' than maxLen raises the warning, and sending stays enabled.
            Dim maxLen As Integer = 11
            For Each gridRow As DataGridViewRow In grdInvoices.Rows
                If Len(gridRow.Cells(5).Value) > maxLen Then
                    lblStatus.Text = "Invoice number (with prefix) exceeds the maximum length of " & maxLen & " set by your QuickBooks version."
                    Exit For
                End If
            Next

        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Error, True, True)
        End Try

    End Sub

    Private Function MaintainCalcSI() As String
        Dim Result As String = Nothing
        Try

        Catch ex As Exception
            SubErrHandler(ex.Message, 0, ex.Source, "", MessageBoxIcon.Error, True, True)
        End Try
        Return Result
    End Function

    Private Function GetARCount() As Integer
        Dim Result As Integer = 0
        Try
        Catch e As Exception
            SubErrHandler(e.Message, 0, e.Source, "", MessageBoxIcon.Error, False, True)
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Keeps the tick box in column 0 in step with row selection. When the entered row is selected,
    ''' it is ticked, and its neighbours are ticked or unticked to match their own selection. For
    ''' example, entering row 3 with rows 2 to 4 selected ticks rows 2, 3 and 4. Rows 0 and 1 are
    ''' excluded by the index tests.
    ''' </summary>
    Private Sub grdInvoices_RowEnter(sender As Object, e As DataGridViewCellEventArgs) Handles grdInvoices.RowEnter
        If e.RowIndex > 0 Then
            If grdInvoices.Rows(e.RowIndex).Selected Then

                grdInvoices.Rows(e.RowIndex).Cells(0).Value = True
                'select entire block starting with start index
                If e.RowIndex < grdInvoices.RowCount - 1 Then
                    If grdInvoices.Rows(e.RowIndex + 1).Selected Then
                        grdInvoices.Rows(e.RowIndex + 1).Cells(0).Value = True
                    Else
                        grdInvoices.Rows(e.RowIndex + 1).Cells(0).Value = False
                    End If
                End If
                If e.RowIndex > 1 Then
                    If grdInvoices.Rows(e.RowIndex - 1).Selected Then
                        grdInvoices.Rows(e.RowIndex - 1).Cells(0).Value = True
                    Else
                        grdInvoices.Rows(e.RowIndex - 1).Cells(0).Value = False
                    End If
                End If
            End If
        End If
    End Sub

    Sub SubSendInvoicestoQB(ByVal CustJobListID As String, ByVal ARAccountListID As String, ByVal InvoiceNbr As String, ByVal SessionID As Integer, ByVal InvoiceEnd As Date)
        ' Cleared first so an error left by an earlier row does not stop the caller's loop.
        Exception = Nothing
        Try
            QBSendInvoices.QBRequests(CustJobListID, ARAccountListID, InvoiceNbr, InvoiceEnd)

            ' "*...*" matches the text anywhere in ActionCancelled, while "Invoice sent*" only
            ' matches a prefix.
            If QBSendInvoices.ActionCancelled Like "*Could not start QuickBooks*" Then
                lblStatus.Text = "Could not connect to QuickBooks, ensure your company file is opened. "
                Exception = New Exception("Could not connect to QuickBooks, ensure your company file is opened. ")
            ElseIf QBSendInvoices.ActionCancelled Like "Invoice sent*" Then
                lblStatus.Text = QBSendInvoices.ActionCancelled
                BillableNotUpdated = True
            ElseIf Not QBSendInvoices.Exception Is Nothing Or Not QBSendInvoices.ActionCancelled Is Nothing Then
                lblStatus.Text = QBSendInvoices.ActionCancelled
                Exception = New Exception(QBSendInvoices.ActionCancelled)
            End If
        Catch ex As Exception
            Exception = ex
            SubErrHandler(Exception.Message, 0, Exception.Source, "", MessageBoxIcon.Exclamation, True, True)
        End Try

    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub chkIncludeSentInvoices_Click(sender As Object, e As EventArgs) Handles chkIncludeSentInvoices.Click
        If chkIncludeSentInvoices.Checked Then
            ' Column 6 is shown only while resending. FillGrid then refetches with the resend
            ' parameter.
            grdInvoices.Columns(6).Visible = True
            MsgBox("You have selected to RESEND invoices.  Delete the original invoice to avoid duplication." & vbNewLine & vbNewLine & "By design, eFAACT does not delete invoices from QuickBooks.", MsgBoxStyle.Exclamation, "ReSending Invoices")
        Else
            grdInvoices.Columns(6).Visible = False
        End If

        FillGrid()
        lblStatus.Text = Nothing
        My.Application.DoEvents()

    End Sub


    Private Sub btAssignItem_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub btnCancel_Click_1(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub


    ''' <summary>
    ''' Closing, whether from the Cancel button or the window, brings the main form back.
    ''' </summary>
    Private Sub frmSendInvoices_Closing(sender As Object, e As CancelEventArgs) Handles Me.Closing
        frmMain.Show()
    End Sub

    Private Sub DPStartDate_ValueChanged(sender As Object, e As EventArgs) Handles DPStartDate.ValueChanged
        ' Clamps the start date so the range never inverts.
        If DPStartDate.Value > DPEndDate.Value Then
            DPStartDate.Value = DPEndDate.Value
        End If
        FillGrid()
    End Sub

    Private Sub DPEndDate_ValueChanged(sender As Object, e As EventArgs) Handles DPEndDate.ValueChanged
        ' Moving the end date before the start drags the start date along. That raises
        ' DPStartDate_ValueChanged, so the grid is refilled twice.
        If (DPEndDate.Value < DPStartDate.Value) Then
            DPStartDate.Value = DPEndDate.Value
        End If
        FillGrid()
    End Sub

    Private Sub btnSend_Click(sender As Object, e As EventArgs) Handles btnSend.Click

        Me.Cursor = Cursors.WaitCursor
        ' Commits a pending checkbox edit so a tick the user just clicked is visible in Cells(0)
        ' during the loop.
        grdInvoices.EndEdit()
        Try

            Dim CustJobListID As String = Nothing
            Dim ARAccountListID As String = Nothing
            Dim strInvoiceNbr As String = Nothing
            Dim SessionID As Integer = 0
            Dim InvoiceStart As Date
            Dim InvoiceEnd As Date
            lblStatus.Text = "Sending Invoices to QuickBooks..."
            My.Application.DoEvents()
            Dim someToSend As Boolean = False
            BillableNotUpdated = False
            For Each gridRow As DataGridViewRow In grdInvoices.Rows

                ' Column layout relied on here: 1 is the name shown in the status text, 2 and 3
                ' are the invoice dates, 5 is the invoice number, 7 is the customer job list ID,
                ' and 8 is the AR account list ID.
                If gridRow.Cells(0).Value = True Then
                    someToSend = True
                    CustJobListID = gridRow.Cells(7).Value
                    strInvoiceNbr = gridRow.Cells(5).Value
                    InvoiceStart = gridRow.Cells(2).Value
                    InvoiceEnd = gridRow.Cells(3).Value
                    ARAccountListID = gridRow.Cells(8).Value
                    SubSendInvoicestoQB(CustJobListID, ARAccountListID, strInvoiceNbr, SessionID, InvoiceEnd)
                    ' The first failure leaves the loop through the catch. Rows already sent have
                    ' been unticked, later rows keep their ticks, and the grid is not refilled.
                    If Not Exception Is Nothing Then

                        Throw Exception
                    Else
                        ' Unticking a sent row means a rerun after a failure skips the invoices
                        ' already sent.
                        gridRow.Cells(0).Value = False
                        lblStatus.Text = "Invoice " + strInvoiceNbr + " sent for " + gridRow.Cells(1).Value
                        My.Application.DoEvents()
                    End If
                End If

            Next
            Me.Cursor = Cursors.Default
            ' The billable-status warning is shown if any row in this batch replied "Invoice
            ' sent...".
            lblStatus.Text = If(BillableNotUpdated, "Send of invoices complete.  Billable status sync did NOT complete due to manual changes in QuickBooks, see eF user manual for details. ", "Send of invoices complete.")
            ' Refills the grid from the database so it reflects the completed sends.
            FillGrid()
            My.Application.DoEvents()

        Catch ex As Exception

            Me.Cursor = Cursors.Default
            lblStatus.Text = "Invoice to QuickBooks - Unsuccessful"
            SubErrHandler(ex.Message, 0, ex.Source, "", MessageBoxIcon.Error, True, True)
        End Try
    End Sub

    Private Sub HelpURL_Click(sender As Object, e As EventArgs) Handles HelpURL.Click
        System.Diagnostics.Process.Start(HelpLink(129))
    End Sub

End Class
