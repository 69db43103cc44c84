Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit
Imports EvteLor

''' <summary>
''' Marks and notes, their list, attachments and sync, through Note, Attachment, MssvcClient and
''' ReadForm against the server replacement (stubs/Mssvc) started in-process, with a fresh mbp.db3.
''' Users: u1 and u2 students of class01, t1 its teacher, u3 a student of class02.
''' </summary>
Public Class NotesTests
    Implements IDisposable

    ''' <summary>
    ''' Each test class instance works in its own folder under the temp path, named by a hyphen-free
    ''' GUID. The copied database and the server's data therefore start fresh for every test, and
    ''' Dispose deletes the folder with all its contents.
    ''' </summary>
    Private ReadOnly dataDir As String = Path.Combine(Path.GetTempPath(), "notes-test-" & System.Guid.NewGuid().ToString("N"))
    Private ReadOnly serverUrl As String
    ''' <summary>
    ''' These objects carry only ids, and each nick name is set to the id itself. A creator nick
    ''' name such as "张三" in a list can therefore only have come from the server's users.json.
    ''' </summary>
    Private ReadOnly users As New Dictionary(Of String, User)

    Public Sub New()
        Dim serverDir = Path.Combine(dataDir, "server")
        Directory.CreateDirectory(serverDir)
        ' The server's seed data puts u1 and u2 in class01, gives t1 the teacher role in class01,
        ' and puts u3 alone in class02. Every visibility check below depends on these classes and
        ' this role.
        File.WriteAllText(Path.Combine(serverDir, "users.json"),
            "[{""user_id"":""u1"",""nick_name"":""张三"",""class_id"":""class01""}," &
            "{""user_id"":""u2"",""nick_name"":""李四"",""class_id"":""class01""}," &
            "{""user_id"":""t1"",""nick_name"":""王老师"",""class_id"":""class01"",""role"":""teacher""}," &
            "{""user_id"":""u3"",""nick_name"":""赵六"",""class_id"":""class02""}]")
        For Each id In {"u1", "u2", "t1", "u3"}
            users(id) = New User With {.UserId = id, .NickName = id}
        Next
        ' Binding to port 0 makes the system pick a free loopback port. The listener is stopped
        ' right away so that the in-process server can take the same number.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        ' The server is given a prefix that ends in a slash, while the client setting below gets
        ' the same address without the trailing slash.
        Mssvc.Server.Start(String.Format("http://127.0.0.1:{0}/mssvc/", port), serverDir)
        serverUrl = String.Format("http://127.0.0.1:{0}/mssvc", port)
        ' All MssvcClient calls go to this URL. The sync test points it at an unreachable port and
        ' then back to serverUrl.
        Global.EvteLor.My.MySettings.Default.MssvcUrl = serverUrl
        ' u1 is the current user by default. SaveMark makes whichever user is current the owner of
        ' the note, and List switches the current user as a side effect that lasts after the call.
        GM.currentUser = users("u1")
        GM.dataPath = dataDir
        GM.userDataPath = dataDir
        ' The database is copied before CheckEdition runs and before any connection is opened, so
        ' no notes are left over from an earlier test.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mbp.db3"), Path.Combine(dataDir, "mbp.db3"))
        GM.CheckEdition()
        ' This adds the one chapter row, book b1 and chapter c1, that every note made by SaveMark
        ' points to.
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), "INSERT INTO T_CHAPTER(BOOK_ID, CHAPTER_ID, ITEM_ORDER, TITLE) VALUES(?, ?, ?, ?)", "b1", "c1", 1, "第一章")
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The server and the database are shut down before the folder they use is deleted
        ' recursively.
        Mssvc.Server.Stop()
        DBM.Cleanup()
        Directory.Delete(dataDir, True)
    End Sub

    ''' <summary>A mark as CreateNote builds it, stored unsynced and sent as CreateNote does.</summary>
    Private Function SaveMark(ByVal markId As String, ByVal type As String, ByVal isPublic As Boolean, Optional ByVal text As String = "原文") As Note
        ' Every mark gets the same position (10 to 20), the same colour and the same file. The
        ' content includes the mark id so each text differs, and isPublic maps onto IsPublicFlag
        ' Yes or No.
        Dim n As New Note With {.MarkId = markId, .NoteType = type, .SelectionContent = text, .Content = "我的想法 " & markId,
            .UserUuid = GM.currentUser.UserId, .BookUuid = "b1", .ChapterUuid = "c1", .SectionUuid = "s1", .FileUuid = "f1",
            .StartPath = 10, .EndPath = 20, .MarkColor = "#feeb6b", .SaveDate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"),
            .IsPublic = If(isPublic, Note.IsPublicFlag.Yes, Note.IsPublicFlag.No)}
        ' The note is stored locally as unsynced before it is sent. If SaveNote fails, as it does
        ' against the unreachable URL in the sync test, the row stays behind for the sync timer to
        ' send.
        n.IsSync = Note.IsSyncFlag.No
        n.Save()
        MssvcClient.SaveNote(n)
        Return n
    End Function

    ''' <summary>
    ''' This sets the current user, then asks the server for book b1 filtered by creators
    ''' ("classmate", "teacher", "all" or "mine") and by page. It blocks on Result, and a Nothing
    ''' result becomes an empty list so that Count and Assert.Empty still work.
    ''' </summary>
    Private Function List(ByVal user As String, ByVal creators As String, Optional ByVal page As Integer = 1) As List(Of Note)
        GM.currentUser = users(user)
        Dim q As New NoteQuery With {.QueryBookId = "b1", .QueryCreators = creators, .PageIndex = page}
        Dim found = MssvcClient.ListNote(q).Result
        Return If(found, New List(Of Note))
    End Function

    ''' <summary>
    ''' This reads a property first and falls back to a field, public or not. If neither exists,
    ''' GetField returns Nothing and the call throws a NullReferenceException.
    ''' </summary>
    Private Shared Function Member(ByVal target As Object, ByVal name As String) As Object
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim p = target.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return p.GetValue(target)
        Return target.GetType().GetField(name, flags).GetValue(target)
    End Function

    ''' <summary>
    ''' Only non-public instance methods are found here. Handlers get Nothing as their sender.
    ''' </summary>
    Private Shared Sub CallPrivate(ByVal target As Object, ByVal name As String, ParamArray args As Object())
        target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(target, args)
    End Sub

    ''' <summary>
    ''' This polls up to 200 times with a 25 ms sleep, about five seconds plus message time.
    ''' DoEvents lets UI-thread work and BackgroundWorker completions run in between. On timeout it
    ''' returns silently, so callers assert afterwards.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal done As Func(Of Boolean))
        For i = 1 To 200
            If done() Then Return
            Application.DoEvents()
            Threading.Thread.Sleep(25)
        Next
    End Sub

    <Fact>
    Public Sub Saved_marks_reach_the_class_by_who_may_see_them()
        ' As u1, this saves one public highlight and one private note.
        SaveMark("m-public", "H", True)
        SaveMark("m-private", "N", False)
        ' SaveNote marks what the server took as synced.
        Assert.Null(Note.GetAsyncNotes())
        ' The teacher's public note is the only one the "teacher" filter may return.
        GM.currentUser = users("t1")
        SaveMark("m-teacher", "N", True)

        ' u2 sees u1's public mark but not the private one. The teacher's note is excluded from
        ' "classmate".
        Dim classmate = List("u2", "classmate")
        Assert.Equal({"m-public"}, classmate.Select(Function(n) n.MarkId))
        Assert.Equal("张三", classmate(0).CreatorNickName)
        Assert.Equal("u1", classmate(0).CreatorId)
        Assert.Equal(-1, classmate(0).Id)
        Assert.Equal({"m-teacher"}, List("u2", "teacher").Select(Function(n) n.MarkId))
        ' For u2, "all" holds u1's public mark plus t1's note, which makes 2.
        Assert.Equal(2, List("u2", "all").Count)
        ' For u1, "mine" includes its own private note as well, which makes 2.
        Assert.Equal(2, List("u1", "mine").Count)
        ' u1's "all" also contains u1's own marks, so those are filtered out to leave only the
        ' teacher's.
        Assert.Equal({"m-teacher"}, List("u1", "all").Where(Function(n) n.CreatorId <> "u1").Select(Function(n) n.MarkId))
        ' Another class sees nothing; nobody may overwrite or delete another's note.
        Assert.Empty(List("u3", "all"))
        GM.currentUser = users("u2")
        ' u2 tries to reuse u1's mark id. Both the overwrite and the delete are refused, and u2 is
        ' still the current user for the next call.
        Assert.False(MssvcClient.SaveNote(New Note With {.MarkId = "m-public", .NoteType = "H", .BookUuid = "b1"}))
        Assert.False(MssvcClient.DeleteNote("m-public"))
        Assert.Single(List("u2", "classmate"))
    End Sub

    <Fact>
    Public Sub Note_list_filters_pages_and_draws()
        ' Twelve public marks m01 to m12, highlights on even numbers and notes on odd ones, each
        ' with selection text "第i段". At 10 notes a page this gives pages of 10 and 2.
        For i = 1 To 12
            SaveMark("m" & i.ToString("00"), If(i Mod 2 = 0, "H", "N"), True, "第" & i & "段")
        Next
        GM.currentUser = users("u2")
        ' u2's own private mark keeps the default text "原文", which the last step searches for.
        SaveMark("mine-1", "B", False)
        Dim form As New ReadForm With {.currentBook = New Book With {.BookId = "b1"}}
        Dim panel As MyNotePanel = Member(form, "_notePanel")
        ' 343 is the width at which the clicks below land on the captions and pager buttons.
        panel.Width = 343 ' as ReadForm_Load lays it out
        ' The panel's note list is read again on every call, because loading a page replaces it.
        Dim shown = Function() CType(Member(panel, "_notes"), List(Of Note))
        Try
            ' The filter bar's "班课学生" caption, then the pager's "下页", "尾页" and "首页".
            CallPrivate(Member(form, "_headNotePanel"), "MyNoetTypePanel_Click", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 210, 185, 0))
            WaitFor(Function() shown().Count = 10)
            ' nQuery is shared by all ReadForms, so the Finally block resets it for other tests.
            Assert.Equal(NoteQuery.MineOrOursFlag.Classmate, ReadForm.nQuery.MineOrOurs)
            Assert.Equal(2, ReadForm.nQuery.PageCount)
            ' u2's own "mine-1" is left out under the classmate filter.
            Assert.True(shown().All(Function(n) n.CreatorId = "u1"))
            ' x = 200 is "下页" and goes to page 2 with 2 notes. x = 270 is "尾页", also page 2 with 2
            ' notes. x = 80 is "首页" and goes back to page 1 with 10 notes.
            For Each x In {200, 270, 80}
                Dim pagerY = panel.Height - 30
                ' The pointer first moves off to (0, 0) and then onto the button, so each click
                ' follows a fresh hover. The block after the bitmap check drops this move-off on
                ' purpose.
                CallPrivate(panel, "MyNoetPanel_MouseMove", Nothing, New MouseEventArgs(MouseButtons.None, 0, 0, 0, 0))
                CallPrivate(panel, "MyNoetPanel_MouseMove", Nothing, New MouseEventArgs(MouseButtons.None, 0, x, pagerY, 0))
                CallPrivate(panel, "MyNoetPanel_Click", Nothing, New MouseEventArgs(MouseButtons.Left, 1, x, pagerY, 0))
                Dim expected = If(x = 80, 10, 2)
                WaitFor(Function() shown().Count = expected)
                Assert.Equal(expected, shown().Count)
                Assert.Equal(If(x = 80, 1, 2), ReadForm.nQuery.PageIndex)
            Next
            ' Rows and pager are painted: the first row's text is not background.
            Using bmp As New Drawing.Bitmap(panel.Width, panel.Height)
                panel.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height))
                ' This counts pixels in the box from x 80 to 279 and y 60 to 199 whose colour
                ' differs from the panel background.
                Dim inked = Enumerable.Range(60, 140).Sum(Function(y) Enumerable.Range(80, 200).Count(Function(x) bmp.GetPixel(x, y).ToArgb() <> panel.BackColor.ToArgb()))
                Assert.True(inked > 0)
            End Using
            ' From "首页" straight onto "下页", with no move off the pager between.
            CallPrivate(panel, "MyNoetPanel_MouseMove", Nothing, New MouseEventArgs(MouseButtons.None, 0, 200, panel.Height - 30, 0))
            CallPrivate(panel, "MyNoetPanel_Click", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 200, panel.Height - 30, 0))
            WaitFor(Function() shown().Count = 2)
            Assert.Equal(2, ReadForm.nQuery.PageIndex)
            ' A search of the class's notes starts on its first page, and "下页" brings its second.
            CallPrivate(form, "SearchButtonOnClick", Nothing, "段")
            WaitFor(Function() shown().Count = 10)
            CallPrivate(panel, "MyNoetPanel_MouseMove", Nothing, New MouseEventArgs(MouseButtons.None, 0, 200, panel.Height - 30, 0))
            CallPrivate(panel, "MyNoetPanel_Click", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 200, panel.Height - 30, 0))
            WaitFor(Function() shown().Count = 2)
            Assert.Equal(2, ReadForm.nQuery.PageIndex)
            ' "我的标注" lists the local notes with the search box's text.
            ReadForm.nQuery.SearchContent = "原文"
            CallPrivate(Member(form, "_headNotePanel"), "MyNoetTypePanel_Click", Nothing, New MouseEventArgs(MouseButtons.Left, 1, 50, 185, 0))
            WaitFor(Function() shown().Count = 1)
            Assert.Equal("mine-1", shown()(0).MarkId)
        Finally
            ' This restores the shared query even when an assertion fails.
            ReadForm.nQuery = New NoteQuery()
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Deleting_a_mark_removes_it_here_and_on_the_server()
        ' A public highlight, so the classmate list would show it if the server still held it.
        Dim mark = SaveMark("h1", "H", True)
        Dim form As New ReadForm With {.currentBook = New Book With {.BookId = "b1"}}
        Try
            ' The delete handler acts on the note held in the panel's Tag, so the Tag is set
            ' before the handler is called directly.
            CType(Member(form, "Panel_Delect"), Panel).Tag = mark
            CallPrivate(form, "Panel_Delect_Click", Nothing, EventArgs.Empty)
            ' Both local lookups leave out the deleted row. The server list is already empty
            ' before any sync has run.
            Assert.Empty(Note.GetAllType("b1", ""))
            Assert.Empty(Note.ListByFileId("f1"))
            Assert.Empty(List("u2", "classmate"))
            ' The row waits, flagged deleted, until the sync drops it.
            Assert.Single(Note.GetDeleteStatusNotes())
            ' After the sync, the deleted-status query returns Nothing rather than an empty list,
            ' and the row itself is gone.
            CallPrivate(form, "SyncNote")
            Assert.Null(Note.GetDeleteStatusNotes())
            Assert.Null(Note.GetById("h1"))
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Sync_timer_sends_what_was_saved_offline()
        ' Both marks reach the server while it is still reachable.
        SaveMark("kept", "H", True)
        SaveMark("gone", "H", True)
        Dim form As New ReadForm With {.currentBook = New Book With {.BookId = "b1"}}
        Try
            ' Port 1 on loopback refuses connections, so every send from here on fails and the
            ' rows stay unsynced.
            Global.EvteLor.My.MySettings.Default.MssvcUrl = "http://127.0.0.1:1/mssvc"
            SaveMark("new", "N", True)
            ' Recolouring a synced note makes it unsynced again. The unsynced set is then "new"
            ' plus "kept", which is the 2 asserted below.
            Note.UpdatMarkColor("kept", "#a0e0a0")
            Dim imageDir = Path.Combine(dataDir, "b1", "imagefile", "IMAGE")
            Directory.CreateDirectory(imageDir)
            ' The attachment's bytes sit at b1/imagefile/IMAGE/IMAGE_1.jpg under the data folder,
            ' the path its id and type point to.
            File.WriteAllBytes(Path.Combine(imageDir, "IMAGE_1.jpg"), New Byte() {1, 2, 3})
            Dim att As New Attachment With {.AttachmentId = "IMAGE_1", .MarkId = "new", .AttachmentType = "image", .CreateTime = "2024-01-01 00:00:00"}
            att.Save()
            ' This upload fails offline, leaving the single unsynced attachment.
            MssvcClient.SaveAttachment(att, "b1")
            CType(Member(form, "Panel_Delect"), Panel).Tag = Note.GetById("gone")
            CallPrivate(form, "Panel_Delect_Click", Nothing, EventArgs.Empty)
            Assert.Equal(2, Note.GetAsyncNotes().Count)
            Assert.Single(Attachment.GetAsyncAttachments())
            Assert.Single(Note.GetDeleteStatusNotes())

            ' With the URL restored, one timer tick starts the worker. WaitFor returns when the
            ' worker is idle, or after its timeout.
            Global.EvteLor.My.MySettings.Default.MssvcUrl = serverUrl
            CallPrivate(form, "NoteSyncTimer_Tick", Nothing, EventArgs.Empty)
            Dim worker = CType(Member(form, "SyncCloudrNoteWorker"), System.ComponentModel.BackgroundWorker)
            WaitFor(Function() Not worker.IsBusy)
            Assert.Null(Note.GetAsyncNotes())
            Assert.Null(Attachment.GetAsyncAttachments())
            Assert.Null(Note.GetDeleteStatusNotes())
            Dim seen = List("u2", "classmate")
            ' "gone" is missing, "kept" carries its new colour and "new" counts its one image.
            Assert.Equal({"kept", "new"}, seen.Select(Function(n) n.MarkId).OrderBy(Function(x) x))
            Assert.Equal("#a0e0a0", seen.First(Function(n) n.MarkId = "kept").MarkColor)
            Assert.Equal("1", seen.First(Function(n) n.MarkId = "new").ImageCount.ToString)
        Finally
            form.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub Attachment_file_is_served_to_the_class_until_deleted()
        SaveMark("n1", "N", True)
        Dim audioDir = Path.Combine(dataDir, "b1", "imagefile", "AUDIO")
        Directory.CreateDirectory(audioDir)
        ' A four-byte file in the AUDIO folder, read from the book folder by id and type for the
        ' upload.
        File.WriteAllBytes(Path.Combine(audioDir, "AUDIO_1.mp4"), New Byte() {9, 8, 7, 6})
        Assert.True(MssvcClient.SaveAttachment(New Attachment With {.AttachmentId = "AUDIO_1", .MarkId = "n1", .AttachmentType = "audio", .AttachmentTitle = "t", .AttachmentAudioDuration = 4}, "b1"))

        GM.currentUser = users("u2")
        ' The classmate gets a URL under the server address and downloads exactly the same bytes.
        Dim url = MssvcClient.GetAttachmentInfo("AUDIO_1")
        Assert.StartsWith(serverUrl, url)
        Using web As New WebClient()
            Assert.Equal(New Byte() {9, 8, 7, 6}, web.DownloadData(url))
        End Using
        ' u2 is not the owner, so the delete is refused and the audio count stays at 1.
        Assert.False(MssvcClient.DeleteAttachment("n1", "AUDIO_1"))
        Assert.Equal("1", List("u2", "classmate").Single().AudioCount.ToString)

        GM.currentUser = users("u1")
        ' The owner's delete succeeds. The attachment info then returns Nothing and the count
        ' drops to 0.
        Assert.True(MssvcClient.DeleteAttachment("n1", "AUDIO_1"))
        Assert.Null(MssvcClient.GetAttachmentInfo("AUDIO_1"))
        Assert.Equal("0", List("u2", "classmate").Single().AudioCount.ToString)
    End Sub

    <Fact>
    Public Sub Opening_a_book_downloads_the_users_notes_page_by_page()
        For i = 1 To 12
            ' Twelve private marks, more than the ten a list page returned in the filter test. A
            ' download that stopped after the first page would leave fewer than 12 rows.
            SaveMark("d" & i, "H", False)
        Next
        MssvcClient.SaveAttachment(New Attachment With {.AttachmentId = "IMAGE_D", .MarkId = "d1", .AttachmentType = "image"}, "b1")
        ' Emptying both local tables means only the download can fill them again.
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), "DELETE FROM T_NOTE")
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), "DELETE FROM T_MARK_ATTACHMENT")
        Dim main As New MainFormBeautiful()
        Try
            main.ListNotesWorker.RunWorkerAsync("b1")
            WaitFor(Function() Note.GetAllType("b1", "").Count = 12)
            Assert.Equal(12, Note.GetAllType("b1", "").Count)
            ' Downloaded notes are stored as synced, and the attachment record comes back with
            ' SyncFlag "Y".
            Assert.Null(Note.GetAsyncNotes())
            Assert.Equal("Y", Attachment.GetById("IMAGE_D").SyncFlag)
        Finally
            main.Dispose()
        End Try
    End Sub
End Class
