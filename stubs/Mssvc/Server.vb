' Stands in for the product's back-end server ("mssvc") that EvteLor's MssvcClient calls.
' HttpListener; each request POSTs a JSON object to <prefix><action> and gets a JSON object back,
' "code" "0" meaning success. Data lives in JSON files in the data folder: users.json, org.json,
' version.json (seed), sms.json (issued codes), progress.json, readtime.json, behavior.json,
' activity.json (uploads). The SMS gateway is a plain stand-in: the code it issues is printed here.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Module Server
    ''' <summary>Seconds before a new code may be requested (the client's countdown).</summary>
    Public Const ResendSeconds As Integer = 60
    ''' <summary>Minutes an issued code stays valid.</summary>
    Public Const CodeMinutes As Integer = 5

    Private listener As HttpListener
    Private dataDir As String
    Private ReadOnly dataLock As New Object
    Private ReadOnly random As New Random()
    Private ReadOnly tokens As New Dictionary(Of String, String)

    Sub Main(ByVal args As String())
        Dim prefix = If(args.Length > 0, args(0), "http://127.0.0.1:8090/mssvc/")
        Dim dir = If(args.Length > 1, args(1), Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MssvcData"))
        Start(prefix, dir)
        Console.WriteLine("Mssvc on {0}, data in {1} (Ctrl+C stops)", prefix, dir)
        Thread.Sleep(Timeout.Infinite)
    End Sub

    Public Sub Start(ByVal prefix As String, ByVal dir As String)
        dataDir = dir
        Directory.CreateDirectory(dataDir)
        listener = Listen(If(prefix.EndsWith("/"), prefix, prefix & "/"), AddressOf Handle)
        StartBookFiles(prefix)
        StartBilling(prefix)
    End Sub

    Public Sub [Stop]()
        If listener IsNot Nothing Then listener.Close()
        listener = Nothing
    End Sub

    ''' <summary>A listener on the prefix; each request is handed to handler on a pool thread.</summary>
    Private Function Listen(ByVal prefix As String, ByVal handler As WaitCallback) As HttpListener
        Dim l As New HttpListener()
        l.Prefixes.Add(prefix)
        l.Start()
        Dim loopThread As New Thread(Sub()
                                         While l.IsListening
                                             Try
                                                 ThreadPool.QueueUserWorkItem(handler, l.GetContext())
                                             Catch ex As Exception
                                                 Exit While
                                             End Try
                                         End While
                                     End Sub)
        loopThread.IsBackground = True
        loopThread.Start()
        Return l
    End Function

    Private Sub Handle(ByVal state As Object)
        Dim ctx = CType(state, HttpListenerContext)
        Try
            If ctx.Request.HttpMethod = "GET" AndAlso ServeFile(ctx) Then Return
            Dim text = New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd()
            Dim req = If(text.Trim() = "", New JObject(), JObject.Parse(text))
            Dim path = ctx.Request.Url.AbsolutePath.TrimEnd("/"c)
            Dim reply As JObject
            SyncLock dataLock
                reply = Answer(path.Substring(path.LastIndexOf("/"c) + 1), req)
            End SyncLock
            If reply Is Nothing Then
                ctx.Response.StatusCode = 404
                reply = Code("404")
            End If
            Dim bytes = Encoding.UTF8.GetBytes(reply.ToString(Formatting.None))
            ctx.Response.ContentType = "application/json; charset=utf-8"
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        Catch ex As Exception
            Console.WriteLine("Mssvc: " & ex.Message)
            ctx.Response.StatusCode = 500
        End Try
        ctx.Response.Close()
    End Sub

    ''' <summary>The reply to one action, or Nothing for an unknown action.</summary>
    Public Function Answer(ByVal action As String, ByVal req As JObject) As JObject
        Dim users = LoadArray("users.json")
        Select Case action
            Case "version"
                Return Load("version.json")
            Case "org"
                Return Load("org.json")
            Case "login"
                Dim account = Str(req, "account")
                Dim u = users.Children(Of JObject).FirstOrDefault(
                    Function(x) account <> "" AndAlso (Str(x, "account_name") = account OrElse Str(x, "email") = account OrElse
                        (Str(x, "phone_number") = account AndAlso Str(x, "phone_number_flag") = "Y")))
                If u Is Nothing Then Return Code("1")
                If Str(u, "password") <> Str(req, "password") Then Return Code("4")
                Return UserReply(u)
            Case "login_phone"
                Dim u = UserByPhone(users, Str(req, "phone"))
                If u Is Nothing Then Return Code("1")
                If TakeCode(Str(req, "phone"), "LGN", Str(req, "code")) <> "0" Then Return Code("4")
                Return UserReply(u)
            Case "sms"
                Return Code(IssueCode(users, Str(req, "phone"), Str(req, "type")))
            Case "phone_relate"
                Dim u = UserById(users, req)
                Dim phone = Str(req, "phone")
                If u Is Nothing Then Return Code("1")
                If Str(u, "phone_number_flag") = "Y" Then Return Code("1104")
                If UserByPhone(users, phone) IsNot Nothing Then Return Code("1103")
                Dim result = TakeCode(phone, "BND", Str(req, "code"))
                If result = "0" Then
                    u("phone_number") = phone
                    u("phone_number_flag") = "Y"
                    Save("users.json", users)
                End If
                Return Code(result)
            Case "token"
                Dim u = UserById(users, req)
                If u Is Nothing Then Return Code("1")
                Dim token = Guid.NewGuid().ToString("N")
                tokens(token) = Str(u, "user_id")
                Dim reply = Code("0")
                reply("token") = token
                Return reply
            Case "logout"
                Dim u = UserById(users, req)
                If u Is Nothing Then Return Code("1")
                For Each t In tokens.Where(Function(kv) kv.Value = Str(u, "user_id")).Select(Function(kv) kv.Key).ToList()
                    tokens.Remove(t)
                Next
                Return Code("0")
            Case "read_progress"
                Return Keep(users, req, "progress.json", "user_id", "file_id")
            Case "read_time"
                Return Keep(users, req, "readtime.json", "user_id", "id")
            Case "behavior"
                Return Keep(users, req, "behavior.json", "user_id", "file_id", "behavior_type")
            Case "activity"
                Return Keep(users, req, "activity.json", "user_id", "activity_uuid")
            Case "behavior_get"
                Dim found = LoadArray("behavior.json").Children(Of JObject).FirstOrDefault(
                    Function(x) Str(x, "user_id") = Str(req, "user_id") AndAlso Str(x, "file_id") = Str(req, "file_id") AndAlso
                        Str(x, "behavior_type") = Str(req, "behavior_type"))
                If found Is Nothing Then Return Code("1")
                Dim reply = Code("0")
                reply("behavior") = found
                Return reply
        End Select
        Return If(AnswerBooks(action, req, users), If(AnswerNotes(action, req, users), If(AnswerReader(action, req, users), AnswerForum(action, req, users))))
    End Function

    ''' <summary>
    ''' "1101" bad number; LGN: "1103" no user has it; BND: "1102" a user has it already; "1104" asked
    ''' again within ResendSeconds; otherwise a new 6-digit code is kept (and printed) and the
    ''' countdown seconds are returned.
    ''' </summary>
    Private Function IssueCode(ByVal users As JArray, ByVal phone As String, ByVal kind As String) As String
        If Not Regex.IsMatch(phone, "^1\d{10}$") Then Return "1101"
        If kind = "LGN" AndAlso UserByPhone(users, phone) Is Nothing Then Return "1103"
        If kind = "BND" AndAlso UserByPhone(users, phone) IsNot Nothing Then Return "1102"
        Dim sms = Load("sms.json")
        Dim old = TryCast(sms(phone), JObject)
        If old IsNot Nothing AndAlso DateTime.Now < CDate(old("time")).AddSeconds(ResendSeconds) Then Return "1104"
        Dim code = random.Next(0, 1000000).ToString("000000")
        sms(phone) = New JObject From {{"code", code}, {"type", kind}, {"time", DateTime.Now}}
        Save("sms.json", sms)
        Console.WriteLine("SMS code for {0} ({1}): {2}", phone, kind, code)
        Return ResendSeconds.ToString()
    End Function

    ''' <summary>"0" (and the code is used up), "1101" no such code, "1102" expired.</summary>
    Private Function TakeCode(ByVal phone As String, ByVal kind As String, ByVal code As String) As String
        Dim sms = Load("sms.json")
        Dim issued = TryCast(sms(phone), JObject)
        If issued Is Nothing OrElse Str(issued, "type") <> kind OrElse Str(issued, "code") <> code Then Return "1101"
        If DateTime.Now > CDate(issued("time")).AddMinutes(CodeMinutes) Then Return "1102"
        sms.Remove(phone)
        Save("sms.json", sms)
        Return "0"
    End Function

    ''' <summary>Stores an upload of a known user, replacing the earlier one with the same key fields.</summary>
    Private Function Keep(ByVal users As JArray, ByVal req As JObject, ByVal file As String, ParamArray keys As String()) As JObject
        If UserById(users, req) Is Nothing Then Return Code("1")
        Dim items = LoadArray(file)
        Dim same = items.Children(Of JObject).Where(Function(x) keys.All(Function(k) Str(x, k) = Str(req, k))).ToList()
        For Each x In same
            x.Remove()
        Next
        req("server_time") = DateTime.Now
        items.Add(req)
        Save(file, items)
        Return Code("0")
    End Function

    Private Function UserReply(ByVal u As JObject) As JObject
        Dim user = CType(u.DeepClone(), JObject)
        user.Remove("password")
        Dim reply = Code("0")
        reply("user") = user
        Return reply
    End Function

    Private Function UserById(ByVal users As JArray, ByVal req As JObject) As JObject
        Return users.Children(Of JObject).FirstOrDefault(Function(x) Str(req, "user_id") <> "" AndAlso Str(x, "user_id") = Str(req, "user_id"))
    End Function

    ''' <summary>The user who has related this phone.</summary>
    Private Function UserByPhone(ByVal users As JArray, ByVal phone As String) As JObject
        Return users.Children(Of JObject).FirstOrDefault(Function(x) phone <> "" AndAlso Str(x, "phone_number") = phone AndAlso Str(x, "phone_number_flag") = "Y")
    End Function

    Private Function Str(ByVal o As JObject, ByVal key As String) As String
        Dim v = o(key)
        Return If(v Is Nothing, "", v.ToString())
    End Function

    Private Function Code(ByVal value As String) As JObject
        Return New JObject From {{"code", value}}
    End Function

    Private Function Load(ByVal file As String) As JObject
        Dim p = Path.Combine(dataDir, file)
        Return If(IO.File.Exists(p), JObject.Parse(IO.File.ReadAllText(p)), New JObject())
    End Function

    Private Function LoadArray(ByVal file As String) As JArray
        Dim p = Path.Combine(dataDir, file)
        Return If(IO.File.Exists(p), JArray.Parse(IO.File.ReadAllText(p)), New JArray())
    End Function

    Private Sub Save(ByVal file As String, ByVal data As JToken)
        IO.File.WriteAllText(Path.Combine(dataDir, file), data.ToString(Formatting.Indented))
    End Sub
End Module
