Partial Class frmProcessingSchedule
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle46 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle47 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle48 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle49 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle50 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle51 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle52 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle53 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle54 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle55 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle56 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle57 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle58 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmProcessingSchedule))
        Dim DataGridViewCellStyle59 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle60 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle61 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle62 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle63 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle64 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle65 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle66 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle67 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle68 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle69 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle70 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle71 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.btnInsertDate = New System.Windows.Forms.Button()
        Me.ProcessTimer = New System.Windows.Forms.Timer(Me.components)
        Me.lblFY = New System.Windows.Forms.Label()
        Me.btnZipInvoiceReceipts = New System.Windows.Forms.Button()
        Me.grdProcessingSchedule = New System.Windows.Forms.DataGridView()
        Me.chkBox = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ProcessScheduleID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PeriodStartDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PeriodEndDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PeriodStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.QBImportDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.eFCommit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.timer = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.userlogdetail = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GLSyncDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.chkContractswithActivity = New System.Windows.Forms.CheckBox()
        Me.grdContracts = New System.Windows.Forms.DataGridView()
        Me.ContractHasSchedule = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ContractIsInvoiced = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ContractDesc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ContractListID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CNListID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PScheduleID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PStartDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PEndDate = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PStatus = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OriginalContractSelected = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.OriginalFPAmount = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.grdProcessingPreferences = New System.Windows.Forms.DataGridView()
        Me.SettingTypeLabel = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SettingType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SettingValue = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.btnApplyContractChanges = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btn1_QBTxns = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btn3_Commit = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btn2_TxnDetails = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.eFCheckup = New System.Windows.Forms.LinkLabel()
        Me.LblStatusContract = New System.Windows.Forms.Label()
        Me.chkSyncIndirectsFullFY = New System.Windows.Forms.CheckBox()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.btn4_ReSyncFY = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.lblsuggestedaction = New System.Windows.Forms.Label()
        Me.grpcontractschedule = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.FormHeader = New System.Windows.Forms.ToolStripLabel()
        Me.btnmenuClose = New System.Windows.Forms.ToolStripButton()
        Me.HelpURL = New System.Windows.Forms.ToolStripButton()
        Me.tsStatus = New System.Windows.Forms.ToolStrip()
        Me.btnAddEOM = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.btnAddEOW = New System.Windows.Forms.ToolStripButton()
        Me.scheduleDate = New System.Windows.Forms.TextBox()
        CType(Me.grdProcessingSchedule, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdContracts, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.grdProcessingPreferences, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpcontractschedule.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.tsStatus.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnInsertDate
        '
        Me.btnInsertDate.BackColor = System.Drawing.Color.Transparent
        Me.btnInsertDate.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnInsertDate.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInsertDate.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkKhaki
        Me.btnInsertDate.FlatAppearance.MouseOverBackColor = System.Drawing.Color.AntiqueWhite
        Me.btnInsertDate.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnInsertDate.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnInsertDate.Location = New System.Drawing.Point(404, 14)
        Me.btnInsertDate.MinimumSize = New System.Drawing.Size(69, 24)
        Me.btnInsertDate.Name = "btnInsertDate"
        Me.btnInsertDate.Size = New System.Drawing.Size(188, 24)
        Me.btnInsertDate.TabIndex = 1
        Me.btnInsertDate.Text = "Add/Remove Custom Schedule Date"
        Me.btnInsertDate.UseVisualStyleBackColor = False
        '
        'ProcessTimer
        '
        Me.ProcessTimer.Enabled = True
        Me.ProcessTimer.Interval = 10000
        '
        'lblFY
        '
        Me.lblFY.AutoSize = True
        Me.lblFY.BackColor = System.Drawing.Color.Transparent
        Me.lblFY.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblFY.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lblFY.Location = New System.Drawing.Point(178, 0)
        Me.lblFY.Name = "lblFY"
        Me.lblFY.Size = New System.Drawing.Size(129, 20)
        Me.lblFY.TabIndex = 19
        Me.lblFY.Text = "Current Fiscal Year"
        '
        'btnZipInvoiceReceipts
        '
        Me.btnZipInvoiceReceipts.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnZipInvoiceReceipts.BackColor = System.Drawing.Color.Transparent
        Me.btnZipInvoiceReceipts.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnZipInvoiceReceipts.FlatAppearance.MouseDownBackColor = System.Drawing.Color.DarkKhaki
        Me.btnZipInvoiceReceipts.FlatAppearance.MouseOverBackColor = System.Drawing.Color.AntiqueWhite
        Me.btnZipInvoiceReceipts.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnZipInvoiceReceipts.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZipInvoiceReceipts.ForeColor = System.Drawing.Color.Black
        Me.btnZipInvoiceReceipts.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.btnZipInvoiceReceipts.Location = New System.Drawing.Point(369, 21)
        Me.btnZipInvoiceReceipts.MinimumSize = New System.Drawing.Size(69, 24)
        Me.btnZipInvoiceReceipts.Name = "btnZipInvoiceReceipts"
        Me.btnZipInvoiceReceipts.Size = New System.Drawing.Size(79, 24)
        Me.btnZipInvoiceReceipts.TabIndex = 20
        Me.btnZipInvoiceReceipts.Text = " Zip Receipts"
        Me.btnZipInvoiceReceipts.UseVisualStyleBackColor = False
        Me.btnZipInvoiceReceipts.Visible = False
        '
        'grdProcessingSchedule
        '
        Me.grdProcessingSchedule.AllowUserToAddRows = False
        Me.grdProcessingSchedule.AllowUserToDeleteRows = False
        Me.grdProcessingSchedule.AllowUserToResizeRows = False
        DataGridViewCellStyle46.BackColor = System.Drawing.Color.Linen
        Me.grdProcessingSchedule.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle46
        Me.grdProcessingSchedule.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdProcessingSchedule.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
        Me.grdProcessingSchedule.BackgroundColor = System.Drawing.Color.Snow
        Me.grdProcessingSchedule.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdProcessingSchedule.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SunkenVertical
        Me.grdProcessingSchedule.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        DataGridViewCellStyle47.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle47.BackColor = System.Drawing.Color.Wheat
        DataGridViewCellStyle47.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle47.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle47.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle47.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle47.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdProcessingSchedule.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle47
        Me.grdProcessingSchedule.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdProcessingSchedule.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.chkBox, Me.ProcessScheduleID, Me.PeriodStartDate, Me.PeriodEndDate, Me.PeriodStatus, Me.QBImportDate, Me.eFCommit, Me.timer, Me.userlogdetail, Me.GLSyncDate})
        Me.grdProcessingSchedule.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.grdProcessingSchedule.Location = New System.Drawing.Point(6, 48)
        Me.grdProcessingSchedule.MinimumSize = New System.Drawing.Size(350, 0)
        Me.grdProcessingSchedule.Name = "grdProcessingSchedule"
        Me.grdProcessingSchedule.RowHeadersVisible = False
        Me.grdProcessingSchedule.RowHeadersWidth = 51
        Me.grdProcessingSchedule.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.grdProcessingSchedule.Size = New System.Drawing.Size(587, 420)
        Me.grdProcessingSchedule.TabIndex = 3
        '
        'chkBox
        '
        Me.chkBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.chkBox.HeaderText = " "
        Me.chkBox.MinimumWidth = 6
        Me.chkBox.Name = "chkBox"
        Me.chkBox.ToolTipText = "Click to select/unselect period for processing"
        Me.chkBox.Width = 40
        '
        'ProcessScheduleID
        '
        Me.ProcessScheduleID.DataPropertyName = "ProcessScheduleID"
        Me.ProcessScheduleID.HeaderText = "ProcessScheduleID"
        Me.ProcessScheduleID.MinimumWidth = 6
        Me.ProcessScheduleID.Name = "ProcessScheduleID"
        Me.ProcessScheduleID.ReadOnly = True
        Me.ProcessScheduleID.Visible = False
        Me.ProcessScheduleID.Width = 125
        '
        'PeriodStartDate
        '
        Me.PeriodStartDate.DataPropertyName = "PeriodStartDate"
        Me.PeriodStartDate.HeaderText = "Period Start"
        Me.PeriodStartDate.MinimumWidth = 6
        Me.PeriodStartDate.Name = "PeriodStartDate"
        Me.PeriodStartDate.ReadOnly = True
        Me.PeriodStartDate.Width = 80
        '
        'PeriodEndDate
        '
        Me.PeriodEndDate.DataPropertyName = "PeriodEndDate"
        Me.PeriodEndDate.HeaderText = "Period End"
        Me.PeriodEndDate.MinimumWidth = 6
        Me.PeriodEndDate.Name = "PeriodEndDate"
        Me.PeriodEndDate.ReadOnly = True
        Me.PeriodEndDate.Width = 80
        '
        'PeriodStatus
        '
        Me.PeriodStatus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.PeriodStatus.DataPropertyName = "PeriodStatus"
        Me.PeriodStatus.HeaderText = "Period Status"
        Me.PeriodStatus.MinimumWidth = 6
        Me.PeriodStatus.Name = "PeriodStatus"
        Me.PeriodStatus.Visible = False
        '
        'QBImportDate
        '
        Me.QBImportDate.DataPropertyName = "QBImportDate"
        DataGridViewCellStyle48.Format = "d"
        Me.QBImportDate.DefaultCellStyle = DataGridViewCellStyle48
        Me.QBImportDate.HeaderText = "QuickBooks Import"
        Me.QBImportDate.MinimumWidth = 6
        Me.QBImportDate.Name = "QBImportDate"
        Me.QBImportDate.ReadOnly = True
        Me.QBImportDate.ToolTipText = "The date transactions were imported from QuickBooks"
        Me.QBImportDate.Width = 80
        '
        'eFCommit
        '
        Me.eFCommit.DataPropertyName = "eFCommitDate"
        DataGridViewCellStyle49.Format = "d"
        Me.eFCommit.DefaultCellStyle = DataGridViewCellStyle49
        Me.eFCommit.HeaderText = "eFAACT Commit"
        Me.eFCommit.MinimumWidth = 6
        Me.eFCommit.Name = "eFCommit"
        Me.eFCommit.ReadOnly = True
        Me.eFCommit.ToolTipText = "The date the period was completed in eFAACT"
        Me.eFCommit.Width = 70
        '
        'timer
        '
        Me.timer.DataPropertyName = "timer"
        Me.timer.HeaderText = "timer"
        Me.timer.MinimumWidth = 6
        Me.timer.Name = "timer"
        Me.timer.ReadOnly = True
        Me.timer.Visible = False
        Me.timer.Width = 125
        '
        'userlogdetail
        '
        Me.userlogdetail.DataPropertyName = "userlogdetail"
        Me.userlogdetail.HeaderText = "userlogdetail"
        Me.userlogdetail.MinimumWidth = 6
        Me.userlogdetail.Name = "userlogdetail"
        Me.userlogdetail.ReadOnly = True
        Me.userlogdetail.Visible = False
        Me.userlogdetail.Width = 125
        '
        'GLSyncDate
        '
        Me.GLSyncDate.DataPropertyName = "GLSyncDate"
        Me.GLSyncDate.HeaderText = "GL ReSync"
        Me.GLSyncDate.MinimumWidth = 6
        Me.GLSyncDate.Name = "GLSyncDate"
        Me.GLSyncDate.ReadOnly = True
        Me.GLSyncDate.ToolTipText = "Date of last additional GL Sync"
        Me.GLSyncDate.Width = 70
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI Semibold", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Teal
        Me.lblStatus.Location = New System.Drawing.Point(352, 171)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 23)
        Me.lblStatus.TabIndex = 25
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'chkContractswithActivity
        '
        Me.chkContractswithActivity.AutoSize = True
        Me.chkContractswithActivity.BackColor = System.Drawing.Color.Snow
        Me.chkContractswithActivity.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkContractswithActivity.ForeColor = System.Drawing.Color.Black
        Me.chkContractswithActivity.Location = New System.Drawing.Point(15, 21)
        Me.chkContractswithActivity.Name = "chkContractswithActivity"
        Me.chkContractswithActivity.Size = New System.Drawing.Size(214, 21)
        Me.chkContractswithActivity.TabIndex = 18
        Me.chkContractswithActivity.Text = "Select All Contracts  with Activity"
        Me.chkContractswithActivity.UseVisualStyleBackColor = False
        '
        'grdContracts
        '
        Me.grdContracts.AllowUserToAddRows = False
        Me.grdContracts.AllowUserToDeleteRows = False
        Me.grdContracts.AllowUserToResizeRows = False
        Me.grdContracts.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdContracts.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        Me.grdContracts.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCellsExceptHeaders
        Me.grdContracts.BackgroundColor = System.Drawing.Color.White
        Me.grdContracts.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdContracts.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Sunken
        Me.grdContracts.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        DataGridViewCellStyle50.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle50.BackColor = System.Drawing.Color.Wheat
        DataGridViewCellStyle50.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle50.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle50.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle50.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle50.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdContracts.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle50
        Me.grdContracts.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdContracts.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ContractHasSchedule, Me.ContractIsInvoiced, Me.ContractDesc, Me.ContractListID, Me.CNListID, Me.PScheduleID, Me.PStartDate, Me.PEndDate, Me.PStatus, Me.OriginalContractSelected, Me.OriginalFPAmount})
        DataGridViewCellStyle51.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle51.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle51.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle51.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle51.SelectionBackColor = System.Drawing.Color.Goldenrod
        DataGridViewCellStyle51.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle51.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdContracts.DefaultCellStyle = DataGridViewCellStyle51
        Me.grdContracts.Location = New System.Drawing.Point(7, 48)
        Me.grdContracts.MinimumSize = New System.Drawing.Size(300, 0)
        Me.grdContracts.Name = "grdContracts"
        Me.grdContracts.RowHeadersVisible = False
        Me.grdContracts.RowHeadersWidth = 51
        DataGridViewCellStyle52.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle52.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdContracts.RowsDefaultCellStyle = DataGridViewCellStyle52
        Me.grdContracts.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdContracts.Size = New System.Drawing.Size(559, 420)
        Me.grdContracts.TabIndex = 1
        '
        'ContractHasSchedule
        '
        Me.ContractHasSchedule.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ContractHasSchedule.DataPropertyName = "ContractScheduled"
        DataGridViewCellStyle53.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle53.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle53.ForeColor = System.Drawing.Color.DimGray
        DataGridViewCellStyle53.NullValue = False
        Me.ContractHasSchedule.DefaultCellStyle = DataGridViewCellStyle53
        Me.ContractHasSchedule.HeaderText = "Has Schedule"
        Me.ContractHasSchedule.MinimumWidth = 6
        Me.ContractHasSchedule.Name = "ContractHasSchedule"
        Me.ContractHasSchedule.ReadOnly = True
        Me.ContractHasSchedule.ToolTipText = "Contract has an invoice cycle and its scheduled date matches this period."
        Me.ContractHasSchedule.Width = 64
        '
        'ContractIsInvoiced
        '
        Me.ContractIsInvoiced.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.ContractIsInvoiced.DataPropertyName = "ContractInvoiced"
        DataGridViewCellStyle54.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        DataGridViewCellStyle54.BackColor = System.Drawing.Color.Gainsboro
        DataGridViewCellStyle54.ForeColor = System.Drawing.Color.DimGray
        DataGridViewCellStyle54.NullValue = False
        Me.ContractIsInvoiced.DefaultCellStyle = DataGridViewCellStyle54
        Me.ContractIsInvoiced.HeaderText = "Period Is Invoiced"
        Me.ContractIsInvoiced.MinimumWidth = 6
        Me.ContractIsInvoiced.Name = "ContractIsInvoiced"
        Me.ContractIsInvoiced.ReadOnly = True
        Me.ContractIsInvoiced.ToolTipText = "Contract has been invoiced in this period or later."
        Me.ContractIsInvoiced.Width = 64
        '
        'ContractDesc
        '
        Me.ContractDesc.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.ContractDesc.DataPropertyName = "ContractDesc"
        Me.ContractDesc.HeaderText = "Contract"
        Me.ContractDesc.MinimumWidth = 200
        Me.ContractDesc.Name = "ContractDesc"
        Me.ContractDesc.ReadOnly = True
        '
        'ContractListID
        '
        Me.ContractListID.DataPropertyName = "ContractListID"
        Me.ContractListID.HeaderText = "ContractListID"
        Me.ContractListID.MinimumWidth = 6
        Me.ContractListID.Name = "ContractListID"
        Me.ContractListID.ReadOnly = True
        Me.ContractListID.Visible = False
        Me.ContractListID.Width = 107
        '
        'CNListID
        '
        Me.CNListID.DataPropertyName = "CNListID"
        Me.CNListID.HeaderText = "CNListID"
        Me.CNListID.MinimumWidth = 6
        Me.CNListID.Name = "CNListID"
        Me.CNListID.ReadOnly = True
        Me.CNListID.Visible = False
        Me.CNListID.Width = 77
        '
        'PScheduleID
        '
        Me.PScheduleID.DataPropertyName = "ProcessScheduleID"
        Me.PScheduleID.HeaderText = "PScheduleID"
        Me.PScheduleID.MinimumWidth = 6
        Me.PScheduleID.Name = "PScheduleID"
        Me.PScheduleID.ReadOnly = True
        Me.PScheduleID.Visible = False
        Me.PScheduleID.Width = 125
        '
        'PStartDate
        '
        Me.PStartDate.DataPropertyName = "PeriodStartDate"
        Me.PStartDate.HeaderText = "PStartDate"
        Me.PStartDate.MinimumWidth = 6
        Me.PStartDate.Name = "PStartDate"
        Me.PStartDate.ReadOnly = True
        Me.PStartDate.Visible = False
        Me.PStartDate.Width = 89
        '
        'PEndDate
        '
        Me.PEndDate.DataPropertyName = "PeriodEndDate"
        Me.PEndDate.HeaderText = "PEndDate"
        Me.PEndDate.MinimumWidth = 6
        Me.PEndDate.Name = "PEndDate"
        Me.PEndDate.ReadOnly = True
        Me.PEndDate.Visible = False
        Me.PEndDate.Width = 84
        '
        'PStatus
        '
        Me.PStatus.DataPropertyName = "PeriodStatus"
        Me.PStatus.HeaderText = "PStatus"
        Me.PStatus.MinimumWidth = 6
        Me.PStatus.Name = "PStatus"
        Me.PStatus.ReadOnly = True
        Me.PStatus.Visible = False
        Me.PStatus.Width = 72
        '
        'OriginalContractSelected
        '
        Me.OriginalContractSelected.DataPropertyName = "ContractSelected"
        Me.OriginalContractSelected.HeaderText = "OriginalContractSelected"
        Me.OriginalContractSelected.MinimumWidth = 6
        Me.OriginalContractSelected.Name = "OriginalContractSelected"
        Me.OriginalContractSelected.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.OriginalContractSelected.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.OriginalContractSelected.Visible = False
        Me.OriginalContractSelected.Width = 167
        '
        'OriginalFPAmount
        '
        Me.OriginalFPAmount.DataPropertyName = "FPInvoiceAmount"
        Me.OriginalFPAmount.HeaderText = "OriginalFPAmount"
        Me.OriginalFPAmount.MinimumWidth = 6
        Me.OriginalFPAmount.Name = "OriginalFPAmount"
        Me.OriginalFPAmount.Visible = False
        Me.OriginalFPAmount.Width = 129
        '
        'grdProcessingPreferences
        '
        Me.grdProcessingPreferences.AllowUserToAddRows = False
        Me.grdProcessingPreferences.AllowUserToDeleteRows = False
        Me.grdProcessingPreferences.AllowUserToResizeRows = False
        DataGridViewCellStyle55.BackColor = System.Drawing.Color.OldLace
        Me.grdProcessingPreferences.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle55
        Me.grdProcessingPreferences.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grdProcessingPreferences.BackgroundColor = System.Drawing.Color.Snow
        Me.grdProcessingPreferences.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.grdProcessingPreferences.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.Sunken
        Me.grdProcessingPreferences.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Sunken
        DataGridViewCellStyle56.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle56.BackColor = System.Drawing.Color.Wheat
        DataGridViewCellStyle56.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle56.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle56.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle56.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle56.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.grdProcessingPreferences.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle56
        Me.grdProcessingPreferences.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.grdProcessingPreferences.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.SettingTypeLabel, Me.SettingType, Me.SettingValue})
        DataGridViewCellStyle57.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle57.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle57.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle57.ForeColor = System.Drawing.Color.Navy
        DataGridViewCellStyle57.SelectionBackColor = System.Drawing.Color.Goldenrod
        DataGridViewCellStyle57.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle57.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.grdProcessingPreferences.DefaultCellStyle = DataGridViewCellStyle57
        Me.grdProcessingPreferences.Location = New System.Drawing.Point(6, 25)
        Me.grdProcessingPreferences.Name = "grdProcessingPreferences"
        Me.grdProcessingPreferences.RowHeadersVisible = False
        Me.grdProcessingPreferences.RowHeadersWidth = 51
        DataGridViewCellStyle58.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdProcessingPreferences.RowsDefaultCellStyle = DataGridViewCellStyle58
        Me.grdProcessingPreferences.RowTemplate.DefaultCellStyle.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grdProcessingPreferences.Size = New System.Drawing.Size(287, 121)
        Me.grdProcessingPreferences.TabIndex = 2
        '
        'SettingTypeLabel
        '
        Me.SettingTypeLabel.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.SettingTypeLabel.DataPropertyName = "SettingTypeLabel"
        Me.SettingTypeLabel.HeaderText = "Setting"
        Me.SettingTypeLabel.MinimumWidth = 6
        Me.SettingTypeLabel.Name = "SettingTypeLabel"
        Me.SettingTypeLabel.ReadOnly = True
        '
        'SettingType
        '
        Me.SettingType.DataPropertyName = "SettingType"
        Me.SettingType.HeaderText = "Column1"
        Me.SettingType.MinimumWidth = 6
        Me.SettingType.Name = "SettingType"
        Me.SettingType.Visible = False
        Me.SettingType.Width = 125
        '
        'SettingValue
        '
        Me.SettingValue.DataPropertyName = "SettingValue"
        Me.SettingValue.FalseValue = "0"
        Me.SettingValue.HeaderText = "Value"
        Me.SettingValue.MinimumWidth = 6
        Me.SettingValue.Name = "SettingValue"
        Me.SettingValue.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.SettingValue.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.SettingValue.TrueValue = "1"
        Me.SettingValue.Width = 50
        '
        'btnApplyContractChanges
        '
        Me.btnApplyContractChanges.BackColor = System.Drawing.Color.Transparent
        Me.btnApplyContractChanges.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnApplyContractChanges.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btnApplyContractChanges.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnApplyContractChanges.ForeColor = System.Drawing.Color.Black
        Me.btnApplyContractChanges.Location = New System.Drawing.Point(254, 21)
        Me.btnApplyContractChanges.Name = "btnApplyContractChanges"
        Me.btnApplyContractChanges.Size = New System.Drawing.Size(88, 24)
        Me.btnApplyContractChanges.TabIndex = 19
        Me.btnApplyContractChanges.Text = "Apply Changes"
        Me.btnApplyContractChanges.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(25, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(56, 20)
        Me.Label1.TabIndex = 28
        Me.Label1.Text = "STEP 1:"
        '
        'btn1_QBTxns
        '
        Me.btn1_QBTxns.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btn1_QBTxns.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn1_QBTxns.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn1_QBTxns.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn1_QBTxns.ForeColor = System.Drawing.Color.White
        Me.btn1_QBTxns.Location = New System.Drawing.Point(82, 6)
        Me.btn1_QBTxns.Name = "btn1_QBTxns"
        Me.btn1_QBTxns.Size = New System.Drawing.Size(190, 36)
        Me.btn1_QBTxns.TabIndex = 31
        Me.btn1_QBTxns.Text = "QuickBooks Import"
        Me.btn1_QBTxns.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(903, 14)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(56, 20)
        Me.Label3.TabIndex = 33
        Me.Label3.Text = "STEP 3:"
        '
        'btn3_Commit
        '
        Me.btn3_Commit.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btn3_Commit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn3_Commit.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn3_Commit.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn3_Commit.ForeColor = System.Drawing.Color.White
        Me.btn3_Commit.Location = New System.Drawing.Point(965, 9)
        Me.btn3_Commit.Name = "btn3_Commit"
        Me.btn3_Commit.Size = New System.Drawing.Size(190, 36)
        Me.btn3_Commit.TabIndex = 34
        Me.btn3_Commit.Text = "Commit Pending Periods"
        Me.btn3_Commit.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(1153, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(0, 18)
        Me.Label8.TabIndex = 38
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.Snow
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox2.ForeColor = System.Drawing.Color.Black
        Me.TextBox2.Location = New System.Drawing.Point(28, 48)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ReadOnly = True
        Me.TextBox2.Size = New System.Drawing.Size(342, 83)
        Me.TextBox2.TabIndex = 40
        Me.TextBox2.TabStop = False
        Me.TextBox2.Text = resources.GetString("TextBox2.Text")
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.Color.Snow
        Me.TextBox3.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox3.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox3.ForeColor = System.Drawing.Color.Black
        Me.TextBox3.Location = New System.Drawing.Point(436, 52)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ReadOnly = True
        Me.TextBox3.Size = New System.Drawing.Size(382, 75)
        Me.TextBox3.TabIndex = 41
        Me.TextBox3.TabStop = False
        Me.TextBox3.Text = resources.GetString("TextBox3.Text")
        '
        'TextBox4
        '
        Me.TextBox4.BackColor = System.Drawing.Color.Snow
        Me.TextBox4.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox4.Font = New System.Drawing.Font("Segoe UI", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox4.ForeColor = System.Drawing.Color.Black
        Me.TextBox4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.TextBox4.Location = New System.Drawing.Point(906, 51)
        Me.TextBox4.Multiline = True
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.ReadOnly = True
        Me.TextBox4.Size = New System.Drawing.Size(425, 80)
        Me.TextBox4.TabIndex = 42
        Me.TextBox4.TabStop = False
        Me.TextBox4.Text = "Step 3 calculates cumulative summaries, completes invoices and calculates experie" &
    "nced indirect rates for ALL pending periods.  This page can be closed while the " &
    "commit is in progress."
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Snow
        Me.GroupBox1.Controls.Add(Me.Label8)
        Me.GroupBox1.Controls.Add(Me.btn3_Commit)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.btn2_TxnDetails)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.btn1_QBTxns)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.TextBox3)
        Me.GroupBox1.Controls.Add(Me.TextBox4)
        Me.GroupBox1.Controls.Add(Me.TextBox2)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 35)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1476, 133)
        Me.GroupBox1.TabIndex = 43
        Me.GroupBox1.TabStop = False
        '
        'btn2_TxnDetails
        '
        Me.btn2_TxnDetails.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btn2_TxnDetails.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn2_TxnDetails.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn2_TxnDetails.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn2_TxnDetails.ForeColor = System.Drawing.Color.White
        Me.btn2_TxnDetails.Location = New System.Drawing.Point(493, 9)
        Me.btn2_TxnDetails.Name = "btn2_TxnDetails"
        Me.btn2_TxnDetails.Size = New System.Drawing.Size(189, 36)
        Me.btn2_TxnDetails.TabIndex = 32
        Me.btn2_TxnDetails.Text = "Calculate and Burden"
        Me.btn2_TxnDetails.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(433, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(60, 20)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "STEP 2: "
        '
        'eFCheckup
        '
        Me.eFCheckup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.eFCheckup.AutoSize = True
        Me.eFCheckup.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eFCheckup.Location = New System.Drawing.Point(7, 181)
        Me.eFCheckup.Name = "eFCheckup"
        Me.eFCheckup.Size = New System.Drawing.Size(383, 25)
        Me.eFCheckup.TabIndex = 43
        Me.eFCheckup.TabStop = True
        Me.eFCheckup.Text = "eFAACT Checkup:  Period Processing messages"
        Me.eFCheckup.Visible = False
        '
        'LblStatusContract
        '
        Me.LblStatusContract.AutoSize = True
        Me.LblStatusContract.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblStatusContract.ForeColor = System.Drawing.Color.Teal
        Me.LblStatusContract.Location = New System.Drawing.Point(641, 191)
        Me.LblStatusContract.Name = "LblStatusContract"
        Me.LblStatusContract.Size = New System.Drawing.Size(0, 25)
        Me.LblStatusContract.TabIndex = 50
        '
        'chkSyncIndirectsFullFY
        '
        Me.chkSyncIndirectsFullFY.AutoSize = True
        Me.chkSyncIndirectsFullFY.BackColor = System.Drawing.Color.Snow
        Me.chkSyncIndirectsFullFY.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSyncIndirectsFullFY.Location = New System.Drawing.Point(96, 192)
        Me.chkSyncIndirectsFullFY.Name = "chkSyncIndirectsFullFY"
        Me.chkSyncIndirectsFullFY.Size = New System.Drawing.Size(132, 25)
        Me.chkSyncIndirectsFullFY.TabIndex = 46
        Me.chkSyncIndirectsFullFY.Text = "Full Fiscal Year"
        Me.chkSyncIndirectsFullFY.UseVisualStyleBackColor = False
        '
        'TextBox5
        '
        Me.TextBox5.BackColor = System.Drawing.Color.Snow
        Me.TextBox5.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox5.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox5.ForeColor = System.Drawing.Color.Black
        Me.TextBox5.Location = New System.Drawing.Point(12, 25)
        Me.TextBox5.Multiline = True
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.ReadOnly = True
        Me.TextBox5.Size = New System.Drawing.Size(271, 199)
        Me.TextBox5.TabIndex = 45
        Me.TextBox5.TabStop = False
        Me.TextBox5.Text = resources.GetString("TextBox5.Text")
        '
        'btn4_ReSyncFY
        '
        Me.btn4_ReSyncFY.BackColor = System.Drawing.Color.SteelBlue
        Me.btn4_ReSyncFY.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btn4_ReSyncFY.FlatAppearance.BorderColor = System.Drawing.Color.Navy
        Me.btn4_ReSyncFY.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.btn4_ReSyncFY.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn4_ReSyncFY.ForeColor = System.Drawing.Color.White
        Me.btn4_ReSyncFY.Location = New System.Drawing.Point(43, 241)
        Me.btn4_ReSyncFY.Name = "btn4_ReSyncFY"
        Me.btn4_ReSyncFY.Size = New System.Drawing.Size(199, 42)
        Me.btn4_ReSyncFY.TabIndex = 44
        Me.btn4_ReSyncFY.Text = "ReSync QuickBooks GL"
        Me.btn4_ReSyncFY.UseVisualStyleBackColor = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox2.Controls.Add(Me.lblsuggestedaction)
        Me.GroupBox2.Controls.Add(Me.btnInsertDate)
        Me.GroupBox2.Controls.Add(Me.grdProcessingSchedule)
        Me.GroupBox2.Controls.Add(Me.lblFY)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox2.Location = New System.Drawing.Point(0, 243)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(599, 474)
        Me.GroupBox2.TabIndex = 47
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "PROCESSING SCHEDULE"
        '
        'lblsuggestedaction
        '
        Me.lblsuggestedaction.AutoSize = True
        Me.lblsuggestedaction.ForeColor = System.Drawing.Color.DarkRed
        Me.lblsuggestedaction.Location = New System.Drawing.Point(8, 38)
        Me.lblsuggestedaction.Name = "lblsuggestedaction"
        Me.lblsuggestedaction.Size = New System.Drawing.Size(0, 18)
        Me.lblsuggestedaction.TabIndex = 25
        '
        'grpcontractschedule
        '
        Me.grpcontractschedule.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpcontractschedule.BackColor = System.Drawing.Color.Gainsboro
        Me.grpcontractschedule.Controls.Add(Me.scheduleDate)
        Me.grpcontractschedule.Controls.Add(Me.btnZipInvoiceReceipts)
        Me.grpcontractschedule.Controls.Add(Me.btnApplyContractChanges)
        Me.grpcontractschedule.Controls.Add(Me.chkContractswithActivity)
        Me.grpcontractschedule.Controls.Add(Me.grdContracts)
        Me.grpcontractschedule.ForeColor = System.Drawing.Color.Navy
        Me.grpcontractschedule.Location = New System.Drawing.Point(605, 243)
        Me.grpcontractschedule.Name = "grpcontractschedule"
        Me.grpcontractschedule.Size = New System.Drawing.Size(572, 474)
        Me.grpcontractschedule.TabIndex = 48
        Me.grpcontractschedule.TabStop = False
        Me.grpcontractschedule.Text = "CONTRACT INVOICE SCHEDULE "
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox4.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox4.Controls.Add(Me.grdProcessingPreferences)
        Me.GroupBox4.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox4.Location = New System.Drawing.Point(1183, 243)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(299, 158)
        Me.GroupBox4.TabIndex = 49
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "PERIOD PROCESSING SETTINGS"
        '
        'GroupBox3
        '
        Me.GroupBox3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupBox3.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox3.Controls.Add(Me.chkSyncIndirectsFullFY)
        Me.GroupBox3.Controls.Add(Me.btn4_ReSyncFY)
        Me.GroupBox3.Controls.Add(Me.TextBox5)
        Me.GroupBox3.ForeColor = System.Drawing.Color.Navy
        Me.GroupBox3.Location = New System.Drawing.Point(1183, 408)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(299, 311)
        Me.GroupBox3.TabIndex = 52
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "RESYNC GENERAL LEDGER CHANGES"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ProcessScheduleID"
        Me.DataGridViewTextBoxColumn1.HeaderText = "ProcessScheduleID"
        Me.DataGridViewTextBoxColumn1.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Visible = False
        Me.DataGridViewTextBoxColumn1.Width = 125
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "PeriodStartDate"
        DataGridViewCellStyle59.Format = "d"
        DataGridViewCellStyle59.NullValue = Nothing
        Me.DataGridViewTextBoxColumn2.DefaultCellStyle = DataGridViewCellStyle59
        Me.DataGridViewTextBoxColumn2.HeaderText = "Period Start "
        Me.DataGridViewTextBoxColumn2.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Visible = False
        Me.DataGridViewTextBoxColumn2.Width = 125
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "PeriodEndDate"
        DataGridViewCellStyle60.Format = "d"
        DataGridViewCellStyle60.NullValue = Nothing
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle60
        Me.DataGridViewTextBoxColumn3.HeaderText = "Period End "
        Me.DataGridViewTextBoxColumn3.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Visible = False
        Me.DataGridViewTextBoxColumn3.Width = 75
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "PeriodStatus"
        DataGridViewCellStyle61.NullValue = "0"
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle61
        Me.DataGridViewTextBoxColumn4.HeaderText = "Period Status"
        Me.DataGridViewTextBoxColumn4.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "ProcessScheduleID"
        DataGridViewCellStyle62.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle62.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn5.DefaultCellStyle = DataGridViewCellStyle62
        Me.DataGridViewTextBoxColumn5.HeaderText = "ProcessScheduleID"
        Me.DataGridViewTextBoxColumn5.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "PeriodStartDate"
        Me.DataGridViewTextBoxColumn6.HeaderText = "PeriodStartDate"
        Me.DataGridViewTextBoxColumn6.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "PeriodEndDate"
        Me.DataGridViewTextBoxColumn7.HeaderText = "PeriodEndDate"
        Me.DataGridViewTextBoxColumn7.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Visible = False
        Me.DataGridViewTextBoxColumn7.Width = 125
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "PeriodStatus"
        DataGridViewCellStyle63.Format = "N2"
        Me.DataGridViewTextBoxColumn8.DefaultCellStyle = DataGridViewCellStyle63
        Me.DataGridViewTextBoxColumn8.HeaderText = "PeriodStatus"
        Me.DataGridViewTextBoxColumn8.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Visible = False
        Me.DataGridViewTextBoxColumn8.Width = 75
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.DataPropertyName = "ContractDesc"
        DataGridViewCellStyle64.NullValue = "0"
        Me.DataGridViewTextBoxColumn9.DefaultCellStyle = DataGridViewCellStyle64
        Me.DataGridViewTextBoxColumn9.HeaderText = "Contract for Invoicing"
        Me.DataGridViewTextBoxColumn9.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Visible = False
        Me.DataGridViewTextBoxColumn9.Width = 270
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.DataPropertyName = "PeriodEndDate"
        DataGridViewCellStyle65.Format = "d"
        DataGridViewCellStyle65.NullValue = Nothing
        Me.DataGridViewTextBoxColumn10.DefaultCellStyle = DataGridViewCellStyle65
        Me.DataGridViewTextBoxColumn10.HeaderText = "PeriodEndDate"
        Me.DataGridViewTextBoxColumn10.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Visible = False
        Me.DataGridViewTextBoxColumn10.Width = 125
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.DataPropertyName = "PeriodStatus"
        DataGridViewCellStyle66.Format = "d"
        DataGridViewCellStyle66.NullValue = Nothing
        Me.DataGridViewTextBoxColumn11.DefaultCellStyle = DataGridViewCellStyle66
        Me.DataGridViewTextBoxColumn11.HeaderText = "PeriodStatus"
        Me.DataGridViewTextBoxColumn11.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.Visible = False
        Me.DataGridViewTextBoxColumn11.Width = 70
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn12.DataPropertyName = "ContractDesc"
        DataGridViewCellStyle67.Format = "d"
        DataGridViewCellStyle67.NullValue = Nothing
        Me.DataGridViewTextBoxColumn12.DefaultCellStyle = DataGridViewCellStyle67
        Me.DataGridViewTextBoxColumn12.HeaderText = "Contract for Invoicing"
        Me.DataGridViewTextBoxColumn12.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn13.DataPropertyName = "ContractListID"
        DataGridViewCellStyle68.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn13.DefaultCellStyle = DataGridViewCellStyle68
        Me.DataGridViewTextBoxColumn13.HeaderText = "ContractListID"
        Me.DataGridViewTextBoxColumn13.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.Visible = False
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.DataPropertyName = "CNListID"
        DataGridViewCellStyle69.Format = "d"
        Me.DataGridViewTextBoxColumn14.DefaultCellStyle = DataGridViewCellStyle69
        Me.DataGridViewTextBoxColumn14.HeaderText = "CNListID"
        Me.DataGridViewTextBoxColumn14.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.ToolTipText = "The date transactions were imported from QuickBooks"
        Me.DataGridViewTextBoxColumn14.Visible = False
        Me.DataGridViewTextBoxColumn14.Width = 72
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.DataPropertyName = "FPInvoiceAmount"
        DataGridViewCellStyle70.Format = "N2"
        DataGridViewCellStyle70.NullValue = "0"
        Me.DataGridViewTextBoxColumn15.DefaultCellStyle = DataGridViewCellStyle70
        Me.DataGridViewTextBoxColumn15.HeaderText = "Fixed Amount"
        Me.DataGridViewTextBoxColumn15.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.ToolTipText = "The date the period was completed in eFAACT"
        Me.DataGridViewTextBoxColumn15.Width = 75
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.DataPropertyName = "Type"
        DataGridViewCellStyle71.NullValue = "0"
        Me.DataGridViewTextBoxColumn16.DefaultCellStyle = DataGridViewCellStyle71
        Me.DataGridViewTextBoxColumn16.HeaderText = "OriginalFPAmount"
        Me.DataGridViewTextBoxColumn16.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.Visible = False
        Me.DataGridViewTextBoxColumn16.Width = 125
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn17.DataPropertyName = "TypeLabel"
        Me.DataGridViewTextBoxColumn17.HeaderText = "Processing Preference"
        Me.DataGridViewTextBoxColumn17.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.DataPropertyName = "DateLastupdate"
        Me.DataGridViewTextBoxColumn18.HeaderText = "DateLastupdate"
        Me.DataGridViewTextBoxColumn18.MinimumWidth = 6
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.Visible = False
        Me.DataGridViewTextBoxColumn18.Width = 125
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FormHeader, Me.btnmenuClose, Me.HelpURL})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1502, 32)
        Me.ToolStrip1.TabIndex = 53
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'FormHeader
        '
        Me.FormHeader.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormHeader.ForeColor = System.Drawing.Color.White
        Me.FormHeader.Name = "FormHeader"
        Me.FormHeader.Size = New System.Drawing.Size(205, 29)
        Me.FormHeader.Text = "PERIOD PROCESSING"
        '
        'btnmenuClose
        '
        Me.btnmenuClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnmenuClose.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnmenuClose.ForeColor = System.Drawing.Color.White
        Me.btnmenuClose.Image = CType(resources.GetObject("btnmenuClose.Image"), System.Drawing.Image)
        Me.btnmenuClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnmenuClose.Margin = New System.Windows.Forms.Padding(0, 1, 2, 2)
        Me.btnmenuClose.Name = "btnmenuClose"
        Me.btnmenuClose.Size = New System.Drawing.Size(81, 29)
        Me.btnmenuClose.Text = "Close"
        Me.btnmenuClose.ToolTipText = "Close Period Processing Schedule"
        '
        'HelpURL
        '
        Me.HelpURL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpURL.Image = CType(resources.GetObject("HelpURL.Image"), System.Drawing.Image)
        Me.HelpURL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpURL.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.HelpURL.Name = "HelpURL"
        Me.HelpURL.Size = New System.Drawing.Size(29, 29)
        Me.HelpURL.Text = "ToolStripButton1"
        Me.HelpURL.ToolTipText = "User Manual"
        '
        'tsStatus
        '
        Me.tsStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tsStatus.AutoSize = False
        Me.tsStatus.BackColor = System.Drawing.SystemColors.Control
        Me.tsStatus.Dock = System.Windows.Forms.DockStyle.None
        Me.tsStatus.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsStatus.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsStatus.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnAddEOM, Me.ToolStripSeparator1, Me.btnAddEOW})
        Me.tsStatus.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsStatus.Location = New System.Drawing.Point(2, 216)
        Me.tsStatus.Name = "tsStatus"
        Me.tsStatus.Size = New System.Drawing.Size(597, 24)
        Me.tsStatus.TabIndex = 54
        Me.tsStatus.Text = "ToolStrip1"
        '
        'btnAddEOM
        '
        Me.btnAddEOM.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAddEOM.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnAddEOM.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddEOM.Image = CType(resources.GetObject("btnAddEOM.Image"), System.Drawing.Image)
        Me.btnAddEOM.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddEOM.Name = "btnAddEOM"
        Me.btnAddEOM.Size = New System.Drawing.Size(145, 21)
        Me.btnAddEOM.Text = "Add EOM to Schedule"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 24)
        '
        'btnAddEOW
        '
        Me.btnAddEOW.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAddEOW.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnAddEOW.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAddEOW.Image = CType(resources.GetObject("btnAddEOW.Image"), System.Drawing.Image)
        Me.btnAddEOW.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAddEOW.Name = "btnAddEOW"
        Me.btnAddEOW.Size = New System.Drawing.Size(146, 21)
        Me.btnAddEOW.Text = "Add EOW to Schedule"
        '
        'scheduleDate
        '
        Me.scheduleDate.BackColor = System.Drawing.Color.Gainsboro
        Me.scheduleDate.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.scheduleDate.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.scheduleDate.ForeColor = System.Drawing.Color.Navy
        Me.scheduleDate.Location = New System.Drawing.Point(254, 0)
        Me.scheduleDate.Name = "scheduleDate"
        Me.scheduleDate.Size = New System.Drawing.Size(207, 19)
        Me.scheduleDate.TabIndex = 55
        '
        'frmProcessingSchedule
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(1502, 730)
        Me.Controls.Add(Me.LblStatusContract)
        Me.Controls.Add(Me.eFCheckup)
        Me.Controls.Add(Me.tsStatus)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.grpcontractschedule)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1364, 0)
        Me.Name = "frmProcessingSchedule"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.grdProcessingSchedule, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdContracts, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.grdProcessingPreferences, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpcontractschedule.ResumeLayout(False)
        Me.grpcontractschedule.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.tsStatus.ResumeLayout(False)
        Me.tsStatus.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


End Class
