<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmReports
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmReports))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.tsRptGrps = New System.Windows.Forms.ToolStrip()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.gbDates = New System.Windows.Forms.GroupBox()
        Me.lblEnd = New System.Windows.Forms.Label()
        Me.dtpEnd = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.cboDateFormat = New System.Windows.Forms.ComboBox()
        Me.dtpStart = New System.Windows.Forms.DateTimePicker()
        Me.gbReports = New System.Windows.Forms.GroupBox()
        Me.lsvReports = New System.Windows.Forms.ListView()
        Me.colNumber = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colTitle = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colDesc = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colRptID = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.colRptFile = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuRun = New System.Windows.Forms.ToolStripMenuItem()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.trvInvVchr = New System.Windows.Forms.TreeView()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.btnRun = New System.Windows.Forms.ToolStripButton()
        Me.SendToExcel = New System.Windows.Forms.ToolStripButton()
        Me.lblStatus = New System.Windows.Forms.ToolStripLabel()
        Me.imlStatus = New System.Windows.Forms.ImageList(Me.components)
        Me.EfvGetSupervisorsBindingSource1 = New System.Windows.Forms.BindingSource(Me.components)
        Me.tsButton = New System.Windows.Forms.ToolStrip()
        Me.FormHeader = New System.Windows.Forms.ToolStripLabel()
        Me.HelpURL = New System.Windows.Forms.ToolStripButton()
        Me.btnClose = New System.Windows.Forms.ToolStripButton()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        Me.gbDates.SuspendLayout()
        Me.gbReports.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        CType(Me.EfvGetSupervisorsBindingSource1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tsButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.BackColor = System.Drawing.Color.Snow
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 47)
        Me.SplitContainer1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.SplitContainer2)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.Snow
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer3)
        Me.SplitContainer1.Size = New System.Drawing.Size(1336, 628)
        Me.SplitContainer1.SplitterDistance = 207
        Me.SplitContainer1.TabIndex = 0
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.BackColor = System.Drawing.Color.Snow
        Me.SplitContainer2.Panel1.Controls.Add(Me.GroupBox1)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2Collapsed = True
        Me.SplitContainer2.Size = New System.Drawing.Size(260, 628)
        Me.SplitContainer2.SplitterDistance = 287
        Me.SplitContainer2.TabIndex = 2
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox1.Controls.Add(Me.tsRptGrps)
        Me.GroupBox1.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.ForeColor = System.Drawing.Color.Black
        Me.GroupBox1.Location = New System.Drawing.Point(3, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(199, 606)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Report Groups"
        '
        'tsRptGrps
        '
        Me.tsRptGrps.AllowMerge = False
        Me.tsRptGrps.BackColor = System.Drawing.Color.Snow
        Me.tsRptGrps.Dock = System.Windows.Forms.DockStyle.Left
        Me.tsRptGrps.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsRptGrps.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsRptGrps.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsRptGrps.Location = New System.Drawing.Point(3, 22)
        Me.tsRptGrps.Margin = New System.Windows.Forms.Padding(10)
        Me.tsRptGrps.Name = "tsRptGrps"
        Me.tsRptGrps.Size = New System.Drawing.Size(26, 581)
        Me.tsRptGrps.Stretch = True
        Me.tsRptGrps.TabIndex = 0
        Me.tsRptGrps.Text = "ToolStrip1"
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer3.IsSplitterFixed = True
        Me.SplitContainer3.Location = New System.Drawing.Point(0, 13)
        Me.SplitContainer3.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.BackColor = System.Drawing.Color.Snow
        Me.SplitContainer3.Panel1.Controls.Add(Me.gbDates)
        Me.SplitContainer3.Panel1.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.BackColor = System.Drawing.Color.Snow
        Me.SplitContainer3.Panel2.Controls.Add(Me.gbReports)
        Me.SplitContainer3.Panel2.Controls.Add(Me.ToolStrip1)
        Me.SplitContainer3.Size = New System.Drawing.Size(1123, 612)
        Me.SplitContainer3.SplitterDistance = 70
        Me.SplitContainer3.TabIndex = 4
        '
        'gbDates
        '
        Me.gbDates.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbDates.BackColor = System.Drawing.Color.Silver
        Me.gbDates.Controls.Add(Me.lblEnd)
        Me.gbDates.Controls.Add(Me.dtpEnd)
        Me.gbDates.Controls.Add(Me.Label1)
        Me.gbDates.Controls.Add(Me.lblStart)
        Me.gbDates.Controls.Add(Me.cboDateFormat)
        Me.gbDates.Controls.Add(Me.dtpStart)
        Me.gbDates.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbDates.ForeColor = System.Drawing.Color.Black
        Me.gbDates.Location = New System.Drawing.Point(4, 3)
        Me.gbDates.Name = "gbDates"
        Me.gbDates.Size = New System.Drawing.Size(1116, 67)
        Me.gbDates.TabIndex = 0
        Me.gbDates.TabStop = False
        Me.gbDates.Text = "Report Filter"
        '
        'lblEnd
        '
        Me.lblEnd.AutoSize = True
        Me.lblEnd.Location = New System.Drawing.Point(452, 34)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.Size = New System.Drawing.Size(65, 19)
        Me.lblEnd.TabIndex = 13
        Me.lblEnd.Text = "End Date"
        '
        'dtpEnd
        '
        Me.dtpEnd.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEnd.Location = New System.Drawing.Point(538, 29)
        Me.dtpEnd.Name = "dtpEnd"
        Me.dtpEnd.Size = New System.Drawing.Size(149, 26)
        Me.dtpEnd.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(63, 28)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(10, 24)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Date Format"
        Me.Label1.Visible = False
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(128, 34)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(71, 19)
        Me.lblStart.TabIndex = 11
        Me.lblStart.Text = "Start Date"
        '
        'cboDateFormat
        '
        Me.cboDateFormat.FormattingEnabled = True
        Me.cboDateFormat.Location = New System.Drawing.Point(746, 26)
        Me.cboDateFormat.Name = "cboDateFormat"
        Me.cboDateFormat.Size = New System.Drawing.Size(65, 27)
        Me.cboDateFormat.TabIndex = 4
        Me.cboDateFormat.Visible = False
        '
        'dtpStart
        '
        Me.dtpStart.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpStart.Location = New System.Drawing.Point(257, 28)
        Me.dtpStart.Name = "dtpStart"
        Me.dtpStart.Size = New System.Drawing.Size(136, 26)
        Me.dtpStart.TabIndex = 10
        '
        'gbReports
        '
        Me.gbReports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.gbReports.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.gbReports.BackColor = System.Drawing.Color.Gainsboro
        Me.gbReports.Controls.Add(Me.lsvReports)
        Me.gbReports.Controls.Add(Me.trvInvVchr)
        Me.gbReports.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.gbReports.Location = New System.Drawing.Point(14, 45)
        Me.gbReports.Name = "gbReports"
        Me.gbReports.Size = New System.Drawing.Size(1096, 490)
        Me.gbReports.TabIndex = 3
        Me.gbReports.TabStop = False
        Me.gbReports.Text = "Reports"
        '
        'lsvReports
        '
        Me.lsvReports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lsvReports.BackColor = System.Drawing.Color.Snow
        Me.lsvReports.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lsvReports.CheckBoxes = True
        Me.lsvReports.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colNumber, Me.colTitle, Me.colDesc, Me.colRptID, Me.colRptFile})
        Me.lsvReports.ContextMenuStrip = Me.ContextMenuStrip1
        Me.lsvReports.ForeColor = System.Drawing.Color.Black
        Me.lsvReports.GridLines = True
        Me.lsvReports.HideSelection = False
        Me.lsvReports.LargeImageList = Me.ImageList1
        Me.lsvReports.Location = New System.Drawing.Point(6, 29)
        Me.lsvReports.Name = "lsvReports"
        Me.lsvReports.ShowItemToolTips = True
        Me.lsvReports.Size = New System.Drawing.Size(1084, 455)
        Me.lsvReports.SmallImageList = Me.ImageList1
        Me.lsvReports.TabIndex = 2
        Me.lsvReports.UseCompatibleStateImageBehavior = False
        Me.lsvReports.View = System.Windows.Forms.View.Details
        '
        'colNumber
        '
        Me.colNumber.Text = "Number"
        Me.colNumber.Width = 80
        '
        'colTitle
        '
        Me.colTitle.Text = "Title"
        Me.colTitle.Width = 275
        '
        'colDesc
        '
        Me.colDesc.Text = "Description"
        Me.colDesc.Width = 700
        '
        'colRptID
        '
        Me.colRptID.Width = 0
        '
        'colRptFile
        '
        Me.colRptFile.Width = 0
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRun})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.ShowImageMargin = False
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(180, 26)
        '
        'mnuRun
        '
        Me.mnuRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.mnuRun.Enabled = False
        Me.mnuRun.Name = "mnuRun"
        Me.mnuRun.Size = New System.Drawing.Size(179, 22)
        Me.mnuRun.Text = "Run selected reports..."
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "documents.png")
        Me.ImageList1.Images.SetKeyName(1, "document.png")
        '
        'trvInvVchr
        '
        Me.trvInvVchr.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.trvInvVchr.BackColor = System.Drawing.SystemColors.Control
        Me.trvInvVchr.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trvInvVchr.CheckBoxes = True
        Me.trvInvVchr.ContextMenuStrip = Me.ContextMenuStrip1
        Me.trvInvVchr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.trvInvVchr.ImageIndex = 0
        Me.trvInvVchr.ImageList = Me.ImageList1
        Me.trvInvVchr.Location = New System.Drawing.Point(6, 59)
        Me.trvInvVchr.Name = "trvInvVchr"
        Me.trvInvVchr.SelectedImageIndex = 0
        Me.trvInvVchr.Size = New System.Drawing.Size(1076, 425)
        Me.trvInvVchr.TabIndex = 3
        Me.trvInvVchr.Visible = False
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ToolStrip1.AutoSize = False
        Me.ToolStrip1.BackColor = System.Drawing.Color.Snow
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnRun, Me.SendToExcel, Me.lblStatus})
        Me.ToolStrip1.Location = New System.Drawing.Point(7, 2)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(1103, 40)
        Me.ToolStrip1.TabIndex = 55
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'btnRun
        '
        Me.btnRun.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnRun.BackColor = System.Drawing.Color.SteelBlue
        Me.btnRun.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.btnRun.Enabled = False
        Me.btnRun.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRun.ForeColor = System.Drawing.Color.White
        Me.btnRun.Image = CType(resources.GetObject("btnRun.Image"), System.Drawing.Image)
        Me.btnRun.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnRun.Margin = New System.Windows.Forms.Padding(50, 1, 50, 2)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Padding = New System.Windows.Forms.Padding(30, 0, 30, 0)
        Me.btnRun.Size = New System.Drawing.Size(156, 37)
        Me.btnRun.Text = "View Report"
        Me.btnRun.ToolTipText = "View selected reports..."
        '
        'SendToExcel
        '
        Me.SendToExcel.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.SendToExcel.BackColor = System.Drawing.Color.SteelBlue
        Me.SendToExcel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.SendToExcel.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SendToExcel.ForeColor = System.Drawing.Color.White
        Me.SendToExcel.Image = CType(resources.GetObject("SendToExcel.Image"), System.Drawing.Image)
        Me.SendToExcel.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.SendToExcel.Margin = New System.Windows.Forms.Padding(300, 1, 0, 2)
        Me.SendToExcel.Name = "SendToExcel"
        Me.SendToExcel.Size = New System.Drawing.Size(152, 37)
        Me.SendToExcel.Text = "View Report In Excel"
        Me.SendToExcel.ToolTipText = "View selected reports In MS Excel"
        '
        'lblStatus
        '
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 37)
        '
        'imlStatus
        '
        Me.imlStatus.ImageStream = CType(resources.GetObject("imlStatus.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlStatus.TransparentColor = System.Drawing.Color.Transparent
        Me.imlStatus.Images.SetKeyName(0, "")
        Me.imlStatus.Images.SetKeyName(1, "")
        Me.imlStatus.Images.SetKeyName(2, "")
        '
        'tsButton
        '
        Me.tsButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.tsButton.Font = New System.Drawing.Font("Segoe UI", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsButton.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsButton.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.tsButton.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FormHeader, Me.HelpURL, Me.btnClose})
        Me.tsButton.Location = New System.Drawing.Point(0, 0)
        Me.tsButton.Name = "tsButton"
        Me.tsButton.Size = New System.Drawing.Size(1336, 31)
        Me.tsButton.TabIndex = 56
        Me.tsButton.Text = "ToolStrip1"
        '
        'FormHeader
        '
        Me.FormHeader.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormHeader.ForeColor = System.Drawing.Color.White
        Me.FormHeader.Name = "FormHeader"
        Me.FormHeader.Size = New System.Drawing.Size(202, 28)
        Me.FormHeader.Text = "eFAACT Desktop:  Reports"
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
        'btnClose
        '
        Me.btnClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnClose.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClose.Margin = New System.Windows.Forms.Padding(0, 1, 2, 2)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(70, 28)
        Me.btnClose.Text = "Close"
        Me.btnClose.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.btnClose.ToolTipText = "Close form"
        '
        'frmReports
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(1336, 683)
        Me.Controls.Add(Me.tsButton)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Font = New System.Drawing.Font("Verdana", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.Name = "frmReports"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        Me.gbDates.ResumeLayout(False)
        Me.gbDates.PerformLayout()
        Me.gbReports.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        CType(Me.EfvGetSupervisorsBindingSource1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tsButton.ResumeLayout(False)
        Me.tsButton.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents gbReports As System.Windows.Forms.GroupBox
    Friend WithEvents lsvReports As System.Windows.Forms.ListView
    Friend WithEvents colNumber As System.Windows.Forms.ColumnHeader
    Friend WithEvents colTitle As System.Windows.Forms.ColumnHeader
    Friend WithEvents colDesc As System.Windows.Forms.ColumnHeader
    Friend WithEvents colRptID As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents colRptFile As System.Windows.Forms.ColumnHeader
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents gbDates As System.Windows.Forms.GroupBox
    Friend WithEvents cboDateFormat As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents tsRptGrps As System.Windows.Forms.ToolStrip
    Friend WithEvents lblEnd As System.Windows.Forms.Label
    Friend WithEvents dtpEnd As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents dtpStart As System.Windows.Forms.DateTimePicker
    Friend WithEvents SplitContainer3 As System.Windows.Forms.SplitContainer
    Friend WithEvents trvInvVchr As System.Windows.Forms.TreeView
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuRun As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents imlStatus As System.Windows.Forms.ImageList
    Friend WithEvents FrmUserDSBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents EfvGetSupervisorsBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents EfvGetSupervisorsBindingSource1 As System.Windows.Forms.BindingSource
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents btnRun As System.Windows.Forms.ToolStripButton
    Friend WithEvents SendToExcel As System.Windows.Forms.ToolStripButton
    Friend WithEvents tsButton As System.Windows.Forms.ToolStrip
    Friend WithEvents FormHeader As System.Windows.Forms.ToolStripLabel
    Friend WithEvents HelpURL As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblStatus As System.Windows.Forms.ToolStripLabel
    Dim Exception As Exception
    Private WithEvents btnRptGrp As System.Windows.Forms.ToolStripButton

End Class
