' Drives the reading window's chapter list, chapter downloads, content loading and note panels.
' Download and unzip events come in from _downloadCenter and _unzipCenter. They update the
' matching Chapter, whether it is held in chaptersMap or loaded by id, and persist its status. A
' finished download queues an unzip, and only a chapter that is Ready and not unzipping opens in
' ContentBrowser. Every page URL gets userId and bookId added and is then signed before loading.
' The note, resource and search side panels replace one another, and each reloads its data only
' when it ends up visible.
Imports System.Data.SQLite
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports EvteLor.CustomControls
Imports AxAPlayer3Lib
Imports System.ComponentModel
Imports Awesomium.Windows.Forms
Imports Awesomium.Core
Imports System.Threading.Tasks

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While resClick is set the button keeps its current image; otherwise leaving the button
    ''' restores the default ReadResource image.
    ''' </summary>
    Private Sub ResourcesBtn_MouseLeave(sender As Object, e As EventArgs) Handles ResourcesBtn.MouseLeave
        If resClick Then
            Exit Sub
        Else
            ResourcesBtn.Image = My.Resources.ReadResource
        End If
    End Sub

    ''' <summary>
    ''' AutoScrollPosition is set with a positive offset taken from the custom bar; DoEvents lets
    ''' the panel repaint while the bar is dragged.
    ''' </summary>
    Private Sub chapterScroll_Scroll(sender As Object, e As EventArgs) Handles chapterScroll.Scroll
        ChapterListFocusPanel.AutoScrollPosition = New Point(0, chapterScroll.Value)
        Application.DoEvents()
    End Sub

    Private Sub ChapterListFocusPanel_MouseWheel(sender As Object, e As MouseEventArgs)
        ' The wheel scrolls the panel itself, so the custom bar is synced from the panel's scroll
        ' position.
        chapterScroll.Value = Math.Abs(ChapterListFocusPanel.AutoScrollPosition.Y)
    End Sub

    ''' <summary>
    ''' AutoScrollPosition.Y reads back as a negative offset in WinForms, so Math.Abs turns it into
    ''' the positive value the custom bar expects; the next two handlers do the same for their
    ''' panels.
    ''' </summary>
    Private Sub NoteListFocusPanel_MouseWheel(sender As Object, e As MouseEventArgs)
        NoteScroll.Value = Math.Abs(NoteListFocusPanel.AutoScrollPosition.Y)
    End Sub

    Private Sub NoteInfoListFocusPanel_MouseWheel(sender As Object, e As MouseEventArgs)
        NoteListScroll.Value = Math.Abs(NoteInfoListFocusPanel.AutoScrollPosition.Y)
    End Sub

    Private Sub SearchListFocusPanel_MouseWheel(sender As Object, e As MouseEventArgs)
        SearchScroll.Value = Math.Abs(SearchListFocusPanel.AutoScrollPosition.Y)
    End Sub

    ''' <summary>
    ''' 下载按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="ChapterId"></param>
    Private Async Sub DownloadButtonOnClick(sender As Object, ChapterId As String) Handles _chapterPanel.DownloadButtonOnClick
        ' The event arguments are copied into locals so the lambda below captures stable values.
        Dim tmpSender = sender
        Dim tmpChapterId = ChapterId
        ' -1 stays the result if the lambda never assigns it; only a return value of 1 from
        ' GM.AddDownloadChapterTask triggers the pause branch.
        Dim tmpI As Integer = -1
        Dim tmpVoid As Task(Of Boolean)
        ' RunSynchronously executes this task on the calling thread, so tmpI has been assigned
        ' before the check that follows; the chapter is marked DownloadPreparing and saved before
        ' the task is registered.
        tmpVoid = New Task(Of Boolean)(Function()
                                           Dim tmpChapter As Chapter = chaptersMap(tmpChapterId)
                                           Dim oldStatus = tmpChapter.Status
                                           tmpChapter.Status = Chapter.ChapterStatus.DownloadPreparing
                                           tmpChapter.Save()
                                           tmpI = GM.AddDownloadChapterTask(ChapterId, currentBook, tmpSender)

                                           Return True
                                       End Function)
        tmpVoid.RunSynchronously()

        ' A result of 1 leads to pausing the task the download center already holds for this
        ' chapter, removing it from GM's list, and marking the chapter DownloadPaused.
        If tmpI = 1 Then
            Dim tmpTask As DownloadTaskInfo = _downloadCenter.GetTaskStatusAt_old(ChapterId)
            If Not tmpTask Is Nothing Then
                _downloadCenter.PauseATask(tmpTask)
                GM.RemoveDownloadChapterTask(tmpTask)
                Dim tmpChapter As Chapter = chaptersMap(tmpChapterId)
                tmpChapter.Status = Chapter.ChapterStatus.DownloadPaused
            End If
        End If

    End Sub

    Public Function getCopyPath(ZipFileName As String, bookId As String) As Chapter
        Dim currentUnZipPath As New Chapter()
        Dim currentSrcPath As String
        Dim currentUser As User = Nothing
        Dim currentList As IList(Of IDictionary(Of String, Object)) = Nothing

        currentList = DBM.DBQuery(DBM.GetConnection("DS_MBP"), "SELECT * FROM T_USER")
        If Not currentList Is Nothing AndAlso currentList.Count > 0 Then
            For i As Integer = 0 To currentList.Count - 1
                currentUser = User.CreateFromDictionary(currentList(i))
                currentSrcPath = Path.Combine(GM.dataPath, currentUser.UserId, bookId, ZipFileName)
                If Directory.Exists(currentSrcPath) Then
                    currentUnZipPath.SrcPath = currentSrcPath
                    currentUnZipPath.AimPath = Path.Combine(GM.userDataPath, bookId, ZipFileName)
                    Return currentUnZipPath
                End If
            Next
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Keeps a chapter in step with its download task. Only chapter tasks are handled, and the
    ''' latest one is kept in t. The chapter comes from chaptersMap when that map holds it;
    ''' otherwise it is read by id, so events for chapters not shown on this form still update
    ''' storage.
    ''' </summary>
    Private Sub DownloadStatusChangeEvent(sender As Object, ByRef task As DownloadTaskInfo) Handles _downloadCenter.DownloadStatusChangeEvent
        If task Is Nothing Then
            Exit Sub
        End If
        If task.TaskType <> DownloadTaskInfo.EnumTaskType.Chapter Then
            Exit Sub
        End If
        Try
            Dim tmpChapterId = task.ChapterId
            t = task

            Dim tmpChapter As Chapter
            If chaptersMap Is Nothing Then
                tmpChapter = Chapter.GetById(task.ChapterId)
            ElseIf chaptersMap.Count = 0 Then
                tmpChapter = Chapter.GetById(task.ChapterId)
            ElseIf Not chaptersMap.ContainsKey(task.ChapterId) Then
                tmpChapter = Chapter.GetById(task.ChapterId)
            Else
                tmpChapter = chaptersMap(task.ChapterId)
            End If
            Dim sPercent As Single = task.Percent
            Dim tmpSpeed As Integer = task.DownloadSpeed
            Dim tmpFileName As String = task.TargetFileName
            ' When this form has a chapter map, lengths and percent are updated first; the status
            ' changes and the unzip start below follow in both cases.
            If Not chaptersMap Is Nothing Then
                Select Case task.Status
                    Case DownloadTaskInfo.StatusCode.TotalLengthDetected
                        tmpChapter.TotalLength = task.TotalLength
                        Me.Invoke(Sub()
                                  End Sub)
                        tmpChapter.Save()
                    Case DownloadTaskInfo.StatusCode.DownloadedLengthChanged
                        tmpChapter.DownloadPercent = sPercent
                        _chapterPanel.Invalidate()
                    Case DownloadTaskInfo.StatusCode.OK
                        tmpChapter.DownloadLength = task.DownloadedLength
                        tmpChapter.TotalLength = task.TotalLength
                        Me.Invoke(Sub()
                                  End Sub)
                        tmpChapter.Save()
                    Case DownloadTaskInfo.StatusCode.CopyingFile
                        Me.Invoke(Sub()
                                  End Sub)
                    Case DownloadTaskInfo.StatusCode.Cancelled
                        tmpChapter.DownloadLength = task.DownloadedLength
                        tmpChapter.TotalLength = task.TotalLength
                        Me.Invoke(Sub()
                                  End Sub)
                        tmpChapter.Save()
                    Case DownloadTaskInfo.StatusCode.Fail
                        tmpChapter.DownloadLength = 0
                        tmpChapter.TotalLength = 0
                        Me.Invoke(Sub()
                                  End Sub)
                End Select
            End If
            ' This block runs whether or not chaptersMap exists. TotalLengthDetected moves the
            ' chapter to Downloading. DownloadedLengthChanged only updates the percent in memory,
            ' without saving. OK marks the chapter Ready and hands it to the unzip queue.
            ' Cancelled keeps the byte and length progress and pauses the chapter. Fail zeroes the
            ' lengths and drops the task.
            Select Case task.Status
                Case DownloadTaskInfo.StatusCode.TotalLengthDetected
                    tmpChapter.TotalLength = task.TotalLength
                    tmpChapter.Status = Chapter.ChapterStatus.Downloading
                    tmpChapter.DownloadPercent = sPercent
                    tmpChapter.Save()
                Case DownloadTaskInfo.StatusCode.DownloadedLengthChanged
                    tmpChapter.DownloadPercent = sPercent
                Case DownloadTaskInfo.StatusCode.OK
                    tmpChapter.DownloadLength = task.DownloadedLength
                    tmpChapter.TotalLength = task.TotalLength
                    tmpChapter.Status = Chapter.ChapterStatus.Ready
                    Dim tmpBook As Book
                    Dim unzipChapter As Chapter
                    Dim utask As New UnzipTaskInfo()
                    unzipChapter = Chapter.GetById(tmpChapterId)
                    tmpBook = Book.GetById(tmpChapter.BookId)
                    ' The unzip task takes the chapter's book id, the downloaded file name and the
                    ' book's directory, so the unzip center knows what to extract and where to put
                    ' it.
                    utask.BookId = tmpChapter.BookId
                    utask.ChapterId = tmpChapterId
                    utask.FileName = tmpFileName
                    utask.BaseDirectory = tmpBook.GetBookDirectory
                    utask.TaskType = UnzipTaskInfo.TaskTypeEnum.Chapter
                    ' IsUnzipping is set before queueing, and SectionTitleOnClick refuses to open
                    ' the chapter until OnUnzipTaskStatusChange clears it.
                    tmpChapter.IsUnzipping = True

                    _unzipCenter.AddTask(utask)
                    tmpChapter.Save()
                    GM.RemoveDownloadChapterTask(task)
                Case DownloadTaskInfo.StatusCode.CopyingFile

                    tmpChapter.Status = Chapter.ChapterStatus.DownloadCompleted
                Case DownloadTaskInfo.StatusCode.Cancelled
                    tmpChapter.DownloadByte = task.DownloadedByte
                    tmpChapter.DownloadLength = task.DownloadedLength
                    tmpChapter.TotalLength = task.TotalLength
                    tmpChapter.Status = Chapter.ChapterStatus.DownloadPaused
                    tmpChapter.Save()
                Case DownloadTaskInfo.StatusCode.Fail
                    tmpChapter.DownloadLength = 0
                    tmpChapter.TotalLength = 0
                    tmpChapter.Status = Chapter.ChapterStatus.UnzipCompleted
                    GM.RemoveDownloadChapterTask(task)
            End Select
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Clears the unzipping flag once an unzip task reports any status past Init. Events for
    ''' chapters missing from a present chaptersMap are ignored. When the map is absent, the chapter
    ''' is loaded by id, but that copy is only changed in memory.
    ''' </summary>
    Private Sub OnUnzipTaskStatusChange(sender As Object, task As UnzipTaskInfo) Handles _unzipCenter.UnzipTaskStatusChangeEvent
        If task Is Nothing Then
            Exit Sub
        End If
        If task.TaskType <> UnzipTaskInfo.TaskTypeEnum.Chapter Then
            Exit Sub
        End If
        If task.Status = UnzipTaskInfo.TaskStatus.Init Then
            Exit Sub
        End If
        Dim tmpChapter As Chapter
        If chaptersMap Is Nothing Then
            tmpChapter = Chapter.GetById(task.ChapterId)
        Else
            If Not chaptersMap.ContainsKey(task.ChapterId) Then
                Exit Sub
            End If
            tmpChapter = chaptersMap(task.ChapterId)

        End If
        tmpChapter.IsUnzipping = False
        ' The panel may not exist yet, in which case there is nothing to repaint.
        If _chapterPanel Is Nothing Then
            Exit Sub
        End If
        _chapterPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Runs on the BackgroundWorker thread with a Chapter argument that carries SrcPath and
    ''' AimPath, such as the one getCopyPath returns. When both paths are equal, no copy is made and
    ''' the chapter is simply marked Ready.
    ''' </summary>
    Private Sub CopyChapterWorker_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles CopyChapterWorker.DoWork
        Dim tmpChapter As Chapter = e.Argument
        Try
            If tmpChapter.SrcPath = tmpChapter.AimPath Then
            Else
                CopyDir(tmpChapter.SrcPath, tmpChapter.AimPath)
            End If
        Catch ex As Exception
            ' A failed copy leaves the chapter as it was, so a later click copies it again.
            tmpChapter.isCopying = False
            _chapterPanel.Invalidate()
            Return
        End Try
        tmpChapter.isCopying = False
        tmpChapter.Status = Chapter.ChapterStatus.Ready
        ' On success the lengths are set to -1 and the chapter is marked Ready and saved, so it
        ' counts as a local copy rather than a download in progress.
        tmpChapter.TotalLength = -1
        tmpChapter.DownloadLength = -1
        tmpChapter.Save()
        _chapterPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Copies srcPath into aimPath recursively, overwriting existing files. An exception stops the
    ''' copy where it is, leaves files already copied in place, and reaches the caller.
    ''' </summary>
    Public Sub CopyDir(ByVal srcPath As String, ByVal aimPath As String)
        Try
            ' The whole copy, including recursive calls, runs under GM.logLock. Monitor locks are
            ' re-entrant on the same thread, so the recursion does not block itself, but other
            ' code that takes this lock waits until the copy ends.
            SyncLock GM.logLock
                ' 检查目标目录是否以目录分割字符结束如果不是则添加之
                If aimPath(aimPath.Length - 1) <> Path.DirectorySeparatorChar Then
                    aimPath += Path.DirectorySeparatorChar
                End If
                ' 判断目标目录是否存在如果不存在则新建之
                If Not Directory.Exists(aimPath) Then
                    Directory.CreateDirectory(aimPath)
                End If
                ' 得到源目录的文件列表，该里面是包含文件以及目录路径的一个数组
                Dim fileList As String() = Directory.GetFileSystemEntries(srcPath)
                ' 遍历所有的文件和目录
                For Each fileItem As String In fileList
                    ' 先当作目录处理如果存在这个目录就递归Copy该目录
                    If Directory.Exists(fileItem) Then
                        ' A subfolder maps to the same name under the target. For example,
                        ' src\img\a.png ends up as aim\img\a.png after the recursive call creates
                        ' aim\img.
                        CopyDir(fileItem, aimPath & Path.GetFileName(fileItem))
                    Else
                        ' 否则直接Copy文件
                        File.Copy(fileItem, aimPath & Path.GetFileName(fileItem), True)
                    End If
                Next
            End SyncLock
        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' 给指定URL添加token, signature等数据
    ''' </summary>
    ''' <param name="uri"></param>
    ''' <returns></returns>
    Public Function AddSignature(uri As String) As String
        ' The signature is computed from GM.RecombineUrl's rewrite of the URL using GM.guid and
        ' the current process id. It is an MD5 digest, RSA-encrypted and URL-encoded, but it is
        ' appended to the original uri rather than the rewritten one.
        Dim newUri As String = GM.RecombineUrl(uri, GM.guid, Process.GetCurrentProcess.Id.ToString)
        Dim sign = UM.MD5(newUri)
        Dim signEn As String = UM.RSAEncrypt(sign)
        signEn = System.Web.HttpUtility.UrlEncode(signEn)
        Dim uri_str As String
        If uri.Contains("?") Then
            uri_str = String.Format("{0}&signature={1}", uri, signEn)
        Else
            uri_str = String.Format("{0}?signature={1}", uri, signEn)
        End If
        ' Signing a non-mp3 URL also closes any playing audio or video, so every page navigation
        ' stops media, while mp3 requests leave playback running.
        If Not uri.Contains(".mp3") Then
            CloseAudioOrVideo()
        End If
        Return uri_str
    End Function

    ''' <summary>
    ''' Appends the current user's id and the open book's id, using the same ?/&amp; rule as
    ''' AddSignature; both GM.currentUser and currentBook must be set.
    ''' </summary>
    Private Function AddParams(uri As String) As String
        Dim uri_str As String
        If uri.Contains("?") Then
            uri_str = String.Format("{0}&userId={1}&bookId={2}", uri, GM.currentUser.UserId, currentBook.BookId)
        Else
            uri_str = String.Format("{0}?userId={1}&bookId={2}", uri, GM.currentUser.UserId, currentBook.BookId)
        End If
        Return uri_str
    End Function

    ''' <summary>
    ''' The parameters are added before signing, so the signed string includes userId and bookId.
    ''' </summary>
    Private Function CombineRealUrl(uri As String) As String
        Return AddSignature(AddParams(uri))
    End Function
    ''' <summary>
    ''' Resets the document and JS-ready flags so readiness is tracked again for the new page.
    ''' commitReadInfo runs before currentUrl changes, so it still sees the page being left.
    ''' </summary>
    Private Sub LoadURL(url As String)
        documentAndJSObjectReady = 2
        JSObjectReady = False
        DocumentReady = False
        commitReadInfo(Me)
        currentUrl = url
        Dim tmpUrl As String = CombineRealUrl(url)
        ' Anchor is a one-shot fragment: it is appended after the signature, so it stays at the
        ' end of the URL, and is cleared so the next load does not reuse it.
        If Anchor IsNot Nothing Then
            tmpUrl = tmpUrl & "#" & Anchor
            Anchor = Nothing
        End If

        ' Source is reassigned only when the final URL differs, so clicking the page already shown
        ' does not reload it.
        If ContentBrowser.Source Is Nothing OrElse ContentBrowser.Source.ToString <> tmpUrl Then
            ContentBrowser.Source = New Uri(tmpUrl)
        End If
        HeaderPanel.Show()
        BookmarkButton.Show()
        ContentBrowser.Select()
    End Sub
    Private Sub ResourcesContentLoadURL(url As String)
        documentAndJSObjectReady = 2

        Dim tmpUrl As String = CombineRealUrl(url)
        ' Unlike LoadURL, the check compares the unsigned URL stored in Tag, so the same resource
        ' is not reloaded even when a newly signed URL would differ.
        If ResourcesContentBrowser.Source Is Nothing OrElse ResourcesContentBrowser.Tag <> url Then
            ResourcesContentBrowser.Tag = url
            ResourcesContentBrowser.Source = New Uri(tmpUrl)
        End If
        ResourcesContentBrowser.Show()
        ResourcesContentBrowser.Select()
    End Sub
    ''' <summary>
    ''' 点击章节按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="ChapterId"></param>
    ''' <param name="FileUrl"></param>
    Private Sub SectionTitleOnClick(sender As Object, ChapterId As String, FileUrl As String, SectionTitle As String, sectionId As String) Handles _chapterPanel.ChapterTitleOrImageOnClick
        ' Opens a chapter section only if the chapter is Ready and not unzipping; otherwise the
        ' click does nothing. A chapter id missing from chaptersMap throws, and the exception is
        ' swallowed by the Catch.
        Try
            Dim currentChapter As Chapter = chaptersMap(ChapterId)
            Dim url As String = ""
            If currentChapter.Status <> Chapter.ChapterStatus.Ready Then
                Exit Sub
            End If
            If currentChapter.IsUnzipping Then
                Exit Sub
            End If
            url = String.Format("{0}/{1}{2}", GM.theServerPrefix, currentBook.BookId, FileUrl)
            LoadURL(url)
            GetPageNo(sectionId)
            SubContentBrowser.Visible = False
            SubContentBrowser.Hide()
            MapSubContentBrowser.Visible = False
            MapSubContentBrowser.Hide()
            NoteListBtn.Enabled = True
            ChapterBtn.Enabled = True
            ChapterBtn.Image = My.Resources.ReadIndex
            If BlackLabel.Visible Then
                BlackLabel.Visible = False
                BlackLabel.Hide()
                BookNameLabel.Show()
            End If

            AutoNoteInfo()
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Looks up the first page number of a section, or of a file when sectionId is empty, in the
    ''' book's own database. It then moves the page label and track bar thumb to that page.
    ''' </summary>
    Private Sub GetPageNo(Optional sectionId As String = "", Optional fileId As String = "")

        Dim Sql As String = ""
        Dim queryValue As String

        If sectionId = "" Then
            Sql = "SELECT MIN(PAGE_NO) FROM T_PAGE INNER JOIN T_FILE ON T_PAGE.FILE_ID=T_FILE.FILE_ID " & _
            "WHERE T_FILE.FILE_ID=?"
            queryValue = fileId
        Else
            Sql = "SELECT MIN(PAGE_NO) FROM T_PAGE INNER JOIN T_FILE ON T_PAGE.FILE_ID=T_FILE.FILE_ID " & _
            "WHERE T_FILE.SECTION_ID=?"
            queryValue = sectionId
        End If

        Dim list As New List(Of IDictionary(Of String, Object))
        list = DBM.DBQueryV(DBM.GetConnection(currentBook.BookId), Sql, queryValue)
        If Not list Is Nothing AndAlso list(0).Count > 0 Then
            ' The value is read by its column expression MIN(PAGE_NO), since the query gives it no
            ' alias.
            Dim strValues As String = CStr(list(0)("MIN(PAGE_NO)"))
            pageValues = CInt(strValues)
            ' BarValueLabel holds "current /total"; only the current part is replaced and the
            ' total after the slash is kept.
            Dim arr() = BarValueLabel.Text.Split("/")
            BarValueLabel.Text = strValues & " /" & arr(1)
            ' The thumb position is width divided by total pages, times the page. For example, a
            ' 600-pixel bar with 300 pages and page 45 gives 600/300×45 = 90.
            trackBar.ClickMoveThumb(Math.Truncate(trackBar.Width / CSng(BarValueLabel.Text.Split("/")(1)) * CDbl(strValues)))
        End If
    End Sub
    ''' <summary>
    ''' Mirrors the track bar's reported value into the label, keeping the total after the slash.
    ''' </summary>
    Private Sub trackBar_TrackBarUpdateValue(sender As Object, moValue As String) Handles trackBar.TrackBarUpdateValue
        Dim arr() = BarValueLabel.Text.Split("/")
        BarValueLabel.Text = moValue & " /" & arr(1)
    End Sub

#Region "标注"
    ''' <summary>
    ''' 标注
    ''' </summary>
    Private Sub NoteListBtn_Click(sender As Object, e As EventArgs) Handles NoteListBtn.Click

        ' Other side panels and the overlay are hidden first so only the note panel can remain
        ' showing.
        ResourceFocusPanel.Visible = False '资源
        SearchFocusPanel.Visible = False '搜索
        panelDis.Visible = False   '遮罩
        SearchScroll.Hide()

        Panel_Menu.Visible = False '菜单
        Panel_MarkColor.Visible = False
        AutoNotePanel() '显示分类
        ' AutoNotePanel decides visibility; notes reload only if the panel is now shown, with
        ' search text cleared and scope reset to the user's own notes.
        If NoteFocusPanel.Visible Then
            nQuery.SearchContent = Nothing
            nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.Mine
            LoadNotes()
        End If
        Initial("note")
    End Sub

    Private Sub NoteTypeCheckOnClick(sender As Object) Handles _headNotePanel.NoteTypeCheckOnClick
        LoadNotes()
    End Sub

    Private Sub JumpToNoteOnClick(sender As Object, tmpNote As Note) Handles _notePanel.JumpToNoteOnClick
        JumpToNote(tmpNote)
    End Sub

    Private Sub SearchButtonOnClick(sender As Object, searchString As String) Handles _headNotePanel.SearchButtonOnClick
        nQuery.SearchContent = searchString
        nQuery.PageIndex = 0
        LoadNotes()
    End Sub

    ''' <summary>
    ''' Runs the search, then records non-empty search text once per book in T_SEARCH. The prior
    ''' SELECT keeps the same text from being inserted twice, and the time is stored as yyyy-MM-dd
    ''' HH:mm:ss.
    ''' </summary>
    Private Sub SearchBookOnClick(sender As Object, searchString As String) Handles _headSearchPanel.SearchButtonOnClick
        LoadSearch(searchString)
        If searchString <> "" Then
            Dim sql_search As String
            sql_search = "SELECT SEARCH_TEXT FROM T_SEARCH WHERE BOOK_ID=? AND SEARCH_TEXT=?"
            Dim list = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql_search, currentBook.BookId, searchString)
            If list.Count = 0 Then
                sql_search = "INSERT INTO T_SEARCH(SEARCH_TEXT, SEARCH_TIME, BOOK_ID)VALUES(:searchText, :searchTime, :bookId)"
                Dim parameterList As New Dictionary(Of String, Object)()
                parameterList.Add("searchText", searchString)
                parameterList.Add("searchTime", DateTime.Parse(DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss"))
                parameterList.Add("bookId", currentBook.BookId)
                DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql_search, parameterList)
            End If
        End If

    End Sub

    Private Sub _noteTypePanel_NoteOnClick(sender As Object) Handles _headNotePanel.NoteOnClick
        AutoNotePanel()
    End Sub

    ''' <summary>
    ''' The panel-switching handlers all follow one pattern: hide the current panel and its
    ''' scrollbar, let the Auto* method show the target, and load data only if the target is
    ''' visible.
    ''' </summary>
    Private Sub _noteTypePanel_ResourceOnClick(sender As Object) Handles _headNotePanel.ResourceOnClick

        NoteFocusPanel.Visible = False
        NoteFocusPanel.Hide()
        NoteScroll.Hide()
        AutoResoucesPanel()
        If ResourceFocusPanel.Visible Then
            LoadResources()
        End If
    End Sub

    Private Sub _noteTypePanel_RearchOnClick(sender As Object) Handles _headNotePanel.SearchOnClick
        NoteFocusPanel.Visible = False
        NoteFocusPanel.Hide()
        NoteScroll.Hide()
        AutoSearchPanel()
        If SearchFocusPanel.Visible Then
            LoadSearch("")
        End If
    End Sub

    Private Sub _ResourcesHeadPanel_NoteOnClick(sender As Object) Handles _ResourcesHeadPanel.NoteOnClick
        ResourceFocusPanel.Hide()
        ResourceFocusPanel.Visible = False
        AutoNotePanel()
        If NoteFocusPanel.Visible Then
            LoadNotes()
        End If
    End Sub

    Private Sub _ResourcesHeadPanel_ResourceOnClick(sender As Object) Handles _ResourcesHeadPanel.ResourceOnClick
        AutoResoucesPanel()
    End Sub

    Private Sub _ResourcesHeadPanel_RearchOnClick(sender As Object) Handles _ResourcesHeadPanel.SearchOnClick
        ResourceFocusPanel.Hide()
        ResourceFocusPanel.Visible = False
        AutoSearchPanel()
        If SearchFocusPanel.Visible Then
            LoadSearch("")
        End If
    End Sub

    Private Sub _headSearchPanel_NoteOnClick(sender As Object) Handles _headSearchPanel.NoteOnClick
        SearchFocusPanel.Hide()
        SearchFocusPanel.Visible = False
        SearchScroll.Hide()
        AutoNotePanel() '标注
        If NoteFocusPanel.Visible Then
            LoadNotes()
        End If
    End Sub

    Private Sub _headSearchPanel_ResourceOnClick(sender As Object) Handles _headSearchPanel.ResourceOnClick
        SearchFocusPanel.Hide()
        SearchFocusPanel.Visible = False
        SearchScroll.Hide()
        AutoResoucesPanel()
        If ResourceFocusPanel.Visible Then
            LoadResources()
        End If
    End Sub

    Private Sub _headSearchPanel_RearchOnClick(sender As Object) Handles _headSearchPanel.SearchOnClick
        AutoSearchPanel()
    End Sub

    ''' <summary>
    ''' Switching between own and shared notes restarts paging at the first page before reloading.
    ''' </summary>
    Private Sub NoteMineOrOursOnClick(sender As Object) Handles _headNotePanel.NoteMineOrOursOnClick
        nQuery.PageStatus = NoteQuery.PageFlag.First
        LoadNotes()
        _headNotePanel.Invalidate()
    End Sub

    ''' <summary>
    ''' The note list is scrolled back to the top before loading; a failure while scrolling is
    ''' ignored so the load still runs.
    ''' </summary>
    Private Sub FirstLoadNoteOnClick(sender As Object) Handles _notePanel.LoadMoreNoteOnClick
        Try
            NoteScroll.Value = 0
            NoteListFocusPanel.AutoScrollPosition = New Point(0, NoteScroll.Value)
            Application.DoEvents()
        Catch ex As Exception
        End Try
        LoadNotes()
    End Sub

    ''' <summary>
    ''' Repositions the note board list beside the note editor only when it is already open. It sits
    ''' 304 pixels in from the editor's right edge and 38 below its top.
    ''' </summary>
    Private Sub NoteBoardListChangeLocation(sender As Object, notes As List(Of Note)) Handles _noteCreatePanel.NoteBoardListChangeLocation
        If Not NoteInfoListFocusPanel.Visible Then Exit Sub
        NoteInfoListFocusPanel.Left = _noteCreatePanel.Left + _noteCreatePanel.Width - 304
        NoteInfoListFocusPanel.Top = _noteCreatePanel.Top + 38
        NoteInfoListFocusPanel.Visible = True
        NoteInfoListFocusPanel.Show()
        NoteInfoListFocusPanel.BringToFront()
        ' Fewer than four notes fit without scrolling, so the bar is hidden. Otherwise it is
        ' placed at the list's right edge and raised by the track bar's height when that bar is
        ' visible.
        If notes.Count < 4 Then
            NoteListScroll.Hide()
        Else
            NoteListScroll.Left = NoteInfoListFocusPanel.Left + NoteInfoListFocusPanel.Width - 17
            If Not trackBar.Visible Then
                NoteListScroll.Top = Me.Height - 462
            Else
                NoteListScroll.Top = Me.Height - 462 - trackBar.Height
            End If
            NoteListScroll.Show()
            NoteListScroll.BringToFront()
        End If
        Dim intHeight As Integer
        ' Each note takes 154 pixels, with a 462-pixel minimum. For example, 5 notes give 770, and
        ' that value sets both the list height and the scroll maximum.
        If notes.Count < 4 Then
            intHeight = 462
        Else
            intHeight = (notes.Count * 154)
        End If
        NoteListScroll.Maximum = intHeight
        NoteListScroll.LargeChange = (((NoteListScroll.Maximum / CDbl(NoteListScroll.Height)) + NoteInfoListFocusPanel.Height))
        _noteListPanel.Height = intHeight
        _noteListPanel.AddNotes(notes, -1)
    End Sub

    ''' <summary>
    ''' Toggles the note board list: a click hides it when open; otherwise it is laid out exactly as
    ''' in NoteBoardListChangeLocation and filled.
    ''' </summary>
    Private Sub NoteBoardListOnClick(sender As Object, notes As List(Of Note)) Handles _noteCreatePanel.NoteBoardListOnClick
        If NoteInfoListFocusPanel.Visible Then
            NoteInfoListFocusPanel.Visible = False
            NoteInfoListFocusPanel.Hide()
            NoteListScroll.Hide()
        Else
            NoteInfoListFocusPanel.Left = _noteCreatePanel.Left + _noteCreatePanel.Width - 304
            NoteInfoListFocusPanel.Top = _noteCreatePanel.Top + 38
            NoteInfoListFocusPanel.Visible = True
            NoteInfoListFocusPanel.Show()
            NoteInfoListFocusPanel.BringToFront()
            If notes.Count < 4 Then
                NoteListScroll.Hide()
            Else
                NoteListScroll.Left = NoteInfoListFocusPanel.Left + NoteInfoListFocusPanel.Width - 17
                If Not trackBar.Visible Then
                    NoteListScroll.Top = Me.Height - 462
                Else
                    NoteListScroll.Top = Me.Height - 462 - trackBar.Height
                End If
                NoteListScroll.Show()
                NoteListScroll.BringToFront()
            End If
            Dim intHeight As Integer
            If notes.Count < 4 Then
                intHeight = 462
            Else
                intHeight = (notes.Count * 154)
            End If
            NoteListScroll.Maximum = intHeight
            NoteListScroll.LargeChange = (((NoteListScroll.Maximum / CDbl(NoteListScroll.Height)) + NoteInfoListFocusPanel.Height))
            _noteListPanel.Height = intHeight
            _noteListPanel.AddNotes(notes, -1)
        End If
    End Sub

    ''' <summary>
    ''' Opens the clicked note in the editor page served for the book and records it as currentNote.
    ''' The editor width is the content width minus the shade panel, the system scrollbar and 18
    ''' pixels.
    ''' </summary>
    Private Sub NoteListInfoOnClick(sender As Object, note As List(Of Note), currentInfo As Integer) Handles _noteListPanel.NoteListInfoOnClick
        Dim uri As String = String.Format("{0}/{1}/{2}", GM.theServerPrefix, currentBook.BookId, "editor.html")
        currentNote = note(currentInfo)
        NoteBrowser.Source = New Uri(uri)
        AudioNotePanel.Hide()
        _noteCreatePanel.CreateNotes(ContentBrowser.Width - ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18, False, currentBook.BookId, currentInfo, note(currentInfo), note)

    End Sub

    ''' <summary>
    ''' After confirmation, each attachment of the mark is flagged deleted locally and deleted on
    ''' the server, before the note itself is removed the same way. DelectCreateNote below does the
    ''' same with a different prompt.
    ''' </summary>
    Private Sub NoteBoardDeleteOnClick(sender As Object, markId As String) Handles _notePanel.DeleteToNoteOnClick
        If MessageBox.Show("确认删除这条标注吗？", "请确认", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        NoteInfoListFocusPanel.Hide()
        NoteListScroll.Hide()
        _noteCreatePanel.Hide()
        Dim ob As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim sql As String = "SELECT ATTACHMENT_ID FROM T_MARK_ATTACHMENT WHERE MARK_ID = ?"
        ob = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, markId)
        If Not ob Is Nothing AndAlso ob.Count > 0 Then
            For i As Integer = 0 To ob.Count - 1
                Attachment.SetDeleteStatus(ob(i)("ATTACHMENT_ID").ToString)
                MssvcClient.DeleteAttachment(markId, ob(i)("ATTACHMENT_ID").ToString)
            Next

        End If
        DeleteNote(markId, False)
        MssvcClient.DeleteNote(markId)
    End Sub
    Private Sub DelectCreateNote(sender As Object, markId As String) Handles _noteCreatePanel.NoteBoardDeleteOnClick
        If MessageBox.Show("确认删除这条笔记吗？", "请确认", MessageBoxButtons.OKCancel, MessageBoxIcon.Information) <> Windows.Forms.DialogResult.OK Then
            Exit Sub
        End If
        NoteInfoListFocusPanel.Hide()
        NoteListScroll.Hide()
        _noteCreatePanel.Hide()
        Dim ob As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim sql As String = "SELECT ATTACHMENT_ID FROM T_MARK_ATTACHMENT WHERE MARK_ID = ?"
        ob = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, markId)
        If Not ob Is Nothing AndAlso ob.Count > 0 Then
            For i As Integer = 0 To ob.Count - 1
                Attachment.SetDeleteStatus(ob(i)("ATTACHMENT_ID").ToString)
                MssvcClient.DeleteAttachment(markId, ob(i)("ATTACHMENT_ID").ToString)
            Next

        End If
        DeleteNote(markId, False)
        MssvcClient.DeleteNote(markId)
    End Sub
    ''' <summary>
    ''' Removes the mark from the open page through MIMarkManager.deleteMark, flags it deleted
    ''' locally, and refreshes the note list only when isRefreshNoteList is False and the list is
    ''' showing.
    ''' </summary>
    Private Sub DeleteNote(noteId As String, Optional isRefreshNoteList As Boolean = False)

        Dim js As JSValue = ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.deleteMark('{0}')", noteId))
        Note.SetDeleteStatus(noteId)
        If Not isRefreshNoteList Then
            If NoteListFocusPanel.Visible Then
                LoadNotes()
            End If
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Hides the note board list together with its scrollbar, which is always shown or hidden along
    ''' with it.
    ''' </summary>
    Private Sub HiddenNoteInterface()
        NoteInfoListFocusPanel.Hide()
        NoteListScroll.Hide()
    End Sub

End Class
