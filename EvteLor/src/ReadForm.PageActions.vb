' Handles the reader's side panels and the actions that pages in the book send back to the form.
' AutoNotePanel and AutoResoucesPanel show or hide the notes and resources panels, and they move
' the right-edge button column to fit the available width. The OnMIB callbacks take a URL string
' from page content, read its query parameters and route it to one of several places: a media
' player, the recording strip, the map or sub-content browser, the gallery dialog, or a jump to
' another section of the book. A jump that stays in the book updates currentChapter,
' currentSection and currentFileId from the T_FILE table before LoadURL runs.
' documentAndJSObjectReady counts down the ready signals that must arrive before NearSection runs.
Imports System.Web
Imports System.Collections.Specialized
Imports Newtonsoft.Json.Linq
Imports System.Data.SQLite

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Toggles the notes panel. Closing it restores the previous and next buttons and puts the side
    ''' buttons back at ContentBrowser.Right. Opening it disables previous and next until the panel
    ''' closes again.
    ''' </summary>
    Private Sub AutoNotePanel()
        If NoteFocusPanel.Visible Then
            ' The previous and next buttons are re-enabled only when a file is open and the
            ' button's Tag holds a target. A button with a null Tag stays disabled.
            If currentFileId <> "" Then
                If PrevBtn.Tag IsNot Nothing Then
                    PrevBtn.Enabled = True
                    PrevBtn.Image = My.Resources.ReadPre
                End If
                If NextBtn.Tag IsNot Nothing Then
                    NextBtn.Enabled = True
                    NextBtn.Image = My.Resources.ReadNext
                End If
            End If
            NoteFocusPanel.Visible = False
            NoteFocusPanel.Hide()
            NoteScroll.Hide()
            BookmarkButton.Visible = True
            NoteListBtn.Left = ContentBrowser.Right
            ResourcesBtn.Left = ContentBrowser.Right
            SearchBtn.Left = ContentBrowser.Right
            DiscussBtn.Left = ContentBrowser.Right
            NoteListBtn.BringToFront()
            ResourcesBtn.BringToFront()
            SearchBtn.BringToFront()
            DiscussBtn.BringToFront()
        Else
            ' If more than 455 px lie right of the button column, the panel sits beside the
            ' content browser. Otherwise it overlaps the last 360 px of the browser, and the
            ' chapter panel is hidden so the two panels do not stack.
            If (Width - NoteListBtn.Left) > 455 Then
                NoteFocusPanel.Left = ContentBrowser.Right
                ' The scrollbar is placed 17 px inside the panel's right edge. The side buttons in
                ' the docked layout are shifted by the same 17 px.
                NoteScroll.Left = NoteFocusPanel.Left + NoteFocusPanel.Width - 17
                _headNotePanel.leftRight(MyNoteHeadPanel.LeftAndRignt.left, MyNoteHeadPanel.NoteAndResource.notes, currentUrl)
                BookmarkButton.Visible = False
                ' Each of the four buttons moves to the same x, so they keep one column just left
                ' of the docked panel.
                NoteListBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                ResourcesBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                SearchBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                DiscussBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
            Else
                ChapterFocusPanel.Hide()
                chapterScroll.Hide()
                NoteFocusPanel.Left = ContentBrowser.Right - 360
                NoteScroll.Left = NoteFocusPanel.Left + NoteFocusPanel.Width - 17
                _headNotePanel.leftRight(MyNoteHeadPanel.LeftAndRignt.right, MyNoteHeadPanel.NoteAndResource.notes, currentUrl)
            End If
            PrevBtn.Enabled = False
            PrevBtn.Image = My.Resources.ReaderPreDisable
            NextBtn.Enabled = False
            NextBtn.Image = My.Resources.ReaderNextDisable
            NoteFocusPanel.Visible = True
            NoteFocusPanel.Show()
            NoteFocusPanel.BringToFront()
            NoteScroll.Show()
            NoteScroll.BringToFront()
            trackBar.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' Loads res-index.html from the folder of the current section's file. It checks for a local
    ''' copy first, but then loads the copy from the server URL rather than the local path.
    ''' </summary>
    Private Sub LoadResources()


        Dim b As New Book
        Dim path As String
        Dim path2 As String
        Dim res_index_uri As String

        ' Keeps FileUrl up to and including its last "/". For example, "/c3/c3s2.html" becomes
        ' "/c3/" and the local check becomes "{BookId}/c3/res-index.html". FileUrl must contain a
        ' "/".
        res_index_uri = currentSection.FileUrl.Substring(0, currentSection.FileUrl.LastIndexOf("/")) & "/"
        path = b.CheckFilePath(String.Format("{0}{1}", currentBook.BookId, res_index_uri & "res-index.html"))
        path2 = String.Format("{0}/{1}{2}", GM.theServerPrefix, currentBook.BookId, res_index_uri & "res-index.html")

        ' A null result from CheckFilePath means the index has not been downloaded. In that case
        ' the built-in res_index page is shown and the browser Tag is cleared.
        If path Is Nothing Then
            ResourcesContentBrowser.LoadHTML(My.Resources.res_index)
            ResourcesContentBrowser.Tag = Nothing
        Else
            ResourcesContentLoadURL(path2)
        End If

    End Sub

    ''' <summary>
    ''' Toggles the resources panel. Unlike the notes panel, it re-enables previous and next before
    ''' the toggle, whichever way the toggle goes.
    ''' </summary>
    Private Sub AutoResoucesPanel()
        If currentFileId <> "" Then
            If PrevBtn.Tag IsNot Nothing Then
                PrevBtn.Enabled = True
                PrevBtn.Image = My.Resources.ReadPre
            End If
            If NextBtn.Tag IsNot Nothing Then
                NextBtn.Enabled = True
                NextBtn.Image = My.Resources.ReadNext
            End If
        End If

        If ResourceFocusPanel.Visible Then
            ResourceFocusPanel.Visible = False
            ResourceFocusPanel.Hide()
            BookmarkButton.Visible = True
            NoteListBtn.Left = ContentBrowser.Right
            ResourcesBtn.Left = ContentBrowser.Right
            SearchBtn.Left = ContentBrowser.Right
            DiscussBtn.Left = ContentBrowser.Right
            NoteListBtn.BringToFront()
            ResourcesBtn.BringToFront()
            SearchBtn.BringToFront()
            DiscussBtn.BringToFront()
        Else
            _ResourcesHeadPanel.Width = ResourcesContentBrowser.Width
            ' The docked layout needs room for the resources browser plus 96 px to the right of
            ' the button column. With less room the panel overlays the right side of the content
            ' browser.
            If (Width - ResourcesBtn.Left) > (ResourcesContentBrowser.Width + 96) Then
                ResourceFocusPanel.Left = ContentBrowser.Right
                NoteListBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                ResourcesBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                SearchBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                DiscussBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                BookmarkButton.Visible = False
                _ResourcesHeadPanel.leftRight(MyResourcesHeadPanel.LeftAndRignt.left, MyResourcesHeadPanel.NoteAndResource.Resource)

            Else
                ' The chapter panel is hidden only when ChapterBtn.Left + 40 is under 440, which
                ' means the overlay would cover it.
                If ChapterBtn.Left + 40 < 440 Then
                    ChapterFocusPanel.Hide()
                    chapterScroll.Hide()
                End If

                ResourceFocusPanel.Left = ContentBrowser.Right - ResourcesContentBrowser.Width
                _ResourcesHeadPanel.leftRight(MyResourcesHeadPanel.LeftAndRignt.right, MyResourcesHeadPanel.NoteAndResource.Resource)

            End If
            ResourceFocusPanel.Show()
            ResourceFocusPanel.BringToFront()
            trackBar.BringToFront()
        End If
    End Sub

    Private Sub ResourcesBtn_Click(sender As Object, e As EventArgs) Handles ResourcesBtn.Click
        ' Initial("res") runs both before and after the toggle. The other panels are closed first
        ' so that only the resources panel can end up visible.
        Initial("res")

        SearchFocusPanel.Visible = False
        NoteFocusPanel.Visible = False
        panelDis.Visible = False
        SearchScroll.Hide()
        NoteScroll.Hide()
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
        AutoResoucesPanel()
        ' Resources are loaded only when the toggle has just opened the panel, not when it closed
        ' it.
        If ResourceFocusPanel.Visible Then
            LoadResources()
        End If
        Initial("res")
    End Sub
    Private Sub OnMIBActionAudioCallback(ByVal urlstring As String)
        ShowAudioPlayer(urlstring)
    End Sub

    Private Sub OnMIBActionVideoCallback(ByVal urlstring As String)
        ShowVideoPlayer(urlstring)
    End Sub

    Private Sub OnMIBActionDummyCallback(ByVal urlstring As String)
        ' Placeholder handler that shows only a fixed message box and ignores the URL.
        MessageBox.Show("此功能尚在开发中，敬请期待")
    End Sub

    ''' <summary>
    ''' Reads the content and file ids for a recording, then shows the recording strip along the
    ''' bottom of the content browser.
    ''' </summary>
    Private Sub OnMIBAudioRecordCallback(ByVal urlstring As String)
        ' Fallback: the second "&"-separated piece is taken as contentid. The query value read
        ' below overwrites it, and becomes Nothing when there is no contentId key.
        Dim a() As String = urlstring.Split("&")
        If a.Length > 1 Then contentid = a(1)

        Dim uri As New Uri(urlstring)
        Dim queryString As NameValueCollection = HttpUtility.ParseQueryString(uri.Query)

        Try
            contentid = queryString("contentId")
            recodefiledid = queryString("fileId")
        Catch ex As Exception
        End Try

        ' The strip is 40 px high and sits 1 px above the browser's bottom edge. It spans the
        ' browser width right of ShadeDisplayPanel.
        RecordPanel.Left = ContentBrowser.Left + ShadeDisplayPanel.Width
        RecordPanel.Height = 40
        RecordPanel.Width = ContentBrowser.Width - ShadeDisplayPanel.Width
        RecordPanel.Top = ContentBrowser.Bottom - RecordPanel.Height - 1

        RecordPanel.BringToFront()
        RecordPanel.Visible = True
        RecordPanel.Select()

    End Sub

    ''' <summary>
    ''' Builds a server map URL from the callback's query. The map is shown only when the network is
    ''' available.
    ''' </summary>
    Private Sub OnMIBActionLocationCallback(ByVal urlstring As String)
        If Not My.Computer.Network.IsAvailable Then
            MessageBox.Show("连接网络失败，请检查你的网络，确保网络通畅后再次运行！", "无网络", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        BookNameLabel.Hide()
        BlackLabel.Visible = True
        BlackLabel.Show()
        BlackLabel.Tag = "location"

        ChapterFocusPanel.Visible = False
        ChapterFocusPanel.Hide()
        chapterScroll.Hide()
        NoteFocusPanel.Visible = False
        NoteFocusPanel.Hide()
        NoteScroll.Hide()
        ResourceFocusPanel.Visible = False
        ResourceFocusPanel.Hide()

        Dim uri As New Uri(urlstring)
        Dim queryString As NameValueCollection = HttpUtility.ParseQueryString(uri.Query)
        If queryString Is Nothing Then Return
        If queryString.Count = 0 Then Return
        ' The local names do not match the keys they hold. Each value is written back under the
        ' same key it came from: lat, lng, title and androidZoomLevel.
        Dim sectionCode = queryString("lat")
        Dim fileDescName = queryString("lng")
        Dim thepageno = queryString("title")
        Dim title = queryString("androidZoomLevel")
        Dim theUri As String

        ' Appending "" turns a missing parameter (Nothing) into an empty string before escaping.
        ' As a result, an absent key produces an empty value instead of an error.
        theUri = New Uri(String.Format("{0}/{1}/location?lat={2}&lng={3}&title={4}&androidZoomLevel={5}", GM.theServerPrefix, GetCurrentBookId(), Uri.EscapeDataString(sectionCode & ""), Uri.EscapeDataString(fileDescName & ""), Uri.EscapeDataString(thepageno & ""), Uri.EscapeDataString(title & ""))).ToString()
        ' If a sub-content page is already open, the map uses its own browser, so the open page
        ' stays intact underneath.
        If SubContentBrowser.Visible Then
            MapSubContentLoadURL(theUri)
        Else
            SubContentLoadURL(theUri)
        End If

    End Sub

    '地图
    Private Sub MapSubContentLoadURL(url As String)
        ' The reload is skipped when Source already equals the unresolved url. When it does
        ' reload, the resolved realUrl is the one assigned.
        Dim realUrl As String = CombineRealUrl(url)
        If MapSubContentBrowser.Source Is Nothing OrElse MapSubContentBrowser.Source.ToString <> url Then
            MapSubContentBrowser.Source = New Uri(realUrl)
        End If
        MapSubContentBrowser.Visible = True
        MapSubContentBrowser.Show()
        MapSubContentBrowser.Select()
        BookmarkButton.Visible = False
        ' Each SendToBack puts its control at the very back, so the last call wins. After these
        ' three calls ContentBrowser is backmost, then SubContentBrowser, then the map. trackBar
        ' stays on top.
        MapSubContentBrowser.SendToBack()
        SubContentBrowser.SendToBack()
        ContentBrowser.SendToBack()
        trackBar.BringToFront()
    End Sub

    ''' <summary>
    ''' Shows a page in the sub-content browser. While it is up, it disables paging, zoom, notes,
    ''' resources and the chapter list.
    ''' </summary>
    Private Sub SubContentLoadURL(url As String)
        Dim realUrl As String = CombineRealUrl(url)
        If SubContentBrowser.Source Is Nothing OrElse SubContentBrowser.Source.ToString <> url Then
            SubContentBrowser.Source = New Uri(realUrl)
        End If
        SubContentBrowser.Visible = True
        SubContentBrowser.Show()
        SubContentBrowser.Select()
        BookmarkButton.Visible = False
        SubContentBrowser.SendToBack()
        ContentBrowser.SendToBack()
        PrevBtn.Enabled = False
        PrevBtn.Image = My.Resources.ReaderPreDisable
        NextBtn.Enabled = False
        NextBtn.Image = My.Resources.ReaderNextDisable
        ZoomInBtn.Enabled = False
        ZoomInBtn.Image = My.Resources.ReadZoomInUnused
        ZoomOutBtn.Enabled = False
        ZoomOutBtn.Image = My.Resources.ReadZoomOutUnused
        NoteListBtn.Enabled = False
        ResourcesBtn.Enabled = False
        ChapterBtn.Enabled = False
        ChapterBtn.Image = My.Resources.ReaderIndexDisable
        trackBar.BringToFront()
    End Sub

    Private Sub OnMIBActionGalleryCallback(ByVal urlstring As String)
        ' The gallery opens as a modal dialog, so this callback returns only after the dialog is
        ' closed.
        Dim realUrl As String = CombineRealUrl(urlstring)
        Dim frm As New GalleryForm
        frm.currentBook = currentBook
        frm.LoadGallery(realUrl)
        frm.ShowDialog()
    End Sub
    ''' <summary>
    ''' Handles in-book links. They come in three kinds: "back" jumps, which switch the current
    ''' section; "_blank" links, which open in the sub-content browser; and "_self" links, which
    ''' replace the main page. An http or https href always goes to the external browser.
    ''' </summary>
    Private Sub OnMIBActionJumpCallback(ByVal urlstring As String)

        ' Activity state is reset on every jump. It is filled in only when isActivity is "YES".
        isActivity = ""
        userActivity = New UserActivity()

        Dim uri As New Uri(urlstring)
        Dim queryString As NameValueCollection = HttpUtility.ParseQueryString(uri.Query)
        If queryString Is Nothing Then Return
        If queryString.Count = 0 Then Return
        Dim href = queryString("href")

        Try
            ' When the key is missing, ToString on Nothing throws. The catch leaves isActivity as
            ' "", so no activity is started.
            isActivity = queryString("isActivity").ToString.ToUpper

            If isActivity = "YES" Then
                userActivity.ActivityUuid = System.Guid.NewGuid.ToString
                userActivity.BeginTime = DateTime.Now.ToString()
            End If
        Catch ex As Exception

        End Try


        Dim back As String = ""
        Try
            back = queryString("back").ToString.ToUpper
        Catch ex As Exception

        End Try


        If back = "YES" Then

            Dim backOpenInBrowser As String = queryString("open_in_browser")
            If backOpenInBrowser = "YES" Then
                GM.theMainFormBeautiful.OpenBrowserUrl(href)
                Exit Sub
            End If

            Dim backPath() As String = href.Split("#")
            Dim path2() As String
            Dim path3() As String
            Dim path4 As String
            Dim sectionId As String
            Dim chapterId As String
            Dim book1 As Book

            ' An href without a folder takes its folder from the text before the first "s". For
            ' example, "c3s2.html#p5" becomes "/c3/c3s2.html" with Anchor "p5".
            If href.IndexOf("#") > -1 Then

                If href.IndexOf("/") > -1 Then
                    href = backPath(0)
                Else
                    path2 = href.Split("s")
                    href = "/" & path2(0) & "/" & backPath(0)
                End If
                Anchor = backPath(1)
            Else
                Anchor = Nothing
                If href.IndexOf("/") = -1 Then
                    path3 = href.Split("s")
                    href = "/" & path3(0) & "/" & backPath(0)
                End If
            End If

            If href.StartsWith("http://") OrElse href.StartsWith("https://") Then
                Anchor = Nothing
                GM.theMainFormBeautiful.OpenBrowserUrl(href)
                Return
            Else
                If Not href.StartsWith("/") Then
                    href = "/" & href
                End If

                ' The target is rooted at the book id and then resolved against the current page's
                ' URI. The result keeps the same server and scheme.
                Dim theurl As String = String.Format("/{0}{1}", currentBook.BookId, href)
                Dim realUrl = New Uri(ContentBrowser.Source, theurl).ToString
                Dim currenturl As String
                book1 = New Book
                currenturl = "/" & ContentBrowser.Source.ToString.Split("?"c)(0).Split("/"c)(ContentBrowser.Source.ToString.Split("?"c)(0).Split("/"c).Length - 2) & _
                    "/" & ContentBrowser.Source.ToString.Split("?"c)(0).Split("/"c)(ContentBrowser.Source.ToString.Split("?"c)(0).Split("/"c).Length - 1)
                ' A jump to the page already shown does not reload it. It only scrolls to the
                ' anchor if there is one, then refreshes the view and note info. The anchor is
                ' JavaScript-encoded before it goes into the script.
                If href = currenturl AndAlso Anchor IsNot Nothing Then
                    ContentBrowser.ExecuteJavascript(String.Format("document.getElementById('{0}').scrollIntoView()", HttpUtility.JavaScriptStringEncode(Anchor)))
                    ViewChange()
                    AutoNoteInfo()
                    SubContentBrowser.Visible = False
                    Anchor = Nothing
                    Return
                ElseIf href = currenturl AndAlso Anchor Is Nothing Then
                    ViewChange()
                    AutoNoteInfo()
                    SubContentBrowser.Visible = False
                    Anchor = Nothing
                    Return
                End If
                ' A target that is not downloaded locally stops the jump with a message. The
                ' current page stays as it is.
                path4 = book1.CheckFilePath(String.Format("{0}{1}", currentBook.BookId, href))
                If path4 Is Nothing Then
                    MessageBox.Show("该章节尚未下载，请下载后跳转！", "系统提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                SubContentBrowser.Visible = False
                SubContentBrowser.Hide()
                ViewChange()

                ' The query matches href as a suffix of FILE_URL, with single quotes doubled. Only
                ' the first row is used. If no row matches, nothing loads, but the sub-content
                ' browser has already been hidden.
                Dim sqlAccessory As String = "SELECT CHAPTER_ID, SECTION_ID,FILE_ID FROM T_FILE WHERE FILE_URL LIKE '%" & href.Replace("'", "''") & "'"
                Dim result As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
                Dim conn1 As SQLiteConnection = DBM.GetConnection("DS_MBP")
                result = DBM.DBQuery(conn1, sqlAccessory, Nothing)

                If result IsNot Nothing AndAlso result.Count > 0 Then
                    chapterId = result(0)("CHAPTER_ID")
                    sectionId = result(0)("SECTION_ID")
                    Dim codeId As String = result(0)("FILE_ID")
                    currentChapter = Chapter.GetById(chapterId)
                    currentSection = Section.GetById(sectionId)
                    currentFileId = codeId
                    ' The chapter, section and file id are set before LoadURL, so GetPageNo and
                    ' AutoNoteInfo see the new section.
                    LoadURL(realUrl)
                    GetPageNo("", codeId)
                    AutoNoteInfo()
                End If
                Return

            End If
        End If

        Dim openInBrowser As String = queryString("open_in_browser")
        If openInBrowser = "YES" Then
            GM.theMainFormBeautiful.OpenBrowserUrl(href)
            Exit Sub
        End If

        ' Outside a back jump, an href without "#" is not rewritten here. Only the "_self" branch
        ' adds the folder prefix in that case.
        Dim path() As String = href.Split("#")
        Dim path1() As String
        Dim aaa As String
        Dim bbb As String

        If href.IndexOf("#") > -1 Then

            If href.IndexOf("/") > -1 Then
                href = path(0)
            Else
                path1 = href.Split("s")
                href = "/" & path1(0) & "/" & path(0)
            End If
            Anchor = path(1)

        End If

        If href.StartsWith("http://") OrElse href.StartsWith("https://") Then
            Anchor = Nothing
            GM.theMainFormBeautiful.OpenBrowserUrl(href)
        Else
            ' Only the targets "_blank" and "_self" are handled. Any other target value, or a
            ' missing one, does nothing.
            Dim str As String = queryString("target")
            Dim realUrl As String
            Dim theurl As String
            Dim currenturl As String
            Dim filepath As String
            If str = "_blank" Then
                BookNameLabel.Hide()
                BlackLabel.Visible = True
                BlackLabel.Show()
                BlackLabel.Tag = str
                ListBlackLabel.Tag = str

                HeaderPanel.BringToFront()
                ' A "_blank" href is resolved against the current page without the book-id prefix,
                ' then opened in the sub-content browser.
                realUrl = New Uri(ContentBrowser.Source, href).ToString
                ResourceFocusPanel.Hide()

                SubContentLoadURL(realUrl)
                ' Two ready signals must now arrive before NearSection runs.
                documentAndJSObjectReady = 2
            ElseIf str = "_self" Then

                If href.IndexOf("/") = -1 Then
                    path1 = href.Split("s")
                    href = "/" & path1(0) & "/" & path(0)
                ElseIf Not href.StartsWith("/") Then
                    href = "/" & href
                End If
                theurl = String.Format("/{0}{1}", currentBook.BookId, href)
                realUrl = New Uri(ContentBrowser.Source, theurl).ToString
                ' A screenshot of the current page is taken before any "_self" navigation.
                ScreenShot(ContentBrowser.Width - ShadeDisplayPanel.Width, ContentBrowser.Height, currentUrl)
                Dim book2 = New Book
                ' Only the last path segment is compared here. path(0) is the href before "#", so
                ' "c3s2.html#p5" on c3s2.html only scrolls.
                currenturl = ContentBrowser.Source.ToString.Split("?"c)(0).Split("/"c)(ContentBrowser.Source.ToString.Split("?"c)(0).Split("/"c).Length - 1)
                If path(0) = currenturl AndAlso Anchor IsNot Nothing Then

                    ContentBrowser.ExecuteJavascript(String.Format("document.getElementById('{0}').scrollIntoView()", HttpUtility.JavaScriptStringEncode(Anchor)))
                    BookNameLabel.Hide()
                    BlackLabel.Visible = True
                    BlackLabel.Show()
                    BlackLabel.Tag = str
                    AutoNoteInfo()
                    Return

                End If
                filepath = book2.CheckFilePath(String.Format("{0}{1}", currentBook.BookId, href))
                If filepath Is Nothing Then
                    MessageBox.Show("该章节尚未下载，请下载后跳转！", "系统提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return

                End If
                BookNameLabel.Hide()
                BlackLabel.Visible = True
                BlackLabel.Show()
                BlackLabel.Tag = str
                ListBlackLabel.Tag = str

                Dim sqlAccessory As String = "SELECT CHAPTER_ID, SECTION_ID,FILE_ID FROM T_FILE WHERE FILE_URL LIKE '%" & href.Replace("'", "''") & "'"
                Dim result As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
                Dim conn1 As SQLiteConnection = DBM.GetConnection("DS_MBP")
                result = DBM.DBQuery(conn1, sqlAccessory, Nothing)
                If result IsNot Nothing AndAlso result.Count > 0 Then
                    aaa = result(0)("CHAPTER_ID")
                    bbb = result(0)("SECTION_ID")
                    Dim codeId As String = result(0)("FILE_ID")
                    currentChapter = Chapter.GetById(aaa)
                    currentSection = Section.GetById(bbb)
                    currentFileId = codeId
                    LoadURL(realUrl)
                    GetPageNo("", codeId)
                    AutoNoteInfo()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Called when the page's script object is ready. It marks DocumentReady false and counts down
    ''' documentAndJSObjectReady.
    ''' </summary>
    Private Sub OnMIBJSObjectReadyCallback(ByVal urlstring As String)
        JSObjectReady = True

        DocumentReady = False

        documentAndJSObjectReady -= 1

        ' NearSection runs only when the count reaches exactly 0. A count that starts at 1 or less
        ' never returns to 0 through this decrement.
        If documentAndJSObjectReady = 0 Then
            NearSection()

        End If

    End Sub

    ''' <summary>
    ''' Returns the text of the token stored under kind in a JSON object. Malformed JSON, or a
    ''' missing key (whose null token throws on ToString), returns "".
    ''' </summary>
    Private Shared Function GetSectionCode(ByVal jsonString As String, ByVal kind As String) As String
        Try
            Dim jo As JObject = JObject.Parse(jsonString)
            Dim jtMPB_CONTENT_START_AS_CODE As JToken = jo(kind)
            Return jtMPB_CONTENT_START_AS_CODE.ToString()
        Catch ex As Exception

        End Try

        Return ""
    End Function

End Class
