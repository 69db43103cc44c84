' A borderless dialog where the user sets a pay password by typing it twice; btnOk passes both
' trimmed entries to SetPwd, which checks that they match, sends the password through
' RESTfulClient.SetPayPassword and sets RESTfulClient.NumberPwdFlag to "Y" only on success. A
' blank result closes the dialog with OK; any other result is shown as a warning and the form
' stays open. Dragging the header panel moves the form, and the close picture swaps images on
' hover. The close picture, Btn_UP and a successful OK each call mh.UnHook before the form goes.
Partial Public Class FrmSetPayPwd
    Private mh As New MouseHook() '定位鼠标
    Private bFormDragging As Boolean = False
    ''' <summary>
    ''' Stored with the caption and border heights subtracted from Y; MouseMove adds them back.
    ''' </summary>
    Private oPointClicked As Point 'Original coordinate relative to window.

    Public Sub New()
        InitializeComponent()
        AddHandler Pan_Head.MouseDown, AddressOf Pan_Head_MouseDown
    End Sub

    Private Sub Pic_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Close.Click
        mh.UnHook()
        Me.Close()
    End Sub

    Private Sub Pan_Head_MouseDown(sender As Object, e As MouseEventArgs)
        bFormDragging = True
        ' Measured so that MouseMove's caption and border offset cancels out: the form has neither.
        oPointClicked = New Point(e.X, e.Y - SystemInformation.CaptionHeight - SystemInformation.BorderSize.Height)
    End Sub

    Private Sub Pan_Head_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pan_Head.MouseMove

        If bFormDragging Then
            Dim oPointMovedTo As Point = Me.PointToScreen(New Point(e.X, e.Y))
            ' The heights cancel, so the offset is the original click point: a click at (10,5)
            ' with caption 23 and border 1 is stored as (10,-19), then offset by (-10,-5).
            oPointMovedTo.Offset(oPointClicked.X * -1, (oPointClicked.Y + SystemInformation.CaptionHeight + SystemInformation.BorderSize.Height) * -1)
            Me.Location = oPointMovedTo
        End If

    End Sub

    Private Sub Pan_Head_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pan_Head.MouseUp

        bFormDragging = False

    End Sub

    Private Sub Pic_Close_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic_Close.MouseMove
        Pic_Close.Image = My.Resources.close_click
    End Sub

    Private Sub Pic_Close_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Close.MouseLeave
        Pic_Close.Image = My.Resources.close
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim ret As String = SetPwd(Txt_key.Text.Trim, TextBox1.Text.Trim)
        ' An empty string is the only success signal from SetPwd.
        If ret = "" Then
            mh.UnHook()
            Me.DialogResult = DialogResult.OK
        Else
            MessageBox.Show(ret, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>Sets the pay password: "" when set, else the message to show.</summary>
    Friend Function SetPwd(ByVal pwd As String, ByVal confirm As String) As String
        If pwd <> confirm Then
            Return "两次输入的蓝豆消费密码不一致"
        ElseIf RESTfulClient.SetPayPassword(pwd) Is Nothing Then
            Return "设置蓝豆消费密码失败，请输入6位数字"
        End If
        ' Reached only after a match and a non-Nothing reply.
        RESTfulClient.NumberPwdFlag = "Y"
        Return ""
    End Function

    Private Sub Btn_UP_Click(sender As Object, e As EventArgs) Handles Btn_UP.Click
        mh.UnHook()
        Me.Close()
    End Sub
End Class
