<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendInvoices
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendInvoices))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.MyHeader = New System.Windows.Forms.TextBox()
        Me.grdInvoices = New System.Windows.Forms.DataGridView()
        Me.chkBox = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FullName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InvoiceStart = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InvoiceEnd = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InvoiceTotal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InvoiceNbr = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.InvoiceSentToQB = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ListID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ARAccountListID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chkIncludeSentInvoices = New System.Windows.Forms.CheckBox()
        Me.tsStatus1 = New System.Windows.Forms.ToolStrip()
        Me.btnSend = New System.Windows.Forms.ToolStripButton()
        Me.btAssignItem = New System.Windows.Forms.ToolStripButton()
        Me.tsStatus = New System.Windows.Forms.ToolStrip()
        Me.btnCancel = New System.Windows.Forms.ToolStripButton()
        Me.FormHeader = New System.Windows.Forms.ToolStripLabel()
        Me.HelpURL = New System.Windows.Forms.ToolStripButton()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.DPStartDate = New System.Windows.Forms.DateTimePicker()
        Me.DPEndDate = New System.Windows.Forms.DateTimePicker()
        Me.lblEndDate = New System.Windows.Forms.Label()
        Me.lblStartDate = New System.Windows.Forms.Label()
        CType(Me.grdInvoices, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsStatus1.SuspendLayout()
        Me.tsStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'MyHeader
        '
        Me.MyHeader.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MyHeader.BackColor = System.Drawing.Color.Snow
        Me.MyHeader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MyHeader.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MyHeader.ForeColor = System.Drawing.Color.Black
        Me.MyHeader.Location = New System.Drawing.Point(12, 34)
        Me.MyHeader.Multiline = True
        Me.MyHeader.Name = "MyHeader"
        Me.MyHeader.ReadOnly = True
        Me.MyHeader.Size = New System.Drawing.Size(1133, 127)
        Me.MyHeader.TabIndex = 11
        Me.MyHeader.TabStop = False
        Me.MyHeader.Text = resources.GetString("MyHeader.Text")
        '
        'grdInvoices
        '
        Me.grdInvoices.AllowUserToAddRows = False
        Me.grdInvoices.AllowUserToDeleteRows = False
        Me.grdInvoices.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.Ivory
        Me.grdInvoices.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.grdInvoices.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdInvoices.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.grdInvoices.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdInvoices.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkBox, Me.FullName, Me.InvoiceStart, Me.InvoiceEnd, Me.InvoiceTotal, Me.InvoiceNbr, Me.InvoiceSentToQB, Me.ListID, Me.ARAccountListID})
        Me.grdInvoices.Location = New System.Drawing.Point(12, 284)
        Me.grdInvoices.Name = "grdInvoices"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdInvoices.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.grdInvoices.RowHeadersVisible = False
        Me.grdInvoices.RowHeadersWidth = 51
        Me.grdInvoices.Size = New System.Drawing.Size(1133, 383)
        Me.grdInvoices.TabIndex = 13
        '
        'chkBox
        '
        Me.chkBox.HeaderText = ""
        Me.chkBox.MinimumWidth = 6
        Me.chkBox.Name = "chkBox"
        Me.chkBox.Width = 50
        '
        'FullName
        '
        Me.FullName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.FullName.DataPropertyName = "FullName"
        Me.FullName.HeaderText = "Name"
        Me.FullName.MinimumWidth = 6
        Me.FullName.Name = "FullName"
        Me.FullName.ReadOnly = True
        '
        'InvoiceStart
        '
        Me.InvoiceStart.DataPropertyName = "InvoiceStart"
        Me.InvoiceStart.HeaderText = "Invoice Start"
        Me.InvoiceStart.MinimumWidth = 6
        Me.InvoiceStart.Name = "InvoiceStart"
        Me.InvoiceStart.ReadOnly = True
        Me.InvoiceStart.Width = 125
        '
        'InvoiceEnd
        '
        Me.InvoiceEnd.DataPropertyName = "InvoiceEnd"
        Me.InvoiceEnd.HeaderText = "Invoice End"
        Me.InvoiceEnd.MinimumWidth = 6
        Me.InvoiceEnd.Name = "InvoiceEnd"
        Me.InvoiceEnd.ReadOnly = True
        Me.InvoiceEnd.Width = 125
        '
        'InvoiceTotal
        '
        Me.InvoiceTotal.DataPropertyName = "InvoiceTotal"
        DataGridViewCellStyle4.Format = "N2"
        DataGridViewCellStyle4.NullValue = Nothing
        Me.InvoiceTotal.DefaultCellStyle = DataGridViewCellStyle4
        Me.InvoiceTotal.HeaderText = "InvoiceTotal"
        Me.InvoiceTotal.MinimumWidth = 6
        Me.InvoiceTotal.Name = "InvoiceTotal"
        Me.InvoiceTotal.ReadOnly = True
        Me.InvoiceTotal.Width = 150
        '
        'InvoiceNbr
        '
        Me.InvoiceNbr.DataPropertyName = "InvoiceNbr"
        Me.InvoiceNbr.HeaderText = "Invoice Nbr"
        Me.InvoiceNbr.MinimumWidth = 6
        Me.InvoiceNbr.Name = "InvoiceNbr"
        Me.InvoiceNbr.ReadOnly = True
        Me.InvoiceNbr.Width = 125
        '
        'InvoiceSentToQB
        '
        Me.InvoiceSentToQB.DataPropertyName = "InvoiceSentToQB"
        Me.InvoiceSentToQB.HeaderText = "Sent To QB"
        Me.InvoiceSentToQB.MinimumWidth = 6
        Me.InvoiceSentToQB.Name = "InvoiceSentToQB"
        Me.InvoiceSentToQB.ReadOnly = True
        Me.InvoiceSentToQB.Width = 125
        '
        'ListID
        '
        Me.ListID.DataPropertyName = "ListID"
        Me.ListID.HeaderText = "ListID"
        Me.ListID.MinimumWidth = 6
        Me.ListID.Name = "ListID"
        Me.ListID.ReadOnly = True
        Me.ListID.Visible = False
        Me.ListID.Width = 125
        '
        'ARAccountListID
        '
        Me.ARAccountListID.DataPropertyName = "ARAccountListID"
        Me.ARAccountListID.HeaderText = "ARAccountListID"
        Me.ARAccountListID.MinimumWidth = 6
        Me.ARAccountListID.Name = "ARAccountListID"
        Me.ARAccountListID.Visible = False
        Me.ARAccountListID.Width = 125
        '
        'chkIncludeSentInvoices
        '
        Me.chkIncludeSentInvoices.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkIncludeSentInvoices.AutoSize = True
        Me.chkIncludeSentInvoices.Location = New System.Drawing.Point(32, 253)
        Me.chkIncludeSentInvoices.Name = "chkIncludeSentInvoices"
        Me.chkIncludeSentInvoices.Size = New System.Drawing.Size(231, 25)
        Me.chkIncludeSentInvoices.TabIndex = 14
        Me.chkIncludeSentInvoices.Text = "Display invoices already sent"
        Me.chkIncludeSentInvoices.UseVisualStyleBackColor = True
        '
        'tsStatus1
        '
        Me.tsStatus1.AutoSize = False
        Me.tsStatus1.BackColor = System.Drawing.Color.Snow
        Me.tsStatus1.Dock = System.Windows.Forms.DockStyle.None
        Me.tsStatus1.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsStatus1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsStatus1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsStatus1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnSend, Me.btAssignItem})
        Me.tsStatus1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsStatus1.Location = New System.Drawing.Point(265, 232)
        Me.tsStatus1.Name = "tsStatus1"
        Me.tsStatus1.Size = New System.Drawing.Size(880, 46)
        Me.tsStatus1.TabIndex = 46
        '
        'btnSend
        '
        Me.btnSend.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnSend.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSend.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSend.ForeColor = System.Drawing.Color.White
        Me.btnSend.Image = CType(resources.GetObject("btnSend.Image"), System.Drawing.Image)
        Me.btnSend.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSend.Margin = New System.Windows.Forms.Padding(0, 1, 20, 2)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Padding = New System.Windows.Forms.Padding(5)
        Me.btnSend.Size = New System.Drawing.Size(149, 43)
        Me.btnSend.Text = "Send Invoices"
        '
        'btAssignItem
        '
        Me.btAssignItem.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btAssignItem.BackColor = System.Drawing.Color.SteelBlue
        Me.btAssignItem.Enabled = False
        Me.btAssignItem.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btAssignItem.ForeColor = System.Drawing.Color.White
        Me.btAssignItem.Image = CType(resources.GetObject("btAssignItem.Image"), System.Drawing.Image)
        Me.btAssignItem.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btAssignItem.Margin = New System.Windows.Forms.Padding(0, 1, 250, 2)
        Me.btAssignItem.Name = "btAssignItem"
        Me.btAssignItem.Size = New System.Drawing.Size(130, 43)
        Me.btAssignItem.Text = "Assign Items"
        Me.btAssignItem.Visible = False
        '
        'tsStatus
        '
        Me.tsStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.tsStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsStatus.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsStatus.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnCancel, Me.FormHeader, Me.HelpURL})
        Me.tsStatus.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsStatus.Location = New System.Drawing.Point(0, 0)
        Me.tsStatus.Name = "tsStatus"
        Me.tsStatus.Size = New System.Drawing.Size(1157, 31)
        Me.tsStatus.TabIndex = 47
        Me.tsStatus.Text = "ToolStrip1"
        '
        'btnCancel
        '
        Me.btnCancel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnCancel.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Image = CType(resources.GetObject("btnCancel.Image"), System.Drawing.Image)
        Me.btnCancel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 28)
        Me.btnCancel.Text = "Close"
        Me.btnCancel.ToolTipText = "Cancel"
        '
        'FormHeader
        '
        Me.FormHeader.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormHeader.ForeColor = System.Drawing.Color.White
        Me.FormHeader.Name = "FormHeader"
        Me.FormHeader.Size = New System.Drawing.Size(156, 28)
        Me.FormHeader.Text = "SEND INVOICES"
        '
        'HelpURL
        '
        Me.HelpURL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpURL.Image = CType(resources.GetObject("HelpURL.Image"), System.Drawing.Image)
        Me.HelpURL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpURL.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.HelpURL.Name = "HelpURL"
        Me.HelpURL.Size = New System.Drawing.Size(29, 28)
        Me.HelpURL.Text = "ToolStripButton1"
        Me.HelpURL.ToolTipText = "User Manual"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Teal
        Me.lblStatus.Location = New System.Drawing.Point(27, 164)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 28)
        Me.lblStatus.TabIndex = 48
        '
        'DPStartDate
        '
        Me.DPStartDate.CalendarFont = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPStartDate.Checked = False
        Me.DPStartDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DPStartDate.Location = New System.Drawing.Point(124, 199)
        Me.DPStartDate.Name = "DPStartDate"
        Me.DPStartDate.ShowCheckBox = True
        Me.DPStartDate.Size = New System.Drawing.Size(146, 30)
        Me.DPStartDate.TabIndex = 49
        '
        'DPEndDate
        '
        Me.DPEndDate.CalendarFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPEndDate.Checked = False
        Me.DPEndDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPEndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DPEndDate.Location = New System.Drawing.Point(396, 199)
        Me.DPEndDate.Name = "DPEndDate"
        Me.DPEndDate.ShowCheckBox = True
        Me.DPEndDate.Size = New System.Drawing.Size(138, 30)
        Me.DPEndDate.TabIndex = 50
        '
        'lblEndDate
        '
        Me.lblEndDate.AutoSize = True
        Me.lblEndDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.Location = New System.Drawing.Point(306, 207)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(84, 23)
        Me.lblEndDate.TabIndex = 52
        Me.lblEndDate.Text = "End Date:"
        '
        'lblStartDate
        '
        Me.lblStartDate.AutoSize = True
        Me.lblStartDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDate.Location = New System.Drawing.Point(28, 207)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(90, 23)
        Me.lblStartDate.TabIndex = 51
        Me.lblStartDate.Text = "Start Date:"
        '
        'frmSendInvoices
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(1157, 679)
        Me.Controls.Add(Me.DPStartDate)
        Me.Controls.Add(Me.DPEndDate)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.tsStatus)
        Me.Controls.Add(Me.tsStatus1)
        Me.Controls.Add(Me.chkIncludeSentInvoices)
        Me.Controls.Add(Me.grdInvoices)
        Me.Controls.Add(Me.MyHeader)
        Me.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1175, 0)
        Me.Name = "frmSendInvoices"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.grdInvoices, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsStatus1.ResumeLayout(False)
        Me.tsStatus1.PerformLayout()
        Me.tsStatus.ResumeLayout(False)
        Me.tsStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MyHeader As System.Windows.Forms.TextBox
    Friend WithEvents grdInvoices As System.Windows.Forms.DataGridView
    Friend WithEvents chkIncludeSentInvoices As System.Windows.Forms.CheckBox
    Friend WithEvents msgAR As System.Windows.Forms.TextBox
    Friend WithEvents MsgFFP As System.Windows.Forms.TextBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents SessionIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SessionStartDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SessionEndDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ListIDDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InvoiceNbrDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tsStatus1 As System.Windows.Forms.ToolStrip
    Friend WithEvents tsStatus As System.Windows.Forms.ToolStrip
    Friend WithEvents btnCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents FormHeader As System.Windows.Forms.ToolStripLabel
    Friend WithEvents HelpURL As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnSend As System.Windows.Forms.ToolStripButton
    Friend WithEvents btAssignItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents DPStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents DPEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents chkBox As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FullName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InvoiceStart As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InvoiceEnd As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InvoiceTotal As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InvoiceNbr As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InvoiceSentToQB As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ListID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ARAccountListID As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
