Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Newtonsoft.Json.Linq
Imports Xunit
Imports EvteLor

''' <summary>
''' MssvcClient against the stand-in server (stubs/Mssvc) started in-process on a free 127.0.0.1
''' port, with its own data folder.
''' </summary>
<Collection("Mssvc")>
Public Class MssvcTests
    Implements IDisposable

    ''' <summary>
    ''' A GUID-named temp folder, so each test instance starts from its own users.json and sms.json.
    ''' Dispose deletes it recursively.
    ''' </summary>
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "mssvc-test-" & System.Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(dataDir)
        ' u1 has phone 13800000001 with flag Y; u2 has no phone. Both carry a stored password and
        ' an access id and secret.
        File.WriteAllText(Path.Combine(dataDir, "users.json"),
            "[{""user_id"":""u1"",""account_name"":""anna"",""password"":""pw-anna"",""nick_name"":""A"",""full_name"":""A"",""student_no"":""1"",""phone_number"":""13800000001"",""phone_number_flag"":""Y"",""email_flag"":""N"",""access_id"":""a1"",""access_secret"":""s1""}," &
            "{""user_id"":""u2"",""account_name"":""ben"",""password"":""pw-ben"",""nick_name"":""B"",""full_name"":""B"",""student_no"":""2"",""phone_number"":"""",""phone_number_flag"":""N"",""email_flag"":""N"",""access_id"":""a2"",""access_secret"":""s2""}]")
        ' Binding port 0 lets the OS pick a free loopback port, which is released for the server.
        ' Collection("Mssvc") keeps this class from running in parallel with ForumTests, which
        ' uses the same server and setting.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Mssvc.Server.Start(String.Format("http://127.0.0.1:{0}/mssvc/", port), dataDir)
        Global.EvteLor.My.MySettings.Default.MssvcUrl = String.Format("http://127.0.0.1:{0}/mssvc", port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Mssvc.Server.Stop()
        Directory.Delete(dataDir, True)
    End Sub

    <Fact>
    Public Sub Login_checks_the_stored_password()
        ' A successful login returns the user as JSON with access_secret but without the password
        ' field.
        Dim reply = JObject.Parse(MssvcClient.Login("ben", "pw-ben"))
        Assert.Equal("u2", reply("user_id").ToString)
        Assert.Equal("s2", reply("access_secret").ToString)
        Assert.Null(reply("password"))
        ' A wrong password answers "4"; an unknown account answers "1".
        Assert.Equal("4", MssvcClient.Login("ben", "pw-anna"))
        Assert.Equal("1", MssvcClient.Login("nobody", "pw-ben"))
    End Sub

    <Fact>
    Public Sub Phone_relates_only_with_the_issued_code()
        GM.currentUser = New User With {.UserId = "u2"}
        ' LGN for a phone bound to nobody answers 1103. BND for u1's phone answers 1102. BND for a
        ' free number answers "60", and asking again right away answers 1104.
        Assert.Equal("1103", MssvcClient.GetPhoneMessage("13800000002", "LGN"))
        Assert.Equal("1102", MssvcClient.GetPhoneMessage("13800000001", "BND"))
        Assert.Equal("60", MssvcClient.GetPhoneMessage("13800000002", "BND"))
        Assert.Equal("1104", MssvcClient.GetPhoneMessage("13800000002", "BND"))
        ' Reads the code just issued from sms.json in dataDir, keyed by phone number.
        Dim code = JObject.Parse(File.ReadAllText(Path.Combine(dataDir, "sms.json")))("13800000002")("code").ToString
        ' Adds one and wraps at 1000000, padded to six digits, so the result always differs from
        ' the code: "012345" gives "012346", and "999999" gives "000000".
        Dim wrong = ((CInt(code) + 1) Mod 1000000).ToString("000000")
        Assert.Equal("1101", MssvcClient.PhoneRelate("13800000002", wrong))
        Assert.Equal("0", MssvcClient.PhoneRelate("13800000002", code))
        ' The phone now belongs to u2, so it can sign in by SMS.
        Assert.Equal("60", MssvcClient.GetPhoneMessage("13800000002", "LGN"))
    End Sub
    <Fact>
    Public Sub Exit_sync_uploads_and_clears_pending_rows()
        GM.currentUser = New User With {.UserId = "u1"}
        GM.dataPath = dataDir
        ' A zero-byte file, which SQLite opens as an empty database; the three tables are created
        ' on it before any rows are saved.
        File.WriteAllBytes(Path.Combine(dataDir, "mbp.db3"), New Byte() {})
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), "create table T_READ_TIME (ID VARCHAR(36) PRIMARY KEY not null,BOOK_ID VARCHAR(36) ,CHAPTER_ID VARCHAR(36),SECTION_ID VARCHAR(36),FILE_ID VARCHAR(36),FILE_URL  VARCHAR(200),ENTER_TIME TEXT,EXIT_TIME REXT,SYNC_FLAG CHAR(1), SYNC_TIME TEXT)")
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), "CREATE TABLE T_READ_PROGRESS (ID VARCHAR(36) PRIMARY KEY not null,BOOK_ID VARCHAR(36),CHAPTER_ID VARCHAR(36),SECTION_ID VARCHAR(36),FILE_ID VARCHAR(36),FILE_URL  VARCHAR(200),LAST_EXIT_PERCENT INTEGER,SYNC_FLAG CHAR(1), SYNC_TIME TEXT)")
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), "CREATE TABLE T_USER_BEHAVIOR(ID INTEGER PRIMARY KEY AUTOINCREMENT,USER_ID VARCHAR,BOOK_ID VARCHAR,CHAPTER_ID VARCHAR,SECTION_ID VARCHAR,FILE_ID VARCHAR ,DEVICE_CODE VARCHAR,DATA_TYPE VARCHAR,DATA_CONTENT TEXT,ACTIVITY_TYPE VARCHAR,ACTIVITY_TITLE TEXT,ACTIVITY_SCORE INT,IS_SYNC CHAR(1),IS_DELETE CHAR(1),SYNC_FLAG CHAR(1),PROGRESS INTEGER,DURATION INTEGER,BEHAVIOR_TYPE VARCHAR,ENTER_TIME TEXT,EXIT_TIME TEXT,CREATE_TIME TEXT,LAST_UPDATE_TIME TEXT,FILE_URL TEXT,RESERVED_FLAG CHAR(1),RESERVED_TYPE VARCHAR)")
        Try
            ' Pending rows: read time with SyncFlag "0", behaviour with "N", and progress with
            ' "0".
            Dim t As New ReadTime With {.Id = "t1", .BookId = "b1", .FileId = "f1", .EnterTime = "1", .ExitTime = "2", .SyncFlag = "0"}
            t.Save()
            Dim b As New UserBehavior With {.UserId = "u1", .BookId = "b1", .FileId = "f1", .BehaviorType = "ANSWER", .DataContent = "42", .SyncFlag = "N"}
            b.Save()
            DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), "INSERT INTO T_READ_PROGRESS(ID,BOOK_ID,FILE_ID,LAST_EXIT_PERCENT,SYNC_FLAG) VALUES('f1','b1','f1',40,'0')")
            ' Progress is synced first. Afterwards only GetAsyncProgress returns Nothing, while
            ' read time and behaviour are still pending, so each upload clears only its own rows.
            For Each pending In ReadProgress.GetAsyncProgress()
                MssvcClient.saveReadProgress(pending, GM.currentUser)
            Next
            Assert.Null(ReadProgress.GetAsyncProgress())
            Assert.NotNull(ReadTime.GetAsyncTime())
            Assert.NotNull(UserBehavior.GetAsyncBehavior())
            For Each pending In ReadTime.GetAsyncTime()
                MssvcClient.saveReadTime(pending, GM.currentUser)
            Next
            For Each pending In UserBehavior.GetAsyncBehavior()
                MssvcClient.userBehaviorData(pending)
            Next
            ' Program's exit loop waits until both are Nothing.
            Assert.Null(ReadTime.GetAsyncTime())
            Assert.Null(UserBehavior.GetAsyncBehavior())
            ' The uploaded behaviour can be fetched back from the server by file id and type.
            Assert.Equal("42", MssvcClient.userBehaviorDataGetSingle("f1", "ANSWER").DataContent)
            ' A later, larger progress replaces the kept one: 10 after 9.
            For Each percent In {"9", "10"}
                Dim p As New ReadProgress With {.Id = "f2", .BookId = "b1", .FileId = "f2", .LastExitPercent = percent, .SyncFlag = "0"}
                p.Save()
            Next
            Assert.Equal("10", ReadProgress.GetById("f2").LastExitPercent)
            ' A behaviour with no file id is still kept for the sync.
            Dim noFile As New UserBehavior With {.UserId = "u1", .BookId = "b1", .FileId = "", .BehaviorType = "READ", .SyncFlag = "N"}
            noFile.Save()
            ' Single: the earlier behaviour was already synced, so only this new row is pending.
            Assert.Single(UserBehavior.GetAsyncBehavior())
        Finally
            ' Runs even if an assertion fails, before Dispose deletes dataDir.
            DBM.Cleanup()
        End Try
    End Sub
End Class
