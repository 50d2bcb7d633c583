<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendHours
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendHours))
        Me.chkResendBill = New System.Windows.Forms.CheckBox()
        Me.tvSubConwithHours = New System.Windows.Forms.TreeView()
        Me.chkSendDocToQB = New System.Windows.Forms.CheckBox()
        Me.chkSelectCC = New System.Windows.Forms.CheckBox()
        Me.DPEndDate = New System.Windows.Forms.DateTimePicker()
        Me.chkResendHours = New System.Windows.Forms.CheckBox()
        Me.tvEmployeeswithHours = New System.Windows.Forms.TreeView()
        Me.lblStartDate = New System.Windows.Forms.Label()
        Me.lblEndDate = New System.Windows.Forms.Label()
        Me.DPStartDate = New System.Windows.Forms.DateTimePicker()
        Me.QBPBar = New System.Windows.Forms.ProgressBar()
        Me.PBar = New System.Windows.Forms.ProgressBar()
        Me.lblOutsidePeriod = New System.Windows.Forms.Label()
        Me.lblQBBar = New System.Windows.Forms.Label()
        Me.cboCostCenter = New System.Windows.Forms.ComboBox()
        Me.eFCheckup = New System.Windows.Forms.LinkLabel()
        Me.chkAllUsers = New System.Windows.Forms.CheckBox()
        Me.tsButton = New System.Windows.Forms.ToolStrip()
        Me.FormHeader = New System.Windows.Forms.ToolStripLabel()
        Me.btnClose = New System.Windows.Forms.ToolStripButton()
        Me.HelpURL = New System.Windows.Forms.ToolStripButton()
        Me.tsStatus = New System.Windows.Forms.ToolStrip()
        Me.lblStatus = New System.Windows.Forms.ToolStripLabel()
        Me.status = New System.Windows.Forms.ToolStripLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.UserListLabel = New System.Windows.Forms.ToolStripLabel()
        Me.btnSendConHours = New System.Windows.Forms.ToolStripButton()
        Me.btnSendHours = New System.Windows.Forms.ToolStripButton()
        Me.SubConListLabel = New System.Windows.Forms.ToolStripLabel()
        Me.tsButton.SuspendLayout()
        Me.tsStatus.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'chkResendBill
        '
        Me.chkResendBill.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkResendBill.AutoSize = True
        Me.chkResendBill.Enabled = False
        Me.chkResendBill.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResendBill.Location = New System.Drawing.Point(1096, 108)
        Me.chkResendBill.Name = "chkResendBill"
        Me.chkResendBill.Size = New System.Drawing.Size(163, 34)
        Me.chkResendBill.TabIndex = 38
        Me.chkResendBill.Text = "ReSend BILLS"
        Me.chkResendBill.UseVisualStyleBackColor = True
        Me.chkResendBill.Visible = False
        '
        'tvSubConwithHours
        '
        Me.tvSubConwithHours.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvSubConwithHours.BackColor = System.Drawing.SystemColors.Window
        Me.tvSubConwithHours.CheckBoxes = True
        Me.tvSubConwithHours.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvSubConwithHours.ForeColor = System.Drawing.Color.Black
        Me.tvSubConwithHours.Indent = 10
        Me.tvSubConwithHours.Location = New System.Drawing.Point(689, 279)
        Me.tvSubConwithHours.Name = "tvSubConwithHours"
        Me.tvSubConwithHours.ShowLines = False
        Me.tvSubConwithHours.Size = New System.Drawing.Size(622, 324)
        Me.tvSubConwithHours.TabIndex = 36
        '
        'chkSendDocToQB
        '
        Me.chkSendDocToQB.AutoSize = True
        Me.chkSendDocToQB.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSendDocToQB.Location = New System.Drawing.Point(198, 109)
        Me.chkSendDocToQB.Name = "chkSendDocToQB"
        Me.chkSendDocToQB.Size = New System.Drawing.Size(241, 34)
        Me.chkSendDocToQB.TabIndex = 34
        Me.chkSendDocToQB.Text = "Send Documentation "
        Me.chkSendDocToQB.UseVisualStyleBackColor = True
        '
        'chkSelectCC
        '
        Me.chkSelectCC.AutoSize = True
        Me.chkSelectCC.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkSelectCC.Location = New System.Drawing.Point(445, 109)
        Me.chkSelectCC.Name = "chkSelectCC"
        Me.chkSelectCC.Size = New System.Drawing.Size(175, 34)
        Me.chkSelectCC.TabIndex = 32
        Me.chkSelectCC.Text = "By Cost Center"
        Me.chkSelectCC.UseVisualStyleBackColor = True
        Me.chkSelectCC.Visible = False
        '
        'DPEndDate
        '
        Me.DPEndDate.CalendarFont = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPEndDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPEndDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DPEndDate.Location = New System.Drawing.Point(395, 54)
        Me.DPEndDate.Name = "DPEndDate"
        Me.DPEndDate.Size = New System.Drawing.Size(138, 35)
        Me.DPEndDate.TabIndex = 25
        Me.DPEndDate.Visible = False
        '
        'chkResendHours
        '
        Me.chkResendHours.AutoSize = True
        Me.chkResendHours.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkResendHours.Location = New System.Drawing.Point(28, 109)
        Me.chkResendHours.Name = "chkResendHours"
        Me.chkResendHours.Size = New System.Drawing.Size(167, 34)
        Me.chkResendHours.TabIndex = 29
        Me.chkResendHours.Text = "Resend Hours"
        Me.chkResendHours.UseVisualStyleBackColor = True
        Me.chkResendHours.Visible = False
        '
        'tvEmployeeswithHours
        '
        Me.tvEmployeeswithHours.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvEmployeeswithHours.BackColor = System.Drawing.SystemColors.Window
        Me.tvEmployeeswithHours.CheckBoxes = True
        Me.tvEmployeeswithHours.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tvEmployeeswithHours.ForeColor = System.Drawing.Color.Black
        Me.tvEmployeeswithHours.Indent = 10
        Me.tvEmployeeswithHours.Location = New System.Drawing.Point(12, 278)
        Me.tvEmployeeswithHours.Name = "tvEmployeeswithHours"
        Me.tvEmployeeswithHours.ShowLines = False
        Me.tvEmployeeswithHours.Size = New System.Drawing.Size(651, 325)
        Me.tvEmployeeswithHours.TabIndex = 23
        '
        'lblStartDate
        '
        Me.lblStartDate.AutoSize = True
        Me.lblStartDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStartDate.Location = New System.Drawing.Point(25, 61)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(110, 30)
        Me.lblStartDate.TabIndex = 26
        Me.lblStartDate.Text = "Start Date:"
        Me.lblStartDate.Visible = False
        '
        'lblEndDate
        '
        Me.lblEndDate.AutoSize = True
        Me.lblEndDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEndDate.Location = New System.Drawing.Point(286, 59)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(103, 30)
        Me.lblEndDate.TabIndex = 27
        Me.lblEndDate.Text = "End Date:"
        Me.lblEndDate.Visible = False
        '
        'DPStartDate
        '
        Me.DPStartDate.CalendarFont = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPStartDate.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.DPStartDate.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.DPStartDate.Location = New System.Drawing.Point(138, 54)
        Me.DPStartDate.Name = "DPStartDate"
        Me.DPStartDate.Size = New System.Drawing.Size(140, 35)
        Me.DPStartDate.TabIndex = 24
        Me.DPStartDate.Visible = False
        '
        'QBPBar
        '
        Me.QBPBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.QBPBar.ForeColor = System.Drawing.Color.DarkSeaGreen
        Me.QBPBar.Location = New System.Drawing.Point(466, 1818)
        Me.QBPBar.Name = "QBPBar"
        Me.QBPBar.Size = New System.Drawing.Size(625, 36)
        Me.QBPBar.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.QBPBar.TabIndex = 33
        Me.QBPBar.Visible = False
        '
        'PBar
        '
        Me.PBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.PBar.Location = New System.Drawing.Point(39, 1868)
        Me.PBar.Name = "PBar"
        Me.PBar.Size = New System.Drawing.Size(1982, 45)
        Me.PBar.TabIndex = 28
        '
        'lblOutsidePeriod
        '
        Me.lblOutsidePeriod.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblOutsidePeriod.AutoSize = True
        Me.lblOutsidePeriod.Location = New System.Drawing.Point(849, 1818)
        Me.lblOutsidePeriod.Name = "lblOutsidePeriod"
        Me.lblOutsidePeriod.Size = New System.Drawing.Size(171, 13)
        Me.lblOutsidePeriod.TabIndex = 35
        Me.lblOutsidePeriod.Text = "* hours outside current entry period"
        Me.lblOutsidePeriod.Visible = False
        '
        'lblQBBar
        '
        Me.lblQBBar.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblQBBar.AutoSize = True
        Me.lblQBBar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.lblQBBar.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQBBar.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lblQBBar.Location = New System.Drawing.Point(45, 1818)
        Me.lblQBBar.Name = "lblQBBar"
        Me.lblQBBar.Size = New System.Drawing.Size(195, 21)
        Me.lblQBBar.TabIndex = 31
        Me.lblQBBar.Text = "Connecting to QuickBooks"
        Me.lblQBBar.Visible = False
        '
        'cboCostCenter
        '
        Me.cboCostCenter.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.cboCostCenter.DisplayMember = "CostCenterDesc"
        Me.cboCostCenter.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboCostCenter.FormattingEnabled = True
        Me.cboCostCenter.Location = New System.Drawing.Point(638, 108)
        Me.cboCostCenter.Name = "cboCostCenter"
        Me.cboCostCenter.Size = New System.Drawing.Size(215, 36)
        Me.cboCostCenter.TabIndex = 41
        Me.cboCostCenter.ValueMember = "CostCenterID"
        Me.cboCostCenter.Visible = False
        '
        'eFCheckup
        '
        Me.eFCheckup.AutoSize = True
        Me.eFCheckup.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eFCheckup.Location = New System.Drawing.Point(24, 182)
        Me.eFCheckup.Name = "eFCheckup"
        Me.eFCheckup.Size = New System.Drawing.Size(409, 30)
        Me.eFCheckup.TabIndex = 42
        Me.eFCheckup.TabStop = True
        Me.eFCheckup.Text = "eFAACT Checkup:  Send Hours messages"
        '
        'chkAllUsers
        '
        Me.chkAllUsers.AutoSize = True
        Me.chkAllUsers.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAllUsers.ForeColor = System.Drawing.Color.Black
        Me.chkAllUsers.Location = New System.Drawing.Point(31, 240)
        Me.chkAllUsers.Name = "chkAllUsers"
        Me.chkAllUsers.Size = New System.Drawing.Size(125, 34)
        Me.chkAllUsers.TabIndex = 43
        Me.chkAllUsers.Text = "Check All"
        Me.chkAllUsers.UseVisualStyleBackColor = True
        '
        'tsButton
        '
        Me.tsButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.tsButton.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsButton.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsButton.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsButton.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FormHeader, Me.btnClose, Me.HelpURL})
        Me.tsButton.Location = New System.Drawing.Point(0, 0)
        Me.tsButton.Name = "tsButton"
        Me.tsButton.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.tsButton.Size = New System.Drawing.Size(1339, 39)
        Me.tsButton.TabIndex = 46
        Me.tsButton.Text = "ToolStrip1"
        '
        'FormHeader
        '
        Me.FormHeader.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormHeader.ForeColor = System.Drawing.Color.White
        Me.FormHeader.Name = "FormHeader"
        Me.FormHeader.Size = New System.Drawing.Size(260, 32)
        Me.FormHeader.Text = "eFAACT:  SEND HOURS"
        '
        'btnClose
        '
        Me.btnClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClose.Margin = New System.Windows.Forms.Padding(0, 1, 2, 2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Padding = New System.Windows.Forms.Padding(0, 0, 10, 0)
        Me.btnClose.Size = New System.Drawing.Size(101, 34)
        Me.btnClose.Text = "Close"
        '
        'HelpURL
        '
        Me.HelpURL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpURL.ForeColor = System.Drawing.Color.White
        Me.HelpURL.Image = CType(resources.GetObject("HelpURL.Image"), System.Drawing.Image)
        Me.HelpURL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpURL.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.HelpURL.Name = "HelpURL"
        Me.HelpURL.Size = New System.Drawing.Size(34, 34)
        Me.HelpURL.Text = "ToolStripButton1"
        Me.HelpURL.ToolTipText = "User Manual"
        '
        'tsStatus
        '
        Me.tsStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tsStatus.AutoSize = False
        Me.tsStatus.BackColor = System.Drawing.Color.Snow
        Me.tsStatus.Dock = System.Windows.Forms.DockStyle.None
        Me.tsStatus.Font = New System.Drawing.Font("Calibri", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsStatus.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsStatus.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblStatus, Me.status})
        Me.tsStatus.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsStatus.Location = New System.Drawing.Point(28, 151)
        Me.tsStatus.Name = "tsStatus"
        Me.tsStatus.Size = New System.Drawing.Size(1252, 31)
        Me.tsStatus.Stretch = True
        Me.tsStatus.TabIndex = 47
        Me.tsStatus.Text = "ToolStrip1"
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.Color.Snow
        Me.lblStatus.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Teal
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Padding = New System.Windows.Forms.Padding(50, 0, 0, 0)
        Me.lblStatus.Size = New System.Drawing.Size(50, 26)
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'status
        '
        Me.status.Name = "status"
        Me.status.Size = New System.Drawing.Size(0, 26)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = System.Drawing.Color.Snow
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.UserListLabel, Me.btnSendConHours, Me.btnSendHours, Me.SubConListLabel})
        Me.ToolStrip1.Location = New System.Drawing.Point(162, 232)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Padding = New System.Windows.Forms.Padding(0, 2, 0, 0)
        Me.ToolStrip1.Size = New System.Drawing.Size(1149, 42)
        Me.ToolStrip1.TabIndex = 48
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'UserListLabel
        '
        Me.UserListLabel.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UserListLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.UserListLabel.Margin = New System.Windows.Forms.Padding(40, 1, 0, 2)
        Me.UserListLabel.Name = "UserListLabel"
        Me.UserListLabel.Size = New System.Drawing.Size(250, 37)
        Me.UserListLabel.Text = "Users with hours to send"
        Me.UserListLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'btnSendConHours
        '
        Me.btnSendConHours.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnSendConHours.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSendConHours.Enabled = False
        Me.btnSendConHours.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendConHours.ForeColor = System.Drawing.Color.White
        Me.btnSendConHours.Image = CType(resources.GetObject("btnSendConHours.Image"), System.Drawing.Image)
        Me.btnSendConHours.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSendConHours.Margin = New System.Windows.Forms.Padding(10, 1, 0, 2)
        Me.btnSendConHours.Name = "btnSendConHours"
        Me.btnSendConHours.Padding = New System.Windows.Forms.Padding(2, 2, 10, 2)
        Me.btnSendConHours.Size = New System.Drawing.Size(209, 37)
        Me.btnSendConHours.Text = "Send Vendor Bill"
        Me.btnSendConHours.ToolTipText = "Send sub/con hours to QuickBooks bill"
        '
        'btnSendHours
        '
        Me.btnSendHours.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSendHours.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendHours.ForeColor = System.Drawing.Color.White
        Me.btnSendHours.Image = CType(resources.GetObject("btnSendHours.Image"), System.Drawing.Image)
        Me.btnSendHours.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnSendHours.Margin = New System.Windows.Forms.Padding(50, 1, 0, 2)
        Me.btnSendHours.Name = "btnSendHours"
        Me.btnSendHours.Padding = New System.Windows.Forms.Padding(2, 2, 10, 2)
        Me.btnSendHours.Size = New System.Drawing.Size(163, 37)
        Me.btnSendHours.Text = "Send Hours"
        Me.btnSendHours.ToolTipText = "Send hours to QuickBooks timesheet."
        '
        'SubConListLabel
        '
        Me.SubConListLabel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SubConListLabel.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SubConListLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.SubConListLabel.Margin = New System.Windows.Forms.Padding(0, 1, 120, 2)
        Me.SubConListLabel.Name = "SubConListLabel"
        Me.SubConListLabel.Size = New System.Drawing.Size(262, 37)
        Me.SubConListLabel.Text = "Sub/Con with bill to send "
        Me.SubConListLabel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'frmSendHours
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.AutoScroll = True
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(1339, 615)
        Me.Controls.Add(Me.tsStatus)
        Me.Controls.Add(Me.tsButton)
        Me.Controls.Add(Me.chkAllUsers)
        Me.Controls.Add(Me.eFCheckup)
        Me.Controls.Add(Me.DPStartDate)
        Me.Controls.Add(Me.cboCostCenter)
        Me.Controls.Add(Me.chkResendBill)
        Me.Controls.Add(Me.tvSubConwithHours)
        Me.Controls.Add(Me.chkSendDocToQB)
        Me.Controls.Add(Me.chkSelectCC)
        Me.Controls.Add(Me.DPEndDate)
        Me.Controls.Add(Me.chkResendHours)
        Me.Controls.Add(Me.tvEmployeeswithHours)
        Me.Controls.Add(Me.lblEndDate)
        Me.Controls.Add(Me.QBPBar)
        Me.Controls.Add(Me.PBar)
        Me.Controls.Add(Me.lblOutsidePeriod)
        Me.Controls.Add(Me.lblQBBar)
        Me.Controls.Add(Me.lblStartDate)
        Me.Controls.Add(Me.ToolStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1000, 0)
        Me.Name = "frmSendHours"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.tsButton.ResumeLayout(False)
        Me.tsButton.PerformLayout()
        Me.tsStatus.ResumeLayout(False)
        Me.tsStatus.PerformLayout()
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents chkResendBill As CheckBox
    Friend WithEvents tvSubConwithHours As TreeView
    Friend WithEvents chkSendDocToQB As CheckBox
    Friend WithEvents chkSelectCC As CheckBox
    Friend WithEvents DPEndDate As DateTimePicker
    Friend WithEvents chkResendHours As CheckBox
    Friend WithEvents tvEmployeeswithHours As TreeView
    Friend WithEvents lblStartDate As Label
    Friend WithEvents lblEndDate As Label
    Friend WithEvents DPStartDate As DateTimePicker
    Friend WithEvents QBPBar As ProgressBar
    Friend WithEvents PBar As ProgressBar
    Friend WithEvents lblOutsidePeriod As Label
    Friend WithEvents lblQBBar As Label
    Friend WithEvents cboCostCenter As ComboBox
    Friend WithEvents eFCheckup As LinkLabel
    Friend WithEvents chkAllUsers As CheckBox
    Friend WithEvents tsButton As ToolStrip
    Friend WithEvents btnClose As ToolStripButton
    Friend WithEvents FormHeader As ToolStripLabel
    Friend WithEvents HelpURL As ToolStripButton
    Friend WithEvents tsStatus As ToolStrip
    Friend WithEvents lblStatus As ToolStripLabel
    Friend WithEvents status As ToolStripLabel
    Friend WithEvents ToolStrip1 As ToolStrip
    Friend WithEvents btnSendConHours As ToolStripButton
    Friend WithEvents btnSendHours As ToolStripButton
    Friend WithEvents UserListLabel As ToolStripLabel
    Friend WithEvents SubConListLabel As ToolStripLabel
End Class
