Imports System.Net
Imports System.Text
Imports Newtonsoft.Json.Linq
Imports System.Web
Imports System.IO
Imports System.Security.Cryptography

''' <summary>
''' Every request method follows the same sequence. It builds a URL under PostServiceUri and a GMT
''' date string, then two pipe-joined strings for signing: one for the organization and one that
''' also holds the current user. HttpHead signs both with ORG.ACCESS_SECRET, then the request is
''' sent and the JSON reply is parsed. MainFormBeautiful.ORG is shared and filled from
''' MssvcClient.GetOrjSecret when needed. Each request method also reads GM.currentUser, so a user
''' must be set before any call.
''' </summary>
Public Class RESTfulClient
    ''' <summary>
    ''' Every path constant below starts with "/" because PostServiceUri appends it directly to this
    ''' base or to the configured address.
    ''' </summary>
    Private Const RESTful_VERSION = "http://api.books-service.example/ss/index.php"
    Private Const RESTful_GET_User_Info = "/user/account"
    ''' <summary>
    ''' Setting and checking share one path; SetPayPassword sends a POST with a JSON body, while
    ''' CheckPayPassword sends a GET with "/NUMBER/" and the password appended to the path.
    ''' </summary>
    Private Const RESTful_Set_Pay_PassWord = "/trade/pwd"
    Private Const RESTful_Check_Pay_PassWord = "/trade/pwd"
    Private Const RESTful_Get_Pay_OrderId = "/trade/books"
    Private Const RESTful_Get_Book_Info = "/product/books"
    Private Const RESTful_Pay_OrderId = "/trade/orders"
    ''' <summary>
    ''' Sent as the X-app-id header on every request built through HttpHead.
    ''' </summary>
    Private Const X_APP_ID As String = "YOUR_APP_ID"
    ''' <summary>"Y" when the user has a pay password (number_pwd_flag of GetUserMoneyInfo).</summary>
    Public Shared NumberPwdFlag As String = ""

    ''' <summary>
    ''' Pays order orderId with a PUT to /trade/orders/{orderId}, using either the numeric trade
    ''' password or a redeem code. Returns "OK" when the reply's status is true and the server's
    ''' "error" text when it is not. Returns Nothing when the status code is not OK or when anything
    ''' throws, because the empty Catch swallows the exception and execution falls through to the
    ''' final Return.
    ''' </summary>
    Public Shared Function PayOrderId(ByVal orderId As String, ByVal pwd As String, ByVal redeem_code As String)
        Dim httpWebRequest As HttpWebRequest = Nothing
        Dim httpWebResponse As HttpWebResponse = Nothing
        Try
            If MainFormBeautiful.ORG Is Nothing Then
                MainFormBeautiful.ORG = MssvcClient.GetOrjSecret
            End If
            Dim toUnique As DateTime = DateTime.Now.ToUniversalTime()
            ' The "r" format gives the RFC 1123 form; this one string becomes the Date header and
            ' also ends both signed strings, so the request and its signatures carry the same
            ' time.
            Dim toGmt As String = toUnique.ToString("r")
            ' Organization string has the form METHOD|full URL|OrganizationID|date, for example
            ' "PUT|<base>/trade/orders/42|<org id>|<date>".
            Dim orgUrl As String = "PUT" + "|" + PostServiceUri(RESTful_Pay_OrderId) + "/" + orderId + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + toGmt

            Dim posSecret = ""
            Dim sendData As String = ""
            ' An empty redeem code selects password payment; in VB a Nothing string also compares
            ' equal to "", so Nothing takes this branch too.
            If redeem_code = "" Then
                ' Upper-cased UM.MD5 digest of the same fields the body carries, joined as
                ' key=value with "|"; it is appended to the user string so the user signature also
                ' covers the payment fields.
                posSecret = UM.MD5("trade_pwd=" + pwd + "|trade_pwd_type=NUMBER").ToUpper
                sendData = "{""trade_pwd_type"":""NUMBER"",""trade_pwd"":""" + pwd + """}"
            Else
                posSecret = UM.MD5("redeem_code=" + redeem_code).ToUpper
                sendData = "{""redeem_code"":""" + redeem_code + """}"
            End If

            ' Same as orgUrl but with UserId inserted before the date and posSecret appended after
            ' it.
            Dim userBook As String = "PUT" + "|" + PostServiceUri(RESTful_Pay_OrderId) + "/" + orderId + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + GM.currentUser.UserId + "|" + toGmt + "|" + posSecret
            httpWebRequest = CType(WebRequest.Create(PostServiceUri(RESTful_Pay_OrderId) + "/" + orderId), HttpWebRequest)

            Dim bytes As Byte() = Encoding.UTF8.GetBytes(sendData)
            ' Equals bytes.Length; the Integer is passed implicitly as the String parameter of
            ' HttpHead, which sets it as ContentLength.
            Dim contentLenth As Integer = Encoding.UTF8.GetByteCount(sendData)
            ' Headers and ContentLength must be set before GetRequestStream, because
            ' HttpWebRequest rejects header changes once the request stream is opened.
            HttpHead("PUT", httpWebRequest, toGmt, userBook, orgUrl, contentLenth)
            Dim stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(bytes, 0, bytes.Length)
            stream.Close()
            ' For an error status, GetResponse throws a WebException that the Catch absorbs, so
            ' the StatusCode test below only ever sees success codes.
            httpWebResponse = httpWebRequest.GetResponse()
            httpWebResponse = httpWebRequest.GetResponse()
            If httpWebResponse.StatusCode = HttpStatusCode.OK AndAlso httpWebRequest.HaveResponse Then
                Dim streamReader As StreamReader = New StreamReader(httpWebResponse.GetResponseStream, Encoding.UTF8)
                Dim responseData As String = streamReader.ReadToEnd
                Dim obj0 = JObject.Parse(responseData)
                ' Newtonsoft renders a JSON boolean true as "True". If "status" or "error" is
                ' missing, Item returns Nothing, the ToString call throws, and the method returns
                ' Nothing.
                If obj0.Item("status").ToString() = "True" Then
                    Return "OK"
                Else
                    Return obj0.Item("error").ToString
                End If
            End If
        Catch ex As Exception
        Finally
            If httpWebResponse IsNot Nothing Then
                httpWebResponse.Close()
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Looks up the pending order for a book with a GET to /trade/books/{bookid}. Returns
    ''' "order_id|bluebean" (for example "1001|50"), or just "2" when order_status is "2". Returns
    ''' "" for a false status, an unsuccessful request, or any exception. Callers can tell the two
    ''' success shapes apart by the presence of "|".
    ''' </summary>
    Public Shared Function GetBookOrderId(ByVal bookid As String) As String

        Dim httpWebRequest As HttpWebRequest = Nothing
        Dim httpWebResponse As HttpWebResponse = Nothing
        Try
            ' Unlike the other methods, this one reloads ORG on every call, replacing the shared
            ' value that later calls and HttpHead reuse.
            MainFormBeautiful.ORG = MssvcClient.GetOrjSecret
            Dim toUnique As DateTime = DateTime.Now.ToUniversalTime()
            Dim toGmt As String = toUnique.ToString("r")
            Dim orgUrl As String = "GET" + "|" + PostServiceUri(RESTful_Get_Pay_OrderId) + "/" + bookid + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + toGmt

            Dim userUrl As String = "GET" + "|" + PostServiceUri(RESTful_Get_Pay_OrderId) + "/" + bookid + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + GM.currentUser.UserId + "|" + toGmt

            httpWebRequest = CType(WebRequest.Create(PostServiceUri(RESTful_Get_Pay_OrderId) + "/" + bookid), HttpWebRequest)


            Dim sendUrl As String = "{""book_id"":""" + bookid + """}"
            Dim contentLenth As Integer = Encoding.UTF8.GetByteCount(sendUrl)
            ' An empty contentLength makes HttpHead leave ContentLength unset, since this GET
            ' writes no body.
            HttpHead("GET", httpWebRequest, toGmt, userUrl, orgUrl, "")
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            If httpWebResponse.StatusCode = HttpStatusCode.OK AndAlso httpWebRequest.HaveResponse Then
                Dim streamReader As StreamReader = New StreamReader(httpWebResponse.GetResponseStream, Encoding.UTF8)
                Dim responseData As String = streamReader.ReadToEnd

                Dim obj0 = JObject.Parse(responseData)
                If obj0.Item("status").ToString() = "True" Then
                    Dim order_id As String = obj0.Item("order_id").ToString()
                    Dim order_sn As String = obj0.Item("order_sn").ToString()
                    Dim bluebean As String = obj0.Item("bluebean").ToString()
                    Dim order_status As String = obj0.Item("order_status").ToString()
                    ' order_status is compared as text, so a value of 2 and a value of "2" are
                    ' treated alike.
                    If obj0.Item("order_status").ToString() <> "2" Then
                        Return order_id + "|" + bluebean
                    Else
                        Return "2"
                    End If

                End If
            End If
        Catch ex As Exception
            ' An exception produces the same "" as a failed lookup, so callers cannot tell the two
            ' apart.
            Return ""
        Finally
            If httpWebResponse IsNot Nothing Then
                httpWebResponse.Close()
            End If
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Fetches a book with a GET to /product/books/{bookid}. Returns its public_flag text when
    ''' status is true and the server's error text when it is not. Returns "" on an unsuccessful
    ''' request or an exception. Both results are plain strings, so callers must compare against the
    ''' flag values they expect.
    ''' </summary>
    Public Shared Function GetBookInfo(ByVal bookid As String) As String

        Dim httpWebRequest As HttpWebRequest = Nothing
        Dim httpWebResponse As HttpWebResponse = Nothing
        Try
            If MainFormBeautiful.ORG Is Nothing Then
                MainFormBeautiful.ORG = MssvcClient.GetOrjSecret
            End If
            Dim toUnique As DateTime = DateTime.Now.ToUniversalTime()
            Dim toGmt As String = toUnique.ToString("r")
            Dim orgUrl As String = "GET" + "|" + PostServiceUri(RESTful_Get_Book_Info) + "/" + bookid + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + toGmt
            Dim userUrl As String = "GET" + "|" + PostServiceUri(RESTful_Get_Book_Info) + "/" + bookid + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + GM.currentUser.UserId + "|" + toGmt
            httpWebRequest = CType(WebRequest.Create(PostServiceUri(RESTful_Get_Book_Info) + "/" + bookid), HttpWebRequest)

            Dim sendUrl As String = "{""book_id"":""" + bookid + """}"
            Dim contentLenth As Integer = Encoding.UTF8.GetByteCount(sendUrl)
            HttpHead("GET", httpWebRequest, toGmt, userUrl, orgUrl, "")
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            If httpWebResponse.StatusCode = HttpStatusCode.OK AndAlso httpWebRequest.HaveResponse Then
                Dim streamReader As StreamReader = New StreamReader(httpWebResponse.GetResponseStream, Encoding.UTF8)
                Dim responseData As String = streamReader.ReadToEnd

                Dim obj0 = JObject.Parse(responseData)
                If obj0.Item("status").ToString() = "True" Then
                    Dim displayStr As String = obj0.Item("public_flag").ToString()
                    Return displayStr
                Else
                    Return obj0.Item("error").ToString
                End If
            End If
        Catch ex As Exception
            Return ""
        Finally
            If httpWebResponse IsNot Nothing Then
                httpWebResponse.Close()
            End If
        End Try
        Return ""

    End Function

    ''' <summary>
    ''' Reads the current user's account with a GET to /user/account. Returns row.amount as text
    ''' and, as a side effect, stores row.number_pwd_flag in NumberPwdFlag. On a false status or any
    ''' failure it returns "" and leaves NumberPwdFlag unchanged, so call this first and check the
    ''' result before relying on the flag.
    ''' </summary>
    Public Shared Function GetUserMoneyInfo()
        Dim httpWebRequest As HttpWebRequest = Nothing
        Dim httpWebResponse As HttpWebResponse = Nothing
        Try
            If MainFormBeautiful.ORG Is Nothing Then
                MainFormBeautiful.ORG = MssvcClient.GetOrjSecret
            End If
            Dim toUnique As DateTime = DateTime.Now.ToUniversalTime()
            Dim toGmt As String = toUnique.ToString("r")
            ' No id is appended to the path and no body is sent, so the user string ends at the
            ' date with no digest.
            Dim userUrl As String = "GET" + "|" + PostServiceUri(RESTful_GET_User_Info) + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + GM.currentUser.UserId + "|" + toGmt
            httpWebRequest = CType(WebRequest.Create(PostServiceUri(RESTful_GET_User_Info)), HttpWebRequest)
            Dim orgUrl As String = "GET" + "|" + PostServiceUri(RESTful_GET_User_Info) + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + toGmt
            HttpHead("GET", httpWebRequest, toGmt, userUrl, orgUrl, "")
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            If httpWebResponse.StatusCode = HttpStatusCode.OK AndAlso httpWebRequest.HaveResponse Then
                Dim streamReader As StreamReader = New StreamReader(httpWebResponse.GetResponseStream, Encoding.UTF8)
                Dim responseData As String = streamReader.ReadToEnd

                Dim obj0 = JObject.Parse(responseData)
                If obj0.Item("status").ToString() = "True" Then
                    ' "row" is turned back into JSON text and parsed; if it is not a JSON object,
                    ' the parse throws and the method returns "".
                    Dim billStr As String = obj0.Item("row").ToString()
                    Dim mmmoney As String = JObject.Parse(billStr).Item("amount").ToString()
                    NumberPwdFlag = JObject.Parse(billStr).Item("number_pwd_flag").ToString()

                    Return mmmoney
                End If
            End If
        Catch ex As Exception
            Return ""
        Finally
            If httpWebResponse IsNot Nothing Then
                httpWebResponse.Close()
            End If
        End Try
        Return ""
    End Function


    ''' <summary>
    ''' Sets the numeric pay password with a POST to /trade/pwd. Success is signalled by ""
    ''' (result_msg is "OK") and every other outcome by Nothing. Because a VB comparison such as x =
    ''' "" is also true for Nothing, callers must test with Is Nothing rather than comparing to "".
    ''' </summary>
    Public Shared Function SetPayPassword(ByVal pwd As String)

        Dim httpWebRequest As HttpWebRequest = Nothing
        Dim httpWebResponse As HttpWebResponse = Nothing
        Try
            If MainFormBeautiful.ORG Is Nothing Then
                MainFormBeautiful.ORG = MssvcClient.GetOrjSecret
            End If
            Dim toUnique As DateTime = DateTime.Now.ToUniversalTime()
            Dim toGmt As String = toUnique.ToString("r")

            ' The digest uses the keys pwd and pwd_type, not the trade_pwd keys used by
            ' PayOrderId; it must match the body fields sent below.
            Dim sixPwd As String = UM.MD5("pwd=" + pwd + "|pwd_type=NUMBER").ToUpper
            Dim userUrl As String = "POST" + "|" + PostServiceUri(RESTful_Set_Pay_PassWord) + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + GM.currentUser.UserId + "|" + toGmt + "|" + sixPwd

            Dim orgUrl As String = "POST" + "|" + PostServiceUri(RESTful_Set_Pay_PassWord) + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + toGmt
            httpWebRequest = CType(WebRequest.Create(PostServiceUri(RESTful_Set_Pay_PassWord)), HttpWebRequest)
            Dim sendData As String = "{""pwd"":""" + pwd + """, ""pwd_type"":""NUMBER""}"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(sendData)
            HttpHead("POST", httpWebRequest, toGmt, userUrl, orgUrl, bytes.Length)
            Dim stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(bytes, 0, bytes.Length)
            stream.Close()

            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            If httpWebResponse.StatusCode = HttpStatusCode.OK AndAlso httpWebRequest.HaveResponse Then
                Dim streamReader As StreamReader = New StreamReader(httpWebResponse.GetResponseStream, Encoding.UTF8)
                Dim responseData As String = streamReader.ReadToEnd
                Dim obj0 = JObject.Parse(responseData)
                ' This endpoint is judged by result_msg, not by the status field used by the other
                ' methods.
                If obj0.Item("result_msg").ToString = "OK" Then
                    Return ""
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
        Finally
            If httpWebResponse IsNot Nothing Then
                httpWebResponse.Close()
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Verifies the numeric pay password with a GET to /trade/pwd/NUMBER/{pwd}. It uses the same
    ''' return convention as SetPayPassword: "" when result_msg is "OK", otherwise Nothing.
    ''' </summary>
    Public Shared Function CheckPayPassword(ByVal pwd As String)

        Dim httpWebRequest As HttpWebRequest = Nothing
        Dim httpWebResponse As HttpWebResponse = Nothing
        Try
            If MainFormBeautiful.ORG Is Nothing Then
                MainFormBeautiful.ORG = MssvcClient.GetOrjSecret
            End If
            Dim toUnique As DateTime = DateTime.Now.ToUniversalTime()
            Dim toGmt As String = toUnique.ToString("r")
            ' The password travels as a path segment, so it is covered by both signatures as part
            ' of the URL rather than through a separate digest.
            Dim orgUrl As String = "GET" + "|" + PostServiceUri(RESTful_Check_Pay_PassWord) + "/NUMBER/" + pwd + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + toGmt
            Dim userUrl As String = "GET" + "|" + PostServiceUri(RESTful_Check_Pay_PassWord) + "/NUMBER/" + pwd + "|" + MainFormBeautiful.ORG.OrganizationID + "|" + GM.currentUser.UserId + "|" + toGmt

            httpWebRequest = CType(WebRequest.Create(PostServiceUri(RESTful_Check_Pay_PassWord) + "/NUMBER/" + pwd), HttpWebRequest)

            Dim sendData As String = "{""pwd"":""" + pwd + """, ""pwd_type"":""NUMBER""}"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(sendData)
            HttpHead("GET", httpWebRequest, toGmt, userUrl, orgUrl, "")

            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            If httpWebResponse.StatusCode = HttpStatusCode.OK AndAlso httpWebRequest.HaveResponse Then
                Dim streamReader As StreamReader = New StreamReader(httpWebResponse.GetResponseStream, Encoding.UTF8)
                Dim responseData As String = streamReader.ReadToEnd
                Dim obj0 = JObject.Parse(responseData)
                If obj0.Item("result_msg").ToString = "OK" Then
                    Return ""
                Else
                    Return Nothing
                End If
            End If
        Catch ex As Exception
        Finally
            If httpWebResponse IsNot Nothing Then
                httpWebResponse.Close()
            End If
        End Try
        Return Nothing
    End Function


    ''' <summary>
    ''' Applies the method, date and JSON content headers, plus the identity headers, to a request.
    ''' X-org carries ORG.ACCESS_ID and X-user carries the user's AccessID. X-user-sig and X-org-sig
    ''' are the Base64 HMAC-SHA1 of userUrl and orgUrl, keyed by ORG.ACCESS_SECRET. The two branches
    ''' are identical except that the second loads ORG first.
    ''' </summary>
    Public Shared Sub HttpHead(ByVal type As String, ByRef request As HttpWebRequest, ByVal dateTimeGMT As String, ByVal userUrl As String, ByVal orgUrl As String, ByVal contentLength As String)
        If MainFormBeautiful.ORG IsNot Nothing Then
            Dim org_secret As String = MainFormBeautiful.ORG.ACCESS_SECRET
            Dim scid As String = MainFormBeautiful.ORG.ACCESS_ID
            request.Method = type
            ' The RFC 1123 string is converted implicitly to the DateTime that the Date property
            ' takes.
            request.Date = dateTimeGMT
            request.Accept = "application/json"
            request.Headers.Add("X-app-id", X_APP_ID)
            request.Headers.Add("X-app-version", GM.theVersion)
            request.Headers.Add("X-device-code", GM.deviceCode)
            request.Headers.Add("X-org", scid)
            request.Headers.Add("X-user-sig", RESTfulClient.HMACSHA1Encrypt(userUrl, org_secret))
            request.Headers.Add("X-org-sig", RESTfulClient.HMACSHA1Encrypt(orgUrl, org_secret))
            request.Headers.Add("X-user", GM.currentUser.AccessID)
            request.Headers.Add("X-lang", "zh_CN")
            request.ContentType = "application/json"
            ' "" means no body. Any other value is converted implicitly to the Long ContentLength,
            ' so it must be numeric text such as "27".
            If (contentLength <> "") Then
                request.ContentLength = contentLength
            End If
        Else
            ' Loads the organization secret when no caller has done so yet; later requests reuse
            ' it.
            MainFormBeautiful.ORG = MssvcClient.GetOrjSecret
            Dim org_secret As String = MainFormBeautiful.ORG.ACCESS_SECRET
            Dim scid As String = MainFormBeautiful.ORG.ACCESS_ID
            request.Method = type
            request.Date = dateTimeGMT
            request.Accept = "application/json"
            request.Headers.Add("X-app-id", X_APP_ID)
            request.Headers.Add("X-app-version", GM.theVersion)
            request.Headers.Add("X-device-code", GM.deviceCode)
            request.Headers.Add("X-org", scid)
            request.Headers.Add("X-user-sig", RESTfulClient.HMACSHA1Encrypt(userUrl, org_secret))
            request.Headers.Add("X-org-sig", RESTfulClient.HMACSHA1Encrypt(orgUrl, org_secret))
            request.Headers.Add("X-user", GM.currentUser.AccessID)
            request.Headers.Add("X-lang", "zh_CN")
            request.ContentType = "application/json"
            If (contentLength <> "") Then
                request.ContentLength = contentLength
            End If
        End If

    End Sub

    ''' <summary>
    ''' With RESTfulUrl empty, "/trade/books" becomes RESTful_VERSION + "/trade/books"; callers then
    ''' append "/" plus an id where the endpoint needs one.
    ''' </summary>
    Private Shared Function PostServiceUri(ByVal service As String) As String
        Dim calledUrl As String = ""
        ' The address is the RESTfulUrl setting (this machine); RESTful_VERSION only when it is empty.
        calledUrl = If(My.Settings.RESTfulUrl <> "", My.Settings.RESTfulUrl, RESTful_VERSION) + service
        Return calledUrl
    End Function

    #Region "分离"
    ''' <summary>
    ''' Joins params as key=value pairs separated by "&amp;", URL-encoding only the values. For
    ''' example, {a:"1", b:"x y"} gives "a=1&amp;b=x+y", since UrlEncode writes a space as "+".
    ''' Nothing or an empty dictionary gives "".
    ''' </summary>
    Private Shared Function GetServiceUri(Optional ByRef params As IDictionary(Of String, String) = Nothing) As String
        Dim calledUrl As String = ""
        If params IsNot Nothing AndAlso params.Count > 0 Then
            For Each item As KeyValuePair(Of String, String) In params
                calledUrl += item.Key + "=" + HttpUtility.UrlEncode(item.Value, Encoding.UTF8) + "&"
            Next
        End If
        If calledUrl.Length > 0 Then
            ' Drops the "&" left after the last pair.
            calledUrl = calledUrl.Substring(0, calledUrl.Length - 1)
        End If
        Return calledUrl
    End Function

    #End Region
    ''' <summary>
    ''' Produces the same query-string text as GetServiceUri; pairs follow the dictionary's
    ''' enumeration order.
    ''' </summary>
    Private Shared Function GetParamsStr(Optional ByRef params As IDictionary(Of String, String) = Nothing) As String
        Dim paramsStr As String = ""
        If params IsNot Nothing AndAlso params.Count > 0 Then
            For Each item As KeyValuePair(Of String, String) In params
                paramsStr += item.Key + "=" + HttpUtility.UrlEncode(item.Value, Encoding.UTF8) + "&"
            Next
        End If
        If paramsStr.Length > 0 Then
            paramsStr = paramsStr.Substring(0, paramsStr.Length - 1)
        End If
        Return paramsStr
    End Function

    ''' <summary>
    ''' Hashes the UTF-8 bytes of EncryptText with HMAC-SHA1 under the UTF-8 key. The 20-byte result
    ''' is returned as a 28-character Base64 string; it is a keyed hash, not reversible encryption.
    ''' </summary>
    Public Shared Function HMACSHA1Encrypt(ByVal EncryptText As String, ByVal EncryptKey As String) As String
        Dim A As New HMACSHA1(Encoding.UTF8.GetBytes(EncryptKey))
        Dim bytes As Byte() = A.ComputeHash(Encoding.UTF8.GetBytes(EncryptText))
        Dim str As String = Convert.ToBase64String(bytes)
        Return str
    End Function
End Class
