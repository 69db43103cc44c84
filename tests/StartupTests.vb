Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports Xunit
Imports EvteLor

''' <summary>
''' Start-up, log-in, log-out and the account calls as MainFormBeautiful joins them, against the
''' stand-in server started in-process, with the base mbp.db3 in a fresh data folder.
''' </summary>
<Collection("Mssvc")>
Public Class StartupTests
    Implements IDisposable

    ''' <summary>
    ''' Each test class instance gets its own folder, named by a fresh GUID without dashes, so the
    ''' database, the server's files and the per-user book folders never meet another run's; Dispose
    ''' deletes it with everything inside.
    ''' </summary>
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "startup-test-" & System.Guid.NewGuid().ToString("N"))
    Private ReadOnly serverDir As String = Path.Combine(dataDir, "server")

    Public Sub New()
        ' CreateDirectory also makes the parent dataDir, so both folders exist before any file is
        ' written.
        Directory.CreateDirectory(serverDir)
        ' The single user the server knows; the tests log in with this account name and password
        ' or this phone number, and expect user id "u1" and access secret "s1" back.
        File.WriteAllText(Path.Combine(serverDir, "users.json"),
            "[{""user_id"":""u1"",""account_name"":""anna"",""password"":""pw-anna"",""nick_name"":""A"",""full_name"":""A"",""student_no"":""1"",""phone_number"":""13800000001"",""phone_number_flag"":""Y"",""email_flag"":""N"",""access_id"":""a1"",""access_secret"":""s1""}]")
        ' The log-in test expects this org_id to reach MainFormBeautiful.ORG.OrganizationID.
        File.WriteAllText(Path.Combine(serverDir, "org.json"), "{""access_id"":""org-a"",""access_secret"":""org-s"",""org_id"":""org1""}")
        ' Binding to port 0 lets the system pick a free loopback port; the probe is stopped at
        ' once so the server can listen on that number.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' The server listens under "/mssvc/" with a trailing slash, while the client's base URL on
        ' the next line is written without one; both use the same port.
        Mssvc.Server.Start(String.Format("http://127.0.0.1:{0}/mssvc/", port), serverDir)
        Global.EvteLor.My.MySettings.Default.MssvcUrl = String.Format("http://127.0.0.1:{0}/mssvc", port)
        ' As Program's start: the chosen data folder, the base database beside the exe, its upgrade.
        Global.EvteLor.My.MySettings.Default.DataDir = dataDir
        ' DataDir must be set before this call; the first test then expects a "temp" folder inside
        ' dataDir.
        GM.InitCheckBooks()
        ' The base database comes from the project's source folder, three levels up from the test
        ' output folder. It is copied after InitCheckBooks and before CheckEdition, which the
        ' first test shows brings it to edition 13.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "EvteLor", "src", "mbp.db3"), Path.Combine(dataDir, "mbp.db3"))
        ' A key pair is made only when the settings hold no public key, so one made earlier in the
        ' process is reused; RSADecrypt in the log-in test needs it.
        If String.IsNullOrEmpty(Global.EvteLor.My.MySettings.Default.PublicKey) Then UM.InitRSAKeysBC()
        GM.CheckEdition()
        GM.currentUser = User.GetCurrentUser()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' GM, DBM and the settings are shared by the whole process, so the server, the database
        ' state and the current user are reset before the data folder is deleted.
        Mssvc.Server.Stop()
        DBM.Cleanup()
        GM.currentUser = Nothing
        Directory.Delete(dataDir, True)
    End Sub

    <Fact>
    Public Sub Start_up_derives_the_data_paths_and_lifts_the_database()
        Assert.True(Directory.Exists(Path.Combine(dataDir, "temp")))
        ' After start-up, T_EDITION holds 13, read back as a Long.
        Assert.Equal(13L, DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "SELECT NUMBER FROM T_EDITION")("NUMBER"))
        ' A fresh database has no user, so the main window asks for a log-in.
        Assert.Null(GM.currentUser)
        ' A base database that already has one of the first upgrade's columns is lifted all the way.
        DBM.CloseContent(DBM.DS_MBP)
        ' The open database is closed first, then the base file is copied over it again (overwrite
        ' True).
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "EvteLor", "src", "mbp.db3"), Path.Combine(dataDir, "mbp.db3"), True)
        ' Adding IS_DELETE by hand gives a database with part of the first upgrade already
        ' applied; CheckEdition must still reach 13 and create T_READ_PROGRESS.
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), "ALTER TABLE T_USER ADD IS_DELETE VARCHAR(40)")
        GM.CheckEdition()
        Assert.Equal(13L, DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "SELECT NUMBER FROM T_EDITION")("NUMBER"))
        Assert.NotNull(DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "SELECT name FROM sqlite_master WHERE name='T_READ_PROGRESS'"))
    End Sub

    <Fact>
    Public Sub Log_in_by_account_or_phone_saves_the_current_user()
        ' An empty string means success; "4" and "1" are the dialog's error codes, and Nothing
        ' means the server could not be reached, as the refusal test shows.
        Assert.Equal("", AccountClient.Login("anna", "pw-anna", "", ""))
        Assert.Equal("u1", GM.currentUser.UserId)
        ' The user's books are in the data folder's folder of that user id.
        Assert.Equal(Path.Combine(dataDir, "u1", "b1"), New Book With {.BookId = "b1"}.GetBookDirectory())
        ' The saved access secret is RSA-encrypted with the key pair in the settings; decrypting
        ' it gives the server's "s1".
        Assert.Equal("s1", UM.RSADecrypt(GM.currentUser.AccessSecret))
        Assert.Equal("org1", MainFormBeautiful.ORG.OrganizationID)
        ' The next start finds the saved user.
        Assert.Equal("anna", User.GetCurrentUser().AccountName)

        Assert.True(AccountClient.Logout())
        Assert.Equal("60", MssvcClient.GetPhoneMessage("13800000001", "LGN"))
        ' The server writes each sent code into sms.json in its folder, keyed by phone number; the
        ' test reads it from there.
        Dim code = JObject.Parse(File.ReadAllText(Path.Combine(serverDir, "sms.json")))("13800000001")("code").ToString
        ' A phone log-in passes an empty account name and password, with the code as the fourth
        ' argument.
        Assert.Equal("", AccountClient.Login("", "", "13800000001", code))
        Assert.Equal("u1", User.GetCurrentUser().UserId)
    End Sub

    <Fact>
    Public Sub Refused_log_in_gives_the_dialog_error_and_no_user()
        Assert.Equal("4", AccountClient.Login("anna", "pw-wrong", "", ""))
        Assert.Equal("1", AccountClient.Login("nobody", "pw-anna", "", ""))
        ' A wrong phone code gives the same "4" as a wrong password.
        Assert.Equal("4", AccountClient.Login("", "", "13800000001", "000000"))
        Assert.Null(GM.currentUser)
        Assert.Null(User.GetCurrentUser())
        Mssvc.Server.Stop()
        ' Once the server has stopped, Login returns Nothing rather than an error code.
        Assert.Null(AccountClient.Login("anna", "pw-anna", "", ""))
    End Sub

    <Fact>
    Public Sub The_log_in_dialog_back_after_a_refusal_signs_in_with_the_tab_it_shows()
        ' As MainFormBeautiful's ShowLoginDialog: the same dialog comes back after each refused OK.
        Dim dialog As New LoginDialog()
        ' Control.OnClick is protected, so reflection is used to raise a click on the phone panel
        ' and switch to the phone tab.
        Dim click = GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' A WinForms Timer ticks on the thread running ShowDialog's modal loop, so the handler can
        ' fill in and submit the dialog while it is open.
        Dim timer As New Timer With {.Interval = 200}
        Dim typing As Action = Sub()
                                   click.Invoke(dialog.Pan_Phone_Login, {EventArgs.Empty})
                                   dialog.txtphoneNumber.Text = "13800000001"
                                   dialog.txtCodes.Text = "000000"
                               End Sub
        ' Each tick stops the timer, so it fires once per ShowDialog. The lambda captures the
        ' variable typing, so reassigning it later changes what the next tick types.
        AddHandler timer.Tick, Sub()
                                   timer.Stop()
                                   typing()
                                   dialog.loginButton.PerformClick()
                                   ' If the click did not set DialogResult to OK, the dialog is
                                   ' closed so the assertion fails instead of hanging.
                                   If dialog.DialogResult <> DialogResult.OK Then dialog.Close()
                               End Sub
        timer.Start()
        Assert.Equal(DialogResult.OK, dialog.ShowDialog())
        ' The refusal code for the wrong code "000000" is passed to Error_Info, as the main form
        ' does before showing the dialog again.
        dialog.Error_Info(AccountClient.Login(dialog.accountNameText.Text, dialog.passwordText.Text, dialog.txtphoneNumber.Text, dialog.txtCodes.Text))
        ' It comes back on the account tab.
        typing = Sub()
                     dialog.accountNameText.Text = "anna"
                     dialog.passwordText.Text = "pw-anna"
                 End Sub
        timer.Start()
        Assert.Equal(DialogResult.OK, dialog.ShowDialog())
        Assert.Equal("", AccountClient.Login(dialog.accountNameText.Text, dialog.passwordText.Text, dialog.txtphoneNumber.Text, dialog.txtCodes.Text))
    End Sub

    <Fact>
    Public Sub Log_out_ends_the_session_and_the_next_start_asks_again()
        AccountClient.Login("anna", "pw-anna", "", "")
        Assert.True(AccountClient.Logout())
        ' After log-out the in-memory user remains with an empty AccessID, while no saved user is
        ' found.
        Assert.Equal("", GM.currentUser.AccessID)
        Assert.Null(User.GetCurrentUser())
    End Sub

    <Fact>
    Public Sub Account_pages_get_a_fresh_token_each_time()
        AccountClient.Login("anna", "pw-anna", "", "")
        ' OneTimeToken returns a Task; Result blocks until it completes.
        Dim first = MssvcClient.OneTimeToken(GM.currentUser).Result
        Assert.NotEqual("", first)
        Assert.NotEqual(first, MssvcClient.OneTimeToken(GM.currentUser).Result)
        ' An unknown user gets an empty token, not an exception.
        Assert.Equal("", MssvcClient.OneTimeToken(New User With {.UserId = "nobody"}).Result)
    End Sub

    <Fact>
    Public Sub Activity_upload_marks_the_rows_synced()
        AccountClient.Login("anna", "pw-anna", "", "")
        ' SyncFlag "N" marks the row as not yet sent; the test expects GetAllList to be empty
        ' after the upload and the row to be flagged "Y".
        Dim activity As New UserActivity With {.ActivityUuid = "act1", .JsonContent = "{""score"":3}", .SyncFlag = "N"}
        activity.SaveUserActivity()
        For Each row In UserActivity.GetAllList()
            MssvcClient.UploadUserActivity(row("JSON_CONTENT").ToString(), row("ACTIVITY_UUID").ToString())
        Next
        Assert.Empty(UserActivity.GetAllList())
        Assert.Equal("Y", UserActivity.GetById("act1").SyncFlag)
    End Sub
End Class
