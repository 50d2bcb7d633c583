<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJournalEntry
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
        Dim resources As ComponentModel.ComponentResourceManager = New ComponentModel.ComponentResourceManager(GetType(frmJournalEntry))
        Me.cboPayPeriodEnd = New System.Windows.Forms.ComboBox()
        Me.tsStatus = New System.Windows.Forms.ToolStrip()
        Me.btnPayroll = New System.Windows.Forms.ToolStripButton()
        Me.btnAccRev = New System.Windows.Forms.ToolStripButton()
        Me.btnLeaveAccrual = New System.Windows.Forms.ToolStripButton()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.dtReversalDate = New System.Windows.Forms.DateTimePicker()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtLaborAccrual = New System.Windows.Forms.DateTimePicker()
        Me.tsButton = New System.Windows.Forms.ToolStrip()
        Me.FormHeader = New System.Windows.Forms.ToolStripLabel()
        Me.HelpURL = New System.Windows.Forms.ToolStripButton()
        Me.btnClose = New System.Windows.Forms.ToolStripButton()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.tsStatus.SuspendLayout()
        Me.tsButton.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboPayPeriodEnd
        '
        Me.cboPayPeriodEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cboPayPeriodEnd.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboPayPeriodEnd.ForeColor = System.Drawing.Color.Black
        Me.cboPayPeriodEnd.FormattingEnabled = True
        Me.cboPayPeriodEnd.Location = New System.Drawing.Point(437, 483)
        Me.cboPayPeriodEnd.Name = "cboPayPeriodEnd"
        Me.cboPayPeriodEnd.Size = New System.Drawing.Size(204, 28)
        Me.cboPayPeriodEnd.TabIndex = 27
        '
        'tsStatus
        '
        Me.tsStatus.AutoSize = False
        Me.tsStatus.BackColor = System.Drawing.Color.Snow
        Me.tsStatus.Dock = System.Windows.Forms.DockStyle.None
        Me.tsStatus.Font = New System.Drawing.Font("Calibri", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsStatus.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsStatus.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsStatus.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnPayroll, Me.btnAccRev, Me.btnLeaveAccrual})
        Me.tsStatus.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow
        Me.tsStatus.Location = New System.Drawing.Point(0, 385)
        Me.tsStatus.Name = "tsStatus"
        Me.tsStatus.Size = New System.Drawing.Size(1097, 45)
        Me.tsStatus.TabIndex = 30
        Me.tsStatus.Text = "ToolStrip1"
        '
        'btnPayroll
        '
        Me.btnPayroll.BackColor = System.Drawing.Color.SteelBlue
        Me.btnPayroll.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPayroll.ForeColor = System.Drawing.Color.White
        Me.btnPayroll.Image = CType(resources.GetObject("btnPayroll.Image"), System.Drawing.Image)
        Me.btnPayroll.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnPayroll.Margin = New System.Windows.Forms.Padding(250, 1, 0, 2)
        Me.btnPayroll.Name = "btnPayroll"
        Me.btnPayroll.Size = New System.Drawing.Size(130, 42)
        Me.btnPayroll.Text = "Period Labor"
        Me.btnPayroll.ToolTipText = "Labor journal entry for hours worked during the pay period."
        '
        'btnAccRev
        '
        Me.btnAccRev.BackColor = System.Drawing.Color.SteelBlue
        Me.btnAccRev.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnAccRev.ForeColor = System.Drawing.Color.White
        Me.btnAccRev.Image = CType(resources.GetObject("btnAccRev.Image"), System.Drawing.Image)
        Me.btnAccRev.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnAccRev.Margin = New System.Windows.Forms.Padding(60, 1, 0, 2)
        Me.btnAccRev.Name = "btnAccRev"
        Me.btnAccRev.Size = New System.Drawing.Size(161, 42)
        Me.btnAccRev.Text = "Accrual/Reversal"
        Me.btnAccRev.TextDirection = System.Windows.Forms.ToolStripTextDirection.Horizontal
        Me.btnAccRev.ToolTipText = "Journal entries written to ensure labor is recorded in the month it was accrued. "
        '
        'btnLeaveAccrual
        '
        Me.btnLeaveAccrual.BackColor = System.Drawing.Color.SteelBlue
        Me.btnLeaveAccrual.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnLeaveAccrual.ForeColor = System.Drawing.Color.White
        Me.btnLeaveAccrual.Image = CType(resources.GetObject("btnLeaveAccrual.Image"), System.Drawing.Image)
        Me.btnLeaveAccrual.ImageTransparentColor = System.Drawing.Color.Transparent
        Me.btnLeaveAccrual.Margin = New System.Windows.Forms.Padding(60, 1, 0, 2)
        Me.btnLeaveAccrual.Name = "btnLeaveAccrual"
        Me.btnLeaveAccrual.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.btnLeaveAccrual.Size = New System.Drawing.Size(159, 42)
        Me.btnLeaveAccrual.Text = "Leave Accrual"
        Me.btnLeaveAccrual.ToolTipText = "Journal entry containing employee leave accruals for the selected pay period."
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.BackColor = System.Drawing.Color.Snow
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.Black
        Me.TextBox1.Location = New System.Drawing.Point(12, 45)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(1178, 312)
        Me.TextBox1.TabIndex = 34
        Me.TextBox1.Text = resources.GetString("TextBox1.Text")
        '
        'dtReversalDate
        '
        Me.dtReversalDate.CalendarFont = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtReversalDate.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtReversalDate.Location = New System.Drawing.Point(434, 590)
        Me.dtReversalDate.Name = "dtReversalDate"
        Me.dtReversalDate.Size = New System.Drawing.Size(281, 27)
        Me.dtReversalDate.TabIndex = 37
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Font = New System.Drawing.Font("Segoe UI Semibold", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMessage.ForeColor = System.Drawing.Color.Teal
        Me.lblMessage.Location = New System.Drawing.Point(245, 444)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(681, 25)
        Me.lblMessage.TabIndex = 38
        Me.lblMessage.Text = "To accrue monthly labor, keep date settings and click the Accrue/Reverse button."
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(239, 541)
        Me.Label1.Margin = New System.Windows.Forms.Padding(0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(168, 23)
        Me.Label1.TabIndex = 44
        Me.Label1.Text = "Labor Accrual Date:"
        '
        'dtLaborAccrual
        '
        Me.dtLaborAccrual.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dtLaborAccrual.Location = New System.Drawing.Point(437, 536)
        Me.dtLaborAccrual.Name = "dtLaborAccrual"
        Me.dtLaborAccrual.Size = New System.Drawing.Size(278, 27)
        Me.dtLaborAccrual.TabIndex = 45
        '
        'tsButton
        '
        Me.tsButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.tsButton.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tsButton.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.tsButton.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.tsButton.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FormHeader, Me.HelpURL, Me.btnClose})
        Me.tsButton.Location = New System.Drawing.Point(0, 0)
        Me.tsButton.Name = "tsButton"
        Me.tsButton.Size = New System.Drawing.Size(1202, 32)
        Me.tsButton.TabIndex = 46
        Me.tsButton.Text = "ToolStrip1"
        '
        'FormHeader
        '
        Me.FormHeader.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormHeader.ForeColor = System.Drawing.Color.White
        Me.FormHeader.Margin = New System.Windows.Forms.Padding(0, 1, 10, 2)
        Me.FormHeader.Name = "FormHeader"
        Me.FormHeader.Size = New System.Drawing.Size(221, 29)
        Me.FormHeader.Text = "SEND JOURNAL ENTRY"
        '
        'HelpURL
        '
        Me.HelpURL.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpURL.Image = CType(resources.GetObject("HelpURL.Image"), System.Drawing.Image)
        Me.HelpURL.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.HelpURL.Margin = New System.Windows.Forms.Padding(0, 1, 40, 2)
        Me.HelpURL.Name = "HelpURL"
        Me.HelpURL.Size = New System.Drawing.Size(29, 29)
        Me.HelpURL.Text = "ToolStripButton1"
        Me.HelpURL.ToolTipText = "User Manual"
        '
        'btnClose
        '
        Me.btnClose.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Image = CType(resources.GetObject("btnClose.Image"), System.Drawing.Image)
        Me.btnClose.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Padding = New System.Windows.Forms.Padding(0, 0, 40, 0)
        Me.btnClose.Size = New System.Drawing.Size(119, 29)
        Me.btnClose.Text = "Close"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(239, 594)
        Me.Label8.Margin = New System.Windows.Forms.Padding(0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(175, 23)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "Labor Reversal Date:"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(239, 486)
        Me.Label7.Margin = New System.Windows.Forms.Padding(0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(177, 23)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Pay Period End Date:"
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatus.ForeColor = System.Drawing.Color.Teal
        Me.lblStatus.Location = New System.Drawing.Point(77, 360)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(0, 25)
        Me.lblStatus.TabIndex = 47
        '
        'frmJournalEntry
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(1202, 712)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.tsButton)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.dtLaborAccrual)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.dtReversalDate)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.tsStatus)
        Me.Controls.Add(Me.cboPayPeriodEnd)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(1140, 0)
        Me.Name = "frmJournalEntry"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.tsStatus.ResumeLayout(False)
        Me.tsStatus.PerformLayout()
        Me.tsButton.ResumeLayout(False)
        Me.tsButton.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cboPayPeriodEnd As System.Windows.Forms.ComboBox
    Friend WithEvents tsStatus As System.Windows.Forms.ToolStrip
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents dtReversalDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents dtLaborAccrual As System.Windows.Forms.DateTimePicker
    Friend WithEvents tsButton As System.Windows.Forms.ToolStrip
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.ToolStripButton
    Friend WithEvents FormHeader As System.Windows.Forms.ToolStripLabel
    Friend WithEvents HelpURL As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnPayroll As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnAccRev As System.Windows.Forms.ToolStripButton
    Friend WithEvents btnLeaveAccrual As System.Windows.Forms.ToolStripButton
    Friend WithEvents lblStatus As Label
End Class
