<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LoginDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LoginDialog))
        Me.loginButton = New System.Windows.Forms.Button()
        Me.registerButton = New System.Windows.Forms.Button()
        Me.LoadingImage = New System.Windows.Forms.PictureBox()
        Me.panl_HeadTapBtn = New System.Windows.Forms.Panel()
        Me.Pan_Phone_Login = New System.Windows.Forms.Panel()
        Me.lab_PhoneMsgLogin = New System.Windows.Forms.Label()
        Me.Pan_Id_Login = New System.Windows.Forms.Panel()
        Me.lab_AccountLogin = New System.Windows.Forms.Label()
        Me.Pan_IDlogin = New System.Windows.Forms.Panel()
        Me.Pan_Error = New System.Windows.Forms.Panel()
        Me.Lab_ErrorMessage = New System.Windows.Forms.Label()
        Me.Pan_PhoneLogin = New System.Windows.Forms.Panel()
        Me.btn_GetCodes = New System.Windows.Forms.Button()
        Me.txtCodes = New System.Windows.Forms.TextBox()
        Me.lab_PhoneNumber = New System.Windows.Forms.Label()
        Me.lab_Codes = New System.Windows.Forms.Label()
        Me.txtphoneNumber = New System.Windows.Forms.TextBox()
        Me.lab_ForgePwd = New System.Windows.Forms.Label()
        Me.passwordText = New System.Windows.Forms.TextBox()
        Me.lab_Account = New System.Windows.Forms.Label()
        Me.lab_pwd = New System.Windows.Forms.Label()
        Me.accountNameText = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.LoadingImage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panl_HeadTapBtn.SuspendLayout()
        Me.Pan_Phone_Login.SuspendLayout()
        Me.Pan_Id_Login.SuspendLayout()
        Me.Pan_IDlogin.SuspendLayout()
        Me.Pan_Error.SuspendLayout()
        Me.Pan_PhoneLogin.SuspendLayout()
        Me.SuspendLayout()
        '
        'loginButton
        '
        Me.loginButton.Location = New System.Drawing.Point(124, 131)
        Me.loginButton.Name = "loginButton"
        Me.loginButton.Size = New System.Drawing.Size(65, 32)
        Me.loginButton.TabIndex = 4
        Me.loginButton.Text = "登录(&O)"
        Me.loginButton.UseVisualStyleBackColor = True
        '
        'registerButton
        '
        Me.registerButton.Location = New System.Drawing.Point(225, 131)
        Me.registerButton.Name = "registerButton"
        Me.registerButton.Size = New System.Drawing.Size(99, 32)
        Me.registerButton.TabIndex = 5
        Me.registerButton.Text = "新用户注册(&R)"
        Me.registerButton.UseVisualStyleBackColor = True
        '
        'LoadingImage
        '
        Me.LoadingImage.Image = My.Resources.Resources.Loading
        Me.LoadingImage.Location = New System.Drawing.Point(77, 131)
        Me.LoadingImage.Name = "LoadingImage"
        Me.LoadingImage.Size = New System.Drawing.Size(32, 32)
        Me.LoadingImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.LoadingImage.TabIndex = 6
        Me.LoadingImage.TabStop = False
        Me.LoadingImage.Visible = False
        '
        'panl_HeadTapBtn
        '
        Me.panl_HeadTapBtn.Controls.Add(Me.Pan_Phone_Login)
        Me.panl_HeadTapBtn.Controls.Add(Me.Pan_Id_Login)
        Me.panl_HeadTapBtn.Location = New System.Drawing.Point(0, 0)
        Me.panl_HeadTapBtn.Name = "panl_HeadTapBtn"
        Me.panl_HeadTapBtn.Size = New System.Drawing.Size(396, 50)
        Me.panl_HeadTapBtn.TabIndex = 8
        '
        'Pan_Phone_Login
        '
        Me.Pan_Phone_Login.Controls.Add(Me.lab_PhoneMsgLogin)
        Me.Pan_Phone_Login.Dock = System.Windows.Forms.DockStyle.Left
        Me.Pan_Phone_Login.Location = New System.Drawing.Point(198, 0)
        Me.Pan_Phone_Login.Name = "Pan_Phone_Login"
        Me.Pan_Phone_Login.Size = New System.Drawing.Size(198, 50)
        Me.Pan_Phone_Login.TabIndex = 1
        '
        'lab_PhoneMsgLogin
        '
        Me.lab_PhoneMsgLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lab_PhoneMsgLogin.AutoSize = True
        Me.lab_PhoneMsgLogin.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lab_PhoneMsgLogin.Location = New System.Drawing.Point(49, 16)
        Me.lab_PhoneMsgLogin.Name = "lab_PhoneMsgLogin"
        Me.lab_PhoneMsgLogin.Size = New System.Drawing.Size(104, 16)
        Me.lab_PhoneMsgLogin.TabIndex = 1
        Me.lab_PhoneMsgLogin.Text = "手机短信登录"
        '
        'Pan_Id_Login
        '
        Me.Pan_Id_Login.Controls.Add(Me.lab_AccountLogin)
        Me.Pan_Id_Login.Dock = System.Windows.Forms.DockStyle.Left
        Me.Pan_Id_Login.Location = New System.Drawing.Point(0, 0)
        Me.Pan_Id_Login.Name = "Pan_Id_Login"
        Me.Pan_Id_Login.Size = New System.Drawing.Size(198, 50)
        Me.Pan_Id_Login.TabIndex = 0
        '
        'lab_AccountLogin
        '
        Me.lab_AccountLogin.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lab_AccountLogin.AutoSize = True
        Me.lab_AccountLogin.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lab_AccountLogin.Location = New System.Drawing.Point(45, 16)
        Me.lab_AccountLogin.Name = "lab_AccountLogin"
        Me.lab_AccountLogin.Size = New System.Drawing.Size(104, 16)
        Me.lab_AccountLogin.TabIndex = 0
        Me.lab_AccountLogin.Text = "账号密码登录"
        '
        'Pan_IDlogin
        '
        Me.Pan_IDlogin.Controls.Add(Me.Pan_Error)
        Me.Pan_IDlogin.Controls.Add(Me.Pan_PhoneLogin)
        Me.Pan_IDlogin.Controls.Add(Me.lab_ForgePwd)
        Me.Pan_IDlogin.Controls.Add(Me.LoadingImage)
        Me.Pan_IDlogin.Controls.Add(Me.registerButton)
        Me.Pan_IDlogin.Controls.Add(Me.loginButton)
        Me.Pan_IDlogin.Controls.Add(Me.passwordText)
        Me.Pan_IDlogin.Controls.Add(Me.lab_Account)
        Me.Pan_IDlogin.Controls.Add(Me.lab_pwd)
        Me.Pan_IDlogin.Controls.Add(Me.accountNameText)
        Me.Pan_IDlogin.Location = New System.Drawing.Point(0, 50)
        Me.Pan_IDlogin.Name = "Pan_IDlogin"
        Me.Pan_IDlogin.Size = New System.Drawing.Size(396, 178)
        Me.Pan_IDlogin.TabIndex = 9
        Me.Pan_IDlogin.Visible = False
        '
        'Pan_Error
        '
        Me.Pan_Error.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Pan_Error.BackgroundImage = CType(resources.GetObject("Pan_Error.BackgroundImage"), System.Drawing.Image)
        Me.Pan_Error.Controls.Add(Me.Lab_ErrorMessage)
        Me.Pan_Error.Location = New System.Drawing.Point(70, 6)
        Me.Pan_Error.Name = "Pan_Error"
        Me.Pan_Error.Size = New System.Drawing.Size(259, 28)
        Me.Pan_Error.TabIndex = 13
        Me.Pan_Error.Visible = False
        '
        'Lab_ErrorMessage
        '
        Me.Lab_ErrorMessage.AutoSize = True
        Me.Lab_ErrorMessage.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(222, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.Lab_ErrorMessage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(106, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(106, Byte), Integer))
        Me.Lab_ErrorMessage.Location = New System.Drawing.Point(43, 5)
        Me.Lab_ErrorMessage.Name = "Lab_ErrorMessage"
        Me.Lab_ErrorMessage.Size = New System.Drawing.Size(0, 17)
        Me.Lab_ErrorMessage.TabIndex = 0
        '
        'Pan_PhoneLogin
        '
        Me.Pan_PhoneLogin.Controls.Add(Me.btn_GetCodes)
        Me.Pan_PhoneLogin.Controls.Add(Me.txtCodes)
        Me.Pan_PhoneLogin.Controls.Add(Me.lab_PhoneNumber)
        Me.Pan_PhoneLogin.Controls.Add(Me.lab_Codes)
        Me.Pan_PhoneLogin.Controls.Add(Me.txtphoneNumber)
        Me.Pan_PhoneLogin.Location = New System.Drawing.Point(0, 40)
        Me.Pan_PhoneLogin.Name = "Pan_PhoneLogin"
        Me.Pan_PhoneLogin.Size = New System.Drawing.Size(396, 86)
        Me.Pan_PhoneLogin.TabIndex = 12
        Me.Pan_PhoneLogin.Visible = False
        '
        'btn_GetCodes
        '
        Me.btn_GetCodes.Location = New System.Drawing.Point(227, 39)
        Me.btn_GetCodes.Name = "btn_GetCodes"
        Me.btn_GetCodes.Size = New System.Drawing.Size(102, 25)
        Me.btn_GetCodes.TabIndex = 12
        Me.btn_GetCodes.Text = "获取验证码"
        Me.btn_GetCodes.UseVisualStyleBackColor = True
        '
        'txtCodes
        '
        Me.txtCodes.Location = New System.Drawing.Point(129, 41)
        Me.txtCodes.Name = "txtCodes"
        Me.txtCodes.Size = New System.Drawing.Size(90, 23)
        Me.txtCodes.TabIndex = 8
        '
        'lab_PhoneNumber
        '
        Me.lab_PhoneNumber.AutoSize = True
        Me.lab_PhoneNumber.Font = New System.Drawing.Font("宋体", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lab_PhoneNumber.Location = New System.Drawing.Point(67, 5)
        Me.lab_PhoneNumber.Name = "lab_PhoneNumber"
        Me.lab_PhoneNumber.Size = New System.Drawing.Size(52, 15)
        Me.lab_PhoneNumber.TabIndex = 5
        Me.lab_PhoneNumber.Text = "手机号"
        '
        'lab_Codes
        '
        Me.lab_Codes.AutoSize = True
        Me.lab_Codes.Font = New System.Drawing.Font("宋体", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lab_Codes.Location = New System.Drawing.Point(67, 47)
        Me.lab_Codes.Name = "lab_Codes"
        Me.lab_Codes.Size = New System.Drawing.Size(52, 15)
        Me.lab_Codes.TabIndex = 6
        Me.lab_Codes.Text = "验证码"
        '
        'txtphoneNumber
        '
        Me.txtphoneNumber.Location = New System.Drawing.Point(129, 0)
        Me.txtphoneNumber.Name = "txtphoneNumber"
        Me.txtphoneNumber.Size = New System.Drawing.Size(200, 23)
        Me.txtphoneNumber.TabIndex = 7
        '
        'lab_ForgePwd
        '
        Me.lab_ForgePwd.AutoSize = True
        Me.lab_ForgePwd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
        Me.lab_ForgePwd.Location = New System.Drawing.Point(270, 105)
        Me.lab_ForgePwd.Name = "lab_ForgePwd"
        Me.lab_ForgePwd.Size = New System.Drawing.Size(68, 17)
        Me.lab_ForgePwd.TabIndex = 11
        Me.lab_ForgePwd.Text = "忘记密码？"
        '
        'passwordText
        '
        Me.passwordText.Location = New System.Drawing.Point(129, 77)
        Me.passwordText.Name = "passwordText"
        Me.passwordText.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.passwordText.Size = New System.Drawing.Size(200, 23)
        Me.passwordText.TabIndex = 8
        '
        'lab_Account
        '
        Me.lab_Account.AutoSize = True
        Me.lab_Account.Font = New System.Drawing.Font("宋体", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lab_Account.Location = New System.Drawing.Point(67, 43)
        Me.lab_Account.Name = "lab_Account"
        Me.lab_Account.Size = New System.Drawing.Size(53, 15)
        Me.lab_Account.TabIndex = 5
        Me.lab_Account.Text = "账  号"
        '
        'lab_pwd
        '
        Me.lab_pwd.AutoSize = True
        Me.lab_pwd.Font = New System.Drawing.Font("宋体", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lab_pwd.Location = New System.Drawing.Point(67, 80)
        Me.lab_pwd.Name = "lab_pwd"
        Me.lab_pwd.Size = New System.Drawing.Size(53, 15)
        Me.lab_pwd.TabIndex = 6
        Me.lab_pwd.Text = "密  码"
        '
        'accountNameText
        '
        Me.accountNameText.Location = New System.Drawing.Point(129, 40)
        Me.accountNameText.Name = "accountNameText"
        Me.accountNameText.Size = New System.Drawing.Size(200, 23)
        Me.accountNameText.TabIndex = 7
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'LoginDialog
        '
        Me.AcceptButton = Me.loginButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(396, 228)
        Me.Controls.Add(Me.Pan_IDlogin)
        Me.Controls.Add(Me.panl_HeadTapBtn)
        Me.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LoginDialog"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "请登录"
        Me.TopMost = True
        CType(Me.LoadingImage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panl_HeadTapBtn.ResumeLayout(False)
        Me.Pan_Phone_Login.ResumeLayout(False)
        Me.Pan_Phone_Login.PerformLayout()
        Me.Pan_Id_Login.ResumeLayout(False)
        Me.Pan_Id_Login.PerformLayout()
        Me.Pan_IDlogin.ResumeLayout(False)
        Me.Pan_IDlogin.PerformLayout()
        Me.Pan_Error.ResumeLayout(False)
        Me.Pan_Error.PerformLayout()
        Me.Pan_PhoneLogin.ResumeLayout(False)
        Me.Pan_PhoneLogin.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents loginButton As System.Windows.Forms.Button
    Friend WithEvents registerButton As System.Windows.Forms.Button
    Friend WithEvents LoadingImage As System.Windows.Forms.PictureBox
    Friend WithEvents panl_HeadTapBtn As System.Windows.Forms.Panel
    Friend WithEvents Pan_Phone_Login As System.Windows.Forms.Panel
    Friend WithEvents lab_PhoneMsgLogin As System.Windows.Forms.Label
    Friend WithEvents Pan_Id_Login As System.Windows.Forms.Panel
    Friend WithEvents lab_AccountLogin As System.Windows.Forms.Label
    Friend WithEvents Pan_IDlogin As System.Windows.Forms.Panel
    Friend WithEvents Pan_PhoneLogin As System.Windows.Forms.Panel
    Friend WithEvents btn_GetCodes As System.Windows.Forms.Button
    Friend WithEvents txtCodes As System.Windows.Forms.TextBox
    Friend WithEvents lab_PhoneNumber As System.Windows.Forms.Label
    Friend WithEvents lab_Codes As System.Windows.Forms.Label
    Friend WithEvents txtphoneNumber As System.Windows.Forms.TextBox
    Friend WithEvents lab_ForgePwd As System.Windows.Forms.Label
    Friend WithEvents passwordText As System.Windows.Forms.TextBox
    Friend WithEvents lab_Account As System.Windows.Forms.Label
    Friend WithEvents lab_pwd As System.Windows.Forms.Label
    Friend WithEvents accountNameText As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Pan_Error As System.Windows.Forms.Panel
    Friend WithEvents Lab_ErrorMessage As System.Windows.Forms.Label

End Class
