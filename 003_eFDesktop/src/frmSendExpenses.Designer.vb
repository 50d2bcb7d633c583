<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendExpenses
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendExpenses))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tsStatus = New System.Windows.Forms.ToolStrip()
        Me.status = New System.Windows.Forms.ToolStripLabel()
        Me.lblStatus = New System.Windows.Forms.ToolStripLabel()
        Me.tsButton = New System.Windows.Forms.ToolStrip()
        Me.FormHeader = New System.Windows.Forms.ToolStripLabel()
        Me.HelpURL = New System.Windows.Forms.ToolStripButton()
        Me.btnClose2 = New System.Windows.Forms.ToolStripButton()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuPrintMsgs = New System.Windows.Forms.ToolStripMenuItem()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DPStartDate = New System.Windows.Forms.DateTimePicker()
        Me.lblEndDate = New System.Windows.Forms.Label()
        Me.lblStartDate = New System.Windows.Forms.Label()
        Me.tvEmployeeswithExpenses = New System.Windows.Forms.TreeView()
        Me.DPEndDate = New System.Windows.Forms.DateTimePicker()
        Me.ChkReset = New System.Windows.Forms.CheckBox()
        Me.QBPBar = New System.Windows.Forms.ProgressBar()
        Me.lblQBBar = New System.Windows.Forms.Label()
        Me.eFCheckup = New System.Windows.Forms.LinkLabel()
        Me.chkAllUsers = New System.Windows.Forms.CheckBox()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.Label1 = New System.Windows.Forms.ToolStripLabel()
        Me.btnUpdERDate = New System.Windows.Forms.ToolStripButton()
        Me.btnReceiptDownload = New System.Windows.Forms.ToolStripButton()
        Me.btnResetExpenses = New System.Windows.Forms.ToolStripButton()
        Me.btnSendExpenses = New System.Windows.Forms.ToolStripButton()
        Me.tsStatus.SuspendLayout()
        Me.tsButton.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'tsStatus
        '
        Me.tsStatus.AutoSize = False
        Me.tsStatus.BackColor = System.Drawing.Color.Snow
        Me.tsStatus.Dock = System.Windows.Forms.DockStyle.None
        Me.tsStatus.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsStatus.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsStatus.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.status, Me.lblStatus})
        Me.tsStatus.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsStatus.Location = New System.Drawing.Point(14, 87)
        Me.tsStatus.Name = "tsStatus"
        Me.tsStatus.Size = New System.Drawing.Size(1111, 26)
        Me.tsStatus.TabIndex = 8
        '
        'status
        '
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(0, 23)
        '
        'lblStatus
        '
        Me.lblStatus.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.lblStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Teal
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(50, 0, 0, 0)
        Me.lblStatus.Size = New System.Drawing.Size(50, 23)
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStatus.ToolTipText = "Click arrow at end to view a long message"
        '
        'tsButton
        '
        Me.tsButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.tsButton.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsButton.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsButton.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsButton.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FormHeader, Me.HelpURL, Me.btnClose2})
        Me.tsButton.Location = New System.Drawing.Point(0, 0)
        Me.tsButton.Name = "tsButton"
        Me.tsButton.Size = New System.Drawing.Size(1134, 31)
        Me.tsButton.TabIndex = 10
        Me.tsButton.Text = "ToolStrip1"
        '
        'FormHeader
        '
        Me.FormHeader.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormHeader.ForeColor = System.Drawing.Color.White
        Me.FormHeader.Name = "FormHeader"
        Me.FormHeader.Size = New System.Drawing.Size(261, 28)
        Me.FormHeader.Text = "eFAACT Desktop:  SEND EXPENSES"
        Me.FormHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'HelpURL
        '
        Me.HelpURL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpURL.Image = CType(resources.GetObject("HelpURL.Image"), System.Drawing.Image)
        Me.HelpURL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpURL.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.HelpURL.Name = "HelpURL"
        Me.HelpURL.Size = New System.Drawing.Size(28, 28)
        Me.HelpURL.Text = "ToolStripButton1"
        Me.HelpURL.ToolTipText = "User Manual"
        '
        'btnClose2
        '
        Me.btnClose2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnClose2.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose2.ForeColor = System.Drawing.Color.White
        Me.btnClose2.Image = CType(resources.GetObject("btnClose2.Image"), System.Drawing.Image)
        Me.btnClose2.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClose2.Margin = New System.Windows.Forms.Padding(0, 1, 2, 2)
        Me.btnClose2.Name = "btnClose2"
        Me.btnClose2.Size = New System.Drawing.Size(70, 28)
        Me.btnClose2.Text = "Close"
        Me.btnClose2.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.btnClose2.ToolTipText = "Close form"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuPrintMsgs})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(161, 26)
        '
        'mnuPrintMsgs
        '
        Me.mnuPrintMsgs.Name = "mnuPrintMsgs"
        Me.mnuPrintMsgs.Size = New System.Drawing.Size(160, 22)
        Me.mnuPrintMsgs.Text = "Send to printer"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "MsgType"
        Me.DataGridViewTextBoxColumn1.HeaderText = "MsgType"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 74
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "MsgSeverityDesc"
        Me.DataGridViewTextBoxColumn2.HeaderText = "MsgSeverityDesc"
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Visible = False
        Me.DataGridViewTextBoxColumn2.Width = 113
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "MsgTypeDesc"
        Me.DataGridViewTextBoxColumn3.HeaderText = "MsgTypeDesc"
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        Me.DataGridViewTextBoxColumn3.Width = 99
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "MsgComponent"
        Me.DataGridViewTextBoxColumn4.HeaderText = "MsgComponent"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        Me.DataGridViewTextBoxColumn4.Width = 104
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "MsgText"
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Verdana", 7.25!)
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridViewTextBoxColumn5.FillWeight = 162.4366!
        Me.DataGridViewTextBoxColumn5.HeaderText = "Message"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Width = 220
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "MsgAction"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Verdana", 7.25!)
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn6.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn6.FillWeight = 37.56345!
        Me.DataGridViewTextBoxColumn6.HeaderText = "Action"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "MsgDate"
        Me.DataGridViewTextBoxColumn7.HeaderText = "MsgDate"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 73
        '
        'DPStartDate
        '
        Me.DPStartDate.CalendarFont = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPStartDate.Checked = False
        Me.DPStartDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DPStartDate.Location = New System.Drawing.Point(104, 41)
        Me.DPStartDate.Name = "DPStartDate"
        Me.DPStartDate.ShowCheckBox = True
        Me.DPStartDate.Size = New System.Drawing.Size(149, 26)
        Me.DPStartDate.TabIndex = 2
        '
        'lblEndDate
        '
        Me.lblEndDate.AutoSize = True
        Me.lblEndDate.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.Location = New System.Drawing.Point(285, 47)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(68, 19)
        Me.lblEndDate.TabIndex = 5
        Me.lblEndDate.Text = "End Date:"
        '
        'lblStartDate
        '
        Me.lblStartDate.AutoSize = True
        Me.lblStartDate.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDate.Location = New System.Drawing.Point(10, 48)
        Me.lblStartDate.Margin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(75, 19)
        Me.lblStartDate.TabIndex = 4
        Me.lblStartDate.Text = "Start Date:"
        Me.lblStartDate.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tvEmployeeswithExpenses
        '
        Me.tvEmployeeswithExpenses.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvEmployeeswithExpenses.BackColor = System.Drawing.SystemColors.Window
        Me.tvEmployeeswithExpenses.CheckBoxes = True
        Me.tvEmployeeswithExpenses.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvEmployeeswithExpenses.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.tvEmployeeswithExpenses.Location = New System.Drawing.Point(12, 206)
        Me.tvEmployeeswithExpenses.Name = "tvEmployeeswithExpenses"
        Me.tvEmployeeswithExpenses.ShowLines = False
        Me.tvEmployeeswithExpenses.Size = New System.Drawing.Size(1072, 363)
        Me.tvEmployeeswithExpenses.TabIndex = 1
        '
        'DPEndDate
        '
        Me.DPEndDate.CalendarFont = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPEndDate.Checked = False
        Me.DPEndDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPEndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DPEndDate.Location = New System.Drawing.Point(375, 43)
        Me.DPEndDate.Name = "DPEndDate"
        Me.DPEndDate.ShowCheckBox = True
        Me.DPEndDate.Size = New System.Drawing.Size(150, 26)
        Me.DPEndDate.TabIndex = 3
        '
        'ChkReset
        '
        Me.ChkReset.AutoSize = True
        Me.ChkReset.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ChkReset.Location = New System.Drawing.Point(578, 46)
        Me.ChkReset.Name = "ChkReset"
        Me.ChkReset.Size = New System.Drawing.Size(358, 23)
        Me.ChkReset.TabIndex = 14
        Me.ChkReset.Text = "Include users for re-sending expenses (dates required)"
        Me.ChkReset.UseVisualStyleBackColor = True
        '
        'QBPBar
        '
        Me.QBPBar.ForeColor = System.Drawing.Color.DarkSeaGreen
        Me.QBPBar.Location = New System.Drawing.Point(222, 116)
        Me.QBPBar.Name = "QBPBar"
        Me.QBPBar.Size = New System.Drawing.Size(433, 27)
        Me.QBPBar.TabIndex = 47
        '
        'lblQBBar
        '
        Me.lblQBBar.AutoSize = True
        Me.lblQBBar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblQBBar.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQBBar.ForeColor = System.Drawing.Color.Black
        Me.lblQBBar.Location = New System.Drawing.Point(9, 120)
        Me.lblQBBar.Name = "lblQBBar"
        Me.lblQBBar.Size = New System.Drawing.Size(172, 19)
        Me.lblQBBar.TabIndex = 48
        Me.lblQBBar.Text = "Connecting to QuickBooks"
        Me.lblQBBar.Visible = False
        '
        'eFCheckup
        '
        Me.eFCheckup.AutoSize = True
        Me.eFCheckup.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eFCheckup.Location = New System.Drawing.Point(740, 118)
        Me.eFCheckup.Name = "eFCheckup"
        Me.eFCheckup.Size = New System.Drawing.Size(228, 20)
        Me.eFCheckup.TabIndex = 46
        Me.eFCheckup.TabStop = True
        Me.eFCheckup.Text = "eFAACT Checkup:  Send Expenses"
        Me.eFCheckup.Visible = False
        '
        'chkAllUsers
        '
        Me.chkAllUsers.AutoSize = True
        Me.chkAllUsers.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllUsers.ForeColor = System.Drawing.Color.Black
        Me.chkAllUsers.Location = New System.Drawing.Point(22, 171)
        Me.chkAllUsers.Name = "chkAllUsers"
        Me.chkAllUsers.Size = New System.Drawing.Size(89, 24)
        Me.chkAllUsers.TabIndex = 44
        Me.chkAllUsers.Text = "Check All"
        Me.chkAllUsers.UseVisualStyleBackColor = True
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = System.Drawing.Color.Snow
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Label1, Me.btnUpdERDate, Me.btnReceiptDownload, Me.btnResetExpenses, Me.btnSendExpenses})
        Me.ToolStrip1.Location = New System.Drawing.Point(154, 168)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(930, 35)
        Me.ToolStrip1.TabIndex = 49
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(181, 32)
        Me.Label1.Text = "Users with expenses ready"
        '
        'btnUpdERDate
        '
        Me.btnUpdERDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnUpdERDate.ForeColor = System.Drawing.Color.Black
        Me.btnUpdERDate.Image = CType(resources.GetObject("btnUpdERDate.Image"), System.Drawing.Image)
        Me.btnUpdERDate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnUpdERDate.Margin = New System.Windows.Forms.Padding(80, 1, 0, 2)
        Me.btnUpdERDate.Name = "btnUpdERDate"
        Me.btnUpdERDate.Size = New System.Drawing.Size(122, 32)
        Me.btnUpdERDate.Text = "Advance Date"
        Me.btnUpdERDate.ToolTipText = "Update expense rpt date so it is processed  in next period."
        '
        'btnReceiptDownload
        '
        Me.btnReceiptDownload.Font = New System.Drawing.Font("Segoe UI", 10.2!)
        Me.btnReceiptDownload.ForeColor = System.Drawing.Color.Black
        Me.btnReceiptDownload.Image = CType(resources.GetObject("btnReceiptDownload.Image"), System.Drawing.Image)
        Me.btnReceiptDownload.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnReceiptDownload.Margin = New System.Windows.Forms.Padding(30, 1, 0, 2)
        Me.btnReceiptDownload.Name = "btnReceiptDownload"
        Me.btnReceiptDownload.Size = New System.Drawing.Size(87, 32)
        Me.btnReceiptDownload.Text = "Receipts"
        '
        'btnResetExpenses
        '
        Me.btnResetExpenses.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnResetExpenses.ForeColor = System.Drawing.Color.Black
        Me.btnResetExpenses.Image = CType(resources.GetObject("btnResetExpenses.Image"), System.Drawing.Image)
        Me.btnResetExpenses.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.btnResetExpenses.Margin = New System.Windows.Forms.Padding(30, 1, 0, 2)
        Me.btnResetExpenses.Name = "btnResetExpenses"
        Me.btnResetExpenses.Size = New System.Drawing.Size(81, 32)
        Me.btnResetExpenses.Text = "Resend"
        Me.btnResetExpenses.ToolTipText = "Resend Expense Reports"
        '
        'btnSendExpenses
        '
        Me.btnSendExpenses.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnSendExpenses.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSendExpenses.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendExpenses.ForeColor = System.Drawing.Color.White
        Me.btnSendExpenses.Image = CType(resources.GetObject("btnSendExpenses.Image"), System.Drawing.Image)
        Me.btnSendExpenses.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSendExpenses.Margin = New System.Windows.Forms.Padding(0, 1, 1, 2)
        Me.btnSendExpenses.Name = "btnSendExpenses"
        Me.btnSendExpenses.Size = New System.Drawing.Size(128, 32)
        Me.btnSendExpenses.Text = "Send Expenses"
        Me.btnSendExpenses.ToolTipText = "Send expenses to QuickBooks."
        '
        'frmSendExpenses
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(1134, 581)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.QBPBar)
        Me.Controls.Add(Me.lblQBBar)
        Me.Controls.Add(Me.tsButton)
        Me.Controls.Add(Me.eFCheckup)
        Me.Controls.Add(Me.tsStatus)
        Me.Controls.Add(Me.chkAllUsers)
        Me.Controls.Add(Me.tvEmployeeswithExpenses)
        Me.Controls.Add(Me.ChkReset)
        Me.Controls.Add(Me.DPStartDate)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.DPEndDate)
        Me.Controls.Add(Me.lblStartDate)
        Me.ForeColor = System.Drawing.Color.Black
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1150, 0)
        Me.Name = "frmSendExpenses"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.tsStatus.ResumeLayout(False)
        Me.tsStatus.PerformLayout()
        Me.tsButton.ResumeLayout(False)
        Me.tsButton.PerformLayout()
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tsStatus As System.Windows.Forms.ToolStrip
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripLabel
    Friend WithEvents tsButton As System.Windows.Forms.ToolStrip
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuPrintMsgs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DPStartDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblEndDate As System.Windows.Forms.Label
    Friend WithEvents lblStartDate As System.Windows.Forms.Label
    Friend WithEvents tvEmployeeswithExpenses As System.Windows.Forms.TreeView
    Friend WithEvents DPEndDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents ChkReset As System.Windows.Forms.CheckBox
    Friend WithEvents chkAllUsers As System.Windows.Forms.CheckBox
    Friend WithEvents btnClose2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents status As System.Windows.Forms.ToolStripLabel
    Friend WithEvents FormHeader As System.Windows.Forms.ToolStripLabel
    Friend WithEvents HelpURL As System.Windows.Forms.ToolStripButton
    Friend WithEvents eFCheckup As LinkLabel
    Friend WithEvents QBPBar As ProgressBar
    Friend WithEvents lblQBBar As Label
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents Label1 As ToolStripLabel
    Friend WithEvents btnUpdERDate As ToolStripButton
    Friend WithEvents btnReceiptDownload As ToolStripButton
    Friend WithEvents btnSendExpenses As ToolStripButton
    Friend WithEvents btnResetExpenses As ToolStripButton
End Class
