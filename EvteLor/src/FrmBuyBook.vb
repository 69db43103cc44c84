''' <summary>
''' 获取完整版: the open book's order and price from the payment service and the user's balance;
''' 购买 sets a pay password first (FrmSetPayPwd) when the user has none, then pays in FrmPayPwd.
''' </summary>
Partial Class FrmBuyBook
    Private theBook As Book
    Private orderId As String = ""

    Private Sub FrmBuyBook_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim ret As String = LoadOrder(GM.theMainFormBeautiful.OpenBook)
        If ret <> "" Then
            MessageBox.Show(ret, Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Reads the book's order, price and the balance into the labels: "" when the book can be
    ''' bought, else the message to show (an order already paid marks the book paid).
    ''' </summary>
    Friend Function LoadOrder(ByVal book As Book) As String
        Const noNetwork = "获取完整版需要具备网络环境，请检查你的网络，确保网络通畅后再次运行"
        theBook = book
        Dim publicFlag As String = RESTfulClient.GetBookInfo(book.BookId)
        If publicFlag = "" Then
            Return noNetwork
        ElseIf publicFlag <> "Y" Then
            Return If(publicFlag = "N", "本书暂不出售", publicFlag)
        End If
        Dim order As String = RESTfulClient.GetBookOrderId(book.BookId)
        If order = "2" Then
            Paid()
            Return "你已购买本书"
        End If
        Dim balance As String = RESTfulClient.GetUserMoneyInfo()
        If order = "" OrElse balance = "" Then
            Return noNetwork
        End If
        orderId = order.Split("|"c)(0)
        Lab_Title.Text = book.Title
        Lab_Price.Text = "价格：" & order.Split("|"c)(1) & " 蓝豆"
        Lab_Balance.Text = "余额：" & balance & " 蓝豆"
        Return ""
    End Function

    Private Sub Paid()
        Book.UpdateBookPayFlag(theBook.BookId)
        theBook.PayFlag = "Y"
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        '没有蓝豆消费密码时先设置
        If RESTfulClient.NumberPwdFlag <> "Y" AndAlso New FrmSetPayPwd().ShowDialog(Me) <> DialogResult.OK Then
            Return
        End If
        Dim payFrm As New FrmPayPwd With {.OrderId = orderId, .RedeemCode = Txt_Code.Text.Trim}
        If payFrm.ShowDialog(Me) = DialogResult.OK Then
            Paid()
            MessageBox.Show("购买成功", Me.Text, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Me.Close()
        End If
    End Sub
End Class
