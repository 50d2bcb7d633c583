<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLogin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLogin))
        Me.username = New System.Windows.Forms.TextBox()
        Me.lblusername = New System.Windows.Forms.Label()
        Me.lblpassword = New System.Windows.Forms.Label()
        Me.userpswd = New System.Windows.Forms.TextBox()
        Me.msgbox = New System.Windows.Forms.TextBox()
        Me.lbluserpin = New System.Windows.Forms.Label()
        Me.userPIN = New System.Windows.Forms.TextBox()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.loginlogo = New System.Windows.Forms.PictureBox()
        Me.lblLogin = New System.Windows.Forms.TextBox()
        Me.chkrememberme = New System.Windows.Forms.CheckBox()
        Me.efversion = New System.Windows.Forms.Label()
        Me.updatemsg = New System.Windows.Forms.TextBox()
        CType(Me.loginlogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'username
        '
        Me.username.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.username.ForeColor = System.Drawing.Color.Black
        Me.username.Location = New System.Drawing.Point(314, 208)
        Me.username.Margin = New System.Windows.Forms.Padding(2)
        Me.username.Name = "username"
        Me.username.Size = New System.Drawing.Size(393, 39)
        Me.username.TabIndex = 0
        '
        'lblusername
        '
        Me.lblusername.AutoSize = True
        Me.lblusername.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblusername.ForeColor = System.Drawing.Color.Black
        Me.lblusername.Location = New System.Drawing.Point(51, 208)
        Me.lblusername.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblusername.Name = "lblusername"
        Me.lblusername.Size = New System.Drawing.Size(141, 32)
        Me.lblusername.TabIndex = 2
        Me.lblusername.Text = "User Name:"
        '
        'lblpassword
        '
        Me.lblpassword.AutoSize = True
        Me.lblpassword.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblpassword.ForeColor = System.Drawing.Color.Black
        Me.lblpassword.Location = New System.Drawing.Point(51, 256)
        Me.lblpassword.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblpassword.Name = "lblpassword"
        Me.lblpassword.Size = New System.Drawing.Size(121, 32)
        Me.lblpassword.TabIndex = 4
        Me.lblpassword.Text = "Password:"
        '
        'userpswd
        '
        Me.userpswd.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.userpswd.ForeColor = System.Drawing.Color.Black
        Me.userpswd.Location = New System.Drawing.Point(314, 256)
        Me.userpswd.Margin = New System.Windows.Forms.Padding(2)
        Me.userpswd.Name = "userpswd"
        Me.userpswd.Size = New System.Drawing.Size(393, 39)
        Me.userpswd.TabIndex = 3
        Me.userpswd.UseSystemPasswordChar = True
        '
        'msgbox
        '
        Me.msgbox.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.msgbox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.msgbox.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.msgbox.ForeColor = System.Drawing.Color.MediumBlue
        Me.msgbox.Location = New System.Drawing.Point(56, 154)
        Me.msgbox.Margin = New System.Windows.Forms.Padding(2)
        Me.msgbox.Multiline = True
        Me.msgbox.Name = "msgbox"
        Me.msgbox.ReadOnly = True
        Me.msgbox.Size = New System.Drawing.Size(651, 43)
        Me.msgbox.TabIndex = 10
        Me.msgbox.TabStop = False
        '
        'lbluserpin
        '
        Me.lbluserpin.AutoSize = True
        Me.lbluserpin.Font = New System.Drawing.Font("Segoe UI Semibold", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbluserpin.ForeColor = System.Drawing.Color.Black
        Me.lbluserpin.Location = New System.Drawing.Point(51, 303)
        Me.lbluserpin.Margin = New System.Windows.Forms.Padding(2, 0, 0, 0)
        Me.lbluserpin.Name = "lbluserpin"
        Me.lbluserpin.Size = New System.Drawing.Size(248, 32)
        Me.lbluserpin.TabIndex = 7
        Me.lbluserpin.Text = "Customer ID (or PIN):"
        '
        'userPIN
        '
        Me.userPIN.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.userPIN.ForeColor = System.Drawing.Color.Black
        Me.userPIN.Location = New System.Drawing.Point(314, 303)
        Me.userPIN.Margin = New System.Windows.Forms.Padding(2)
        Me.userPIN.Name = "userPIN"
        Me.userPIN.Size = New System.Drawing.Size(148, 39)
        Me.userPIN.TabIndex = 6
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.btnOK.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOK.ForeColor = System.Drawing.Color.White
        Me.btnOK.Location = New System.Drawing.Point(550, 355)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(157, 55)
        Me.btnOK.TabIndex = 11
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'loginlogo
        '
        Me.loginlogo.Image = CType(resources.GetObject("loginlogo.Image"), System.Drawing.Image)
        Me.loginlogo.Location = New System.Drawing.Point(56, 12)
        Me.loginlogo.Name = "loginlogo"
        Me.loginlogo.Size = New System.Drawing.Size(176, 134)
        Me.loginlogo.TabIndex = 12
        Me.loginlogo.TabStop = False
        '
        'lblLogin
        '
        Me.lblLogin.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.lblLogin.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lblLogin.Font = New System.Drawing.Font("Segoe UI", 16.2!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLogin.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(123, Byte), Integer))
        Me.lblLogin.Location = New System.Drawing.Point(312, 59)
        Me.lblLogin.Name = "lblLogin"
        Me.lblLogin.ReadOnly = True
        Me.lblLogin.Size = New System.Drawing.Size(380, 44)
        Me.lblLogin.TabIndex = 13
        Me.lblLogin.TabStop = False
        Me.lblLogin.Text = "eFAACT Desktop Login"
        '
        'chkrememberme
        '
        Me.chkrememberme.AutoSize = True
        Me.chkrememberme.Font = New System.Drawing.Font("Segoe UI", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkrememberme.ForeColor = System.Drawing.Color.Black
        Me.chkrememberme.Location = New System.Drawing.Point(314, 378)
        Me.chkrememberme.Name = "chkrememberme"
        Me.chkrememberme.Size = New System.Drawing.Size(198, 36)
        Me.chkrememberme.TabIndex = 8
        Me.chkrememberme.Text = "Remember Me"
        Me.chkrememberme.UseVisualStyleBackColor = True
        '
        'efversion
        '
        Me.efversion.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.efversion.AutoSize = True
        Me.efversion.Enabled = False
        Me.efversion.Font = New System.Drawing.Font("Segoe UI", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.efversion.Location = New System.Drawing.Point(52, 507)
        Me.efversion.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.efversion.Name = "efversion"
        Me.efversion.Size = New System.Drawing.Size(97, 30)
        Me.efversion.TabIndex = 0
        Me.efversion.Text = "efversion"
        Me.efversion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'updatemsg
        '
        Me.updatemsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.updatemsg.BackColor = System.Drawing.Color.White
        Me.updatemsg.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.updatemsg.Font = New System.Drawing.Font("Century Gothic", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.updatemsg.ForeColor = System.Drawing.Color.MidnightBlue
        Me.updatemsg.Location = New System.Drawing.Point(57, 433)
        Me.updatemsg.Margin = New System.Windows.Forms.Padding(2)
        Me.updatemsg.Multiline = True
        Me.updatemsg.Name = "updatemsg"
        Me.updatemsg.ReadOnly = True
        Me.updatemsg.Size = New System.Drawing.Size(650, 59)
        Me.updatemsg.TabIndex = 15
        Me.updatemsg.TabStop = False
        Me.updatemsg.Text = " "
        Me.updatemsg.Visible = False
        '
        'frmLogin
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(805, 539)
        Me.Controls.Add(Me.updatemsg)
        Me.Controls.Add(Me.efversion)
        Me.Controls.Add(Me.chkrememberme)
        Me.Controls.Add(Me.lblLogin)
        Me.Controls.Add(Me.loginlogo)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbluserpin)
        Me.Controls.Add(Me.userPIN)
        Me.Controls.Add(Me.msgbox)
        Me.Controls.Add(Me.lblpassword)
        Me.Controls.Add(Me.userpswd)
        Me.Controls.Add(Me.lblusername)
        Me.Controls.Add(Me.username)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmLogin"
        Me.ShowIcon = False
        CType(Me.loginlogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents username As System.Windows.Forms.TextBox
    Friend WithEvents lblusername As System.Windows.Forms.Label
    Friend WithEvents lblpassword As System.Windows.Forms.Label
    Friend WithEvents userpswd As System.Windows.Forms.TextBox
    Friend WithEvents msgbox As System.Windows.Forms.TextBox
    Friend WithEvents lbluserpin As System.Windows.Forms.Label
    Friend WithEvents userPIN As System.Windows.Forms.TextBox
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents loginlogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblLogin As TextBox
    Friend WithEvents chkrememberme As CheckBox
    Friend WithEvents efversion As Label
    Friend WithEvents updatemsg As TextBox
End Class
