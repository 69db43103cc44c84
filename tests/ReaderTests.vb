Imports System.IO
Imports System.Net
Imports System.Reflection
Imports System.Security.Cryptography
Imports System.Text
Imports System.Windows.Forms
Imports Awesomium.Core
Imports Xunit
Imports EvteLor

''' <summary>
''' A downloaded book in a temp data folder, laid out as the shelf leaves it: rows in mbp.db3, the
''' book's META-INF/text-content.db with T_FILE and T_PAGE, and pages AES-encrypted with the key kept
''' RSA-encrypted in T_BOOK. The program's page server (MIFileModule on the Griffin replacement) runs.
''' </summary>
Public Class ReaderBook
    ''' <summary>
    ''' Every URL, table row and path below uses this id.
    ''' </summary>
    Public Const BookId As String = "RB1"
    ''' <summary>
    ''' One folder for the whole fixture, which xUnit shares across all the tests in ReaderTests.
    ''' </summary>
    Public ReadOnly DataDir As String = Path.Combine(Path.GetTempPath(), "reader-test-" & System.Guid.NewGuid().ToString("N"))

    Public Sub New()
        Directory.CreateDirectory(DataDir)
        GM.dataPath = DataDir
        ' The book's files go under the user folder, in u1\RB1, while mbp.db3 stays at the data
        ' root.
        GM.userDataPath = Path.Combine(DataDir, "u1")
        GM.tempPath = Path.Combine(DataDir, "temp")
        Directory.CreateDirectory(GM.tempPath)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "mbp.db3"), Path.Combine(DataDir, "mbp.db3"))
        DBM.CloseContent(DBM.DS_MBP)
        GM.CheckEdition()
        ' RSA keys are made only when none are set, and they must exist before RSAEncrypt runs
        ' below.
        If String.IsNullOrEmpty(Global.EvteLor.My.MySettings.Default.PublicKey) Then UM.InitRSAKeysBC()
        GM.currentUser = New User With {.UserId = "u1"}

        Dim db = DBM.GetConnection(DBM.DS_MBP)
        ' ENCRYPT_KEY holds the RSA-encrypted "k-reader". Encrypt derives the AES key for the page
        ' files from the same string, so a reader that recovers the key can decrypt the pages.
        DBM.DBUpdateV(db, "INSERT INTO T_BOOK(BOOK_ID, TITLE, PAY_FLAG, ENCRYPT_KEY, FORMAT_VERSION) VALUES(?, ?, 'Y', ?, 2)", BookId, "生物", UM.RSAEncrypt("k-reader"))
        DBM.DBUpdateV(db, "INSERT INTO T_CHAPTER(BOOK_ID, CHAPTER_ID, ITEM_ORDER, TITLE, FREE_FLAG, STATUS, TYPE) VALUES(?, 'C1', 1, '第一章', 'Y', 6, 'P')", BookId)
        Dim bookDir = Path.Combine(GM.userDataPath, BookId)
        Directory.CreateDirectory(Path.Combine(bookDir, "META-INF"))
        ' The lower-case c1 folder matches the /c1/... URLs the sections are stored under.
        Directory.CreateDirectory(Path.Combine(bookDir, "c1"))
        Using pages As New System.Data.SQLite.SQLiteConnection("Data Source=" & Path.Combine(bookDir, "META-INF", "text-content.db"))
            pages.Open()
            DBM.DBUpdate(pages, "CREATE TABLE T_FILE (CHAPTER_ID TEXT, SECTION_ID TEXT, FILE_ID TEXT, FILE_URL TEXT, TITLE TEXT, TEXT_CONTENT TEXT)")
            DBM.DBUpdate(pages, "CREATE TABLE T_PAGE (PAGE_NO INTEGER, FILE_ID TEXT)")
            ' Both texts contain "光合作用", F1's once and F2's twice. This is why the search finds 2
            ' files and reports 2 results for F2.
            For Each p In {New With {.S = "S1", .F = "F1", .Title = "光合作用", .Text = "第一节 光合作用的发现"},
                           New With {.S = "S2", .F = "F2", .Title = "叶绿体", .Text = "叶绿体是光合作用的场所，光合作用放出氧气"}}
                Dim url = "/c1/" & p.S.ToLower() & ".html"
                ' ITEM_ORDER is taken from the section id: "S2".Substring(1) gives "2".
                DBM.DBUpdateV(db, "INSERT INTO T_SECTION(BOOK_ID, CHAPTER_ID, SECTION_ID, TITLE, FILE_URL, ITEM_ORDER) VALUES(?, 'C1', ?, ?, ?, ?)", BookId, p.S, p.Title, url, p.S.Substring(1))
                DBM.DBUpdateV(db, "INSERT INTO T_FILE(BOOK_ID, CHAPTER_ID, SECTION_ID, FILE_ID, FILE_URL, TITLE, TEXT_CONTENT) VALUES(?, 'C1', ?, ?, ?, ?, ?)", BookId, p.S, p.F, url, p.Title, p.Text)
                ' The same file rows also go into the book's own text-content.db, which has no
                ' BOOK_ID column.
                DBM.DBUpdateV(pages, "INSERT INTO T_FILE VALUES('C1', ?, ?, ?, ?, ?)", p.S, p.F, url, p.Title, p.Text)
                ' Each page is a single paragraph with id "p_1", holding the section's text.
                Encrypt(Path.Combine(bookDir, "c1", p.S.ToLower() & ".html"), "<html><body><p id=""p_1"">" & p.Text & "</p></body></html>")
            Next
            ' Page 1 belongs to F1 and pages 2 and 3 to F2, so the slider shows "n / 3".
            DBM.DBUpdate(pages, "INSERT INTO T_PAGE VALUES(1, 'F1'), (2, 'F2'), (3, 'F2')")
        End Using
        ' The page server is started only after the book's files and tables are in place.
        GM.StartHttpServer()
    End Sub

    Private Shared Sub Encrypt(file As String, text As String)
        ' The key is the 16-byte MD5 hash of "k-reader" and the IV is the random one Aes.Create
        ' made. Aes.Create's defaults are CBC mode with PKCS7 padding.
        Using aes As Aes = Aes.Create(), md = MD5.Create(), enc = aes.CreateEncryptor(md.ComputeHash(Encoding.UTF8.GetBytes("k-reader")), aes.IV)
            Dim data = Encoding.UTF8.GetBytes(text)
            ' The file is the 16-byte IV followed by the ciphertext.
            IO.File.WriteAllBytes(file, aes.IV.Concat(enc.TransformFinalBlock(data, 0, data.Length)).ToArray())
        End Using
    End Sub
End Class

''' <summary>The reader window on that book, driven through its own controls and handlers.</summary>
Public Class ReaderTests
    Implements IClassFixture(Of ReaderBook), IDisposable

    Private ReadOnly form As ReadForm

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test gets a new main window and reader
    ''' on the shared book.
    ''' </summary>
    Public Sub New(fixture As ReaderBook)
        ' A failure in a window's own handler fails the test rather than waiting on an error dialog.
        Application.SetUnhandledExceptionMode(UnhandledExceptionMode.ThrowException)
        ' As the shelf opens a book: the main window keeps it, then shows the reader and reads it.
        GM.theMainFormBeautiful = New MainFormBeautiful() With {.OpenBook = Book.GetById(ReaderBook.BookId)}
        form = New ReadForm()
        GM.theReadForm = form
        form.Show()
        form.ReadBook(ReaderBook.BookId)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The reader is disposed before the main window that was holding its book.
        form.Dispose()
        GM.theMainFormBeautiful.Dispose()
    End Sub

    Private Shared Function Member(target As Object, name As String) As Object
        Dim flags = BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public
        Dim p = target.GetType().GetProperty(name, flags)
        If p IsNot Nothing Then Return p.GetValue(target)
        Return target.GetType().GetField(name, flags).GetValue(target)
    End Function

    ''' <summary>
    ''' Unlike Member's lookup, public methods are found here too.
    ''' </summary>
    Private Shared Sub Run(target As Object, name As String, ParamArray args As Object())
        target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).Invoke(target, args)
    End Sub

    ''' <summary>What a user's click or double-click on the control raises.</summary>
    Private Shared Sub Raise(c As Control, handler As String, Optional e As EventArgs = Nothing)
        ' When no event args are given, EventArgs.Empty is passed.
        GetType(Control).GetMethod(handler, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(c, {If(e, EventArgs.Empty)})
    End Sub

    ''' <summary>
    ''' This polls every 10 ms for up to 10 seconds while pumping messages, and then asserts, so a
    ''' timeout fails the test.
    ''' </summary>
    Private Shared Sub WaitFor(done As Func(Of Boolean))
        Dim until = DateTime.Now.AddSeconds(10)
        While Not done() AndAlso DateTime.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        End While
        Assert.True(done())
    End Sub

    Private Function Browser() As Awesomium.Windows.Forms.WebControl
        Return form.TheWebControl
    End Function

    ''' <summary>
    ''' Error statuses come back as values from the WebException's response. A failure with no
    ''' response, such as a refused connection, still throws.
    ''' </summary>
    Private Shared Function Fetch(url As String) As HttpStatusCode
        Try
            Using response = CType(WebRequest.CreateHttp(url).GetResponse(), HttpWebResponse)
                Return response.StatusCode
            End Using
        Catch ex As WebException When ex.Response IsNot Nothing
            Return CType(ex.Response, HttpWebResponse).StatusCode
        End Try
    End Function

    <Fact>
    Public Sub Opening_a_section_shows_its_decrypted_page_and_keeps_the_reading_time()
        ' A start time three minutes back gives the reader a reading session to record when the
        ' section opens.
        form.startReadTime = DateTime.Now.AddMinutes(-3).ToString()
        Dim ready = False
        AddHandler Browser().DocumentReady, Sub(s, e) ready = True
        ' The arguments are the chapter panel, then chapter id, page URL, title and section id.
        Run(form, "SectionTitleOnClick", form._chapterPanel, "C1", "/c1/s1.html", "光合作用", "S1")

        WaitFor(Function() ready)
        Dim source = Browser().Source.ToString()
        ' The page URL carries the user, the book and a signature in its query.
        Assert.StartsWith(GM.theServerPrefix & "/RB1/c1/s1.html?userId=u1&bookId=RB1&signature=", source)
        Using client As New WebClient With {.Encoding = Encoding.UTF8}
            ' The server returns the decrypted HTML, not the stored IV and ciphertext.
            Assert.Contains("第一节 光合作用的发现", client.DownloadString(source))
        End Using
        Assert.Equal("1 / 3", form.BarValueLabel.Text)
        Dim times = DBM.DBQueryV(DBM.GetConnection(DBM.DS_MBP), "SELECT * FROM T_READ_TIME WHERE BOOK_ID=?", ReaderBook.BookId)
        Assert.Single(times)
        ' The session is written to T_READ_TIME as one row and the start time is cleared.
        Assert.Null(form.startReadTime)
    End Sub

    <Fact>
    Public Sub The_page_server_refuses_a_bad_or_missing_signature_and_serves_the_map_view()
        Dim page = GM.theServerPrefix & "/RB1/c1/s2.html?userId=u1&bookId=RB1"
        Dim signed = form.AddSignature(page)
        Assert.Equal(HttpStatusCode.OK, Fetch(signed))
        Assert.Equal(HttpStatusCode.NotFound, Fetch(page))
        ' A signature made for one query is refused once bookId is changed to RB2.
        Assert.Equal(HttpStatusCode.NotFound, Fetch(form.AddSignature(page).Replace("bookId=RB1", "bookId=RB2")))
        ' A signed URL for a file that does not exist still gets 404.
        Assert.Equal(HttpStatusCode.NotFound, Fetch(form.AddSignature(GM.theServerPrefix & "/RB1/c1/none.html")))
        Using client As New WebClient With {.Encoding = Encoding.UTF8}
            Dim map = client.DownloadString(form.AddSignature(GM.theServerPrefix & "/RB1/location?lat=30.5&lng=114.3&title=Lab&androidZoomLevel=12"))
            Assert.Contains("location.search", map)
        End Using
    End Sub

    <Fact>
    Public Sub Slider_and_next_button_move_to_their_pages_and_zoom_steps_in_and_out()
        ' Page "2" belongs to F2, so s2.html opens at the anchor "#p_2".
        Run(form, "TrackBarOnClick", form.trackBar, "2")
        Assert.Contains("/RB1/c1/s2.html?", Browser().Source.ToString())
        Assert.EndsWith("#p_2", Browser().Source.ToString())
        Assert.Equal("2 / 3", form.BarValueLabel.Text)

        ' Dragging the thumb to the left end gives the slider's Minimum, page 1. MouseDown tests the
        ' screen pointer, and moving that makes Mono's X11 driver hang now and then: the press on the
        ' thumb, 5 px into it, is set as MouseDown sets it.
        Dim pressed = Sub(field As String, value As Object) GetType(CustomControls.TrackBar).GetField(field, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(form.trackBar, value)
        ' These fields are set to what MouseDown would leave after a press 5 px into the thumb.
        pressed("moThumbDown", True)
        pressed("nClickPoint", 5)
        ' The thumb moves to x 200 and then to x 0, so the release at the left end gives page 1.
        For Each x In {200, 0}
            Raise(form.trackBar, "OnMouseMove", New MouseEventArgs(MouseButtons.Left, 0, x, 5, 0))
        Next
        Raise(form.trackBar, "OnMouseUp", New MouseEventArgs(MouseButtons.Left, 1, 0, 5, 0))
        Assert.Equal("1 / 3", form.BarValueLabel.Text)
        Assert.EndsWith("#p_1", Browser().Source.ToString())

        ' As the page's neighbours set it once it is ready.
        form.NextBtn.Tag = GM.theServerPrefix & "/RB1/c1/s1.html?sectionId=S1"
        form.NextBtn.AccessibleDescription = "F1"
        Raise(form.NextBtn, "OnClick")
        Assert.Contains("/RB1/c1/s1.html?sectionId=S1&userId=u1", Browser().Source.ToString())
        Assert.Equal("1 / 3", form.BarValueLabel.Text)

        Dim zoom = Browser().Zoom
        Raise(form.ZoomInBtn, "OnClick")
        ' After one zoom-in, zoom-out becomes enabled, and one step out returns exactly to the
        ' starting zoom.
        Assert.True(Browser().Zoom > zoom)
        Assert.True(form.ZoomOutBtn.Enabled)
        Raise(form.ZoomOutBtn, "OnClick")
        Assert.Equal(zoom, Browser().Zoom)
    End Sub

    <Fact>
    Public Sub A_search_is_kept_in_the_history_run_again_from_it_and_followed_into_another_file()
        Dim head = CType(Member(form, "_headSearchPanel"), MySearchHeadPanel)
        Dim results = CType(Member(form, "_SearchPanel"), MySearchPanel)
        Dim box = CType(Member(head, "SearchText"), RichTextBox)
        ' The first click on the search button opens the search panel.
        Raise(form.SearchBtn, "OnClick")
        box.Text = "光合作用"
        head.Search_Click()
        Dim found = CType(Member(results, "_searchList"), IList(Of IDictionary(Of String, Object)))
        Assert.Equal(2, found.Count)
        ' F2's text holds the word twice, so its row reports 2 results.
        Assert.Equal("中找到 2 个结果", found.Single(Function(r) r("FILE_ID").ToString = "F2")("SEARCH_COUNT"))
        ' With no match on the page itself, the other files' rows are still drawn.
        Using bmp As New Drawing.Bitmap(results.Width, results.Height)
            results.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height))
            ' This checks that some pixel in the band from y 80 to 99 and x 20 to 319 differs from
            ' the background.
            Assert.True(Enumerable.Range(80, 20).Any(Function(y) Enumerable.Range(20, 300).Any(Function(x) bmp.GetPixel(x, y).ToArgb() <> results.BackColor.ToArgb())))
        End Using
        head.Search_Click()
        ' Searching the same word a second time adds no second history row.
        Assert.Single(DBM.DBQueryV(DBM.GetConnection(DBM.DS_MBP), "SELECT * FROM T_SEARCH WHERE BOOK_ID=?", ReaderBook.BookId))

        ' Closing and opening the panel lists the history; a double-click on its first row searches again.
        Raise(form.SearchBtn, "OnClick")
        Raise(form.SearchBtn, "OnClick")
        box.Text = ""
        ' y 85 is the first history row. Its double-click puts the word back in the emptied box
        ' and searches again.
        Raise(results, "OnDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 30, 85, 0))
        Assert.Equal("光合作用", box.Text)
        found = CType(Member(results, "_searchList"), IList(Of IDictionary(Of String, Object)))
        Assert.Equal(2, found.Count)

        ' The second "more results" row opens the other file; once its page reports ready the
        ' search runs again there.
        Raise(results, "OnDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 30, 145, 0))
        Assert.Contains("/RB1/c1/s2.html?", Browser().Source.ToString())
        Assert.Equal("C1", results.tmpChapter.ChapterId)
        box.Text = ""
        ' The readiness ping is fetched off the UI thread, so WaitFor can keep pumping messages
        ' while the request is handled.
        Dim ping = Threading.Tasks.Task.Run(Function() Fetch(form.AddSignature(GM.theServerPrefix & "/RB1/c1/pageDidPrepared/dummy.png")))
        WaitFor(Function() box.Text = "光合作用")
        ' This bounds the wait for the ping after the box has been filled.
        ping.Wait(5000)

        ' A found file titled with "&" and a span sized in pt is drawn.
        DBM.DBUpdateV(DBM.GetConnection(DBM.DS_MBP), "INSERT INTO T_FILE(BOOK_ID, CHAPTER_ID, SECTION_ID, FILE_ID, FILE_URL, TITLE, TEXT_CONTENT) VALUES(?, 'C1', 'S2', 'F9', '/c1/s2.html', ?, '光合作用')",
                      ReaderBook.BookId, "<span style='font-size:12pt'>Q&A</span> Q&A")
        head.Search_Click()
        Using bmp As New Drawing.Bitmap(results.Width, results.Height)
            results.DrawToBitmap(bmp, New Drawing.Rectangle(0, 0, bmp.Width, bmp.Height))
        End Using
    End Sub

    <Fact>
    Public Sub The_wheel_over_a_note_list_moves_its_bar_with_it()
        ' Six notes on one mark, as a click on it in the page opens them: more than the list shows.
        Dim ids = Enumerable.Range(1, 6).Select(Function(i) "w" & i).ToArray()
        For Each id In ids
            ' The notes need only what the list reads; they carry no colour, position or content.
            Dim n As New Note With {.MarkId = id, .NoteType = "N", .SelectionContent = "光合作用", .UserUuid = "u1", .BookUuid = ReaderBook.BookId,
                .ChapterUuid = "C1", .SectionUuid = "S1", .FileUuid = "F1", .SaveDate = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")}
            n.Save()
        Next
        ' The mark ids are passed as the list to load, with Nothing as the second argument.
        Run(form, "LoadNoteList", ids, Nothing)
        Dim list = CType(Member(form, "NoteInfoListFocusPanel"), ScrollableControl)
        ' A wheel turn scrolls the panel itself, then its handler moves the bar.
        list.AutoScrollPosition = New Drawing.Point(0, 300)
        Run(form, "NoteInfoListFocusPanel_MouseWheel", list, New MouseEventArgs(MouseButtons.None, 0, 0, 0, -120))
        Assert.Equal(300, form.NoteListScroll.Value)
    End Sub

    <Fact>
    Public Sub Page_actions_open_the_gallery_video_location_and_record_bar_and_keep_page_data()
        Dim interceptor = WebCore.ResourceInterceptor
        Dim prefix = GM.theServerPrefix
        Run(form, "SectionTitleOnClick", form._chapterPanel, "C1", "/c1/s1.html", "光合作用", "S1")

        Dim gallery As GalleryForm = Nothing
        Dim closer As New Timer With {.Interval = 50}
        ' The timer closes the first visible GalleryForm and stops itself. Because it runs on the
        ' message loop, it can also fire while OnFilterNavigation is still showing the gallery,
        ' and it saves the form for the asserts.
        AddHandler closer.Tick, Sub()
                                    gallery = Application.OpenForms.OfType(Of GalleryForm)().FirstOrDefault(Function(f) f.Visible)
                                    If gallery IsNot Nothing Then closer.Stop() : gallery.Close()
                                End Sub
        closer.Start()
        ' With imgCount 0, the gallery opens with no items.
        Assert.True(interceptor.OnFilterNavigation(New NavigationRequest(New Uri(prefix & "/gallery?title=None&imgCount=0"))))
        Assert.Empty(gallery.galleryCount.Items)
        ' The timer is restarted because it stopped itself after closing the first gallery.
        closer.Start()
        Assert.True(interceptor.OnFilterNavigation(New NavigationRequest(New Uri(prefix & "/gallery?title=Cells&imgCount=2&index=1&title0=a&imgSrc0=/c1/a.jpg&desc0=A&title1=b&imgSrc1=/c1/b.jpg&desc1=B"))))
        Assert.Equal(2, gallery.galleryCount.Items.Count)
        ' The gallery gets the reader's own Book object, not a copy loaded again.
        Assert.Same(form.currentBook, gallery.currentBook)

        ' This flag is cleared so the video request opens the player.
        ReadForm.BrivovikPlayerIsopen = False
        Assert.True(interceptor.OnFilterNavigation(New NavigationRequest(New Uri(prefix & "/video?videoFile=/c1/v.mp4&title=Leaf&section_id=S1&file_id=F1"))))
        Dim player = Global.EvteLor.My.MyProject.Forms.BrivovikPlayer
        Assert.True(player.Visible)
        ' The "/c1/v.mp4" from the URL ends up as a backslash path under the book folder.
        Assert.EndsWith("c1\v.mp4", player.path)
        Assert.Equal("F1", player.vidioRecord.FileId)
        player.Close()

        Assert.True(interceptor.OnFilterNavigation(New NavigationRequest(New Uri(prefix & "/location?lat=30.5&lng=114.3&title=Lab&androidZoomLevel=12"))))
        Dim map = CType(Member(form, "SubContentBrowser"), Awesomium.Windows.Forms.WebControl)
        Assert.True(map.Visible)
        Assert.StartsWith(prefix & "/RB1/location?lat=30.5", map.Source.ToString())
        Assert.Equal("location", form.BlackLabel.Tag)
        ' A title with Chinese, a space and "&" reaches the map whole, in a URL the page server serves.
        Assert.True(interceptor.OnFilterNavigation(New NavigationRequest(New Uri(prefix & "/location?lat=30.5&lng=114.3&title=" & Uri.EscapeDataString("实验室 A&B") & "&androidZoomLevel=12"))))
        Dim shown = CType(Member(form, "MapSubContentBrowser"), Awesomium.Windows.Forms.WebControl).Source
        Assert.Equal("实验室 A&B", Uri.UnescapeDataString(shown.Query.Split("&"c).Single(Function(q) q.StartsWith("title=")).Substring(6)))
        ' The map URL is fetched off the UI thread while WaitFor pumps messages, and the page
        ' server must answer OK.
        Dim served = Threading.Tasks.Task.Run(Function() Fetch(shown.AbsoluteUri))
        WaitFor(Function() served.IsCompleted)
        Assert.Equal(HttpStatusCode.OK, served.Result)

        Assert.True(interceptor.OnFilterNavigation(New NavigationRequest(New Uri(prefix & "/audioRecord?contentId=R1"))))
        ' The request with a fileId is the one expected to show the record panel.
        Assert.True(interceptor.OnFilterNavigation(New NavigationRequest(New Uri(prefix & "/audioRecord?contentId=R1&fileId=F1"))))
        Assert.True(form.RecordPanel.Visible)

        ' The body is form-encoded, and userGenData is the URL-encoded JSON {"a":1}.
        Dim save = New ResourceRequest(New Uri(prefix & "/RB1/saveUserGenData.json"), "POST", New List(Of UploadElement) From {New UploadElement("contentId=Q1&userId=u1&bookId=RB1&fileId=F1&userGenData=%7B%22a%22%3A1%7D")})
        Assert.NotNull(interceptor.OnRequest(save))
        Dim load = interceptor.OnRequest(New ResourceRequest(New Uri(prefix & "/RB1/loadUserGenData.json"), "POST", New List(Of UploadElement) From {New UploadElement("contentId=Q1&userId=u1")}))
        ' Loading by the same contentId and user returns the saved JSON unchanged.
        Assert.Equal("{""a"":1}", Encoding.UTF8.GetString(load.Data))
        ' An ordinary page URL returns False from the navigation filter.
        Assert.False(interceptor.OnFilterNavigation(New NavigationRequest(New Uri(prefix & "/RB1/c1/s1.html"))))
    End Sub

    <Fact>
    Public Sub Note_picture_viewer_zooms_within_its_steps_and_pages_to_the_next_picture()
        ' Picture notes are read from the book's imagefile/IMAGE folder under the user folder.
        Dim dir = Path.Combine(GM.userDataPath, ReaderBook.BookId, "imagefile", "IMAGE")
        Directory.CreateDirectory(dir)
        For Each id In {"i1", "i2"}
            Using bmp As New Drawing.Bitmap(300, 200)
                bmp.Save(Path.Combine(dir, id & ".jpg"), Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        Next
        Using viewer As New NoteImageForm With {.currentBook = form.currentBook}
            ' uuids lists the pictures in order, and uuid with img_index 0 selects the first one.
            viewer.LoadGallery("http://127.0.0.1/x?uuids=i1,i2&uuid=i1&img_index=0")
            viewer.Show()
            Dim zoomIn = CType(Member(viewer, "ZoomInBtn"), Label), zoomOut = CType(Member(viewer, "ZoomOutBtn"), Label)
            Dim picture = CType(Member(viewer, "pictureBox"), PictureBox)
            ' Zoom-out starts disabled because the picture begins at its smallest step.
            Assert.False(zoomOut.Enabled)
            Dim width = picture.Width
            Raise(zoomIn, "OnClick")
            Assert.True(picture.Width > width)
            Assert.True(zoomOut.Enabled)
            Raise(zoomOut, "OnClick")
            Assert.Equal(width, picture.Width)

            ' With the cursor set to PanEast, a click goes to the next picture, i2, shown as
            ' "2/2".
            picture.Cursor = Cursors.PanEast
            Raise(picture, "OnClick")
            Assert.Equal("2/2", CType(Member(viewer, "pageLabel"), Label).Text)
            Run(viewer, "CloseButton_Click", viewer, EventArgs.Empty)
            ' After the close button's handler runs, the viewer still reports the picture it was
            ' last showing.
            Assert.Equal("i2", viewer.currentImageId)
        End Using
    End Sub
End Class
