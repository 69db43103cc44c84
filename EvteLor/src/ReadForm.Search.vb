' Runs the reading window's side features: a hover strip of the current chapter's black images
' with paging and click-to-jump, and a search panel that merges in-page finder hits, matches in
' the book's other files and saved search history. It also sets up the note editor, handles note
' audio and image callbacks, reads text aloud and times a recording. The thumbnail handlers share
' currentBlacks and blackScroll: hovering rebuilds the strip, the arrows shift it, and leaving
' resets the offset. A search jump loads the target page first, then a background thread waits for
' JSObjectReady before marshalling the jump back to the UI thread.
Imports System.IO
Imports System.IO.Directory
Imports System.Text.RegularExpressions
Imports System.Web
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports Awesomium.Core
Imports Awesomium.Windows.Forms
Imports DotNetSpeech
Imports System.Data.SQLite


Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

    '阅读页面的三种状况
    '指示当前界面阅读的书
    '存储阅读界面下当前阅读的父章节的ID
    '存储当前阅读主browser 的URL，该URL是经过CombineRealUrl处理的，将base64编码的url转化成
    '实际的URL
    '标记窗口打开时打开的笔记
    '用来标记当前的文档(对话框)的DocumentReady 事件是否已经触发

    '指示当前显示的章节所包含的黑图列表
    '指示当前左右拉动条的滚动刻度（0-7）
    '记录当前界面的hVal,在界面初始化前后记录，以便高亮时恢复原始界面查看

    Private Sub BlackLabel_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles BlackLabel.MouseMove

        '悬浮tag=_self的黑图标，出现黑图列表
        Dim tags As String
        tags = sender.tag
        ' Only a sender whose Tag is "_self" opens the list; any other tag leaves the panel
        ' untouched.
        If tags = "_self" Then
            ListPicPanel.Visible = True
            ListPicPanel.Show()
            ListPicPanel.BringToFront()

            ' Places the list label 22 pixels past the content browser's left edge plus the shade
            ' panel's width.
            ListBlackLabel.Left = ContentBrowser.Left + ShadeDisplayPanel.Width + 22

            '清除还没消失的Panel的所有图片
            For i As Integer = ImagePanel.Controls.Count - 1 To 0 Step -1
                ' Walking backwards keeps the index valid, because each disposed PictureBox leaves
                ' the collection; the Click handler is detached first so the old thumbnail no
                ' longer calls BlackThumbnailOnClick.
                Dim pic As PictureBox = ImagePanel.Controls(i)
                RemoveHandler pic.Click, AddressOf BlackThumbnailOnClick
                pic.Dispose()
            Next
            ImagePanel.Controls.Clear()

            '开始添加本章所包含的黑图内容
            Dim tempLeft As Integer = 0
            Dim tempWidth As Integer = 72
            Dim tempMargin As Integer = 20
            Dim total As Integer = (tempWidth + tempMargin) * currentBlacks.Count - tempMargin
            '（章节内容中显示的黑图的顺序为章节顺序，而黑图列表中的图片顺序为时间逆序）
            For i As Integer = 0 To currentBlacks.Count - 1
                ' Reads currentBlacks from the end, so with three entries the strip shows items 2,
                ' 1, 0 from left to right.
                Dim ca As BlackInfo = currentBlacks(currentBlacks.Count - 1 - i)
                Dim pic As New PictureBox
                ' Each thumbnail sits 92 pixels (72 wide plus a 20 margin) right of the previous
                ' one: 0, 92, 184 and so on.
                pic.Left = tempLeft
                pic.Top = tempMargin
                pic.Width = 72
                pic.Height = 100
                ' The BlackInfo travels in the Tag so the click handler can find the URL to load
                ' without a lookup.
                pic.Tag = ca
                pic.SizeMode = PictureBoxSizeMode.StretchImage
                pic.BorderStyle = BorderStyle.FixedSingle
                pic.Image = ca.BlackImage
                AddHandler pic.Click, AddressOf BlackThumbnailOnClick
                tempLeft += tempWidth + tempMargin
                ImagePanel.Controls.Add(pic)
            Next
        End If

    End Sub

    '针对黑图列表中的横向滚动，右移
    Private Sub RightLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RightLabel.Click

        ' Seven thumbnails fit in view, so paging right stops once only seven remain past the
        ' offset; with 10 images blackScroll goes 0, 1, 2, 3 and stops at 3 (10 - 3 = 7).
        If currentBlacks.Count > 7 AndAlso currentBlacks.Count - blackScroll > 7 Then
            blackScroll += 1
            Dim tempLeft As Integer = 0
            Dim tempWidth As Integer = 72
            Dim tempMargin As Integer = 20
            Dim total As Integer = (tempWidth + tempMargin) * currentBlacks.Count - tempMargin
            ' Thumbnails are laid out again so that index blackScroll sits at x=0, at a pitch of
            ' 72+20=92 pixels.
            tempLeft -= blackScroll * (tempWidth + tempMargin)
            ' Controls keep the reversed order set up on hover, so only their Left values change
            ' and no thumbnail is rebuilt.
            For i As Integer = 0 To ImagePanel.Controls.Count - 1
                Dim pic As PictureBox = ImagePanel.Controls(i)
                pic.Left = tempLeft
                tempLeft += tempWidth + tempMargin
            Next
        End If

    End Sub

    '针对黑图列表中的横向滚动，左移
    Private Sub LeftLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LeftLabel.Click

        ' The offset never drops below zero; at blackScroll 0 the first thumbnail is back at x=0.
        If currentBlacks.Count > 7 AndAlso blackScroll > 0 Then
            blackScroll -= 1
            Dim tempLeft As Integer = 0
            Dim tempWidth As Integer = 72
            Dim tempMargin As Integer = 20
            Dim total As Integer = (tempWidth + tempMargin) * currentBlacks.Count - tempMargin
            ' For example, blackScroll 2 puts the first thumbnail at -184, leaving the third at
            ' x=0.
            tempLeft -= blackScroll * (tempWidth + tempMargin)
            For i As Integer = 0 To ImagePanel.Controls.Count - 1
                Dim pic As PictureBox = ImagePanel.Controls(i)
                pic.Left = tempLeft
                tempLeft += tempWidth + tempMargin
            Next
        End If
    End Sub

    '点击黑图列表中的图片，加载并界面跳转至该黑图所在的章节
    Private Sub BlackThumbnailOnClick(ByVal sender As Object, ByVal e As System.EventArgs)

        ' Hides the black label and the list and shows the book name before navigating, so the
        ' header shows the book name while the chapter loads.
        BlackLabel.Visible = False
        BlackLabel.Hide()
        BookNameLabel.Show()
        ListPicPanel.Hide()
        ' The clicked BlackInfo and the scroll flag are stored before LoadURL is called, so both
        ' are already set when the load begins.
        currentBlackInfo = sender.tag
        isBlackScrollTop = True
        LoadURL(currentBlackInfo.Url)

    End Sub

    '绘制黑图列表所在的panel底部line
    Private Sub ListPicPanel_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles ListPicPanel.Paint

        Dim Des As Graphics = e.Graphics
        Using PenOrg As New Pen(Color.FromArgb(235, 235, 235))
            ' Draws a one-pixel rule at y=40 across the full form width, which is wider than the
            ' panel, so it always reaches the right edge.
            Des.DrawLine(PenOrg, 0, 40, Me.Width, 40)
        End Using

    End Sub

    '绘制笔记列表所在的panel底部边框
    Private Sub NoteInfoListFocusPanel_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs)

        Dim Des As Graphics = e.Graphics
        Using br As New SolidBrush(Color.FromArgb(178, 178, 178)), pn As New Pen(br)
            ' The border size is fixed at 293 by 461 and does not follow the panel's actual size.
            Des.DrawRectangle(pn, New Rectangle(0, 0, 293, 461))
        End Using

    End Sub

    Private Sub ListBlackLabel_Click(sender As Object, e As EventArgs) Handles ListBlackLabel.Click

        ' Clicking the label inside the list behaves exactly like clicking the main black label.
        BlackLabel_Click(sender, e)

    End Sub

    Private Sub ListPicPanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListPicPanel.MouseLeave

        ' MouseLeave also fires when the pointer moves onto a child control, so the panel hides
        ' only if the cursor is really outside its client area; the offset resets so the next
        ' opening starts at the first page.
        Dim cPosition As Point
        cPosition = ListPicPanel.PointToClient(MousePosition)
        If Not ListPicPanel.ClientRectangle.Contains(cPosition) Then
            ListPicPanel.Hide()
            blackScroll = 0
        End If

    End Sub

    Private Sub ImagePanel_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ImagePanel.MouseLeave
        Dim cPosition As Point
        ' Tests against ListPicPanel rather than ImagePanel, so moving from the images onto the
        ' rest of the list panel keeps it open.
        cPosition = ListPicPanel.PointToClient(MousePosition)
        If Not ListPicPanel.ClientRectangle.Contains(cPosition) Then
            ListPicPanel.Hide()
            blackScroll = 0
        End If
    End Sub

    Private Sub Awesomium_Windows_Forms_WebControl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ContentBrowser.Click
        '记录点击时该界面的窗口偏移量
        ViewStatus = ViewOnResult.ContentResult
        Try
            ' Any script failure is swallowed, leaving scrollTop at its previous value.
            scrollTop = ContentBrowser.ExecuteJavascriptWithResult("document.body.scrollTop;")
        Catch
        End Try

    End Sub

    Private Sub NoteScroll_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoteScroll.Scroll

        ' DoEvents lets the panel repaint at the new position while the scroll bar is still being
        ' dragged.
        NoteListFocusPanel.AutoScrollPosition = New Point(0, NoteScroll.Value)
        Application.DoEvents()

    End Sub

    '笔记内容滚动条滚动事件
    Private Sub NoteListScroll_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoteListScroll.Scroll
        NoteInfoListFocusPanel.AutoScrollPosition = New Point(0, NoteListScroll.Value)
        Application.DoEvents()

    End Sub

    '在资源容器panel左边绘制分隔线
    Private Sub ResourceFocusPanel_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles ResourceFocusPanel.Paint

        Using pn As New Pen(Color.FromArgb(209, 192, 165))
            e.Graphics.DrawLine(pn, 0, 0, 0, Me.Height)
        End Using

    End Sub

    '禁用右键菜单
    Private Sub Awesomium_Windows_Forms_WebControl_ShowContextMenu(ByVal sender As Object, ByVal e As Awesomium.Core.ContextMenuEventArgs) Handles SubContentBrowser.ShowContextMenu, ResourcesContentBrowser.ShowContextMenu, NoteBrowser.ShowContextMenu, MapSubContentBrowser.ShowContextMenu
        ' Marking the event handled suppresses the menu for these four browsers only;
        ' ContentBrowser is not in the list.
        e.Handled = True
    End Sub

    ''' <summary>
    ''' Toggles the search panel: if it is showing, it restores the side buttons and hides it;
    ''' otherwise it places and shows it according to the free width.
    ''' </summary>
    Private Sub AutoSearchPanel()

        If SearchFocusPanel.Visible = True Then
            ' Prev and next come back only while a file is open, and only for a button whose Tag
            ' holds a target.
            If Me.currentFileId <> "" Then
                If Not PrevBtn.Tag Is Nothing Then
                    PrevBtn.Enabled = True
                    PrevBtn.Image = My.Resources.ReadPre
                End If
                If Not NextBtn.Tag Is Nothing Then
                    NextBtn.Enabled = True
                    NextBtn.Image = My.Resources.ReadNext
                End If
            End If
            NoteListBtn.Left = ContentBrowser.Right
            ResourcesBtn.Left = ContentBrowser.Right
            SearchBtn.Left = ContentBrowser.Right
            DiscussBtn.Left = ContentBrowser.Right

            BookmarkButton.Visible = True
            NoteListBtn.BringToFront()
            ResourcesBtn.BringToFront()
            SearchBtn.BringToFront()
            DiscussBtn.BringToFront()
            SearchFocusPanel.Visible = False
            SearchFocusPanel.Hide()
            SearchScroll.Hide()
        Else

            ' With more than 455 pixels between the search button and the form's right edge, the
            ' panel docks beside the content and the tab buttons shift left by their width plus
            ' the 17-pixel scroll bar.
            If Me.Width - SearchBtn.Left > 455 Then
                SearchFocusPanel.Left = ContentBrowser.Right
                ' The scroll bar overlays the panel's last 17 pixels.
                SearchScroll.Left = SearchFocusPanel.Left + SearchFocusPanel.Width - 17
                NoteListBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                ResourcesBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                SearchBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                DiscussBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                BookmarkButton.Visible = False
                _headSearchPanel.leftRight(MySearchHeadPanel.LeftAndRignt.left, MySearchHeadPanel.NoteAndResource.search, currentUrl)
            Else
                ' In a narrow window the chapter panel is hidden and the search panel overlaps the
                ' content by 360 pixels.
                ChapterFocusPanel.Hide()
                chapterScroll.Hide()
                SearchFocusPanel.Left = ContentBrowser.Right - 360
                SearchScroll.Left = SearchFocusPanel.Left + SearchFocusPanel.Width - 17
                _headSearchPanel.leftRight(MySearchHeadPanel.LeftAndRignt.right, MySearchHeadPanel.NoteAndResource.search, currentUrl)

            End If

            ' Page navigation stays disabled for as long as the search panel is open.
            PrevBtn.Enabled = False
            PrevBtn.Image = My.Resources.ReaderPreDisable
            NextBtn.Enabled = False
            NextBtn.Image = My.Resources.ReaderNextDisable

            SearchFocusPanel.Visible = True
            SearchFocusPanel.Show()
            SearchFocusPanel.BringToFront()
            SearchScroll.Show()
            SearchScroll.BringToFront()
            trackBar.BringToFront()

        End If
        Return
    End Sub

    ''' <summary>
    ''' A non-empty term searches the page and the book's other files; an empty term loads this
    ''' book's search history instead. Both paths feed one list control whose height follows the row
    ''' count.
    ''' </summary>
    Private Sub LoadSearch(Optional searchString As String = "")

        Dim isFromHistory As Boolean = False

        Dim searchList As New List(Of String)
        Dim searchResultList As New List(Of IDictionary(Of String, Object))
        Dim historyResultList As New List(Of IDictionary(Of String, Object))

        If searchString <> "" Then
            ' Backslashes are escaped before quotes so the backslash added for a quote is not
            ' doubled: a'b\ becomes a\'b\\ inside the JavaScript string.
            Dim jsResult As JSValue = ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIFinder.find('{0}')", searchString.Replace("\", "\\").Replace("'", "\'")))
            ' The finder returns a JSON array of objects, and each one contributes its
            ' contextText.
            ' A page without the finder answers "undefined": it has no in-page results, and the
            ' other files are still searched below.
            Dim objArr As JArray = If(jsResult.ToString = "undefined", Nothing, CType(JArray.Parse(jsResult), JArray))
            If Not objArr Is Nothing AndAlso objArr.Count > 0 Then
                Dim i As Integer = 0
                For Each jo As JObject In objArr
                    searchList.Add(jo.Item("contextText").ToString)
                    i += 1
                Next
            End If

            If searchString <> "" Then
                ' Excludes the file being read, since its hits come from the in-page finder;
                ' single quotes are doubled to stay inside the SQL string literals.
                Dim searchResultSql As String = String.Format("SELECT chapter_id,file_id,file_url,title,text_content FROM T_FILE WHERE BOOK_ID = '{0}' AND FILE_ID <> '{1}' AND TEXT_CONTENT LIKE '%{2}%'", Replace(currentBook.BookId, "'", "''"), Replace(currentFileId, "'", "''"), Replace(searchString, "'", "''"))
                searchResultList = DBM.DBQuery(DBM.GetConnection("DS_MBP"), searchResultSql, Nothing)
                If searchResultList.Count > 0 Then
                    For i As Integer = 0 To searchResultList.Count - 1
                        Dim matchRegex As Regex = New Regex(Regex.Escape(searchString))
                        ' Regex.Escape makes the term match literally and case-sensitively; text
                        ' "abcabc" with term "bc" stores "中找到 2 个结果".
                        searchResultList(i).Add("SEARCH_COUNT", "中找到 " & matchRegex.Matches(searchResultList(i).Item("TEXT_CONTENT").ToString).Count & " 个结果")
                        searchResultList(i).Add("SEARCH_TEXT", searchString)
                    Next
                End If
            End If
            isFromHistory = False
        Else
            ' History rows come newest first, ordered by SEARCH_TIME.
            Dim searchHistorySql As String = String.Format("SELECT SEARCH_TEXT,SEARCH_TIME,BOOK_ID FROM T_SEARCH WHERE BOOK_ID= '{0}' ORDER BY SEARCH_TIME DESC", Replace(currentBook.BookId, "'", "''"))
            historyResultList = DBM.DBQuery(DBM.GetConnection("DS_MBP"), searchHistorySql, Nothing)
            isFromHistory = True
        End If

        ' Each row is allotted 60 pixels plus one extra 60-pixel row; 3 finder hits, 2 files and
        ' no history give 3*60 + 2*60 + 60 = 360.
        Dim hi As Integer = CInt(searchList.Count * 60 + searchResultList.Count * 60 + historyResultList.Count * 60 + 60)


        ' The scroll bar appears only when the rows are at least as tall as the visible list.
        If hi < SearchListFocusPanel.Height Then
            SearchScroll.Hide()
        Else
            SearchScroll.Show()
            SearchScroll.BringToFront()
        End If

        SearchScroll.Maximum = hi + 5

        ' "/" yields a Double that is rounded on assignment; with Maximum 365, a 365-pixel bar and
        ' a 400-pixel panel this gives 1 + 400 = 401.
        SearchScroll.LargeChange = SearchScroll.Maximum / SearchScroll.Height + SearchListFocusPanel.Height

        ' When the list is more than 20 pixels taller than the rows, the inner panel takes the
        ' note list panel's height minus 10; otherwise it is exactly as tall as the rows.
        If SearchListFocusPanel.Height > hi + 20 Then
            _SearchPanel.Height = NoteListFocusPanel.Height - 10
        Else
            _SearchPanel.Height = hi
        End If
        ' Old rows are cleared before the new ones are added, so repeated searches do not stack.
        _SearchPanel.ClearAllNotes()
        _SearchPanel.AddSears(searchList, searchResultList, historyResultList, isFromHistory, searchString)

    End Sub

    Private Sub SearchBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchBtn.Click
        ' Initial("search") is called both before and after the toggle.
        Initial("search")
        ResourceFocusPanel.Visible = False
        NoteFocusPanel.Visible = False
        panelDis.Visible = False
        Panel_Menu.Visible = False
        NoteScroll.Hide()
        Panel_MarkColor.Visible = False
        AutoSearchPanel()
        ' LoadSearch without a term loads history, and only when the toggle has just opened the
        ' panel.
        If SearchFocusPanel.Visible = True Then
            LoadSearch()
        End If
        Initial("search")

    End Sub

    Private Sub SearchBtn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles SearchBtn.MouseMove
        SearchBtn.Image = My.Resources.ReadSearchHover
    End Sub

    Private Sub SearchBtn_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchBtn.MouseLeave
        ' While searchClick is true the hover image is kept after the pointer leaves.
        If searchClick = True Then

        Else
            SearchBtn.Image = My.Resources.ReadSearch

        End If
    End Sub

    Private Sub SearchScroll_Scroll(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SearchScroll.Scroll
        SearchListFocusPanel.AutoScrollPosition = New Point(0, SearchScroll.Value)
        Application.DoEvents()

    End Sub

    Private Sub HistorySearchOnClick(ByVal sender As Object, ByVal tmpDict As IDictionary(Of String, Object)) Handles _SearchPanel.HistorySearchOnClick
        ' Re-runs a history entry's term and copies it into the header's search box so the two
        ' stay in step.
        LoadSearch(tmpDict.Item("SEARCH_TEXT"))
        _headSearchPanel.AutoSearchText(tmpDict.Item("SEARCH_TEXT"))
    End Sub

    Private Sub LoadSearchResultOnClick(ByVal sender As Object, ByVal tmpIndex As Integer) Handles _SearchPanel.LoadSearchResultOnClick
        ' Asks the finder for the vertical position of hit tmpIndex, scrolls the page there, then
        ' passes the same index to MIFinder.show.
        Dim jsResult As JSValue = ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIFinder.getPosition('{0}')", tmpIndex))
        ContentBrowser.ExecuteJavascript(String.Format("window.scrollTo(0,{0})", jsResult.ToString()))
        ContentBrowser.ExecuteJavascript(String.Format("MIFinder.show('{0}')", tmpIndex))
    End Sub

    '跳转到笔记列表
    Private Sub JumpSearchResultToNoteOnClick(ByVal sender As Object, ByVal tmpDict As IDictionary(Of String, Object)) Handles _SearchPanel.JumpSearchResultToNoteOnClick

        Dim tmpChapter As New Chapter
        tmpChapter = Chapter.GetById(tmpDict.Item("CHAPTER_ID"))
        ' FILE_URL is appended directly after the book id, so prefix P, book B and file "/x.html"
        ' give P/B/x.html.
        Dim tmpurl As String = String.Format("{0}/{1}{2}", theServerPrefix, currentBook.BookId, tmpDict.Item("FILE_URL"))
        Dim tmpbook As New Book
        ' A chapter that is not Ready stops the jump with a message and clears NoteListBtn.Tag.
        If tmpChapter.Status <> Chapter.ChapterStatus.Ready Then
            MessageBox.Show("该章节尚未下载，请下载后跳转！", "系统提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            NoteListBtn.Tag = Nothing
            Return
        Else
            ' The chapter is parked on _SearchPanel so the waiting thread can pass it back once
            ' the page's scripts are ready.
            _SearchPanel.tmpChapter = tmpChapter
            LoadURL(tmpurl)
            GetPageNo("", tmpDict.Item("FILE_ID"))
            ' Waiting runs on a background thread so the UI keeps pumping while the page loads,
            ' and the thread does not keep the process alive at exit.
            Dim MyThread As New Threading.Thread(AddressOf WaitForSearchJump)
            MyThread.IsBackground = True
            MyThread.Start(tmpDict)
        End If


    End Sub

    Sub WaitForSearchJump(ByVal tmpDict As IDictionary(Of String, Object))
        While True
            ' Polls every 500 ms with no time limit; Invoke runs the jump on the UI thread, which
            ' owns the controls.
            If JSObjectReady = True Then
                Me.Invoke(New Threading.ThreadStart(
                    Sub()
                        Chapter_StateChangedOnClick(currentBook, _SearchPanel.tmpChapter, tmpDict.Item("SEARCH_TEXT").ToString)
                    End Sub))
                Exit While
            Else
                Threading.Thread.Sleep(500)
            End If
        End While
    End Sub

    Private Sub Awesomium_Windows_Forms_WebControl_ConsoleMessage(ByVal sender As System.Object, ByVal e As Awesomium.Core.ConsoleMessageEventArgs) Handles ContentBrowser.ConsoleMessage, SubContentBrowser.ConsoleMessage, MapSubContentBrowser.ConsoleMessage

    End Sub

    Private Sub Awesomium_Windows_Forms_WebControl_DocumentReady(ByVal sender As System.Object, ByVal e As Awesomium.Core.DocumentReadyEventArgs) Handles ContentBrowser.DocumentReady

        ' Only the first DocumentReady after the flag is cleared lowers documentAndJSObjectReady;
        ' later events for the same flag state are ignored.
        If DocumentReady = False Then
            documentAndJSObjectReady -= 1
            DocumentReady = True
        End If

    End Sub

    '点击资源界面
    Private Sub Awesomium_Windows_Forms_WebControl_Click_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ResourcesContentBrowser.Click
        ViewStatus = ViewOnResult.ResourcesResult
    End Sub

    Private Sub NoteBrowser_Windows_Forms_WebControl_DocumentReady(ByVal sender As System.Object, ByVal e As Awesomium.Core.DocumentReadyEventArgs) Handles NoteBrowser.DocumentReady

        ' The browser gets keyboard focus first so editorFocus can place the caret.
        NoteBrowser.Select()

        If currentNote.RichText = "" Then
            ' 自动聚焦到添加笔记内容框
            NoteBrowser.ExecuteJavascript("editorFocus()")
        End If
        '游客状态不能修改
        If currentNote.CreatorId <> "" AndAlso currentNote.CreatorId <> currentUser.UserId Then
            ' A note by someone else becomes read-only; an empty CreatorId counts as the reader's
            ' own note.
            NoteBrowser.ExecuteJavascript("changeEventFlag(false)")
            NoteBrowser.ExecuteJavascript("setContenteditable(false)")
        End If

    End Sub

    Private Sub AudioNoteCloseLabel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AudioNoteCloseLabel.Click

    End Sub

    Private Sub AudioLabel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AudioLabel.Click

    End Sub

    Private Sub OnMIBNoteAudioCallback(ByVal urlString As String)

        Dim audioURL As Uri = New Uri(urlString)
        Dim inputdic As System.Collections.Specialized.NameValueCollection

        ' Reads the callback's query string; without parameters nothing plays.
        inputdic = HttpUtility.ParseQueryString(audioURL.Query)
        Dim audioPath As String
        Dim tltle As String
        Dim oldAudioPath As String
        Dim reciteTime As String
        Dim tempAudioPath As String
        If inputdic IsNot Nothing Then
            If inputdic.Count = 0 Then
                Return
            End If
            reciteTime = inputdic("lat") '录音时长
            tltle = inputdic("title") '录音标题

            oldAudioPath = Path.Combine(userDataPath, currentBook.BookId, "imagefile", "AUDIO", inputdic("uuid") & ".mp4")
            If File.Exists(oldAudioPath) Then    '判断现有文件
                audioPath = oldAudioPath
            Else
                '非笔记创建者状态，则直接从服务器下载录音文件
                If Me.currentNote.CreatorId <> "" AndAlso Me.currentNote.CreatorId <> currentUser.UserId Then
                    audioPath = MssvcClient.GetAttachmentInfo(inputdic("uuid"))
                Else
                    ' The owner's path also fetches from the server, then ensures the AUDIO and
                    ' AUDIOTEMP folders exist and passes the server, temp and cache paths, in that
                    ' order, to the worker; if the worker is busy, no copy is started.
                    audioPath = MssvcClient.GetAttachmentInfo(inputdic("uuid"))

                    Dim attAudioPathTemp = Path.Combine(userDataPath, currentBook.BookId, "imagefile", "AUDIO")
                    If Not Directory.Exists(attAudioPathTemp) Then
                        Directory.CreateDirectory(attAudioPathTemp)
                    End If
                    Dim attCheckPathTemp = Path.Combine(userDataPath, currentBook.BookId, "imagefile", "AUDIOTEMP")

                    tempAudioPath = Path.Combine(userDataPath, currentBook.BookId, "imagefile", "AUDIOTEMP", inputdic("uuid") & ".mp4")
                    If Not Directory.Exists(attCheckPathTemp) Then
                        Directory.CreateDirectory(attCheckPathTemp)
                    End If
                    Dim paths As New List(Of String)
                    paths.Add(audioPath)
                    paths.Add(tempAudioPath)
                    paths.Add(oldAudioPath)
                    If Me.BackgroundWorker_LoadFormUrl.IsBusy <> True Then
                        Me.BackgroundWorker_LoadFormUrl.RunWorkerAsync(paths)
                    End If
                End If
            End If

            AudioLabel.Image = My.Resources.ReadNoteInfoPause
            AudioLongLabel.Text = "00:00"
            ' An open player is closed and shown again so the new clip, title and audio mode
            ' replace the old ones.
            If ReadForm.BrivovikPlayerIsopen Then
                BrivovikPlayer.Close()
                ReadForm.BrivovikPlayerIsopen = False
                BrivovikPlayer.path = audioPath
                BrivovikPlayer.title = tltle
                BrivovikPlayer.Audio = "Y"
                BrivovikPlayer.Show()
                ReadForm.BrivovikPlayerIsopen = True
            Else
                BrivovikPlayer.path = audioPath
                BrivovikPlayer.title = tltle
                BrivovikPlayer.Audio = "Y"
                BrivovikPlayer.Show()
                ReadForm.BrivovikPlayerIsopen = True
            End If
            NoteAudioTimer.Enabled = True
        End If

    End Sub

    Private Sub OnMIBNoteImageCallback(ByVal urlString As String)

        Dim realUrl As String = CombineRealUrl(urlString)
        Dim noteImageForm As New NoteImageForm
        noteImageForm.currentBook = currentBook
        noteImageForm.LoadGallery(realUrl)

        If noteImageForm.ShowDialog = Windows.Forms.DialogResult.OK Then
            NoteBrowser.ExecuteJavascript(String.Format("document.getElementById('{0}').scrollIntoView();", noteImageForm.currentImageId))
        End If
    End Sub

    Private Sub NoteAudioTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoteAudioTimer.Tick

    End Sub

    '启动朗读
    Private Sub ReciteDToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ReciteDToolStripMenuItem.Click

        Try
            ' SpFlags still at its default marks first use: the voice is created once, async and
            ' slightly slow, then reused.
            If SpFlags = DotNetSpeech.SpeechVoiceSpeakFlags.SVSFDefault Then
                SpFlags = DotNetSpeech.SpeechVoiceSpeakFlags.SVSFlagsAsync
                voice = New DotNetSpeech.SpVoice
                voice.Rate = -2
            End If

            Dim readContent As String = CStr(Me.ContentBrowser.Tag)
            ' Picks the second installed voice (index 1); any exception here or in Speak ends in
            ' the error message, and the async flag lets Speak return at once.
            voice.Voice = voice.GetVoices()(1)
            voice.Speak(readContent, SpFlags)

        Catch ex As Exception
            MessageBox.Show("朗读失败，缺少系统自带组件 TTS 语言包，请手动修复或检查本地系统是否完整", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        End Try

    End Sub

    'TimerRecord
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerRecord.Tick

        ' Elapsed time comes from clock minutes and seconds with a borrow: start 58:50, now 00:05
        ' gives -45 s, so 15 s, and -59 min becomes 1, shown as "01:15".
        minTime = DateTime.Now.Minute - minuteStart
        sedTime = DateTime.Now.Second - secondStart
        If (sedTime < 0) Then
            sedTime = sedTime + 60
            minTime = minTime - 1
        End If
        If minTime < 0 Then
            minTime = minTime + 60
        End If
        If sedTime < 10 Then
            ' A single leading "0" suffices for minutes because the 300-second cap keeps them at 5
            ' or below.
            LabRecordTime.Text = "0" + minTime.ToString() + ":0" + sedTime.ToString()
        Else
            LabRecordTime.Text = "0" + minTime.ToString & ":" + sedTime.ToString()
        End If

        '录音时长达到300秒则停止录音
        If (minTime * 60 + sedTime) >= 300 Then
            minTime = 5 : sedTime = 0
            TimerRecord.Enabled = False
            SoundRecording()
        End If

    End Sub

End Class
