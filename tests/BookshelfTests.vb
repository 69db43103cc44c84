Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Threading
Imports System.Windows.Forms
Imports Xunit
Imports EvteLor

''' <summary>
''' The stand-in server with the sample books, a client data folder for zhangsan (u1001), and the
''' main window and reader running on their own UI thread, as the program runs them.
''' </summary>
Public Class ShelfFixture
    Implements IDisposable

    ''' <summary>
    ''' Each fixture gets its own server and client folders under the temp path, named with a fresh
    ''' GUID, so leftovers from an earlier run are never read back.
    ''' </summary>
    Public ReadOnly ServerDir As String = Path.Combine(Path.GetTempPath(), "shelf-srv-" & System.Guid.NewGuid().ToString("N"))
    Public ReadOnly ClientDir As String = Path.Combine(Path.GetTempPath(), "shelf-cli-" & System.Guid.NewGuid().ToString("N"))
    Public Form As MainFormBeautiful
    Private uiThread As Thread

    Public Sub New()
        Directory.CreateDirectory(ServerDir)
        ' Only users.json is seeded; the server's other data files start missing and are created
        ' as the tests make uploads.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MssvcData", "users.json"), Path.Combine(ServerDir, "users.json"))
        ' Binding port 0 lets the OS pick a free loopback port; the probe is stopped at once so
        ' the server can listen on that same port.
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Mssvc.Server.Start(String.Format("http://127.0.0.1:{0}/mssvc/", port), ServerDir)
        ' The client's URL is the server prefix without its trailing slash.
        Global.EvteLor.My.MySettings.Default.MssvcUrl = String.Format("http://127.0.0.1:{0}/mssvc", port)

        ' The database cleanup runs before GM's paths move to the new ClientDir and before mbp.db3
        ' is copied there.
        DBM.Cleanup()
        GM.dataPath = ClientDir
        GM.userDataPath = Path.Combine(ClientDir, "u1001")
        GM.tempPath = Path.Combine(ClientDir, "temp")
        Directory.CreateDirectory(GM.userDataPath)
        Directory.CreateDirectory(GM.tempPath)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mbp.db3"), Path.Combine(ClientDir, "mbp.db3"))
        GM.CheckEdition()
        ' A key pair is only made when none is stored;
        ' A_key_for_another_machine_does_not_decrypt_the_book swaps PublicKey and puts it back, so
        ' later tests see the same key.
        If Global.EvteLor.My.MySettings.Default.PublicKey = "" Then UM.InitRSAKeysBC()
        ' The user id matches the u1001 folder set as userDataPath above, so downloads land where
        ' the tests look for them.
        GM.currentUser = New User With {.UserId = "u1001"}

        ' Windows left by other test classes stay subscribed to the shared centres; a start has none.
        For Each center As Object In {DownloadCenter.Instance, UnzipCenter.Instance, ImageCacheCenter.Instance}
            ' A VB event's handlers live in a private field named after the event plus "Event";
            ' setting each such field to Nothing drops every subscriber at once.
            For Each ev In center.GetType().GetFields(BindingFlags.NonPublic Or BindingFlags.Instance).Where(Function(x) x.Name.EndsWith("Event"))
                ev.SetValue(center, Nothing)
            Next
        Next
        ' The test thread blocks on ready until the window is built; failure carries a
        ' construction error across threads so it can be rethrown here.
        Dim ready As New ManualResetEvent(False)
        Dim failure As Exception = Nothing
        uiThread = New Thread(Sub()
                                  Try
                                      ' The window's Load adds the mark colours again, as on a start.
                                      MainFormBeautiful.MARKCOLOR.Clear()
                                      MainFormBeautiful.MARKCOLORFORRGB.Clear()
                                      ' The reader window is created before the main window, so
                                      ' GM.theReadForm is already set when the main window is
                                      ' constructed and shown.
                                      GM.theReadForm = New ReadForm()
                                      Form = New MainFormBeautiful()
                                      Form.Show()
                                  Catch ex As Exception
                                      failure = ex
                                  End Try
                                  ready.Set()
                                  ' Application.Run with no form keeps the message loop going
                                  ' until Dispose calls ExitThread; it is skipped after a failure
                                  ' because no window exists.
                                  If failure Is Nothing Then Application.Run()
                              End Sub)
        ' Windows Forms needs an STA thread; IsBackground keeps this thread from holding the test
        ' process open.
        uiThread.SetApartmentState(ApartmentState.STA)
        uiThread.IsBackground = True
        uiThread.Start()
        ready.WaitOne()
        If failure IsNot Nothing Then Throw New InvalidOperationException(failure.ToString())
    End Sub

    ''' <summary>Runs on the UI thread, as a click would.</summary>
    Public Sub Ui(ByVal action As Action)
        ' Invoke blocks until the action has run on the window's thread, and an exception thrown
        ' there surfaces in the calling test.
        Form.Invoke(action)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Ends the UI thread's message loop first, then closes the server's listener.
        Ui(Sub() Application.ExitThread())
        Mssvc.Server.Stop()
    End Sub
End Class

''' <summary>
''' xUnit runs test classes of one collection one after another, which matters here because the
''' server, GM's paths and the shared centres are all static.
''' </summary>
<Collection("Mssvc")>
Public Class BookshelfTests
    Implements IClassFixture(Of ShelfFixture)

    Private ReadOnly f As ShelfFixture

    Public Sub New(fixture As ShelfFixture)
        f = fixture
    End Sub

    ''' <summary>
    ''' Tries a property first, then a field, public or not; a name that is neither makes GetField
    ''' return Nothing and the call fails with a NullReferenceException.
    ''' </summary>
    Private Shared Function Member(ByVal o As Object, ByVal name As String) As Object
        Const flags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance
        Dim p = o.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return p.GetValue(o)
        Return o.GetType().GetField(name, flags).GetValue(o)
    End Function

    ''' <summary>
    ''' Only finds non-public instance methods, such as the panels' OnClick and event handlers.
    ''' </summary>
    Private Shared Function CallPrivate(ByVal o As Object, ByVal name As String, ParamArray args As Object()) As Object
        Return o.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(o, args)
    End Function

    ''' <summary>
    ''' Polls every 50 ms; once the deadline passes the next check fails the test with "timed out"
    ''' (after 20 seconds by default).
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean), Optional ByVal seconds As Integer = 20)
        Dim until = DateTime.Now.AddSeconds(seconds)
        While Not condition()
            Assert.True(DateTime.Now < until, "timed out")
            Thread.Sleep(50)
        End While
    End Sub

    Private Function CloudBooks() As List(Of Book)
        Return CType(Member(f.Form, "cloudBooks"), List(Of Book))
    End Function

    ''' <summary>Clicks the cloud book's download icon in the panel (where OnPaint put it).</summary>
    Private Sub ClickDownload(ByVal bookId As String)
        ' A cloud load still running from the start would make this one return at once.
        WaitFor(Function() Not f.Form.BackgroundWorker_LoadBooks.IsBusy)
        ' Refresh makes the panel paint, which lays out the book slots; the first click lands at
        ' (1, 1) in the panel's corner, before the click on the slot itself.
        f.Ui(Sub()
                 f.Form.LoadCloudBook()
                 Dim panel As NewLocalPanel = Member(f.Form, "_localPanel")
                 panel.Refresh()
                 CallPrivate(panel, "OnClick", New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0))
                 Dim cloud = CType(Member(panel, "_cloudBooks"), List(Of Book))
                 ' The slot is the book's index among the cloud books not yet synced to local,
                 ' since only those get a download icon.
                 Dim slot = cloud.Where(Function(b) Not b.HasSyncedToLocal).ToList().FindIndex(Function(b) b.BookId = bookId)
                 ' Slots run three to a row, 255 px apart across and 240 px apart down. For slot
                 ' 4: x = (4 Mod 3) * 255 + 210 = 465, and y = cloudHeight + (4 \ 3) * 240 + 238 =
                 ' cloudHeight + 478.
                 Dim x = (slot Mod 3) * 255 + 40 + 140 + 30
                 Dim y = CInt(Member(panel, "cloudHeight")) + (slot \ 3) * 240 + 30 + 38 + 140 + 30
                 CallPrivate(panel, "OnClick", New MouseEventArgs(MouseButtons.Left, 1, x, y, 0))
             End Sub)
    End Sub

    ''' <summary>The book is on the local shelf with its first free chapter downloaded and unzipped.</summary>
    Private Sub Downloaded(ByVal bookId As String, ByVal firstChapter As String)
        ' The download is only clicked when the book is missing or its MetaFlag is not "Y", so
        ' tests running after the first reuse the book already on the shelf.
        If Book.GetById(bookId) Is Nothing OrElse Book.GetById(bookId).MetaFlag <> "Y" Then ClickDownload(bookId)
        WaitFor(Function()
                    Dim c = Chapter.GetById(firstChapter)
                    ' The shelf check uses a Book that carries only the id; the book must also
                    ' have its first chapter Ready with s1.html unzipped on disk.
                    Return Book.ListLocal().Contains(New Book With {.BookId = bookId}) AndAlso c IsNot Nothing AndAlso c.Status = Chapter.ChapterStatus.Ready AndAlso
                        File.Exists(Path.Combine(GM.userDataPath, bookId, firstChapter, "s1.html"))
                End Function)
        Thread.Sleep(200)
    End Sub

    ''' <summary>
    ''' Filled by OnProgress with each META_INF DownloadedLength reported while a handler is
    ''' attached; cleared by the tests before use.
    ''' </summary>
    Private ReadOnly progress As New List(Of Long)
    ''' <summary>
    ''' Stays -1 until a TotalLengthDetected report arrives; it then holds the length the task had
    ''' already downloaded at that point.
    ''' </summary>
    Private resumedFrom As Long = -1
    Private unzipFailed As Boolean

    ''' <summary>
    ''' ByRef matches the signature of DownloadStatusChangeEvent.
    ''' </summary>
    Private Sub OnProgress(sender As Object, ByRef t As DownloadTaskInfo)
        If t.Status = DownloadTaskInfo.StatusCode.DownloadedLengthChanged AndAlso t.TaskType = DownloadTaskInfo.EnumTaskType.META_INF Then progress.Add(t.DownloadedLength)
        If t.Status = DownloadTaskInfo.StatusCode.TotalLengthDetected Then resumedFrom = t.DownloadedLength
    End Sub

    ''' <summary>
    ''' The one task CancelOnInit cancels, compared by reference; cancelSent records that the cancel
    ''' was issued.
    ''' </summary>
    Private cancelled As DownloadTaskInfo
    Private cancelSent As Boolean

    ''' <summary>Cancels the task when it reports Init, as a click on its pause would.</summary>
    Private Sub CancelOnInit(sender As Object, ByRef t As DownloadTaskInfo)
        If t Is cancelled AndAlso t.Status = DownloadTaskInfo.StatusCode.Init Then
            DownloadCenter.Instance.CancelTask(t.TaskType, t.ChapterId)
            cancelSent = True
        End If
    End Sub

    ''' <summary>
    ''' Only a failed unzip of b1002 is recorded, so unzip events for other books do not set the
    ''' flag.
    ''' </summary>
    Private Sub OnUnzip(sender As Object, t As UnzipTaskInfo)
        If t.BookId = "b1002" AndAlso t.Status = UnzipTaskInfo.TaskStatus.Fail Then unzipFailed = True
    End Sub

    <Fact>
    Public Sub Cloud_shelf_lists_the_users_books_and_the_local_shelf_the_downloaded_ones()
        Downloaded("b1002", "c2001")
        ' The local-shelf button reloads the books on a background worker, which the test waits
        ' out before reading the lists.
        f.Ui(Sub() f.Form.MyLocalButton.PerformClick())
        Dim panel As NewLocalPanel = Member(f.Form, "_localPanel")
        WaitFor(Function() Not f.Form.BackgroundWorker_LoadBooks.IsBusy)
        ' Ids are sorted before comparing, so the order the cloud list comes back in does not
        ' matter.
        Assert.Equal(New String() {"b1001", "b1002"}, CloudBooks().Select(Function(b) b.BookId).OrderBy(Function(id) id).ToArray())
        Dim plants = CloudBooks().First(Function(b) b.BookId = "b1001")
        ' The author is compared with its two trailing spaces, as the book data gives it.
        Assert.Equal("Wang Fang  ", plants.Author)
        Assert.Equal("Sample Press", plants.Press)
        Assert.EndsWith("/packages/b1001/cover.png", plants.CoverImageURL)
        Assert.Contains(New Book With {.BookId = "b1002"}, CType(Member(panel, "_books"), List(Of Book)))
        Assert.Equal("Li Ming  ", Book.GetById("b1002").Author)
    End Sub

    <Fact>
    Public Sub Downloading_a_cloud_book_shows_its_progress_and_brings_its_catalogue_and_free_chapter()
        ' Removing b1001 from the database and disk makes Downloaded click its download again, so
        ' this test sees a real download and its progress events.
        If Book.GetById("b1001") IsNot Nothing Then
            Book.DeleteById("b1001")
            UM.DeleteDirectory(Path.Combine(GM.userDataPath, "b1001"))
        End If
        progress.Clear()
        AddHandler DownloadCenter.Instance.DownloadStatusChangeEvent, AddressOf OnProgress
        Try
            Downloaded("b1001", "c1001")
        Finally
            RemoveHandler DownloadCenter.Instance.DownloadStatusChangeEvent, AddressOf OnProgress
        End Try
        Dim entry = CloudBooks().First(Function(b) b.BookId = "b1001")
        Assert.NotEmpty(progress)
        Assert.Equal(entry.MetaFileLength, entry.MetaFileDownloadedLength)
        Assert.Equal(New String() {"c1001", "c1002", "c1003"}, Chapter.ListByBookId("b1001").Select(Function(c) c.ChapterId).ToArray())
        ' The book is expected to have four rows in T_FILE.
        Assert.Equal(4, DBM.DBQueryV(DBM.GetConnection("DS_MBP"), "SELECT * FROM T_FILE WHERE BOOK_ID = ?", "b1001").Count)
        Dim local = Book.GetById("b1001")
        Assert.Contains("A seed holds a tiny plant", local.GetFileAsString("/c1001/s1.html"))
        ' Only the first free chapter comes with the book; the paid one is not fetched.
        Assert.Equal(Chapter.ChapterStatus.DataInit, Chapter.GetById("c1002").Status)
        Assert.False(Directory.Exists(Path.Combine(GM.userDataPath, "b1001", "c1003")))
    End Sub

    <Fact>
    Public Sub Opening_a_downloaded_book_shows_its_catalogue_and_a_free_chapter_downloads_from_it()
        Downloaded("b1001", "c1001")
        ' Calls the open handler as the main window's own event would, with the form as sender and
        ' the book id.
        f.Ui(Sub() CallPrivate(f.Form, "OnLocalBookOpenEvent", f.Form, "b1001"))
        Dim reader = GM.theReadForm
        Dim shown = CType(Member(reader._chapterPanel, "_chapter"), List(Of Chapter))
        Assert.Equal(New String() {"Seeds", "Roots", "Leaves"}, shown.Select(Function(c) c.Title).ToArray())
        Assert.True(reader.Visible)

        ' Calls the chapter panel's download handler with the id of the free chapter Roots
        ' (c1002).
        f.Ui(Sub() CallPrivate(reader, "DownloadButtonOnClick", reader._chapterPanel, "c1002"))
        Dim roots = CType(Member(reader, "chaptersMap"), IDictionary(Of String, Chapter))("c1002")
        ' The chapter counts as done only once it is Ready and its unzip has finished.
        WaitFor(Function() roots.Status = Chapter.ChapterStatus.Ready AndAlso Not roots.IsUnzipping)
        Assert.Contains("Roots grow down", reader.currentBook.GetFileAsString("/c1002/s1.html"))
        Assert.Equal(Chapter.ChapterStatus.Ready, Chapter.GetById("c1002").Status)
    End Sub

    <Fact>
    Public Sub A_chapter_another_local_user_has_is_copied_not_downloaded()
        Downloaded("b1001", "c1001")
        ' Another user of this machine has a Roots chapter in the data folder's folder of that user id.
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), "INSERT INTO T_USER (UUID) VALUES (?)", "u1002")
        Dim other = Directory.CreateDirectory(Path.Combine(GM.dataPath, "u1002", "b1001", "c1002")).FullName
        ' The folder takes c1001's pages under the name c1002, so the test checks only that
        ' s1.html appears and that no c1002.zip was fetched.
        For Each page In Directory.GetFiles(Path.Combine(GM.userDataPath, "b1001", "c1001"))
            File.Copy(page, Path.Combine(other, Path.GetFileName(page)))
        Next
        f.Ui(Sub() CallPrivate(f.Form, "OnLocalBookOpenEvent", f.Form, "b1001"))
        Dim reader = GM.theReadForm
        f.Ui(Sub() CallPrivate(reader, "DownloadButtonOnClick", reader._chapterPanel, "c1002"))
        Dim roots = CType(Member(reader, "chaptersMap"), IDictionary(Of String, Chapter))("c1002")
        WaitFor(Function() roots.Status = Chapter.ChapterStatus.Ready AndAlso Not roots.IsUnzipping)
        Assert.True(File.Exists(Path.Combine(GM.userDataPath, "b1001", "c1002", "s1.html")))
        Assert.False(File.Exists(Path.Combine(GM.userDataPath, "b1001", "c1002.zip")))
    End Sub

    <Fact>
    Public Sub A_paid_chapter_is_refused_until_billing_records_the_book_as_paid()
        Downloaded("b1001", "c1001")
        ' The second item of the pay-status result lists the paid chapters this user may read; it
        ' is empty before any order exists.
        Assert.Empty(MssvcClient.CheckBookPayStatus("b1001").Result(1))
        Assert.Equal("N", Chapter.GetById("c1003").FreeFlag)
        Assert.Null(MssvcClient.GetChapterInfo("c1003").Result)
        ' c1003's URL is built from c1002's by swapping the id, because the server gives no
        ' chapter info for the unpaid chapter.
        Dim url = MssvcClient.GetChapterInfo("c1002").Result.DataFileUrl.Replace("c1002", "c1003")
        Dim refused = Assert.Throws(Of WebException)(Sub() WebRequest.Create(url).GetResponse())
        Assert.Equal(HttpStatusCode.Forbidden, CType(refused.Response, HttpWebResponse).StatusCode)

        ' An order with status "2" for u1001 and b1001 makes the server treat the book as paid;
        ' the finally block deletes the file so later tests see it unpaid again.
        File.WriteAllText(Path.Combine(f.ServerDir, "billing.json"), "{""orders"":{""1"":{""user_id"":""u1001"",""book_id"":""b1001"",""order_status"":""2""}}}")
        Try
            Assert.Equal("c1003.zip", MssvcClient.GetChapterInfo("c1003").Result.ZipFileName)
            Assert.Equal(New String() {"c1003"}, MssvcClient.CheckBookPayStatus("b1001").Result(1).ToArray())
        Finally
            File.Delete(Path.Combine(f.ServerDir, "billing.json"))
        End Try
    End Sub

    <Fact>
    Public Sub A_paused_chapter_resumes_from_its_cached_bytes_with_Range()
        Downloaded("b1001", "c1001")
        Dim info = MssvcClient.GetChapterInfo("c1001").Result
        Dim whole = New WebClient().DownloadData(info.DataFileUrl)
        Dim cache = Path.Combine(GM.tempPath, "c1001.zip")
        ' Writes the first half of the zip into the temp cache under the chapter's name. For a
        ' 1001-byte zip, 1001 \ 2 = 500 bytes are cached, and the download should report 500 as
        ' already downloaded.
        File.WriteAllBytes(cache, whole.Take(whole.Length \ 2).ToArray())
        ' The target sits in its own folder, so the full file there can only come from this task.
        Dim target = Path.Combine(GM.tempPath, "resumed", "c1001.zip")
        Dim task As New DownloadTaskInfo With {.BookId = "b1001", .ChapterId = "c1001", .TaskType = DownloadTaskInfo.EnumTaskType.ClazzCourseFile,
            .FileUrlString = info.DataFileUrl, .TargetFileName = target}
        progress.Clear()
        AddHandler DownloadCenter.Instance.DownloadStatusChangeEvent, AddressOf OnProgress
        Try
            DownloadCenter.Instance.AddTask(task)
            WaitFor(Function() task.Status = DownloadTaskInfo.StatusCode.OK AndAlso File.Exists(target))
        Finally
            RemoveHandler DownloadCenter.Instance.DownloadStatusChangeEvent, AddressOf OnProgress
        End Try
        ' The first bytes reported are the cached half: the server sent only the rest.
        Assert.Equal(CLng(whole.Length \ 2), resumedFrom)
        Assert.Equal(whole, File.ReadAllBytes(target))

        ' A cancel made while the task reports Init ends it Cancelled, with nothing moved in place.
        cancelled = New DownloadTaskInfo With {.BookId = "b1001", .ChapterId = "c1001", .TaskType = DownloadTaskInfo.EnumTaskType.ClazzCourseFile,
            .FileUrlString = info.DataFileUrl, .TargetFileName = Path.Combine(GM.tempPath, "cancelled", "c1001.zip")}
        AddHandler DownloadCenter.Instance.DownloadStatusChangeEvent, AddressOf CancelOnInit
        Try
            DownloadCenter.Instance.AddTask(cancelled)
            ' Until OK, or until its worker is done with it.
            Dim running = CType(Member(DownloadCenter.Instance, "_downloadingTasks"), IList)
            ' Ending on OK stops the wait early so the next assertion fails quickly; otherwise the
            ' wait ends once the cancel was sent and the worker has taken the task out of
            ' _downloadingTasks.
            WaitFor(Function() cancelled.Status = DownloadTaskInfo.StatusCode.OK OrElse (cancelSent AndAlso Not running.Contains(cancelled)))
        Finally
            RemoveHandler DownloadCenter.Instance.DownloadStatusChangeEvent, AddressOf CancelOnInit
        End Try
        Assert.Equal(DownloadTaskInfo.StatusCode.Cancelled, cancelled.Status)
        Assert.False(File.Exists(cancelled.TargetFileName))
    End Sub

    <Fact>
    Public Sub A_failed_download_removes_the_temporary_book()
        ' Replaces b1002's package with a folder whose META-INF.zip is plain text, so the download
        ' succeeds but the unzip fails.
        UM.DeleteDirectory(Path.Combine(f.ServerDir, "packages", "b1002"))
        If Book.GetById("b1002") IsNot Nothing Then Book.DeleteById("b1002")
        Directory.CreateDirectory(Path.Combine(f.ServerDir, "packages", "b1002"))
        File.WriteAllText(Path.Combine(f.ServerDir, "packages", "b1002", "META-INF.zip"), "not a zip")
        unzipFailed = False
        AddHandler UnzipCenter.Instance.UnzipTaskStatusChangeEvent, AddressOf OnUnzip
        Try
            ClickDownload("b1002")
            WaitFor(Function() unzipFailed)
            Assert.Null(Book.GetById("b1002"))
            ' After the failure the cloud entry must no longer be marked as downloading.
            Assert.False(CloudBooks().First(Function(b) b.BookId = "b1002").IsDownloading)
        Finally
            ' Deleting the broken package and any client folder lets later tests download b1002
            ' normally.
            UM.DeleteDirectory(Path.Combine(f.ServerDir, "packages", "b1002"))
            RemoveHandler UnzipCenter.Instance.UnzipTaskStatusChangeEvent, AddressOf OnUnzip
            UM.DeleteDirectory(Path.Combine(GM.userDataPath, "b1002"))
        End Try
    End Sub

    <Fact>
    Public Sub A_key_for_another_machine_does_not_decrypt_the_book()
        Downloaded("b1001", "c1001")
        Dim mine = Global.EvteLor.My.MySettings.Default.PublicKey
        Dim foreign As String
        ' A 1024-bit key exported with ToXmlString(False) holds only the public part, so the
        ' server wraps the book key for a key pair this machine does not hold.
        Using other As New RSACryptoServiceProvider(1024)
            Global.EvteLor.My.MySettings.Default.PublicKey = other.ToXmlString(False)
            foreign = MssvcClient.RequestBookKey("b1001").Result
        End Using
        ' The real public key goes back before the assertions, so a failing assertion cannot leave
        ' the foreign key set for later tests.
        Global.EvteLor.My.MySettings.Default.PublicKey = mine
        Dim stolen = Book.GetById("b1001")
        stolen.EncryptKey = foreign
        Assert.ThrowsAny(Of Exception)(Sub() Chapter.CreateFromXMLContent(stolen.GetFileAsString("META-INF/mibook.xml")))
        ' A Book read again from the database still carries its own key and decrypts the
        ' catalogue, whose chapters hold four sections in all.
        Assert.Equal(4, Chapter.CreateFromXMLContent(Book.GetById("b1001").GetFileAsString("META-INF/mibook.xml")).Sum(Function(c) c.Sections.Count))
    End Sub

    <Fact>
    Public Sub Deleting_a_book_removes_it_from_the_shelf_and_releases_it_on_the_server()
        Downloaded("b1002", "c2001")
        ' The server's bindings.json lists the book once it has been downloaded, and deleting the
        ' book must remove it from that list.
        Assert.Contains("b1002", File.ReadAllText(Path.Combine(f.ServerDir, "bindings.json")))
        Dim panel As NewLocalPanel = Member(f.Form, "_localPanel")
        ' The pointer rests on the book's cover while DeleteBook takes it off the panel, and a
        ' double-click there then opens nothing.
        f.Ui(Sub()
                 f.Form.MyLocalButton.PerformClick()
                 ' (150, 168) lies on the first local cover; the move comes before RemoveBook and
                 ' the double-click after it, so the double-click must find nothing to open.
                 CallPrivate(panel, "NewLocalPanel_MouseMove", panel, New MouseEventArgs(MouseButtons.None, 0, 150, 168, 0))
                 panel.RemoveBook("b1002")
                 CallPrivate(panel, "NewLocalPanel_DoubleClick", panel, New MouseEventArgs(MouseButtons.Left, 2, 150, 168, 0))
                 ' The delete worker takes the book id and removes it from the database, the disk
                 ' and the server binding.
                 f.Form.DeleteBookWorker.RunWorkerAsync("b1002")
             End Sub)
        WaitFor(Function() Not f.Form.DeleteBookWorker.IsBusy AndAlso Not CType(Member(f.Form, "localBooks"), List(Of Book)).Any(Function(b) b.BookId = "b1002"))
        Assert.Null(Book.GetById("b1002"))
        Assert.False(Directory.Exists(Path.Combine(GM.userDataPath, "b1002")))
        Assert.DoesNotContain("b1002", File.ReadAllText(Path.Combine(f.ServerDir, "bindings.json")))
    End Sub

    <Fact>
    Public Sub Search_narrows_the_shelf_by_title_author_or_press()
        ' Clearing the search first and waiting out the reload gives every query the same full
        ' shelf to narrow.
        f.Ui(Sub() f.Form.RText_Search.Text = "")
        WaitFor(Function() Not f.Form.BackgroundWorker_LoadBooks.IsBusy)
        Dim panel As NewLocalPanel = Member(f.Form, "_localPanel")
        ' The three queries match b1002's title, author and press in turn; each must show b1002
        ' and no other book, local or cloud.
        For Each q In {"Simple", "Li Ming", "Demo Education"}
            f.Ui(Sub() f.Form.RText_Search.Text = q)
            Dim shown = CType(Member(panel, "_books"), List(Of Book)).Concat(CType(Member(panel, "_cloudBooks"), List(Of Book)))
            Assert.True(shown.All(Function(b) b.BookId = "b1002"), q)
            Assert.Contains(New Book With {.BookId = "b1002"}, shown)
        Next
        ' A query that matches nothing leaves the cloud list empty.
        f.Ui(Sub() f.Form.RText_Search.Text = "no such book")
        Assert.Empty(CType(Member(panel, "_cloudBooks"), List(Of Book)))
    End Sub
End Class
