Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports Xunit
Imports EvteLor

''' <summary>
''' Full edition, balance, phone relation and the dialogs' drag, against the server replacement
''' (stubs/Mssvc, with its billing stand-in) started in-process on a free 127.0.0.1 port, with the
''' seed users and organization, as user lisi (no phone, no pay password).
''' </summary>
Public Class PaymentTests
    Implements IDisposable

    ''' <summary>
    ''' A fresh folder per test holds the seed files, the database and the server's billing and SMS
    ''' files read by the tests.
    ''' </summary>
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "pay-test-" & System.Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' PayFlag "N" matches the T_BOOK row inserted in the constructor.
    ''' </summary>
    Private ReadOnly theBook As New Book With {.BookId = "b1", .Title = "高等数学", .PayFlag = "N"}

    Public Sub New()
        Directory.CreateDirectory(dataDir)
        ' Seed users and organization are copied from MssvcData in the output folder. SetBilling
        ' and the phone test read billing.json and sms.json from this same folder.
        For Each seed In {"users.json", "org.json"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MssvcData", seed), Path.Combine(dataDir, seed))
        Next
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mbp.db3"), Path.Combine(dataDir, "mbp.db3"))
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Mssvc.Server.Start(String.Format("http://127.0.0.1:{0}/mssvc/", port), dataDir)
        ' Both client settings point at the same in-process server, with the REST calls under
        ' /ss/index.php.
        Global.EvteLor.My.MySettings.Default.MssvcUrl = String.Format("http://127.0.0.1:{0}/mssvc", port)
        Global.EvteLor.My.MySettings.Default.RESTfulUrl = String.Format("http://127.0.0.1:{0}/ss/index.php", port)
        GM.dataPath = dataDir
        GM.CheckEdition()
        ' lisi starts with PhoneFlag "N". Saving the user locally lets User.GetCurrentUser see the
        ' change in the phone test.
        GM.currentUser = New User With {.UserId = "u1002", .AccountName = "lisi", .AccessID = "UA1002", .PhoneFlag = "N", .Is_Delete = "N"}
        GM.currentUser.Save()
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), "INSERT INTO T_BOOK(BOOK_ID, TITLE, PAY_FLAG) VALUES('b1', '高等数学', 'N')")
        ' The organization comes from the server. The balance test shows that a wrong
        ' ACCESS_SECRET in it makes REST calls return "".
        MainFormBeautiful.ORG = MssvcClient.GetOrjSecret()
        ' The flag is shared, so it is cleared here. The first test then checks that LoadOrder
        ' sets it to "N".
        RESTfulClient.NumberPwdFlag = ""
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Mssvc.Server.Stop()
        DBM.Cleanup()
        Directory.Delete(dataDir, True)
    End Sub

    ''' <summary>Lets the test (not the program) give the user blue beans or a redeem code.</summary>
    Private Sub SetBilling(ByVal change As Action(Of JObject))
        ' This is a read-modify-write of the server's billing file, with the caller's change
        ' applied to the parsed JSON.
        Dim file = Path.Combine(dataDir, "billing.json")
        Dim billing = JObject.Parse(IO.File.ReadAllText(file))
        change(billing)
        IO.File.WriteAllText(file, billing.ToString())
    End Sub

    Private Function BookPayFlag() As String
        Return DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "SELECT PAY_FLAG FROM T_BOOK WHERE BOOK_ID = 'b1'")("PAY_FLAG")
    End Function

    ''' <summary>
    ''' This invokes Control's protected On* method by name, so the handlers wired to that control
    ''' run as on a real click or mouse event.
    ''' </summary>
    Private Shared Sub Raise(ByVal control As Control, ByVal name As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(control, {e})
    End Sub

    <Fact>
    Public Sub Full_edition_needs_a_pay_password_and_is_refused_without_blue_beans()
        Dim buy As New FrmBuyBook
        ' An empty string means the order loaded. The book costs 30 and the new user holds 0.
        Assert.Equal("", buy.LoadOrder(theBook))
        Assert.Equal("价格：30 蓝豆", buy.Lab_Price.Text)
        Assert.Equal("余额：0 蓝豆", buy.Lab_Balance.Text)
        Assert.Equal("N", RESTfulClient.NumberPwdFlag)

        Dim setPwd As New FrmSetPayPwd
        Assert.Equal("两次输入的蓝豆消费密码不一致", setPwd.SetPwd("123456", "123465"))
        Assert.Equal("", setPwd.SetPwd("123456", "123456"))
        ' Once set, the pay password cannot be replaced from here.
        Assert.NotEqual("", setPwd.SetPwd("654321", "654321"))

        Dim pay As New FrmPayPwd With {.OrderId = "1"}
        Assert.Equal("蓝豆消费密码不正确", pay.Pay("654321"))
        ' The correct password gets past the password check and then fails on the balance.
        Assert.Equal("蓝豆余额不足", pay.Pay("123456"))
        Assert.Equal("N", BookPayFlag())

        ' A balance of 50 covers the price of 30. After payment the book is marked bought and 50 -
        ' 30 = 20 remains.
        SetBilling(Sub(b) b("accounts")("u1002")("amount") = 50)
        Assert.Equal("OK", pay.Pay("123456"))
        Assert.Equal("你已购买本书", New FrmBuyBook().LoadOrder(theBook))
        Assert.Equal("Y", BookPayFlag())
        Assert.Equal("20", RESTfulClient.GetUserMoneyInfo())
    End Sub

    <Fact>
    Public Sub A_redeem_code_pays_only_for_its_book_and_still_needs_the_pay_password()
        Dim buy As New FrmBuyBook
        Assert.Equal("", buy.LoadOrder(theBook))
        Assert.Equal("", New FrmSetPayPwd().SetPwd("123456", "123456"))
        Dim pay As New FrmPayPwd With {.OrderId = "1", .RedeemCode = "CODE-B1"}
        ' Before the billing data lists the code, the code is rejected.
        Assert.Equal("兑换码无效", pay.Pay("123456"))
        ' The code is mapped to book b1, the book of the order being paid.
        SetBilling(Sub(b) b("redeem_codes") = New JObject From {{"CODE-B1", "b1"}})
        Assert.Equal("蓝豆消费密码不正确", pay.Pay("000000"))
        Assert.Equal("OK", pay.Pay("123456"))
        Assert.Equal("你已购买本书", New FrmBuyBook().LoadOrder(theBook))
    End Sub

    <Fact>
    Public Sub Balance_is_0_and_a_tampered_signature_is_refused()
        Assert.Equal("0", RESTfulClient.GetUserMoneyInfo())
        MainFormBeautiful.ORG = New Organization With {.ACCESS_ID = MainFormBeautiful.ORG.ACCESS_ID,
            .OrganizationID = MainFormBeautiful.ORG.OrganizationID, .ACCESS_SECRET = "not-the-secret"}
        ' With a wrong secret, the balance call returns "" instead of "0".
        Assert.Equal("", RESTfulClient.GetUserMoneyInfo())
        ' Without a good signature no order is made either.
        Assert.Equal("", RESTfulClient.GetBookInfo("b1"))
    End Sub

    <Fact>
    Public Sub Phone_is_related_with_the_code_the_server_issued()
        Dim form As New FormRelatedPhone
        form.TextPhoneNumber.Text = "13800000009"
        ' Clicking the key label asks the server for a code, which the server records under the
        ' phone number in sms.json.
        Raise(form.Lab_Key, "OnClick", EventArgs.Empty)
        Dim code = JObject.Parse(File.ReadAllText(Path.Combine(dataDir, "sms.json")))("13800000009")("code").ToString
        ' The wrong code is chosen so that it can never equal the one issued: "000001" if the real
        ' code is "000000", otherwise "000000".
        Assert.Equal("1101", MssvcClient.PhoneRelate("13800000009", If(code = "000000", "000001", "000000")))
        form.TextKey.Text = code
        Raise(form.PictBox_Related, "OnClick", EventArgs.Empty)
        Assert.Equal("关联成功", form.Lab_Head.Text)
        Assert.Equal("Y", GM.currentUser.PhoneFlag)
        ' Both the in-memory user and the saved one show the relation.
        Assert.Equal("Y", User.GetCurrentUser().PhoneFlag)
        ' Relating the same phone again after success gives a different answer than the wrong code
        ' did.
        Assert.Equal("1104", MssvcClient.PhoneRelate("13800000009", code))
    End Sub

    <Fact>
    Public Sub Dialogs_follow_the_mouse_dragged_by_their_header()
        ' Each dialog starts at (100, 100) with a manual start position, so that Location is not
        ' reset on Show.
        For Each form As Form In {New FrmPayPwd(), New FrmSetPayPwd(), New FormRelatedPhone()}
            form.StartPosition = FormStartPosition.Manual
            form.Location = New Point(100, 100)
            form.Show()
            ' The header panel has a different name in different dialogs. The Controls indexer
            ' returns Nothing for a missing key, so the If takes whichever exists.
            Dim head = If(form.Controls("Pan_Head"), form.Controls("Panel_Head"))
            Raise(head, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 10, 10, 0))
            ' Pressing at (10, 10) and moving to (40, 30) shifts the form by (30, 20), from (100,
            ' 100) to (130, 120).
            Raise(head, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, 40, 30, 0))
            Assert.Equal(New Point(130, 120), form.Location)
            Raise(head, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 40, 30, 0))
            ' Once the button is released, a move with no button held leaves the form where it is.
            Raise(head, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, 5, 5, 0))
            Assert.Equal(New Point(130, 120), form.Location)
            form.Close()
        Next
    End Sub
End Class
