<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLists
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLists))
        Me.btnLists = New System.Windows.Forms.Button()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.lblProgress2 = New System.Windows.Forms.Label()
        Me.txtheader = New System.Windows.Forms.TextBox()
        Me.PBarImport = New System.Windows.Forms.ProgressBar()
        Me.eFCheckup = New System.Windows.Forms.LinkLabel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.FormHeader = New System.Windows.Forms.ToolStripLabel()
        Me.btnmenuClose = New System.Windows.Forms.ToolStripButton()
        Me.HelpURL = New System.Windows.Forms.ToolStripButton()
        Me.chkinactive = New System.Windows.Forms.CheckBox()
        Me.StatusMsg = New System.Windows.Forms.TextBox()
        Me.btnCustJobOnly = New System.Windows.Forms.Button()
        Me.btnEmployeesOnly = New System.Windows.Forms.Button()
        Me.ToolStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnLists
        '
        Me.btnLists.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLists.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btnLists.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLists.ForeColor = System.Drawing.Color.White
        Me.btnLists.Location = New System.Drawing.Point(377, 229)
        Me.btnLists.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnLists.Name = "btnLists"
        Me.btnLists.Size = New System.Drawing.Size(206, 72)
        Me.btnLists.TabIndex = 0
        Me.btnLists.Text = "Start Full Sync"
        Me.btnLists.UseVisualStyleBackColor = False
        '
        'lblProgress
        '
        Me.lblProgress.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgress.AutoEllipsis = True
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress.Location = New System.Drawing.Point(47, 167)
        Me.lblProgress.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(0, 19)
        Me.lblProgress.TabIndex = 1
        '
        'lblProgress2
        '
        Me.lblProgress2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgress2.AutoSize = True
        Me.lblProgress2.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblProgress2.ForeColor = System.Drawing.Color.DarkBlue
        Me.lblProgress2.Location = New System.Drawing.Point(8, 184)
        Me.lblProgress2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblProgress2.Name = "lblProgress2"
        Me.lblProgress2.Size = New System.Drawing.Size(0, 20)
        Me.lblProgress2.TabIndex = 2
        '
        'txtheader
        '
        Me.txtheader.BackColor = System.Drawing.Color.Snow
        Me.txtheader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtheader.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtheader.ForeColor = System.Drawing.Color.Black
        Me.txtheader.Location = New System.Drawing.Point(13, 55)
        Me.txtheader.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.txtheader.Multiline = True
        Me.txtheader.Name = "txtheader"
        Me.txtheader.ReadOnly = True
        Me.txtheader.Size = New System.Drawing.Size(908, 64)
        Me.txtheader.TabIndex = 15
        Me.txtheader.TabStop = False
        Me.txtheader.Text = "Click Start Sync to import QuickBooks lists.   Examples of the lists imported her" &
    "e include Accounts, Customer Jobs, Employees, and all type of  Items."
        '
        'PBarImport
        '
        Me.PBarImport.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PBarImport.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PBarImport.Location = New System.Drawing.Point(226, 193)
        Me.PBarImport.Name = "PBarImport"
        Me.PBarImport.Size = New System.Drawing.Size(572, 28)
        Me.PBarImport.Step = 7
        Me.PBarImport.TabIndex = 16
        '
        'eFCheckup
        '
        Me.eFCheckup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.eFCheckup.Location = New System.Drawing.Point(318, 497)
        Me.eFCheckup.Name = "eFCheckup"
        Me.eFCheckup.Size = New System.Drawing.Size(333, 25)
        Me.eFCheckup.TabIndex = 17
        Me.eFCheckup.TabStop = True
        Me.eFCheckup.Text = "eFAACT Checkup:  Sync Lists messages"
        '
        'ToolStrip1
        '
        Me.ToolStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FormHeader, Me.btnmenuClose, Me.HelpURL})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(984, 27)
        Me.ToolStrip1.TabIndex = 56
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'FormHeader
        '
        Me.FormHeader.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormHeader.ForeColor = System.Drawing.Color.White
        Me.FormHeader.Name = "FormHeader"
        Me.FormHeader.Size = New System.Drawing.Size(162, 24)
        Me.FormHeader.Text = "SYNCHORNIZE LISTS"
        '
        'btnmenuClose
        '
        Me.btnmenuClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnmenuClose.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnmenuClose.ForeColor = System.Drawing.Color.White
        Me.btnmenuClose.Image = CType(resources.GetObject("btnmenuClose.Image"), System.Drawing.Image)
        Me.btnmenuClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnmenuClose.Margin = New System.Windows.Forms.Padding(0, 1, 2, 2)
        Me.btnmenuClose.Name = "btnmenuClose"
        Me.btnmenuClose.Size = New System.Drawing.Size(69, 24)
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
        Me.HelpURL.Size = New System.Drawing.Size(24, 24)
        Me.HelpURL.Text = "User Manual"
        Me.HelpURL.ToolTipText = "User Manual"
        '
        'chkinactive
        '
        Me.chkinactive.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkinactive.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkinactive.ForeColor = System.Drawing.Color.DimGray
        Me.chkinactive.Location = New System.Drawing.Point(377, 455)
        Me.chkinactive.Name = "chkinactive"
        Me.chkinactive.Size = New System.Drawing.Size(251, 27)
        Me.chkinactive.TabIndex = 57
        Me.chkinactive.Text = "Include inactive components"
        Me.chkinactive.UseVisualStyleBackColor = True
        '
        'StatusMsg
        '
        Me.StatusMsg.BackColor = System.Drawing.Color.Snow
        Me.StatusMsg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.StatusMsg.Location = New System.Drawing.Point(12, 131)
        Me.StatusMsg.Multiline = True
        Me.StatusMsg.Name = "StatusMsg"
        Me.StatusMsg.ReadOnly = True
        Me.StatusMsg.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.StatusMsg.Size = New System.Drawing.Size(960, 56)
        Me.StatusMsg.TabIndex = 58
        '
        'btnCustJobOnly
        '
        Me.btnCustJobOnly.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCustJobOnly.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btnCustJobOnly.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCustJobOnly.ForeColor = System.Drawing.Color.White
        Me.btnCustJobOnly.Location = New System.Drawing.Point(377, 326)
        Me.btnCustJobOnly.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnCustJobOnly.Name = "btnCustJobOnly"
        Me.btnCustJobOnly.Size = New System.Drawing.Size(206, 46)
        Me.btnCustJobOnly.TabIndex = 59
        Me.btnCustJobOnly.Text = "Sync Customer Jobs Only"
        Me.btnCustJobOnly.UseVisualStyleBackColor = False
        '
        'btnEmployeesOnly
        '
        Me.btnEmployeesOnly.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEmployeesOnly.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btnEmployeesOnly.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnEmployeesOnly.ForeColor = System.Drawing.Color.White
        Me.btnEmployeesOnly.Location = New System.Drawing.Point(377, 386)
        Me.btnEmployeesOnly.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnEmployeesOnly.Name = "btnEmployeesOnly"
        Me.btnEmployeesOnly.Size = New System.Drawing.Size(206, 46)
        Me.btnEmployeesOnly.TabIndex = 60
        Me.btnEmployeesOnly.Text = "Sync Employees Only"
        Me.btnEmployeesOnly.UseVisualStyleBackColor = False
        '
        'frmLists
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(984, 552)
        Me.Controls.Add(Me.btnEmployeesOnly)
        Me.Controls.Add(Me.btnCustJobOnly)
        Me.Controls.Add(Me.StatusMsg)
        Me.Controls.Add(Me.chkinactive)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Controls.Add(Me.eFCheckup)
        Me.Controls.Add(Me.PBarImport)
        Me.Controls.Add(Me.txtheader)
        Me.Controls.Add(Me.lblProgress2)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.btnLists)
        Me.Font = New System.Drawing.Font("Segoe UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MinimizeBox = False
        Me.Name = "frmLists"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnLists As Button
    Friend WithEvents lblProgress As Label
    Friend WithEvents lblProgress2 As Label
    Friend WithEvents txtheader As TextBox
    Friend WithEvents PBarImport As ProgressBar
    Friend WithEvents eFCheckup As LinkLabel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents FormHeader As System.Windows.Forms.ToolStripLabel
    Friend WithEvents btnmenuClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpURL As ToolStripButton
    Friend WithEvents chkinactive As CheckBox
    Friend WithEvents StatusMsg As TextBox
    Friend WithEvents btnCustJobOnly As Button
    Friend WithEvents btnEmployeesOnly As Button
End Class
