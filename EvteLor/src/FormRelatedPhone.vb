''' <summary>
''' Links a phone number to the current user: it asks MssvcClient for a verification code, runs a
''' countdown before another request is allowed, and then sends the number and code to be linked.
''' couldClick and time are shared by the code-request click handler and Timer1, which together
''' block repeat requests and restore the button label. The borderless window is dragged by its
''' header panel and label through three mouse handlers that share bFormDragging and oPointClicked.
''' Both text boxes show a gray placeholder string that the checks treat as empty input, and the
''' mouse hook is set on Load and released on close.
''' </summary>
Public Class FormRelatedPhone
    Dim couldClick As Boolean = True '倒计时结束时才能再次点击获取验证码按钮
    Dim time As Integer = 60 '倒计时计数器
    ''' <summary>
    ''' Hooked in FormRelatedPhone_Load and unhooked in FormClosed, so each way of closing the form
    ''' releases it.
    ''' </summary>
    Dim mh As New MouseHook

    Public Sub New()
        InitializeComponent()
        ' MouseDown is wired here rather than by Handles, while MouseMove and MouseUp use Handles
        ' clauses; both header controls share one drag state.
        AddHandler Panel_Head.MouseDown, AddressOf Panel_Head_MouseDown
        AddHandler Lab_Head.MouseDown, AddressOf Panel_Head_MouseDown
    End Sub

    Private Sub Lab_Key_Click(sender As Object, e As EventArgs) Handles Lab_Key.Click, Panel_Key.Click
        ' Clicks are ignored while a countdown runs; Timer1_Tick sets couldClick back once time
        ' reaches 0.
        If couldClick = True Then
            If String.IsNullOrEmpty(TextPhoneNumber.Text) Or TextPhoneNumber.Text = "请输入手机号" Then
                MessageBox.Show("请输入手机号", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                TextPhoneNumber.Focus()
                Exit Sub
            End If
            ' KeyPress already limits input to digits and 11 characters, so this length test is
            ' what rejects a shorter number.
            If Not TextPhoneNumber.Text.Length.Equals(11) Then
                MessageBox.Show("请输入正确的手机号！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            Dim ret As String = Nothing
            ret = MssvcClient.GetPhoneMessage(TextPhoneNumber.Text, "BND")
            ' Reset before the reply is checked; on success it is overwritten by the value the
            ' server returns.
            time = 60
            ' A Nothing reply shows no message and leaves the button clickable. Codes 1102, 1101
            ' and 1104 only show a warning; any other reply is read as the number of countdown
            ' steps to run.
            If Not ret Is Nothing Then
                If ret = "1102" Then
                    MessageBox.Show("你的手机号已存在！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf ret = "1101" Then
                    MessageBox.Show("你输入的号码不正确！", "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ElseIf ret = "1104" Then
                    MessageBox.Show("获取频繁，请稍候获取！", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Else
                    time = Convert.ToInt32(ret)
                    couldClick = False
                    Timer1.Start() '启动计时器
                    ' Moved left to fit the longer countdown text that Timer1_Tick writes.
                    Lab_Key.Location = New Point(2, 9)
                    Lab_Key.ForeColor = Color.Black
                End If
            End If
        End If
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Counts down one per tick and resets on the tick after reaching 0: from time = 3 the
        ' label shows 2, 1, 0, and the fourth tick restores "获取验证码" at (18, 9) in gray.
        If time = 0 Then
            Timer1.Stop()
            couldClick = True
            Lab_Key.Text = "获取验证码"
            Lab_Key.Location = New Point(18, 9)
            Lab_Key.ForeColor = Color.FromArgb(153, 153, 153)
        Else
            time -= 1
            Lab_Key.Text = time.ToString() & "秒后重新获取"
        End If
    End Sub

    Private Sub PicBox_Cancle_Click(sender As Object, e As EventArgs) Handles PicBox_Cancle.Click
        ' FormClosed also calls UnHook after this Close.
        mh.UnHook()
        Me.Close()
    End Sub

    Dim bFormDragging As Boolean = False
    Dim oPointClicked As Point
    ''' <summary>
    ''' Stores the click offset with caption and border height subtracted; Panel_Head_MouseMove adds
    ''' them back, so the net offset is the raw click point.
    ''' </summary>
    Private Sub Panel_Head_MouseDown(sender As Object, e As MouseEventArgs)
        bFormDragging = True
        '窗体无边框：抵消MouseMove中减去的标题栏和边框高度
        oPointClicked = New Point(e.X, e.Y - SystemInformation.CaptionHeight - SystemInformation.BorderSize.Height)
    End Sub

    Private Sub Panel_Head_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Head.MouseMove, Lab_Head.MouseMove
        If bFormDragging Then
            Dim pPoint As Point = Me.PointToScreen(New Point(e.X, e.Y))
            ' Example: a click at (30, 10) with caption 23 and border 1 stores (30, -14); a move
            ' to screen point (500, 300) offsets by -30 and -(-14 + 24) = -10, placing the form at
            ' (470, 290) so the grabbed point stays under the cursor.
            pPoint.Offset(-oPointClicked.X, -(oPointClicked.Y + SystemInformation.CaptionHeight + SystemInformation.BorderSize.Height))
            Me.Location = pPoint
        End If
    End Sub
    Private Sub Panel_Head_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel_Head.MouseUp, Lab_Head.MouseUp
        bFormDragging = False
    End Sub

    Private Sub FormRelatedPhone_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Lab_Head.Text = "提示：关联手机后可获得讨论区更多权限"
        Lab_Head.Location = New System.Drawing.Point(14, 20)
        Lab_Head.Focus()
        mh.SetHook()
    End Sub

    Private Sub TextPhoneNumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextPhoneNumber.KeyPress
        ' Only digit keys (codes 48 to 57) and backspace (8) get through; anything else is
        ' swallowed by setting Handled.
        If Asc(e.KeyChar) < 48 Or Asc(e.KeyChar) > 57 Then
            If Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        End If
        ' At 11 characters only backspace is accepted, which caps the length. The check sees the
        ' text before this key is added.
        If TextPhoneNumber.Text.Length = 11 Then
            If Asc(e.KeyChar) <> 8 Then
                e.Handled = True
            End If
        End If
        ' Any key, accepted or not, switches the text to black, undoing the placeholder gray.
        TextPhoneNumber.ForeColor = Color.Black
    End Sub

    Private Sub TextPhoneNumber_Leave(sender As Object, e As EventArgs) Handles TextPhoneNumber.Leave
        ' Shows the placeholder in gray when left empty; Lab_Key_Click and PictBox_Related_Click
        ' treat that text as no input.
        If TextPhoneNumber.Text = "" Then
            TextPhoneNumber.Text = "请输入手机号"
            TextPhoneNumber.ForeColor = Color.FromArgb(181, 181, 181)
        End If
    End Sub

    Private Sub TextPhoneNumber_MouseDown(sender As Object, e As MouseEventArgs) Handles TextPhoneNumber.MouseDown
        ' Clears the placeholder on click so typing starts from empty text.
        If TextPhoneNumber.Text = "请输入手机号" Then
            TextPhoneNumber.Text = ""
            TextPhoneNumber.ForeColor = Color.Black
        End If
    End Sub

    Private Sub TextKey_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextKey.KeyPress
        TextKey.ForeColor = Color.Black
    End Sub

    Private Sub TextKey_Leave(sender As Object, e As EventArgs) Handles TextKey.Leave
        ' Same placeholder pattern as the phone box, with the code prompt.
        If TextKey.Text = "" Then
            TextKey.Text = "请输入验证码"
            TextKey.ForeColor = Color.FromArgb(181, 181, 181)
        End If
    End Sub

    Private Sub TextKey_MouseDown(sender As Object, e As MouseEventArgs) Handles TextKey.MouseDown
        If TextKey.Text = "请输入验证码" Then
            TextKey.Text = ""
            TextKey.ForeColor = Color.Black
        End If
    End Sub

    Private Sub PicBox_Cancle_MouseEnter(sender As Object, e As EventArgs) Handles PicBox_Cancle.MouseEnter
        PicBox_Cancle.Image = My.Resources.cancel_hover
    End Sub

    Private Sub PicBox_Cancle_MouseDown(sender As Object, e As MouseEventArgs) Handles PicBox_Cancle.MouseDown
        PicBox_Cancle.Image = My.Resources.cancel_click
    End Sub

    Private Sub PicBox_Cancle_MouseLeave(sender As Object, e As EventArgs) Handles PicBox_Cancle.MouseLeave
        PicBox_Cancle.Image = My.Resources.cancel
    End Sub

    Private Sub PictBox_Related_Click(sender As Object, e As EventArgs) Handles PictBox_Related.Click
        ' Placeholder text counts as a missing number, as in Lab_Key_Click.
        If String.IsNullOrEmpty(TextPhoneNumber.Text) Or TextPhoneNumber.Text = "请输入手机号" Then
            MessageBox.Show("请输入手机号", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            TextPhoneNumber.Focus()
            Exit Sub
        End If
        If String.IsNullOrEmpty(TextKey.Text) Or TextKey.Text = "请输入验证码" Then
            MessageBox.Show("请输入验证码", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        End If
        ' Both values are trimmed before sending. "0" means success; 1101 to 1104 each show their
        ' own warning, and any other reply returns with no message.
        Dim ret As String = MssvcClient.PhoneRelate(TextPhoneNumber.Text.ToString.Trim, TextKey.Text.ToString.Trim)
        If ret = "0" Then
            ' On success the dialog shrinks to 160 high, shows Pane_MsgOk under the header, and
            ' moves the header label to fit the success text.
            Me.Height = 160
            Pane_MsgOk.Visible = True
            Lab_Head.Text = "关联成功"
            Lab_Head.Location = New System.Drawing.Point(175, 20)
            Pane_MsgOk.Location = New Point(0, 50)
            ' Updates the in-memory flag first, then calls User.UpdatePhoneFlag with the user id.
            GM.currentUser.PhoneFlag = "Y"
            User.UpdatePhoneFlag(GM.currentUser.UserId)
        ElseIf ret = "1101" Then
            MessageBox.Show("验证码不正确", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf ret = "1102" Then
            MessageBox.Show("验证码已过期", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf ret = "1103" Then
            MessageBox.Show("手机号已经存在", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        ElseIf ret = "1104" Then
            MessageBox.Show("已经关联了手机号", "警告", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Exit Sub
        Else
            Exit Sub

        End If

    End Sub

    Private Sub Panel_Close_MouseEnter(sender As Object, e As EventArgs) Handles Panel_Close.MouseEnter, Lab_Close.MouseEnter
        Panel_Close.BackColor = Color.FromArgb(202, 205, 211) '关闭按钮鼠标滑动到上面时改变颜色
    End Sub

    Private Sub Panel_Close_MouseLeave(sender As Object, e As EventArgs) Handles Panel_Close.MouseLeave, Lab_Close.MouseLeave
        Panel_Close.BackColor = Color.White
    End Sub

    ''' <summary>
    ''' Close raises FormClosed, which releases the mouse hook.
    ''' </summary>
    Private Sub Lab_Close_Click(sender As Object, e As EventArgs) Handles Panel_Close.Click, Lab_Close.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Runs for every close path, including the header close button and the cancel picture box.
    ''' </summary>
    Private Sub FormRelatedPhone_FormClosed(sender As Object, e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        mh.UnHook()
    End Sub
End Class
