' Handles the reading view's media and note actions. It opens a video player for a link found in
' the page, and it draws highlights and notes by calling the page's MIMarkManager script through
' ContentBrowser. It also serves the selection context menu: copy, encyclopedia and dictionary
' lookup, delete, extend and merge. Menu handlers read the selection or the affected notes from
' the Tag of the context menu or its items, so those Tags must be filled before an item is
' clicked. CreateNote is the shared path that turns the script's JSON result into a Note. The note
' editor in NoteBrowser, hosted by _noteCreatePanel, raises the events that drive saving, closing
' and attachment insertion.
Imports System.Text
Imports System.Web
Imports System.IO
Imports Newtonsoft.Json.Linq
Imports EvteLor.CustomControls
Imports Awesomium.Windows.Forms
Imports Awesomium.Core
Imports System.Drawing.Drawing2D
Imports EvteLor.Scripts
Imports System.Drawing.Imaging
Imports System.Threading
Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 显示视频播放器
    ''' </summary>
    ''' <param name="urlstring"></param>
    ''' <remarks></remarks>
    Private Sub ShowVideoPlayer(ByVal urlstring As String)

        ' Tells the player whether to store a VideoRecord; it becomes True only when both a
        ' section id and a file id are known.
        Dim isSaveOrNot As Boolean = False

        ' When FromUrlString gives Nothing for the link, no player is opened.
        Dim mediaUrl As VideoInfo = VideoInfo.FromUrlString(urlstring)
        If mediaUrl Is Nothing Then Return

        Dim mediaFileUri As Uri = Nothing

        '判断播放器是否打开 需要保存的时候，创建视频资料
        Try
            ' In the content view, ids the link lacks are taken from the current page.
            If Me.ViewStatus = ViewOnResult.ContentResult Then
                If mediaUrl.SectionId Is Nothing AndAlso currentSection.SectionId <> "" Then mediaUrl.SectionId = currentSection.SectionId
                If mediaUrl.FileId Is Nothing AndAlso Me.currentFileId <> "" Then mediaUrl.FileId = Me.currentFileId
            End If
            ' Without both ids no new record is built, so currentVideo keeps whatever it held
            ' before and isSaveOrNot stays False.
            If mediaUrl.SectionId IsNot Nothing AndAlso mediaUrl.FileId IsNot Nothing Then
                isSaveOrNot = True
                currentVideo = New VideoRecord With {.BookId = Me.currentBook.BookId, .ChapterId = Me.currentChapter.ChapterId, .SectionId = mediaUrl.SectionId, .FileId = mediaUrl.FileId, .MediaTitle = mediaUrl.Title, .MediaFileUrl = mediaUrl.FileUrl}
            End If
        Catch ex As Exception
            ' Any exception while reading the current ids only turns saving off; the video is
            ' still played below.
            isSaveOrNot = False
        End Try
        If mediaUrl.FileUrl.StartsWith("http://") Then
            mediaFileUri = New Uri(mediaUrl.FileUrl)
            '判断播放器是否打开
            If BrivovikPlayerIsopen = True Then
                ' When the flag says the player is open, it is closed before its fields are reset
                ' and then shown again; every branch sets the flag True after Show.
                BrivovikPlayer.Close()
                BrivovikPlayerIsopen = False
                BrivovikPlayer.vidioRecord = currentVideo
                BrivovikPlayer.isSaveOrNot = isSaveOrNot
                BrivovikPlayer.path = mediaFileUri.ToString()
                ' A String compared with Nothing in VB counts Nothing as "", so a missing or empty
                ' title leaves the player's previous title in place.
                If mediaUrl.Title <> Nothing Then BrivovikPlayer.title = mediaUrl.Title
                BrivovikPlayer.Show()
                BrivovikPlayerIsopen = True
            Else
                BrivovikPlayer.vidioRecord = currentVideo
                BrivovikPlayer.isSaveOrNot = isSaveOrNot
                BrivovikPlayer.path = mediaFileUri.ToString()
                If mediaUrl.Title <> Nothing Then BrivovikPlayer.title = mediaUrl.Title
                BrivovikPlayer.Show()
                BrivovikPlayerIsopen = True
            End If
        ElseIf mediaUrl.FileUrl(0) = "/"c Then
            '判断播放器是否打开
            If BrivovikPlayerIsopen = True Then
                BrivovikPlayer.Close()
                BrivovikPlayer.vidioRecord = currentVideo
                BrivovikPlayer.isSaveOrNot = isSaveOrNot
                BrivovikPlayerIsopen = False
                ' Slashes become backslashes and the result is appended directly to
                ' GetBookDirectory() with no separator added, e.g. "/media/a.mp4" adds
                ' "\media\a.mp4".
                BrivovikPlayer.path = currentBook.GetBookDirectory() & mediaUrl.FileUrl.Replace("/"c, "\"c)
                If mediaUrl.Title <> Nothing Then BrivovikPlayer.title = mediaUrl.Title
                BrivovikPlayer.Show()
                BrivovikPlayerIsopen = True
            Else
                BrivovikPlayer.vidioRecord = currentVideo
                BrivovikPlayer.isSaveOrNot = isSaveOrNot
                BrivovikPlayer.path = currentBook.GetBookDirectory() & mediaUrl.FileUrl.Replace("/"c, "\"c)
                If mediaUrl.Title <> Nothing Then BrivovikPlayer.title = mediaUrl.Title
                BrivovikPlayer.Show()
                BrivovikPlayerIsopen = True
            End If

        Else
            ' The section FileUrl up to its last "/" is used as the folder, e.g.
            ' "text/ch1/p1.html" with link "v.mp4" gives "text/ch1/v.mp4". The section FileUrl
            ' must contain a "/", because Substring(0, -1) throws.
            Dim fileUrl = Me.currentSection.FileUrl.Substring(0, Me.currentSection.FileUrl.LastIndexOf("/")) & "/" & mediaUrl.FileUrl
            '判断播放器是否打开
            If BrivovikPlayerIsopen = True Then
                BrivovikPlayer.Close()
                BrivovikPlayerIsopen = False
                BrivovikPlayer.vidioRecord = currentVideo
                BrivovikPlayer.isSaveOrNot = isSaveOrNot
                ' After replacement the relative path has no leading backslash, e.g.
                ' "text\ch1\v.mp4", unlike the "/" branch.
                BrivovikPlayer.path = currentBook.GetBookDirectory() & fileUrl.Replace("/"c, "\"c)
                If mediaUrl.Title <> Nothing Then BrivovikPlayer.title = mediaUrl.Title
                BrivovikPlayer.Show()
                BrivovikPlayerIsopen = True
            Else
                BrivovikPlayer.vidioRecord = currentVideo
                BrivovikPlayer.isSaveOrNot = isSaveOrNot
                BrivovikPlayer.path = currentBook.GetBookDirectory() & fileUrl.Replace("/"c, "\"c)
                If mediaUrl.Title <> Nothing Then BrivovikPlayer.title = mediaUrl.Title
                BrivovikPlayer.Show()
                BrivovikPlayerIsopen = True
            End If

        End If

    End Sub


    ''' <summary>
    ''' 全文搜索
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SearchViewContent(ByVal searchContent As String)
        Dim fileResult As IList(Of IDictionary(Of String, Object))
        ' A Nothing search becomes "", and single quotes are doubled so the text stays inside the
        ' SQL literal, e.g. it's becomes it''s. An empty search gives the pattern '%%', which
        ' matches every row whose TEXT_CONTENT is not NULL.
        Dim sql As String = String.Format("SELECT * FROM T_FILE WHERE TEXT_CONTENT LIKE '%{0}%'", If(searchContent, "").Replace("'", "''"))
        fileResult = New List(Of IDictionary(Of String, Object))
        ' The query runs on the connection returned for the current book's id.
        fileResult = DBM.DBQueryV(DBM.GetConnection(currentBook.BookId), sql)

    End Sub

    ''' <summary>
    ''' 关闭所有的媒体。
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub CloseAudioOrVideo()
        '先检测播放器并关闭
        If Me.RecordPanel.Visible Then
            ' Acts only while RecordPanel is visible, so calling it when no media is shown does
            ' nothing. BlackLabelControl runs only when the label is visible and its Tag is not
            ' "_blank".
            If Me.BlackLabel.Visible And BlackLabel.Tag <> "_blank" Then
                BlackLabelControl()
            End If
            Me.RecordPanel.Visible = False
            MediaCloseButton.Visible = False
            ' Focus returns to the content browser once the media controls are hidden.
            ContentBrowser.Select()
        End If
    End Sub
    ''' <summary>
    ''' 阅读界面，同步笔记
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NoteSyncTimer_Tick(sender As System.Object, e As System.EventArgs) Handles NoteSyncTimer.Tick

        ' RunWorkerAsync throws if the worker is still busy, so the IsBusy test keeps an
        ' overlapping tick from starting a second sync. Sync also waits for the network and for
        ' GM.currentUser to be set.
        If Not SyncCloudrNoteWorker.IsBusy AndAlso My.Computer.Network.IsAvailable AndAlso GM.currentUser IsNot Nothing Then
            SyncCloudrNoteWorker.RunWorkerAsync()
        End If

    End Sub

    Private Sub SyncCloudrNoteWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles SyncCloudrNoteWorker.DoWork
        ' Runs on the BackgroundWorker's thread, not on the UI thread.
        SyncNote()
    End Sub

    ''' <summary>
    ''' Draws a mark over the offsets through the page script and builds a Note from the JSON it
    ''' returns. It returns Nothing when the result is empty or the markId is "-1". Only when isSave
    ''' is True is the note stored locally, sent through MssvcClient and the visible list reloaded.
    ''' Highlight actions pass True; the note menu passes False so the editor can save later.
    ''' </summary>
    Private Function CreateNote(ByVal startPath As Integer, ByVal endPath As Integer, ByVal noteType As String, Optional ByVal isSave As Boolean = False) As Note
        Panel_MarkColor.Visible = False
        ' The chosen color is persisted as the next default before the mark is drawn.
        My.Settings.markDefaultColor = markColor
        My.Settings.Save()

        ' The offsets, type, user id and color are formatted straight into the script call, with
        ' the text values in single quotes. GM.currentUser must not be Nothing here, since this
        ' line is outside the Try.
        Dim markResult As JSValue = ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.createMark({0}, {1} , '{2}','{3}','{4}')",
                                                                                            startPath,
                                                                                            endPath,
                                                                                            noteType,
                                                                                            GM.currentUser.UserId,
                                                                                            markColor))
        If String.IsNullOrEmpty(CStr(markResult)) Then
            Return Nothing
        End If

        Dim tmpNote As New Note
        Try
            Dim markInfo As JObject = JObject.Parse(CStr(markResult))
            tmpNote.MarkColor = markColor
            ' When the open book's AppMinVerPC is below 24, the stored color is replaced by the
            ' fixed "#feeb6b", although the page mark was already drawn with markColor.
            If GM.theMainFormBeautiful.OpenBook.AppMinVerPC < 24 Then
                tmpNote.MarkColor = "#feeb6b"
            End If
            tmpNote.MarkId = markInfo("markId").ToString()
            If tmpNote.MarkId = "-1" Then
                Return Nothing
            End If
            tmpNote.NoteType = markInfo("type").ToString()
            tmpNote.SelectionContent = markInfo("text").ToString()
            tmpNote.UserUuid = GM.currentUser.UserId
            ' For type "B" the start comes from the script's pageTop and EndPath is -1. Every
            ' other type keeps the offsets it was called with.
            If tmpNote.NoteType = "B" Then
                tmpNote.StartPath = Convert.ToInt32(markInfo("pageTop"))
                tmpNote.EndPath = -1
            Else
                tmpNote.StartPath = startPath
                tmpNote.EndPath = endPath
            End If
            tmpNote.Top = Convert.ToInt32(markInfo("top"))
            ' Formatting through CStr and Parse stores the current time to whole seconds in the
            ' "yyyy-MM-dd HH:mm:ss" pattern.
            tmpNote.SaveDate = DateTime.Parse(CStr(DateTime.Now)).ToString("yyyy-MM-dd HH:mm:ss")
            tmpNote.BookUuid = currentBook.BookId
            tmpNote.ChapterUuid = currentChapter.ChapterId
            tmpNote.SectionUuid = currentSection.SectionId
            tmpNote.FileUuid = currentFileId
            tmpNote.FileUrl = Section.GetByFileUrl(currentFileId)

            ' "H" notes are public, while "B" and "N" notes are private. Any other type leaves
            ' IsPublic at the Note default.
            If tmpNote.NoteType = "B" Then
                tmpNote.IsPublic = Note.IsPublicFlag.No
            ElseIf tmpNote.NoteType = "H" Then
                tmpNote.IsPublic = Note.IsPublicFlag.Yes
            ElseIf tmpNote.NoteType = "N" Then
                tmpNote.IsPublic = Note.IsPublicFlag.No
            End If

            If isSave Then
                ' The note is flagged unsynced, saved locally and then sent to the service. The
                ' list panel is reloaded only when it is showing.
                tmpNote.IsSync = Note.IsSyncFlag.No
                tmpNote.Save()
                MssvcClient.SaveNote(tmpNote)
                If NoteListFocusPanel.Visible Then
                    LoadNotes()
                End If
            End If

            ' Only "N" notes are kept as currentNote for the editor. Later handlers treat a
            ' currentNote whose Id is -1 as an unsaved mark and delete it from the page.
            If tmpNote.NoteType = "N" Then
                currentNote = tmpNote
            Else
                currentNote = Nothing
            End If
        Catch ex As Exception
            Return Nothing
        End Try
        ' If parsing throws, Nothing is returned, as in the empty-result and "-1" cases.
        Return tmpNote
    End Function

    ''' <summary>
    ''' 高亮功能菜单的单机事件
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub HighlightToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles HighlightToolStripMenuItem.Click

        Dim tmpNote As New Note

        _noteCreatePanel.Hide()

        ' A note mark left unsaved from an earlier note action (Id -1) is removed from the page
        ' before the highlight is drawn.
        If currentNote IsNot Nothing Then
            If currentNote.Id = -1 Then '第一次创建高亮
                ContentBrowser.ExecuteJavascript(String.Format("MIMarkManager.deleteMark('{0}')", currentNote.MarkId))
            End If

        End If

        ' For a plain selection, the context menu Tag holds a dictionary with "startOffset" and
        ' "endOffset".
        Dim selectionRange = DirectCast(ContentBrowserContextMenuStrip.Tag, Dictionary(Of String, Object))

        ' Saves at once; the returned Note is not kept.
        CreateNote(CInt(selectionRange("startOffset")), CInt(selectionRange("endOffset")), "H", True)
    End Sub

    ''' <summary>
    ''' Serves both extend and merge. The new highlight spans the union of the selection and every
    ''' listed note, e.g. a selection of 40–60 with notes 30–45 and 55–80 gives 30–80. Each old note
    ''' is deleted locally and on the service before the merged one is created.
    ''' </summary>
    Private Sub ExtendHighlightToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles ExtendHighlightToolStripMenuItem.Click, MergeToolStripMenuItem.Click
        ' For these items the context menu Tag holds the overlapping notes rather than a selection
        ' dictionary.
        Dim noteList As IList(Of Note) = DirectCast(ContentBrowserContextMenuStrip.Tag, List(Of Note))
        If noteList Is Nothing Then Return

        Dim selectionRange As IDictionary(Of String, Object) = DirectCast(ExtendHighlightToolStripMenuItem.Tag, Dictionary(Of String, Object))
        If selectionRange Is Nothing Then Return

        Dim startOffset = Convert.ToInt32(selectionRange("startOffset"))
        Dim endOffset = Convert.ToInt32(selectionRange("endOffset"))

        For i = 0 To noteList.Count - 1
            startOffset = Math.Min(startOffset, noteList(i).StartPath)
            endOffset = Math.Max(endOffset, noteList(i).EndPath)

            DeleteNote(noteList(i).MarkId, True)
            MssvcClient.DeleteNote(noteList(i).MarkId)
        Next

        CreateNote(startOffset, endOffset, "H", True)
    End Sub

    ''' <summary>
    ''' Builds an unsaved "N" note and opens the editor panel over the content. With no context-menu
    ''' Tag, the existing note in the item's Tag is redrawn as a note. With a highlight tagged, its
    ''' mark is replaced by the note over the whole highlight or over the extended selection. If no
    ''' case applies, the editor gets the empty Note created here.
    ''' </summary>
    Private Sub NoteToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles NoteToolStripMenuItem.Click

        Dim tmpNote As Note, url As String
        Try
            tmpNote = New Note
            If currentNote IsNot Nothing Then
                If currentNote.Id = -1 Then '第一次创建高亮
                    ContentBrowser.ExecuteJavascript(String.Format("MIMarkManager.deleteMark('{0}')", currentNote.MarkId))
                    currentNote = Nothing
                End If

            End If
            ' Without a selection, the item's Tag must hold an existing note; its mark is removed
            ' and redrawn as type "N" over the same offsets.
            If ContentBrowserContextMenuStrip.Tag Is Nothing Then
                If NoteToolStripMenuItem.Tag Is Nothing Then Return
                Dim lable As Note = DirectCast(NoteToolStripMenuItem.Tag, Note)
                ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.deleteMark('{0}')", lable.MarkId))

                tmpNote = CreateNote(lable.StartPath, lable.EndPath, "N")
            Else
                If NoteToolStripMenuItem.Tag IsNot Nothing Then
                    Dim remnoteLable = DirectCast(NoteToolStripMenuItem.Tag, Note)
                    ' The old highlight mark is removed first so the note mark replaces it. If
                    ' neither branch below applies, tmpNote stays the empty Note.
                    If remnoteLable.NoteType = "H" Then
                        ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.deleteMark('{0}')", remnoteLable.MarkId))
                        If remnoteLable.IsSelectAllHighlight Then
                            tmpNote = CreateNote(remnoteLable.StartPath, remnoteLable.EndPath, "N")
                        ElseIf ExtendHighlightToolStripMenuItem.Tag IsNot Nothing Then
                            Dim ExtendHighlightTO = DirectCast(ExtendHighlightToolStripMenuItem.Tag, Dictionary(Of String, Object))
                            tmpNote = CreateNote(CInt(ExtendHighlightTO("startOffset")), CInt(ExtendHighlightTO("endOffset")), "N")
                        End If

                    Else
                        Dim selectionRange = DirectCast(ContentBrowserContextMenuStrip.Tag, Dictionary(Of String, Object))
                        tmpNote = CreateNote(CInt(selectionRange("startOffset")), CInt(selectionRange("endOffset")), "N")
                    End If
                Else
                    Dim selectionRange = DirectCast(ContentBrowserContextMenuStrip.Tag, Dictionary(Of String, Object))
                    tmpNote = CreateNote(CInt(selectionRange("startOffset")), CInt(selectionRange("endOffset")), "N")
                End If

            End If

            ' The panel sits 9 px right of ShadeDisplayPanel and is narrower by the scrollbar and
            ' 18 px. For example, a browser width of 800, a shade width of 100 and a scrollbar of
            ' 17 give a panel width of 665 and a NoteBrowser width of 625.
            _noteCreatePanel.Left = ContentBrowser.Left + Me.ShadeDisplayPanel.Width + 9
            _noteCreatePanel.Width = Me.ContentBrowser.Width - Me.ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18
            NoteBrowser.Width = _noteCreatePanel.Width - 40

            ' The panel's bottom stays 3 px above the form's bottom edge, raised by the trackBar's
            ' height when the trackBar is visible.
            If trackBar.Visible = False Then
                _noteCreatePanel.Top = Me.Height - _noteCreatePanel.Height - 3
            Else
                _noteCreatePanel.Top = Me.Height - _noteCreatePanel.Height - trackBar.Height - 3
            End If

            ' The editor page is loaded from GM.theServerPrefix followed by the book id and
            ' "editor.html".
            url = String.Format("{0}/{1}/{2}", GM.theServerPrefix, currentBook.BookId, "editor.html")

            Me.NoteBrowser.Source = New Uri(url)
            Me.AudioNotePanel.Hide()

            _noteCreatePanel.Show()
            _noteCreatePanel.BringToFront()

            '创建笔记编辑器
            _noteCreatePanel.CreateNotes(Me.ContentBrowser.Width - Me.ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18, True,
                                         Me.currentBook.BookId, Nothing, tmpNote, Nothing)

        Catch ex As Exception

        End Try
    End Sub

    '必须异步三个步骤（笔记保存到数据库，笔记保存到服务器，笔记保存到云端）
    Private Sub saveNote(ByVal tmpNote As Note)
        ' Runs on a thread-pool thread, so the save handler is marshalled to the UI thread with
        ' Invoke, which blocks until the handler finishes. The note argument is not passed on.
        Me.Invoke(New MyInvoke(Sub()
                                   plButtonNoteSave_Click_1(Me, EventArgs.Empty)
                               End Sub))
    End Sub
    Private Sub NoteCreateFinishOnClick(ByVal sender As Object, ByVal tmpNote As Note) Handles _noteCreatePanel.NoteCreateFinishOnClick
        ' Queues saveNote on the thread pool so the event returns at once; the Note travels as the
        ' state object.
        ThreadPool.QueueUserWorkItem(New System.Threading.WaitCallback(AddressOf saveNote), tmpNote)
    End Sub

    ''' <summary>
    ''' Compares the editor HTML with the RichText of the first open note: 0 means unchanged and 2
    ''' means changed. A read failure counts as 0, and when no note is open the value is left as it
    ''' was.
    ''' </summary>
    Public Sub NoteCheckChange(ByVal sender As Object) Handles _noteListPanel.NoteCheckChange

        Try
            If nowOpengNote IsNot Nothing Then
                Dim noteContent As String = NoteBrowser.ExecuteJavascriptWithResult("document.getElementById('editor').innerHTML")
                If noteContent = nowOpengNote.Item(0).RichText Then
                    MessageForNoteColse = 0
                Else
                    MessageForNoteColse = 2
                End If
            End If


        Catch ex As Exception
            MessageForNoteColse = 0
        End Try

    End Sub
    ''' <summary>
    ''' 判断笔记状态
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub NoteClosePanel(ByVal sender As Object, ByVal tmpNote As List(Of Note)) Handles _noteCreatePanel.NoteChackUpDateOrCreate
        ' With an empty list the note is new: the value is 0 only when both the raw HTML and its
        ' filtered text are empty, otherwise 1. With a list, the comparison uses nowOpengNote, not
        ' the list passed in, and an exception leaves the value unchanged.
        Dim noteContent As String = NoteBrowser.ExecuteJavascriptWithResult("document.getElementById('editor').innerHTML")
        Dim cleanText As String = ""
        cleanText = Note.GetContentFilter(noteContent)
        If (tmpNote.Count < 1) Then

            If (cleanText = "" AndAlso noteContent = "") Then
                MessageForNoteColse = 0
            Else
                MessageForNoteColse = 1
            End If
        Else

            Try
                If (noteContent = nowOpengNote.Item(0).RichText) Then
                    MessageForNoteColse = 0
                Else
                    MessageForNoteColse = 2
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' 笔记关闭事件处理。
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub NoteCreateCloseOnClick(ByVal sender As Object, ByVal tmpNote As Note) Handles _noteCreatePanel.NoteCreateCloseOnClick

        ' A note with Id -1 was never saved, so its mark is removed, the other marks are hidden
        ' and the attachment files it created are deleted.
        If tmpNote.Id = -1 Then '新创建的底色要删除
            ContentBrowser.ExecuteJavascript(String.Format("MIMarkManager.deleteMark('{0}')", tmpNote.MarkId))
            ContentBrowser.ExecuteJavascript("MIMarkManager.hideOthers();")
            DeleteAttachmentPath()
        End If

        ' A note held in Panel_Note.Tag has its mark redrawn with its stored offsets, type and
        ' color. The Tag is then cleared so the redraw happens only once.
        If Panel_Note.Tag IsNot Nothing Then
            Dim lable As Note = DirectCast(Panel_Note.Tag, Note)
            ContentBrowser.ExecuteJavascript(CheckBookForLoadMark(lable.MarkId, lable.StartPath, lable.EndPath, lable.NoteType, GM.currentUser.UserId, lable.MarkColor))
            Panel_Note.Tag = Nothing
        End If

        If Me.NoteInfoListFocusPanel.Visible Then
            Me.NoteInfoListFocusPanel.Visible = False
            Me.NoteInfoListFocusPanel.Hide()
            Me.NoteListScroll.Hide()
        End If
        ' The audio timer is stopped and currentNote cleared so later handlers do not treat the
        ' closed note as unsaved.
        NoteAudioTimer.Enabled = False
        _noteCreatePanel.Hide()
        currentNote = Nothing
    End Sub

    ''' <summary>
    ''' 若新建笔记删除附件操作，（图片，视频，音频）重新尝试
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub DeleteAttachmentPath()
        ' Reads the editor's attachments as a JSON array. Each item's type and id give the path
        ' userDataPath\bookId\imagefile\type\id plus ".jpg" for "image" or ".mp4" otherwise, e.g.
        ' type "audio" with id "a1" gives ...\imagefile\audio\a1.mp4. Any failure, such as bad
        ' JSON or a missing key, ends the loop silently and leaves the remaining files in place.
        Try
            Dim attachmentToJason As String
            attachmentToJason = NoteBrowser.ExecuteJavascriptWithResult("saveAsJson()")
            Dim myImageNodeList As JArray = JArray.Parse(attachmentToJason)
            Dim tmpPath As String
            For i As Integer = 0 To myImageNodeList.Count - 1
                tmpPath = Path.Combine(GM.userDataPath, GM.theReadForm.currentBook.BookId, "imagefile", myImageNodeList(i)("type"), myImageNodeList(i)("id") & IIf(myImageNodeList(i)("type") = "image", ".jpg", ".mp4"))
                If (File.Exists(tmpPath)) Then
                    File.Delete(tmpPath)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' 附件插入事件处理
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <remarks></remarks>
    Private Sub NoteInsertOnClick(ByVal sender As Object, ByVal tmpAttachment As Attachment) Handles _noteCreatePanel.NoteInsertOnClick
        ' The saved selection is restored and contenteditable is set to false before anything is
        ' inserted.
        NoteBrowser.ExecuteJavascript("setSelection()")
        NoteBrowser.ExecuteJavascript("setContenteditable(false)")
        If tmpAttachment.AttachmentType = "image" Then
            NoteBrowser.ExecuteJavascript(String.Format("insertImage('{0}','{1}')", tmpAttachment.AttachmentUrl, tmpAttachment.AttachmentId))
        Else
            ' Every non-image attachment goes through insertAudio, with the fixed values 240 and
            ' 50 passed after the duration.
            NoteBrowser.ExecuteJavascript(String.Format("insertAudio('{0}','{1}','{2}','{3}','{4}','{5}')",
                                                            tmpAttachment.AttachmentUrl,
                                                            tmpAttachment.AttachmentId,
                                                            tmpAttachment.AttachmentTitle,
                                                            tmpAttachment.AttachmentAudioDuration,
                                                            240,
                                                            50))
        End If
    End Sub

    Private Sub BaikeToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles BaikeToolStripMenuItem.Click
        ' The browser Tag holds the selected text. When it is empty, the text of the note in this
        ' item's Tag is used and that Tag is cleared, so it serves a single click. The text is
        ' URL-encoded as UTF-8.
        Dim targetString As String = DirectCast(ContentBrowser.Tag, String)
        '判断有没有太长了 
        If String.IsNullOrEmpty(targetString) Then
            If BaikeToolStripMenuItem.Tag IsNot Nothing Then
                Dim tmpNote As Note = DirectCast(BaikeToolStripMenuItem.Tag, Note)
                targetString = tmpNote.SelectionContent
                BaikeToolStripMenuItem.Tag = Nothing
            End If

        End If
        Dim targetUrl As String = "http://baike.baidu.com/search/word?word=" & HttpUtility.UrlEncode(targetString, Encoding.UTF8) & "&pic=1&sug=1&enc=utf-8"
        GM.theMainFormBeautiful.OpenBrowserUrl(targetUrl)
    End Sub

    Private Sub CopyToolStripMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles CopyToolStripMenuItem.Click
        Dim targetString As String = DirectCast(ContentBrowser.Tag, String)
        '判断有没有太长了 
        If String.IsNullOrEmpty(targetString) Then
            If CopyToolStripMenuItem.Tag IsNot Nothing Then
                Dim tmpNote As Note = DirectCast(CopyToolStripMenuItem.Tag, Note)
                targetString = tmpNote.SelectionContent
                CopyToolStripMenuItem.Tag = Nothing
            End If

        End If
        ' SetText throws on a Nothing or empty string, so a text must have come from one of the
        ' two sources above.
        My.Computer.Clipboard.SetText(targetString)
    End Sub

    Private Sub DeleteToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteToolStripMenuItem.Click
        If DeleteToolStripMenuItem.Tag IsNot Nothing Then
            Dim lable As Note = DirectCast(DeleteToolStripMenuItem.Tag, Note)

            ' The mark is removed locally and on the service. The note Tags of both the note item
            ' and the delete item are then cleared so a later click cannot act on the deleted
            ' note.
            DeleteNote(lable.MarkId, True)
            MssvcClient.DeleteNote(lable.MarkId)
            If Me.NoteListFocusPanel.Visible Then
                LoadNotes()
            End If
            NoteToolStripMenuItem.Tag = Nothing
            DeleteToolStripMenuItem.Tag = Nothing

        End If
    End Sub


    Private Sub DictionaryToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DictionaryToolStripMenuItem.Click
        Dim targetString As String = DirectCast(ContentBrowser.Tag, String)
        '判断有没有太长了 
        If String.IsNullOrEmpty(targetString) Then
            ' Falls back to the note held in BaikeToolStripMenuItem.Tag, not in this item's own
            ' Tag, and clears it.
            If BaikeToolStripMenuItem.Tag IsNot Nothing Then
                Dim tmpNote As Note = DirectCast(BaikeToolStripMenuItem.Tag, Note)
                targetString = tmpNote.SelectionContent
                BaikeToolStripMenuItem.Tag = Nothing
            End If

        End If
        Dim targetUrl As String = "http://dict.baidu.com/s?wd=" & HttpUtility.UrlEncode(targetString, Encoding.UTF8)
        GM.theMainFormBeautiful.OpenBrowserUrl(targetUrl)
    End Sub

    ''' <summary>
    ''' Hides all eleven action panels and clears their Tags. Clearing Panel_Note.Tag also means
    ''' NoteCreateCloseOnClick will not redraw a mark afterwards.
    ''' </summary>
    Public Sub HidePanel()
        Panel_Light.Visible = False
        Panel_MoreLight.Visible = False
        Panel_Note.Visible = False
        Panel_BaiDu.Visible = False
        Panel_Dictionary.Visible = False
        Panel_Delect.Visible = False
        Panel_Copy.Visible = False
        Panel_MergeLight.Visible = False
        Panel_ChangeColor.Visible = False
        Panel_Read.Visible = False
        Panel_OpenNote.Visible = False
        Panel_Light.Tag = Nothing
        Panel_MoreLight.Tag = Nothing
        Panel_Note.Tag = Nothing
        Panel_BaiDu.Tag = Nothing
        Panel_Dictionary.Tag = Nothing
        Panel_Delect.Tag = Nothing
        Panel_Copy.Tag = Nothing
        Panel_MergeLight.Tag = Nothing
        Panel_ChangeColor.Tag = Nothing
        Panel_Read.Tag = Nothing
        Panel_OpenNote.Tag = Nothing
    End Sub
End Class
