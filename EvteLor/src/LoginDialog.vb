''' <summary>
''' Login dialog with two modes, account and password or phone and SMS code, chosen by clicking tab
''' panels or links and tracked in IsPhoneOrAccountLogin. Every input box shows a grey hint string,
''' with a leading space, while it is empty. The Enter and Leave handlers and LoadText swap these
''' hints in and out, and validation treats the exact hint text as empty input. The login button
''' only checks the active mode's fields and sets DialogResult OK; it never sends credentials
''' itself. Requesting a code calls MssvcClient.GetPhoneMessage and, on a numeric reply, starts
''' Timer1 to count down before the code button is enabled again.
''' </summary>
Public Class LoginDialog
    Dim IsPhoneOrAccountLogin As Boolean = False
    Public userName As String = ""
    Private time As Integer = 60

    Private Sub registerButton_Click(sender As Object, e As EventArgs) Handles registerButton.Click
        Dim browserUrl As String = "http://www.textbooks.example/ms2/index.php/passport/show_register"

        theMainFormBeautiful.OpenBrowserUrl(browserUrl)
    End Sub

    Private Sub loginButton_Click(sender As Object, e As EventArgs) Handles loginButton.Click

        If IsPhoneOrAccountLogin = True Then
            accountNameText.Text = ""
            passwordText.Text = ""
            If String.IsNullOrEmpty(txtphoneNumber.Text) Or txtphoneNumber.Text = " 请输入手机号" Then
                If String.IsNullOrEmpty(txtCodes.Text) Or txtCodes.Text = " 6位数字" Then
                    Error_Info("12")
                    txtphoneNumber.Focus()
                Else
                    Error_Info("5")
                    txtphoneNumber.Focus()
                End If
            Else
                If String.IsNullOrEmpty(txtCodes.Text) Or txtCodes.Text = " 6位数字" Then
                    Error_Info("7")
                    txtCodes.Focus()
                ElseIf txtCodes.Text.Length <> 6 Then
                    Error_Info("9")
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End If
        Else
            txtphoneNumber.Text = ""
            txtCodes.Text = ""
            If String.IsNullOrEmpty(accountNameText.Text) Or accountNameText.Text = " 手机号/邮箱" Then
                If String.IsNullOrEmpty(passwordText.Text) Or passwordText.Text = " 请输入密码" Then
                    Error_Info("11")
                    accountNameText.Focus()
                Else
                    Error_Info("2")
                    accountNameText.Focus()
                End If
            Else
                If String.IsNullOrEmpty(passwordText.Text) Or passwordText.Text = " 请输入密码" Then
                    Error_Info("3")
                    passwordText.Focus()
                Else
                    Me.DialogResult = System.Windows.Forms.DialogResult.OK
                End If
            End If
        End If
        
    End Sub

    Private Sub Pan_Id_Login_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Pan_Id_Login.Paint
        If IsPhoneOrAccountLogin = True Then
            System.Windows.Forms.ControlPaint.DrawBorder(e.Graphics, Pan_Phone_Login.ClientRectangle, Color.FromArgb(159, 159, 159), 1, ButtonBorderStyle.[Solid], Color.FromArgb(159, 159, 159), 1, ButtonBorderStyle.[Solid], Color.FromArgb(159, 159, 159), 1, ButtonBorderStyle.[Solid], Color.FromArgb(159, 159, 159), 1, ButtonBorderStyle.[Solid])
        End If
    End Sub

    Private Sub Pan_Id_Login_Click(sender As System.Object, e As System.EventArgs) Handles Pan_Id_Login.Click
        If Pan_Error.Tag <> "AccountLogin" Then
            Pan_Error.Visible = False
        End If
        Pan_Error.Tag = "AccountLogin"
        txtphoneNumber.Text = ""
        txtCodes.Text = ""
        Call LoadText()
        IsPhoneOrAccountLogin = False
        Pan_PhoneLogin.Visible = False
        Pan_IDlogin.Visible = True
        Pan_Phone_Login.BackColor = Color.FromArgb(211, 211, 211)
        Pan_Id_Login.BackColor = Pan_PhoneLogin.BackColor

    End Sub

    Private Sub Pan_Phone_Login_Click(sender As System.Object, e As System.EventArgs) Handles Pan_Phone_Login.Click
        If Pan_Error.Tag <> "PhoneLogin" Then
            Pan_Error.Visible = False
        End If
        Pan_Error.Tag = "PhoneLogin"
        accountNameText.Text = ""
        passwordText.Text = ""
        userName = ""
        Call LoadText()
        IsPhoneOrAccountLogin = True
        Pan_PhoneLogin.Visible = True
        Pan_Id_Login.BackColor = Color.FromArgb(211, 211, 211)
        Pan_Phone_Login.BackColor = Pan_PhoneLogin.BackColor
        Pan_PhoneLogin.Visible = True

    End Sub

    Private Sub Pan_Phone_Login_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles Pan_Phone_Login.Paint
        If IsPhoneOrAccountLogin = True Then
        Else
            System.Windows.Forms.ControlPaint.DrawBorder(e.Graphics, Pan_Phone_Login.ClientRectangle, Color.FromArgb(159, 159, 159), 1, ButtonBorderStyle.[Solid], Color.FromArgb(159, 159, 159), 1, ButtonBorderStyle.[Solid], Color.FromArgb(159, 159, 159), 1, ButtonBorderStyle.[Solid], Color.FromArgb(159, 159, 159), 1, ButtonBorderStyle.[Solid])
        End If
    End Sub

    Private Sub LoginDialog_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text = "云教材 v" + theVersion
        IsPhoneOrAccountLogin = False
        Pan_PhoneLogin.Visible = False
        Pan_IDlogin.Visible = True
        Pan_Phone_Login.BackColor = Color.FromArgb(211, 211, 211)
        Pan_Id_Login.BackColor = Pan_PhoneLogin.BackColor
        Call LoadText()

    End Sub

    Public Sub LoadText()
        loginButton.Focus()
        If txtCodes.Text = "" Then
            txtCodes.Text = " 6位数字"
            txtCodes.ForeColor = Color.FromArgb(153, 153, 153)
        End If
        If txtphoneNumber.Text = "" Then
            txtphoneNumber.Text = " 请输入手机号"
            txtphoneNumber.ForeColor = Color.FromArgb(153, 153, 153)
        End If
        If userName <> "" Then
            accountNameText.Text = userName
            accountNameText.ForeColor = Color.Black
        Else
            If accountNameText.Text = "" Then
                accountNameText.Text = " 手机号/邮箱"
                accountNameText.ForeColor = Color.FromArgb(153, 153, 153)
            End If
        End If
        If passwordText.Text = "" Then
            passwordText.PasswordChar = Nothing
            passwordText.Text = " 请输入密码"
            passwordText.ForeColor = Color.FromArgb(153, 153, 153)
        End If

    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles btn_GetCodes.Click

        If String.IsNullOrEmpty(txtphoneNumber.Text) Or txtphoneNumber.Text = " 请输入手机号" Then
            Error_Info("5")
            txtphoneNumber.Focus()
            Exit Sub
        ElseIf txtphoneNumber.Text.Length <> 11 Then
            Error_Info("6")
            Exit Sub
        End If
        time = 60
        Dim resultCode As String = Nothing
        resultCode = MssvcClient.GetPhoneMessage(txtphoneNumber.Text, "LGN")
        If resultCode IsNot Nothing Then
            If resultCode = "1103" Then
                Error_Info("8")
            ElseIf resultCode = "1101" Then
                Error_Info("6")
            ElseIf resultCode = "1104" Then
                Error_Info("10")
            Else
                time = Convert.ToInt32(resultCode)
                Timer1.Start()
                btn_GetCodes.Enabled = False
            End If
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        If time = 0 Then
            Timer1.Stop()
            btn_GetCodes.Enabled = True
            btn_GetCodes.Text = "获取验证码"
        Else
            time = time - 1
            btn_GetCodes.Text = time.ToString + "秒后重新获取"
        End If
    End Sub

    Private Sub txtphoneNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtphoneNumber.KeyPress
        If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
            If Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        End If
        If txtphoneNumber.Text.Length = 11 Then
            If Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles lab_ForgePwd.Click
        Dim browserUrl As String = "http://www.textbooks.example/ms2/index.php/passport/forget_password"
        OpenBrowserUrl(browserUrl)
    End Sub

    Public Sub OpenBrowserUrl(browserUrl As String)
        Try
            Process.Start(browserUrl)
        Catch ex As Exception
            Try
                Dim psi As New System.Diagnostics.ProcessStartInfo
                psi.Arguments = browserUrl
                psi.FileName = "C:\\Program Files (x86)\\Internet Explorer\\iexplore.exe"
                psi.RedirectStandardInput = True
                psi.UseShellExecute = False
                System.Diagnostics.Process.Start(psi)
            Catch ex_2 As Exception
                MessageBox.Show("IE浏览器打开失败，请确认IE浏览器是否正常工作", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Try
    End Sub

    Private Sub Label6_Click(sender As Object, e As EventArgs) Handles lab_PhoneMsgLogin.Click
        If Pan_Error.Tag <> "PhoneLogin" Then
            Pan_Error.Visible = False
        End If
        Pan_Error.Tag = "PhoneLogin"
        accountNameText.Text = ""
        passwordText.Text = ""
        Call LoadText()
        IsPhoneOrAccountLogin = True
        Pan_PhoneLogin.Visible = True
        Pan_Id_Login.BackColor = Color.FromArgb(211, 211, 211)
        Pan_Phone_Login.BackColor = Pan_PhoneLogin.BackColor
        Pan_PhoneLogin.Visible = True
    End Sub

    Private Sub Label5_Click(sender As Object, e As EventArgs) Handles lab_AccountLogin.Click
        If Pan_Error.Tag <> "AccountLogin" Then
            Pan_Error.Visible = False
        End If
        Pan_Error.Tag = "AccountLogin"
        txtphoneNumber.Text = ""
        txtCodes.Text = ""
        Call LoadText()
        IsPhoneOrAccountLogin = False
        Pan_PhoneLogin.Visible = False
        Pan_IDlogin.Visible = True
        Pan_Phone_Login.BackColor = Color.FromArgb(211, 211, 211)
        Pan_Id_Login.BackColor = Pan_PhoneLogin.BackColor
    End Sub

    Public Sub Error_Info(ByVal errorid As String)
        Pan_Error.Visible = True
        Select Case errorid
            Case "1" : Lab_ErrorMessage.Text = "用户不存在"
            Case "2" : Lab_ErrorMessage.Text = "请输入账号"
            Case "3" : Lab_ErrorMessage.Text = "请输入密码"
            Case "4" : Lab_ErrorMessage.Text = "账号或密码不正确"
            Case "5" : Lab_ErrorMessage.Text = "请输入手机号"
            Case "6" : Lab_ErrorMessage.Text = "手机号格式不正确"
            Case "7" : Lab_ErrorMessage.Text = "请输入验证码"
            Case "8" : Lab_ErrorMessage.Text = "手机号未注册"
            Case "9" : Lab_ErrorMessage.Text = "验证码格式不正确"
            Case "10" : Lab_ErrorMessage.Text = "请求次数过多，请稍后再试"
            Case "11" : Lab_ErrorMessage.Text = "请输入账号和密码"
            Case "12" : Lab_ErrorMessage.Text = "请输入手机号和6位数字验证码"
        End Select
    End Sub

    Private Sub txtphoneNumber_Enter(sender As Object, e As EventArgs) Handles txtphoneNumber.Enter
        If txtphoneNumber.Text = " 请输入手机号" Then
            txtphoneNumber.Text = ""
            txtphoneNumber.ForeColor = Color.Black
        End If
    End Sub

    Private Sub txtphoneNumber_Leave(sender As Object, e As EventArgs) Handles txtphoneNumber.Leave
        If txtphoneNumber.Text = "" Then
            txtphoneNumber.Text = " 请输入手机号"
            txtphoneNumber.ForeColor = Color.FromArgb(153, 153, 153)
        End If
    End Sub

    Private Sub txtCodes_Leave(sender As Object, e As EventArgs) Handles txtCodes.Leave
        If txtCodes.Text = "" Then
            txtCodes.Text = " 6位数字"
            txtCodes.ForeColor = Color.FromArgb(153, 153, 153)
        End If
    End Sub

    Private Sub txtCodes_Enter(sender As Object, e As EventArgs) Handles txtCodes.Enter
        If txtCodes.Text = " 6位数字" Then
            txtCodes.Text = ""
            txtCodes.ForeColor = Color.Black
        End If

    End Sub

    Private Sub accountNameText_Leave(sender As Object, e As EventArgs) Handles accountNameText.Leave
        If accountNameText.Text = "" Then
            accountNameText.Text = " 手机号/邮箱"
            accountNameText.ForeColor = Color.FromArgb(153, 153, 153)
        End If

    End Sub

    Private Sub accountNameText_Enter(sender As Object, e As EventArgs) Handles accountNameText.Enter
        If accountNameText.Text = " 手机号/邮箱" Then
            accountNameText.Text = ""
            accountNameText.ForeColor = Color.Black
        End If
    End Sub

    Private Sub passwordText_Leave(sender As Object, e As EventArgs) Handles passwordText.Leave
        If passwordText.Text = "" Then
            passwordText.PasswordChar = Nothing
            passwordText.Text = " 请输入密码"
            passwordText.ForeColor = Color.FromArgb(153, 153, 153)
        End If
    End Sub

    Private Sub passwordText_Enter(sender As Object, e As EventArgs) Handles passwordText.Enter
        If passwordText.Text = " 请输入密码" Then
            passwordText.PasswordChar = "*"c
            passwordText.Text = ""
            passwordText.ForeColor = Color.Black
        End If
    End Sub

    Private Sub lab_ForgePwd_MouseEnter(sender As Object, e As EventArgs) Handles lab_ForgePwd.MouseEnter
        lab_ForgePwd.ForeColor = Color.FromArgb(255, 102, 51)
    End Sub

    Private Sub lab_ForgePwd_MouseLeave(sender As Object, e As EventArgs) Handles lab_ForgePwd.MouseLeave
        lab_ForgePwd.ForeColor = Color.FromArgb(51, 51, 51)
    End Sub

End Class
