' Lays out the reading window and handles opening and closing a book in it. ReadForm_Load sizes
' and stacks every browser, side panel and scroll bar from the usable screen height, disables the
' navigation buttons and installs the web resource interceptor. ReadBook calls CloseBook first,
' loads the book and its chapters, picks the browser layout and zoom from the format version and
' screen width, and fills the chapter list. CloseBook and HideWebControl put the form back into
' the empty state that Load creates, so the reset in these methods and the start-up state must
' stay in step.
Imports System.IO


Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

#Region "Member"

    ''' <summary>
    ''' Runs once when the form loads. Most sizes below come from the local height value, so
    ''' changing it moves every side panel and browser together.
    ''' </summary>
    Private Sub ReadForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        SearchFocusPanel.Visible = False
        NoteFocusPanel.Visible = False
        panelDis.Visible = False
        ResourceFocusPanel.Visible = False

        ' Leaves 30 pixels below the work area. Panels that sit under a 160 or 220 pixel header
        ' subtract that header from this height so their bottoms line up.
        Dim height As Integer = SystemInformation.WorkingArea.Height - 30

        Me.ClientSize = New Size(Me.Width, height)
        Me.MinimumSize = New Point(1028, 800)

        ' Resets the readiness counter and the two flags together. CloseBook sets the counter back
        ' to this same value of 2 when a different book replaces the current one.
        documentAndJSObjectReady = 2
        JSObjectReady = False
        DocumentReady = False

        ListPicPanel.Width = Me.Width
        ListPicPanel.Dock = DockStyle.Top

        'ContentBrowser
        ContentBrowser.Location = New System.Drawing.Point(90, 41)
        ContentBrowser.Height = height - 40 - trackBar.Height
        ' The main browser is 718 pixels of page plus a scroll bar plus a 50 pixel margin.
        ' HeaderPanel and the sub browsers use the same 718 plus scroll bar width without the
        ' margin.
        ContentBrowser.Width = 718 + SystemInformation.VerticalScrollBarWidth + 50
        ContentBrowser.Source = New Uri(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "blank.html"))
        ContentBrowser.Show()

        'trackBar 
        trackBar.Dock = System.Windows.Forms.DockStyle.Bottom
        trackBar.BackColor = Color.Transparent
        trackBar.BringToFront()
        ' Pins the value label 37 pixels above the form's bottom edge, next to the track bar that
        ' is docked at the bottom.
        BarValueLabel.Location = New Point(8, Me.Height - 37)

        ' The image strip is 130 pixels narrower than the browser and starts 90 pixels to its
        ' right. With the browser at Left 90 this gives ImagePanel.Left 180, LeftLabel.Left 140
        ' and RightLabel 24 pixels past the strip's right edge.
        ImagePanel.Width = ContentBrowser.Width - 32 - 48 - 50
        ImagePanel.Left = ContentBrowser.Left + 16 + 24 + 50
        ImagePanel.Top = 41
        LeftLabel.Left = ImagePanel.Left - 16 - 24
        RightLabel.Left = ImagePanel.Left + ImagePanel.Width + 24

        'Title 

        BookmarkButton.Location = New Point(ContentBrowser.Left + 50 + ContentBrowser.Width - 50 - 17 - SystemInformation.VerticalScrollBarWidth, 50)
        ' The +50 and -50 cancel, so X = 90 + 718 + scroll bar + 50 - 17 - scroll bar = 841,
        ' whatever the system scroll bar width is.
        BookmarkButton.BringToFront()
        BookmarkButton.Hide()
        HeaderPanel.Location = New Point(140, 0)
        HeaderPanel.Width = 718 + SystemInformation.VerticalScrollBarWidth
        HeaderPanel.Hide()

        SubContentBrowser.Location = New Size(90, 41)
        SubContentBrowser.Height = height - 40 - 10
        SubContentBrowser.Width = 718 + SystemInformation.VerticalScrollBarWidth
        SubContentBrowser.Show()
        SubContentBrowser.Visible = True
        MapSubContentBrowser.Location = New Size(90, 41)
        ' The map browser is 50 pixels taller than the plain height minus 40, while
        ' SubContentBrowser is 10 pixels shorter than it.
        MapSubContentBrowser.Height = height - 40 + 50
        MapSubContentBrowser.Width = 718 + SystemInformation.VerticalScrollBarWidth
        MapSubContentBrowser.Show()
        MapSubContentBrowser.Visible = True

        ShadeDisplayPanel.Location = New Point(90, 41)
        ShadeDisplayPanel.Height = ContentBrowser.Height


        'ResourceFocusPanel
        ResourceFocusPanel.Location = New Point(0, 0)
        ResourceFocusPanel.BackColor = Color.FromArgb(244, 241, 232)
        ' The extra pixel makes room for the 1 pixel left offset that both ResourcesContentBrowser
        ' and _ResourcesHeadPanel use inside this panel.
        ResourceFocusPanel.Width = 320 + SystemInformation.VerticalScrollBarWidth + 1
        ResourceFocusPanel.Height = height
        ResourceFocusPanel.Show()
        ResourceFocusPanel.Hide()

        ''ResourcesContentBrowser 
        ResourcesContentBrowser.Location = New Point(1, 160)
        ResourcesContentBrowser.Height = height - 160 - trackBar.Height
        ResourcesContentBrowser.Width = 320 + SystemInformation.VerticalScrollBarWidth
        ResourcesContentBrowser.Show()
        ResourcesContentBrowser.BringToFront()

        ' ChapterFocusPanel
        ChapterFocusPanel.Width = 360
        ChapterFocusPanel.Visible = True
        ChapterFocusPanel.Location = New Point(80, 0)
        ChapterFocusPanel.BackColor = Color.FromArgb(244, 241, 232)
        ChapterFocusPanel.Height = height
        ' Each side panel is added to the form and brought to the front, and then trackBar is
        ' raised again so the docked bar is never covered by a panel.
        Controls.Add(ChapterFocusPanel)
        ChapterFocusPanel.BringToFront()
        trackBar.BringToFront()

        _headChapterPanel.Location = New Point(0, 0)
        _headChapterPanel.Width = 360
        _headChapterPanel.Height = 160
        ChapterFocusPanel.Controls.Add(_headChapterPanel)

        ChapterListFocusPanel.Width = 360
        ChapterListFocusPanel.AutoScroll = True
        ChapterListFocusPanel.Location = New Point(0, 160)
        ChapterListFocusPanel.BackColor = Color.FromArgb(244, 241, 232)
        ChapterListFocusPanel.Height = height - 160
        ChapterFocusPanel.Controls.Add(ChapterListFocusPanel)
        ' The list panels get their own MouseWheel handlers so that wheel scrolling inside a list
        ' can be processed by this form.
        AddHandler ChapterListFocusPanel.MouseWheel, AddressOf ChapterListFocusPanel_MouseWheel
        _chapterPanel.Location = New Point(0, 0)
        _chapterPanel.Width = 343
        ' The chapter list has a 160 pixel header above it. Its inner panel is 343 wide inside a
        ' 360 wide container, which leaves 17 pixels for the separate chapterScroll bar.
        _chapterPanel.Height = height - 160
        ChapterListFocusPanel.Controls.Add(_chapterPanel)

        ' NoteFocusPanel
        NoteFocusPanel.Width = 360
        NoteFocusPanel.Location = New Point(500, 0)
        NoteFocusPanel.BackColor = Color.FromArgb(244, 241, 232)
        NoteFocusPanel.Height = height
        NoteFocusPanel.Hide()
        NoteFocusPanel.Visible = False
        Controls.Add(NoteFocusPanel)
        NoteFocusPanel.BringToFront()
        trackBar.BringToFront()
        '_discusslist
        panelDis.Width = 450
        ' panelDis is hidden before it is added, so the discussion list only appears when other
        ' code makes it visible.
        panelDis.Visible = False
        panelDis.Location = New Point(400, 0)
        panelDis.Height = height - 10
        panelDis.BackColor = Color.White
        panelDis.Visible = False
        Controls.Add(panelDis)
        panelDis.BringToFront()

        picSaveBox.Width = 50
        picSaveBox.Height = 50
        picSaveBox.Image = My.Resources.Resources.pencil
        picSaveBox.Visible = True

        _discusslist.Width = 450
        _discusslist.Location = New Point(0, 0)
        _discusslist.Height = panelDis.Height
        panelDis.Controls.Add(_discusslist)
        '_headNotePanel
        _headNotePanel.Width = 360
        _headNotePanel.Location = New Point(0, 0)
        _headNotePanel.Height = 220
        NoteFocusPanel.Controls.Add(_headNotePanel)
        ' NoteListFocusPanel
        NoteListFocusPanel.Width = 360
        NoteListFocusPanel.AutoScroll = True
        NoteListFocusPanel.Location = New Point(0, 220)
        NoteListFocusPanel.BackColor = Color.FromArgb(244, 241, 232)
        NoteListFocusPanel.Height = height - 220 - 10
        NoteFocusPanel.Controls.Add(NoteListFocusPanel)
        AddHandler NoteListFocusPanel.MouseWheel, AddressOf NoteListFocusPanel_MouseWheel
        _notePanel.Location = New Point(0, 0)
        _notePanel.Width = 343
        _notePanel.Height = height - 220
        NoteListFocusPanel.Controls.Add(_notePanel)
        ' NoteScroll
        NoteScroll.Location = New Point(NoteFocusPanel.Left + NoteFocusPanel.Width - 17, 220)
        NoteScroll.Height = height - 220
        NoteScroll.Minimum = 0
        NoteScroll.SmallChange = 16
        ' AutoScrollPosition.Y is zero or negative once the list is scrolled, so Math.Abs turns it
        ' into the positive offset that a scroll bar value needs.
        NoteScroll.Value = Math.Abs(NoteListFocusPanel.AutoScrollPosition.Y)
        NoteScroll.BringToFront()
        NoteScroll.Hide()
        '  NoteInfoListFocusPanel
        NoteInfoListFocusPanel.Size = New Size(294, 462)
        NoteInfoListFocusPanel.AutoScroll = True
        NoteInfoListFocusPanel.BackColor = Color.White
        NoteInfoListFocusPanel.Hide()

        Controls.Add(NoteInfoListFocusPanel)
        AddHandler NoteInfoListFocusPanel.MouseWheel, AddressOf NoteInfoListFocusPanel_MouseWheel
        AddHandler NoteInfoListFocusPanel.Paint, AddressOf NoteInfoListFocusPanel_Paint
        _noteListPanel.Size = New Size(277, 180)
        _noteListPanel.Location = New Point(0, 0)
        _noteListPanel.BackColor = Color.White
        NoteInfoListFocusPanel.Controls.Add(_noteListPanel)

        ' NoteListScroll
        NoteListScroll.Height = 462
        NoteListScroll.Minimum = 0
        NoteListScroll.SmallChange = 16
        NoteListScroll.Value = Math.Abs(NoteInfoListFocusPanel.AutoScrollPosition.Y)
        NoteListScroll.BringToFront()
        NoteListScroll.Hide()


        ''NotePanel 
        _noteCreatePanel.Size = New Size(718 + SystemInformation.VerticalScrollBarWidth, 500)
        ' Places the note editor just to the right of the shade area beside the main browser,
        ' offset by 9 pixels.
        _noteCreatePanel.Left = ContentBrowser.Left + ShadeDisplayPanel.Width + 9
        _noteCreatePanel.Radius = 10
        _noteCreatePanel.BackColor = Color.FromArgb(244, 241, 236)
        ' Anchors the 500 pixel note editor to the bottom of the usable height, 3 pixels above the
        ' track bar.
        _noteCreatePanel.Top = height - _noteCreatePanel.Height - trackBar.Height - 3
        _noteCreatePanel.Hide()
        Me.Controls.Add(_noteCreatePanel)

        ''NoteBrowser 
        NoteBrowser.Size = New Size(_noteCreatePanel.Width - 58, 400)
        NoteBrowser.Location = New Point(20, 50)
        _noteCreatePanel.Controls.Add(NoteBrowser)

        'AudioNotePanel
        AudioNotePanel.Location = New Point(150, 470)
        AudioNotePanel.Hide()
        _noteCreatePanel.Controls.Add(AudioNotePanel)

        ' '_ResourcesHeadPanel
        _ResourcesHeadPanel.Location = New Point(1, 0)
        _ResourcesHeadPanel.BackColor = Color.FromArgb(244, 241, 232)
        _ResourcesHeadPanel.Width = 320
        _ResourcesHeadPanel.Height = 160
        _ResourcesHeadPanel.BringToFront()
        ResourceFocusPanel.Controls.Add(_ResourcesHeadPanel)

        'SearchFocusPanel 
        SearchFocusPanel.Width = 360
        SearchFocusPanel.Location = New Point(500, 0)
        SearchFocusPanel.BackColor = Color.FromArgb(244, 241, 232)
        SearchFocusPanel.Height = height
        SearchFocusPanel.Hide()
        Controls.Add(SearchFocusPanel)
        SearchFocusPanel.BringToFront()
        '
        '_headSearchPanel
        _headSearchPanel.Location = New Point(0, 0)
        _headSearchPanel.Width = 360
        _headSearchPanel.Height = 220
        SearchFocusPanel.Controls.Add(_headSearchPanel)
        'SearchListFocusPanel
        SearchListFocusPanel.Width = 360
        SearchListFocusPanel.AutoScroll = True

        SearchListFocusPanel.Location = New Point(0, 220)
        SearchListFocusPanel.BackColor = Color.FromArgb(244, 241, 232)
        SearchListFocusPanel.Height = height - 220 - 10
        SearchFocusPanel.Controls.Add(SearchListFocusPanel)
        AddHandler SearchListFocusPanel.MouseWheel, AddressOf SearchListFocusPanel_MouseWheel
        '_SearchPanel
        _SearchPanel.Location = New Point(0, 0)
        _SearchPanel.Width = 343
        _SearchPanel.Height = height - 220 - 10
        SearchListFocusPanel.Controls.Add(_SearchPanel)
        'SearchScroll
        SearchScroll.Location = New Point(SearchFocusPanel.Left + SearchFocusPanel.Width - 17, 220)
        SearchScroll.Height = height - 220 - 10
        SearchScroll.Minimum = 0
        SearchScroll.SmallChange = 16
        SearchScroll.Value = Math.Abs(SearchListFocusPanel.AutoScrollPosition.Y)

        SearchScroll.BringToFront()
        SearchScroll.Hide()
        '_headNotePanel
        _headNotePanel.Width = 360
        _headNotePanel.Location = New Point(0, 0)
        _headNotePanel.Height = 220
        NoteFocusPanel.Controls.Add(_headNotePanel)



        ' Navigation, zoom, resource and search buttons start disabled and show their greyed
        ' images until a book is open. HideWebControl repeats most of this when a book is closed.
        PrevBtn.Enabled = False
        PrevBtn.Image = My.Resources.Resources.ReaderPreDisable
        NextBtn.Enabled = False
        NextBtn.Image = My.Resources.Resources.ReaderNextDisable
        ZoomInBtn.Enabled = False
        ZoomInBtn.Image = My.Resources.Resources.ReadZoomInUnused
        ZoomOutBtn.Enabled = False
        ZoomOutBtn.Image = My.Resources.Resources.ReadZoomOutUnused
        ResourcesBtn.Enabled = False
        SearchBtn.Enabled = False

        ' Registers one delegate per action name on the interceptor. The "threed" name is mapped
        ' to the dummy delegate.
        myInterceptor.AddActionDelegate("gallery", MIBActionGalleryDelegate)
        myInterceptor.AddActionDelegate("audio", MIBActionAudioDelegate)
        myInterceptor.AddActionDelegate("video", MIBActionVideoDelegate)
        myInterceptor.AddActionDelegate("threed", MIBActionDummyDelegate)
        myInterceptor.AddActionDelegate("mark", MIBActionMarkDelegate)

        myInterceptor.AddActionDelegate("jump", MIBActionJumpDelegate)
        myInterceptor.AddActionDelegate("location", MIBActionLocationDelegate)
        'ADD DELEGATE
        myInterceptor.AddActionDelegate("speech", MIBActionSpeechDeletgate)
        myInterceptor.AddActionDelegate("audioRecord", MIBActionAudioRecordDeletgate)
        ' Installs the interceptor globally on the Awesomium WebCore. This happens after every
        ' action is registered, so the installed interceptor already holds all of them.
        Awesomium.Core.WebCore.ResourceInterceptor = myInterceptor
    End Sub

    ''' <summary>
    ''' Does nothing if no book is open. The book state is cleared only when bookId differs from the
    ''' open book. Reopening the same book skips that branch and only runs the shared panel reset
    ''' below it.
    ''' </summary>
    Public Sub CloseBook(ByVal bookId As String)
        If currentBook Is Nothing Then
            Return
        End If
        If bookId = currentBook.BookId Then
        Else
            BookmarkButton.Visible = False
            currentBook = Nothing
            currentFileId = ""
            PrevBtn.Tag = Nothing
            NextBtn.Tag = Nothing
            chaptersMap = Nothing
            chapters.Clear()
            Me.Text = ""
            pageValues = 0
            RichTextBoxChapter.Clear()
            HeaderPanel.Hide()


            trackBar.Value = 0

            documentAndJSObjectReady = 2

            ' Points the browser at the blank page next to the executable, the same page Load
            ' uses, so the old book's content is not shown.
            ContentBrowser.Source = New Uri(Path.Combine(Path.GetDirectoryName(Application.ExecutablePath), "blank.html"))
            HideWebControl()
            SearchBtn.Enabled = False
        End If
        ' This reset runs for both the same book and a different one. It closes media, hides every
        ' overlay, note and search panel, and shows the chapter list again with its buttons
        ' enabled.
        AudioLongLabel.Text = "00:00"
        CloseAudioOrVideo()
        SubContentBrowser.Visible = False
        SubContentBrowser.Hide()
        MapSubContentBrowser.Visible = False
        MapSubContentBrowser.Hide()
        ResourceFocusPanel.Hide()
        NoteFocusPanel.Hide()
        NoteScroll.Hide()
        SearchFocusPanel.Hide()
        SearchScroll.Hide()
        NoteListScroll.Hide()
        NoteInfoListFocusPanel.Hide()
        _noteCreatePanel.Hide()
        BookmarkButton.Hide()
        ChapterFocusPanel.Show()
        chapterScroll.Show()
        _chapterPanel.RecalcSectionSection("")
        _ResourcesHeadPanel.checkEnabled(True)
        NoteListBtn.Enabled = True
        ChapterBtn.Enabled = True
        ChapterBtn.Image = My.Resources.Resources.ReadIndex
    End Sub

    ''' <summary>
    ''' The order matters. Initial and clearing the browser source run first, then CloseBook resets
    ''' the state, and only after that is currentBook replaced. If CloseBook ran after the
    ''' assignment, it would compare the new id with the new book and skip its reset branch.
    ''' </summary>
    Public Sub ReadBook(bookId As String)
        Initial("")
        panelDis.Visible = False
        ContentBrowser.Source = Nothing

        CloseBook(bookId)

        currentBook = Book.GetById(bookId)
        discussBookId = bookId
        ' Formats 0 and 1 hide the shade panel and align every browser with HeaderPanel. Format 2
        ' moves the browsers left by ShadeWidth and widens them by the same amount, with the shade
        ' panel filling that strip. Any other value keeps the layout as it already was.
        If currentBook.FormatVersion = 1 Or currentBook.FormatVersion = 0 Then
            ShadeDisplayPanel.Size = New Size(0, 0)
            ContentBrowser.Left = HeaderPanel.Left
            ContentBrowser.Width = HeaderPanel.Width
            SubContentBrowser.Left = HeaderPanel.Left
            SubContentBrowser.Width = HeaderPanel.Width
            MapSubContentBrowser.Left = HeaderPanel.Left
            MapSubContentBrowser.Width = HeaderPanel.Width
        ElseIf currentBook.FormatVersion = 2 Then
            ShadeDisplayPanel.Left = HeaderPanel.Left - ShadeWidth
            ShadeDisplayPanel.Size = New Size(ShadeWidth, ContentBrowser.Height)
            ContentBrowser.Left = HeaderPanel.Left - ShadeWidth
            ContentBrowser.Width = HeaderPanel.Width + ShadeWidth
            SubContentBrowser.Left = HeaderPanel.Left - ShadeWidth
            SubContentBrowser.Width = HeaderPanel.Width + ShadeWidth

            MapSubContentBrowser.Left = HeaderPanel.Left - ShadeWidth
            MapSubContentBrowser.Width = HeaderPanel.Width + ShadeWidth
        End If
        BookNameLabel.Text = "   " + currentBook.Title
        ' Refreshes the local paid flag from the server's list of the user's books. Any failure,
        ' including the book missing from the list, where indexing the empty result throws, is
        ' swallowed so the book still opens.
        Try
            Dim bookList As List(Of Book) = MssvcClient.ListMyBooks()
            Dim myBooks As IEnumerable(Of Book) = bookList.Where(Function(x) x.BookId = bookId)
            Dim bbb As Book = myBooks(0)
            If bbb.PayFlag = "Y" Then
                Book.UpdateBookPayFlag(bookId)
            End If
        Catch ex As Exception

        End Try

        chapters = Chapter.ListByBookId(bookId)
        ' The map is created here but filled only after GetFilePage and the zoom step.
        ' Dictionary.Add throws if two chapters share a ChapterId.
        chaptersMap = New Dictionary(Of String, Chapter)
        GetFilePage()

        Dim pageWidth As Integer = My.Computer.Screen.Bounds.Width
        Dim pagecount As Integer = pageWidth.ToString()


        ' Picks the zoom from the screen width. For example, width 1600 gives 1600 - 293 = 1307 >
        ' 1258, so zoom is 144. Width 1366 gives 1073, so zoom is 120. Width 1280 gives 987, so
        ' zoom is 100. Width 1024 gives 731, which matches no branch, so zoomValue keeps its
        ' previous value.
        If (pagecount > 1779) Then
            zoomValue = 173
        ElseIf (((pagecount - 293) > 1506)) Then
            zoomValue = 173
        ElseIf (((pagecount - 293) > 1258)) Then
            zoomValue = 144
        ElseIf (((pagecount - 293) > 1051)) Then
            zoomValue = 120
        ElseIf (((pagecount - 293) > 879)) Then
            zoomValue = 100

        End If

        Me.Text = currentBook.Title
        Dim index As Integer = 0

        For Each ch As Chapter In chapters
            chaptersMap.Add(ch.ChapterId, ch)
        Next ch

        Dim list As New List(Of Chapter)()

        For Each ch As Chapter In chapters
            ' Chapters whose type is not "P" get a cover image read from META-INF inside the book.
            ' If the bytes are missing, the ReadNotFound resource is used instead.
            If ch.Type <> "P" Then
                Dim imagePath As String = Path.Combine("META-INF\", ch.ImageUrl)
                Dim imageBytes As Byte() = currentBook.GetFileAsByte(imagePath)
                Dim image As Image
                If imageBytes IsNot Nothing Then
                    image = Bitmap.FromStream(New MemoryStream(imageBytes))
                Else
                    image = My.Resources.ReadNotFound
                End If
                ch.Image = image
            End If

            ' Only free or purchased chapters have their download state adjusted. Rented chapters
            ' are added to the list unchanged.
            If ch.FreeFlag = "Y" OrElse ch.PayFlag = "Y" Then
                '免费或购买的
                If ch.Status = Chapter.ChapterStatus.Ready Then
                    ch.Status = Chapter.ChapterStatus.Ready
                ElseIf ch.Status = Chapter.ChapterStatus.DataInit Then
                    ch.Status = Chapter.ChapterStatus.DataInit
                ElseIf ch.Status = Chapter.ChapterStatus.Downloading Then
                    ch.Status = Chapter.ChapterStatus.Downloading
                ElseIf ch.Status = Chapter.ChapterStatus.DownloadCompleted Then
                ElseIf ch.Status = Chapter.ChapterStatus.DownloadPaused Then
                    ' A paused chapter with no recorded progress takes its downloaded length from
                    ' the size of its partial zip file in the temp folder, if that file exists.
                    If ch.DownloadLength = 0 Then
                        Dim zipPath As String = Path.Combine(GM.tempPath, ch.ChapterId + ".zip")
                        If File.Exists(Path.Combine(GM.tempPath, ch.ChapterId + ".zip")) Then
                            Dim fInfo As New FileInfo(zipPath)
                            ch.DownloadLength = fInfo.Length
                        End If
                    End If
                    ' The test is true for any nonzero TotalLength, so a zero total never reaches
                    ' the division. For example, 250 of 1000 bytes gives DownloadPercent 25.
                    If ch.TotalLength * 100 Then
                        ch.DownloadPercent = (ch.DownloadLength / ch.TotalLength) * 100
                    End If
                    ch.Status = Chapter.ChapterStatus.DownloadPaused
                End If
            Else
                '租赁的
            End If
            list.Add(ch)
        Next ch

        _chapterPanel.ClearAllChapter()
        _chapterPanel.AddChapter(list)

        '设置Scroll
        Dim myDs As IList(Of IDictionary(Of String, Object)) = Nothing
        ' Single quotes in the id are doubled before it goes into the SQL literal. The count comes
        ' back under the column key "COUNT(*)".
        Dim sql As String = String.Format("SELECT count(*) FROM T_SECTION WHERE BOOK_ID='{0}'", Replace(bookId, "'", "''"))

        myDs = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)

        If myDs IsNot Nothing AndAlso myDs.Count > 0 Then
            ' Each section and chapter row is treated as 60 pixels high. For example, 10 sections
            ' and 5 chapters need 900 pixels, and the custom scroll bar is shown only when that
            ' exceeds the form height minus the 160 pixel header. The maximum adds 30 pixels to
            ' that total.
            If myDs(0)("COUNT(*)") * 60 + list.Count * 60 > Me.Height - 160 Then
                chapterScroll.Location = New Point(ChapterFocusPanel.Left + ChapterFocusPanel.Width - 17, 160)
                chapterScroll.Height = Me.Height - 160
                chapterScroll.Minimum = 0
                chapterScroll.Maximum = myDs(0)("COUNT(*)") * 60 + list.Count * 60 + 30
                chapterScroll.LargeChange = chapterScroll.Maximum / chapterScroll.Height + ChapterListFocusPanel.Height
                chapterScroll.SmallChange = 16
                chapterScroll.Value = Math.Abs(ChapterListFocusPanel.AutoScrollPosition.Y)
                chapterScroll.Visible = True
                chapterScroll.BringToFront()
            Else
                chapterScroll.Hide()
            End If
        End If
        trackBar.BringToFront()
    End Sub

    ''' <summary>
    ''' Disables the navigation, zoom and resource buttons and swaps in their greyed images,
    ''' matching their state after Load. SearchBtn is disabled separately by CloseBook.
    ''' </summary>
    Private Sub HideWebControl()
        PrevBtn.Enabled = False
        PrevBtn.Image = My.Resources.Resources.ReaderPreDisable
        NextBtn.Enabled = False
        NextBtn.Image = My.Resources.Resources.ReaderNextDisable
        ZoomInBtn.Enabled = False
        ZoomInBtn.Image = My.Resources.Resources.ReadZoomInUnused
        ZoomOutBtn.Enabled = False
        ZoomOutBtn.Image = My.Resources.Resources.ReadZoomOutUnused
        ResourcesBtn.Enabled = False
    End Sub

#End Region


#Region "Notes"
#End Region

End Class
