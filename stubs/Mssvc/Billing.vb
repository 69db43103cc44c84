' Stands in for the payment ("billing") service that EvteLor's RESTfulClient calls under
' <host>/ss/index.php: account balance, pay password, book orders and their payment. A plain
' stand-in: every request must carry the signed headers RESTfulClient.HttpHead makes (X-org-sig and
' X-user-sig, HMAC-SHA1 with the organization's secret from org.json), else it is refused. It answers
' unpaid: balance 0, no book bought, payment refused for want of blue beans. It keeps the pay
' password a user sets and checks it. State is billing.json in the data folder; only a test writing
' that file gives another state (a balance, a redeem code).
Imports System.IO
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Module Server
    ''' <summary>The blue beans a book costs.</summary>
    Public Const BookBluebean As Integer = 30

    Private billingListener As HttpListener

    ''' <summary>Listens on the mssvc prefix's host and port, under /ss/index.php/.</summary>
    Public Sub StartBilling(ByVal prefix As String)
        If billingListener IsNot Nothing Then billingListener.Close()
        billingListener = Listen(New Uri(prefix).GetLeftPart(UriPartial.Authority) & "/ss/index.php/", AddressOf HandleBilling)
    End Sub

    Private Sub HandleBilling(ByVal state As Object)
        Dim ctx = CType(state, HttpListenerContext)
        Try
            Dim text = New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd()
            Dim reply As JObject
            SyncLock dataLock
                reply = AnswerBilling(ctx.Request, If(text.Trim() = "", New JObject(), JObject.Parse(text)))
            End SyncLock
            If reply Is Nothing Then
                ctx.Response.StatusCode = 401
                reply = New JObject From {{"status", False}, {"error", "签名错误"}}
            End If
            Dim bytes = Encoding.UTF8.GetBytes(reply.ToString(Formatting.None))
            ctx.Response.ContentType = "application/json; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        Catch ex As Exception
            Console.WriteLine("Billing: " & ex.Message)
            ctx.Response.StatusCode = 500
        End Try
        ctx.Response.Close()
    End Sub

    ''' <summary>The reply to one signed request; Nothing when a signature or the user is wrong.</summary>
    Private Function AnswerBilling(ByVal request As HttpListenerRequest, ByVal body As JObject) As JObject
        Dim org = Load("org.json")
        Dim user = LoadArray("users.json").Children(Of JObject).FirstOrDefault(
            Function(x) Str(x, "access_id") <> "" AndAlso Str(x, "access_id") = request.Headers("X-user"))
        Dim url = request.Url.GetLeftPart(UriPartial.Path)
        Dim signed = request.HttpMethod & "|" & url & "|" & Str(org, "org_id") & "|"
        Dim bodySig = ""
        If body.Count > 0 Then
            Dim pairs = body.Properties().OrderBy(Function(p) p.Name, StringComparer.Ordinal).Select(Function(p) p.Name & "=" & p.Value.ToString())
            bodySig = "|" & UpperMD5(String.Join("|", pairs))
        End If
        If user Is Nothing OrElse request.Headers("X-org") <> Str(org, "access_id") OrElse
            request.Headers("X-org-sig") <> Sign(signed & request.Headers("Date"), Str(org, "access_secret")) OrElse
            request.Headers("X-user-sig") <> Sign(signed & Str(user, "user_id") & "|" & request.Headers("Date") & bodySig, Str(org, "access_secret")) Then
            Return Nothing
        End If

        Dim billing = Load("billing.json")
        If billing("accounts") Is Nothing Then billing("accounts") = New JObject()
        If billing("orders") Is Nothing Then billing("orders") = New JObject()
        Dim accounts = CType(billing("accounts"), JObject)
        Dim orders = CType(billing("orders"), JObject)
        Dim account = TryCast(accounts(Str(user, "user_id")), JObject)
        If account Is Nothing Then
            account = New JObject From {{"amount", 0}, {"pwd", ""}}
            accounts(Str(user, "user_id")) = account
        End If
        Dim route = request.Url.AbsolutePath.Substring(request.Url.AbsolutePath.IndexOf("/index.php") + 10).Split("/"c)
        Dim reply As New JObject From {{"status", True}}
        Select Case request.HttpMethod & " /" & route(1) & "/" & route(2)
            Case "GET /user/account"
                reply("row") = New JObject From {{"amount", account("amount")}, {"number_pwd_flag", If(Str(account, "pwd") = "", "N", "Y")}}
            Case "POST /trade/pwd"
                ' A pay password is set once; it must be six digits.
                If Str(account, "pwd") <> "" OrElse Not Regex.IsMatch(Str(body, "pwd"), "^\d{6}$") Then
                    reply("result_msg") = "ERROR"
                Else
                    account("pwd") = Str(body, "pwd")
                    reply("result_msg") = "OK"
                End If
            Case "GET /trade/pwd"
                reply("result_msg") = If(route.Length = 5 AndAlso Str(account, "pwd") <> "" AndAlso route(4) = Str(account, "pwd"), "OK", "ERROR")
            Case "GET /product/books"
                reply("public_flag") = "Y"
            Case "GET /trade/books"
                Dim order = orders.Properties().Select(Function(p) CType(p.Value, JObject)).FirstOrDefault(
                    Function(o) Str(o, "user_id") = Str(user, "user_id") AndAlso Str(o, "book_id") = route(3))
                If order Is Nothing Then
                    Dim orderId = (orders.Count + 1).ToString()
                    order = New JObject From {{"order_id", orderId}, {"order_sn", DateTime.Now.ToString("yyyyMMdd") & orderId.PadLeft(6, "0"c)},
                        {"user_id", Str(user, "user_id")}, {"book_id", route(3)}, {"bluebean", BookBluebean}, {"order_status", "1"}}
                    orders(orderId) = order
                End If
                For Each key In {"order_id", "order_sn", "bluebean", "order_status"}
                    reply(key) = order(key)
                Next
            Case "PUT /trade/orders"
                Dim order = TryCast(orders(route(3)), JObject)
                Dim codes = If(TryCast(billing("redeem_codes"), JObject), New JObject())
                If order Is Nothing OrElse Str(order, "user_id") <> Str(user, "user_id") Then
                    Return Refuse("订单不存在")
                ElseIf Str(order, "order_status") = "2" Then
                    Return Refuse("已购买")
                ElseIf body("redeem_code") IsNot Nothing Then
                    ' A redeem code (kept by book id) pays for its own book once.
                    If Str(codes, Str(body, "redeem_code")) <> Str(order, "book_id") Then Return Refuse("兑换码无效")
                    codes.Remove(Str(body, "redeem_code"))
                ElseIf Str(account, "pwd") = "" OrElse Str(body, "trade_pwd") <> Str(account, "pwd") Then
                    Return Refuse("蓝豆消费密码不正确")
                ElseIf CInt(account("amount")) < CInt(order("bluebean")) Then
                    Return Refuse("蓝豆余额不足")
                Else
                    account("amount") = CInt(account("amount")) - CInt(order("bluebean"))
                End If
                order("order_status") = "2"
            Case Else
                Return Refuse("404")
        End Select
        Save("billing.json", billing)
        Return reply
    End Function

    Private Function Refuse(ByVal message As String) As JObject
        Return New JObject From {{"status", False}, {"error", message}}
    End Function

    Private Function Sign(ByVal text As String, ByVal secret As String) As String
        Return Convert.ToBase64String(New HMACSHA1(Encoding.UTF8.GetBytes(secret)).ComputeHash(Encoding.UTF8.GetBytes(text)))
    End Function

    Private Function UpperMD5(ByVal text As String) As String
        Return String.Concat(MD5.Create().ComputeHash(Encoding.UTF8.GetBytes(text)).Select(Function(b) b.ToString("X2")))
    End Function
End Module
