<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.btnSyncLists = New System.Windows.Forms.Button()
        Me.btnSendHours = New System.Windows.Forms.Button()
        Me.btnSendJE = New System.Windows.Forms.Button()
        Me.btnSendExpenses = New System.Windows.Forms.Button()
        Me.btnProcessPeriod = New System.Windows.Forms.Button()
        Me.btnSendInvoices = New System.Windows.Forms.Button()
        Me.btnReports = New System.Windows.Forms.Button()
        Me.txtheadermsg = New System.Windows.Forms.TextBox()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MainHeader = New System.Windows.Forms.ToolStripTextBox()
        Me.btnlogout = New System.Windows.Forms.ToolStripMenuItem()
        Me.eFDUpdate = New System.Windows.Forms.LinkLabel()
        Me.MsgLink = New System.Windows.Forms.LinkLabel()
        Me.MsgLink2 = New System.Windows.Forms.LinkLabel()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSyncLists
        '
        Me.btnSyncLists.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnSyncLists.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSyncLists.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnSyncLists.FlatAppearance.BorderSize = 2
        Me.btnSyncLists.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSyncLists.ForeColor = System.Drawing.Color.White
        Me.btnSyncLists.Image = CType(resources.GetObject("btnSyncLists.Image"), System.Drawing.Image)
        Me.btnSyncLists.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnSyncLists.Location = New System.Drawing.Point(124, 156)
        Me.btnSyncLists.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSyncLists.Name = "btnSyncLists"
        Me.btnSyncLists.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.btnSyncLists.Size = New System.Drawing.Size(188, 60)
        Me.btnSyncLists.TabIndex = 0
        Me.btnSyncLists.Text = "Sync Lists"
        Me.btnSyncLists.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSyncLists.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnSyncLists.UseVisualStyleBackColor = False
        '
        'btnSendHours
        '
        Me.btnSendHours.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSendHours.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnSendHours.FlatAppearance.BorderSize = 2
        Me.btnSendHours.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendHours.ForeColor = System.Drawing.Color.White
        Me.btnSendHours.Image = CType(resources.GetObject("btnSendHours.Image"), System.Drawing.Image)
        Me.btnSendHours.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnSendHours.Location = New System.Drawing.Point(412, 156)
        Me.btnSendHours.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSendHours.Name = "btnSendHours"
        Me.btnSendHours.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.btnSendHours.Size = New System.Drawing.Size(204, 60)
        Me.btnSendHours.TabIndex = 1
        Me.btnSendHours.Text = "Send Hours"
        Me.btnSendHours.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSendHours.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnSendHours.UseVisualStyleBackColor = False
        '
        'btnSendJE
        '
        Me.btnSendJE.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSendJE.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnSendJE.FlatAppearance.BorderSize = 2
        Me.btnSendJE.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendJE.ForeColor = System.Drawing.Color.White
        Me.btnSendJE.Image = CType(resources.GetObject("btnSendJE.Image"), System.Drawing.Image)
        Me.btnSendJE.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnSendJE.Location = New System.Drawing.Point(412, 279)
        Me.btnSendJE.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSendJE.Name = "btnSendJE"
        Me.btnSendJE.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.btnSendJE.Size = New System.Drawing.Size(204, 59)
        Me.btnSendJE.TabIndex = 2
        Me.btnSendJE.Text = "Journal Entry"
        Me.btnSendJE.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSendJE.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnSendJE.UseVisualStyleBackColor = False
        '
        'btnSendExpenses
        '
        Me.btnSendExpenses.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSendExpenses.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnSendExpenses.FlatAppearance.BorderSize = 2
        Me.btnSendExpenses.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendExpenses.ForeColor = System.Drawing.Color.White
        Me.btnSendExpenses.Image = CType(resources.GetObject("btnSendExpenses.Image"), System.Drawing.Image)
        Me.btnSendExpenses.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnSendExpenses.Location = New System.Drawing.Point(412, 400)
        Me.btnSendExpenses.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSendExpenses.Name = "btnSendExpenses"
        Me.btnSendExpenses.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.btnSendExpenses.Size = New System.Drawing.Size(204, 56)
        Me.btnSendExpenses.TabIndex = 3
        Me.btnSendExpenses.Text = "Send Expenses"
        Me.btnSendExpenses.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSendExpenses.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnSendExpenses.UseVisualStyleBackColor = False
        '
        'btnProcessPeriod
        '
        Me.btnProcessPeriod.BackColor = System.Drawing.Color.SteelBlue
        Me.btnProcessPeriod.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnProcessPeriod.FlatAppearance.BorderSize = 2
        Me.btnProcessPeriod.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnProcessPeriod.ForeColor = System.Drawing.Color.White
        Me.btnProcessPeriod.Image = CType(resources.GetObject("btnProcessPeriod.Image"), System.Drawing.Image)
        Me.btnProcessPeriod.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnProcessPeriod.Location = New System.Drawing.Point(719, 156)
        Me.btnProcessPeriod.Margin = New System.Windows.Forms.Padding(2)
        Me.btnProcessPeriod.Name = "btnProcessPeriod"
        Me.btnProcessPeriod.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.btnProcessPeriod.Size = New System.Drawing.Size(198, 60)
        Me.btnProcessPeriod.TabIndex = 4
        Me.btnProcessPeriod.Text = "Process Period"
        Me.btnProcessPeriod.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnProcessPeriod.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnProcessPeriod.UseVisualStyleBackColor = False
        '
        'btnSendInvoices
        '
        Me.btnSendInvoices.BackColor = System.Drawing.Color.SteelBlue
        Me.btnSendInvoices.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnSendInvoices.FlatAppearance.BorderSize = 2
        Me.btnSendInvoices.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSendInvoices.ForeColor = System.Drawing.Color.White
        Me.btnSendInvoices.Image = CType(resources.GetObject("btnSendInvoices.Image"), System.Drawing.Image)
        Me.btnSendInvoices.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnSendInvoices.Location = New System.Drawing.Point(719, 279)
        Me.btnSendInvoices.Margin = New System.Windows.Forms.Padding(2)
        Me.btnSendInvoices.Name = "btnSendInvoices"
        Me.btnSendInvoices.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.btnSendInvoices.Size = New System.Drawing.Size(198, 59)
        Me.btnSendInvoices.TabIndex = 5
        Me.btnSendInvoices.Text = "Send Invoices"
        Me.btnSendInvoices.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnSendInvoices.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnSendInvoices.UseVisualStyleBackColor = False
        '
        'btnReports
        '
        Me.btnReports.BackColor = System.Drawing.Color.SteelBlue
        Me.btnReports.FlatAppearance.BorderColor = System.Drawing.Color.DarkBlue
        Me.btnReports.FlatAppearance.BorderSize = 2
        Me.btnReports.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReports.ForeColor = System.Drawing.Color.White
        Me.btnReports.Image = CType(resources.GetObject("btnReports.Image"), System.Drawing.Image)
        Me.btnReports.ImageAlign = System.Drawing.ContentAlignment.TopRight
        Me.btnReports.Location = New System.Drawing.Point(719, 400)
        Me.btnReports.Margin = New System.Windows.Forms.Padding(2)
        Me.btnReports.Name = "btnReports"
        Me.btnReports.Padding = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.btnReports.Size = New System.Drawing.Size(198, 56)
        Me.btnReports.TabIndex = 6
        Me.btnReports.Text = "Desktop Reports"
        Me.btnReports.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnReports.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.btnReports.UseVisualStyleBackColor = False
        '
        'txtheadermsg
        '
        Me.txtheadermsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtheadermsg.BackColor = System.Drawing.Color.Snow
        Me.txtheadermsg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtheadermsg.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtheadermsg.ForeColor = System.Drawing.Color.White
        Me.txtheadermsg.Location = New System.Drawing.Point(18, 70)
        Me.txtheadermsg.Margin = New System.Windows.Forms.Padding(2)
        Me.txtheadermsg.Multiline = True
        Me.txtheadermsg.Name = "txtheadermsg"
        Me.txtheadermsg.ReadOnly = True
        Me.txtheadermsg.Size = New System.Drawing.Size(1225, 58)
        Me.txtheadermsg.TabIndex = 9
        Me.txtheadermsg.TabStop = False
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MainHeader, Me.btnlogout})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1310, 31)
        Me.MenuStrip1.TabIndex = 15
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MainHeader
        '
        Me.MainHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.MainHeader.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.MainHeader.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainHeader.ForeColor = System.Drawing.Color.White
        Me.MainHeader.Name = "MainHeader"
        Me.MainHeader.Size = New System.Drawing.Size(938, 27)
        Me.MainHeader.Text = "eFAACT DESKTOP"
        '
        'btnlogout
        '
        Me.btnlogout.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.btnlogout.Font = New System.Drawing.Font("Segoe UI Semibold", 10.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnlogout.ForeColor = System.Drawing.Color.White
        Me.btnlogout.Image = CType(resources.GetObject("btnlogout.Image"), System.Drawing.Image)
        Me.btnlogout.Name = "btnlogout"
        Me.btnlogout.Size = New System.Drawing.Size(98, 27)
        Me.btnlogout.Text = "Logout"
        '
        'eFDUpdate
        '
        Me.eFDUpdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.eFDUpdate.AutoSize = True
        Me.eFDUpdate.Font = New System.Drawing.Font("Segoe UI", 10.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.eFDUpdate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.eFDUpdate.LinkColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.eFDUpdate.Location = New System.Drawing.Point(13, 577)
        Me.eFDUpdate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.eFDUpdate.Name = "eFDUpdate"
        Me.eFDUpdate.Size = New System.Drawing.Size(188, 25)
        Me.eFDUpdate.TabIndex = 17
        Me.eFDUpdate.TabStop = True
        Me.eFDUpdate.Text = "eFAACT Release Notes"
        Me.eFDUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MsgLink
        '
        Me.MsgLink.AutoSize = True
        Me.MsgLink.Location = New System.Drawing.Point(101, 550)
        Me.MsgLink.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.MsgLink.Name = "MsgLink"
        Me.MsgLink.Size = New System.Drawing.Size(0, 15)
        Me.MsgLink.TabIndex = 16
        '
        'MsgLink2
        '
        Me.MsgLink2.AutoSize = True
        Me.MsgLink2.Location = New System.Drawing.Point(101, 520)
        Me.MsgLink2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.MsgLink2.Name = "MsgLink2"
        Me.MsgLink2.Size = New System.Drawing.Size(0, 15)
        Me.MsgLink2.TabIndex = 18
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(120.0!, 120.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.Snow
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.ClientSize = New System.Drawing.Size(1310, 724)
        Me.Controls.Add(Me.MsgLink2)
        Me.Controls.Add(Me.eFDUpdate)
        Me.Controls.Add(Me.MsgLink)
        Me.Controls.Add(Me.txtheadermsg)
        Me.Controls.Add(Me.btnReports)
        Me.Controls.Add(Me.btnSendInvoices)
        Me.Controls.Add(Me.btnProcessPeriod)
        Me.Controls.Add(Me.btnSendExpenses)
        Me.Controls.Add(Me.btnSendJE)
        Me.Controls.Add(Me.btnSendHours)
        Me.Controls.Add(Me.btnSyncLists)
        Me.Controls.Add(Me.MenuStrip1)
        Me.DoubleBuffered = True
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "frmMain"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "    "
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnSyncLists As Button
    Friend WithEvents btnSendHours As Button
    Friend WithEvents btnSendJE As Button
    Friend WithEvents btnSendExpenses As Button
    Friend WithEvents btnProcessPeriod As Button
    Friend WithEvents btnSendInvoices As Button
    Friend WithEvents btnReports As Button
    Friend WithEvents txtheadermsg As TextBox
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents MainHeader As ToolStripTextBox
    Friend WithEvents btnlogout As ToolStripMenuItem
    Friend WithEvents eFDUpdate As LinkLabel
    Friend WithEvents MsgLink As LinkLabel
    Friend WithEvents MsgLink2 As LinkLabel
End Class
