''' <summary>
''' A borderless dialog that takes a pay password and pays the order in OrderId, using RedeemCode
''' when set. Dragging the header panel moves the form: MouseDown stores the click offset, MouseMove
''' places the form from it, and MouseUp stops the drag. OK runs Pay, which checks the password
''' through RESTfulClient and only then pays. On "OK" the mouse hook is released and DialogResult is
''' set; any other result is shown as a warning. Each exit path releases the hook before closing.
''' </summary>
Public Class FrmPayPwd

    Private mh As New MouseHook '鼠标钩子
    Private bFormDragging As Boolean = False '用于判断窗体是否被拖动 
    Private oPointClicked As Point '记录鼠标位置 
    Public OrderId As String = "" '要支付的订单
    Public RedeemCode As String = "" '兑换码，为空时用蓝豆支付

    Public Sub New()
        InitializeComponent()
        AddHandler Pan_Head.MouseDown, AddressOf Pan_Head_MouseDown
    End Sub

    Private Sub Pic_Close_Click(sender As System.Object, e As System.EventArgs) Handles Pic_Close.Click
        mh.UnHook()
        Me.Close()
    End Sub

    Private Sub FrmPayPwd_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Pan_Head_MouseDown(sender As Object, e As MouseEventArgs)
        bFormDragging = True
        ' MouseMove takes off caption and border height, which this borderless form has not.
        oPointClicked = New Point(e.X, e.Y - SystemInformation.CaptionHeight - SystemInformation.BorderSize.Height)
    End Sub

    Private Sub Pan_Head_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Pan_Head.MouseMove
        If bFormDragging Then
            Dim p As System.Drawing.Point
            p = Me.PointToScreen(New Point(e.X, e.Y))
            ' The caption and border heights taken off at MouseDown are added back. With a 23
            ' caption, 1 border and a click at (10,5), the stored point is (10,-19) and the offset
            ' is (-10,-5), so the clicked spot stays under the cursor.
            p.Offset(-oPointClicked.X, -(oPointClicked.Y + SystemInformation.CaptionHeight + SystemInformation.BorderSize.Height))
            Me.Location = p
        End If
    End Sub

    Private Sub Pan_Head_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Pan_Head.MouseUp
        bFormDragging = False
    End Sub

    Private Sub Pic_Close_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles Pic_Close.MouseMove
        Pic_Close.Image = My.Resources.close_click
    End Sub

    Private Sub Pic_Close_MouseLeave(sender As System.Object, e As System.EventArgs) Handles Pic_Close.MouseLeave
        Pic_Close.Image = My.Resources.close
    End Sub

    ''' <summary>
    ''' Checks the pay password, then pays the order with it (or with the redeem code). "OK", or the
    ''' message to show.
    ''' </summary>
    Friend Function Pay(ByVal pwd As String) As String
        ' A Nothing result means the password was rejected, and PayOrderId is never called.
        If RESTfulClient.CheckPayPassword(pwd) Is Nothing Then
            Return "蓝豆消费密码不正确"
        End If
        Dim ret = RESTfulClient.PayOrderId(OrderId, pwd, RedeemCode)
        ' Nothing from PayOrderId is reported as a network failure. Any other string is passed on
        ' unchanged and is treated as success only if it is exactly "OK".
        Return If(ret, "支付失败，请检查你的网络")
    End Function

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        Dim ret As String = Pay(Txt_key.Text.Trim)
        If ret = "OK" Then
            mh.UnHook()
            Me.DialogResult = DialogResult.OK
        Else
            ' The dialog stays open, so the user can retry.
            MessageBox.Show(ret, "提示", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Sub Btn_UP_Click(sender As Object, e As EventArgs) Handles Btn_UP.Click
        mh.UnHook()
        Me.Close()
    End Sub

End Class
