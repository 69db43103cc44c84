' Handles clicks on chapter entries and fills the note list panel. A chapter click first asks the
' service for chapter info. If a copy source exists and the copy worker is idle, the chapter is
' copied in the background; otherwise the click starts a download or pauses one, after checking
' that the zip target stays inside the book's folder. Loading notes turns the note query into
' either a local lookup or a paged service call, then sizes the scroll bar and panel from row
' heights before refilling the panel.
Imports Newtonsoft.Json
Imports Awesomium.Core
Partial Public Class ReadForm

    Friend Async Sub HandleChapterClick(chapterId As String)
        Dim chapterItem = chaptersMap(chapterId)
        Dim chapterInfo As Chapter = Await MssvcClient.GetChapterInfo(chapterId)
        If chapterInfo IsNot Nothing Then
            Dim copyPath = getCopyPath(chapterInfo.ZipFileName.Replace(".zip", ""), chapterInfo.BookId)
            ' Copying wins over downloading, but only while the worker is idle; when it is busy,
            ' control falls through to the status-based download logic.
            If copyPath IsNot Nothing AndAlso Not CopyChapterWorker.IsBusy Then
                chapterItem.SrcPath = copyPath.SrcPath
                chapterItem.AimPath = copyPath.AimPath
                chapterItem.isCopying = True
                _chapterPanel.Invalidate()
                CopyChapterWorker.RunWorkerAsync(chapterItem)
                Return
            End If
        End If
        ' These three statuses may start or restart a download, so a paused chapter is queued
        ' again on the next click.
        If chapterItem.Status = Chapter.ChapterStatus.DataInit Or chapterItem.Status = Chapter.ChapterStatus.DownloadPaused Or chapterItem.Status = Chapter.ChapterStatus.DownloadPreparing Then
            Dim downloadTask As New DownloadTaskInfo()
            _chapterPanel.Invalidate()
            ' Without service info nothing is queued and the status stays unchanged; only the
            ' repaint above happens.
            If chapterInfo Is Nothing Then
                Return
            End If
            Dim chapterBook As Book = Book.GetById(chapterInfo.BookId)
            Dim bookDirectory As String = chapterBook.GetBookDirectory()
            ' The zip name comes from the service, so a name such as "..\x.zip" that resolves
            ' outside the book folder is rejected.
            If Not IsInsideDirectory(bookDirectory, chapterInfo.ZipFileName) Then
                Return
            End If
            downloadTask.BookId = chapterInfo.BookId
            downloadTask.Status = DownloadTaskInfo.StatusCode.Queued
            downloadTask.ChapterId = chapterId
            downloadTask.FileUrlString = chapterInfo.DataFileUrl
            downloadTask.TaskType = DownloadTaskInfo.EnumTaskType.Chapter
            downloadTask.TargetFileName = IO.Path.Combine(bookDirectory, chapterInfo.ZipFileName)
            DownloadCenter.Instance.AddTask(downloadTask)
            ' Marking it Downloading makes the next click take the pause branch below.
            chapterItem.Status = Chapter.ChapterStatus.Downloading
        ElseIf chapterItem.Status = Chapter.ChapterStatus.Downloading Then
            chapterItem.Status = Chapter.ChapterStatus.DownloadPaused
            DownloadCenter.Instance.CancelTask(DownloadTaskInfo.EnumTaskType.Chapter, chapterItem.ChapterId)
        End If
    End Sub

    ''' <summary>
    ''' Both paths are made absolute, and the base gets exactly one trailing separator, so
    ''' "C:\Books\A" does not accept "C:\Books\AB\x.zip". Any path error, such as invalid
    ''' characters, counts as outside.
    ''' </summary>
    Private Shared Function IsInsideDirectory(baseDir As String, fileName As String) As Boolean
        Try
            Dim basePath As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(baseDir), ".", baseDir))
            Dim basePrefix As String = basePath.TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar) & IO.Path.DirectorySeparatorChar
            Dim targetPath As String = IO.Path.GetFullPath(IO.Path.Combine(basePath, fileName))
            Return targetPath.StartsWith(basePrefix, StringComparison.OrdinalIgnoreCase)
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Async Sub LoadNotes()
        Dim creators As String = ""
        Select Case nQuery.MineOrOurs
            Case NoteQuery.MineOrOursFlag.Mine
                creators = "mine"
            Case NoteQuery.MineOrOursFlag.Teacher
                creators = "teacher"
            Case NoteQuery.MineOrOursFlag.Classmate
                creators = "classmate"
            Case NoteQuery.MineOrOursFlag.All
                creators = "all"
        End Select
        ' Switching the creator filter resets paging so the switch-case below starts again from a
        ' fresh page.
        If nQuery.QueryCreators <> creators Then
            nQuery.PageIndex = 0
        End If
        Dim notes As New List(Of Note)
        ' Own notes come from local storage, filtered by search text, with no paging.
        If nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.Mine Then
            notes = Note.GetAllType(currentBook.BookId, nQuery.SearchContent)
        Else
            nQuery.QueryFileId = Nothing
            nQuery.QueryCreators = creators
            ' A new search (page index 0) starts from its first page; the pager then moves on.
            If nQuery.SearchContent <> "" AndAlso nQuery.PageIndex = 0 Then
                nQuery.PageStatus = NoteQuery.PageFlag.First
            End If
            ' Prev stops at page 1 and Next stops at pPageCount; First and End jump directly.
            Select Case nQuery.PageStatus
                Case NoteQuery.PageFlag.First
                    nQuery.PageIndex = 1
                Case NoteQuery.PageFlag.Prev
                    If nQuery.PageIndex > 1 Then
                        nQuery.PageIndex = nQuery.PageIndex - 1
                    End If
                Case NoteQuery.PageFlag._Next
                    If nQuery.PageIndex < nQuery.pPageCount Then
                        nQuery.PageIndex = nQuery.PageIndex + 1
                    End If
                Case NoteQuery.PageFlag._End
                    nQuery.PageIndex = nQuery.pPageCount
            End Select
            nQuery.QueryBookId = currentBook.BookId
            notes = Await MssvcClient.ListNote(nQuery)
        End If
        ' A null service result is treated as an empty list so the sizing and panel calls below
        ' still run.
        If notes Is Nothing Then
            notes = New List(Of Note)
        End If

        Dim noteGroups = From n In notes
                         Group n By groupKey = NoteGroupKey(n) Into Group
                         Select groupKey, NoteCount = Group.Count()
        Dim mediumNotes = From n In notes Where IsMediumNote(n) Select n
        Dim tallNotes = From n In notes Where IsTallNote(n) Select n
        Dim shortNotes = From n In notes Where IsShortNote(n) Select n

        ' Estimated height: 142 per tall note, 70 per medium, 60 per short, 60 per group header,
        ' plus 50. For example, 2 tall, 1 medium and 3 short notes in 2 groups give
        ' 284+70+180+120+50 = 704.
        Dim listHeight As Integer = tallNotes.Count() * 142 + mediumNotes.Count() * 70 + shortNotes.Count() * 60 + noteGroups.Count() * 60 + 50
        If listHeight < NoteListFocusPanel.Height Then
            NoteScroll.Hide()
        Else
            NoteScroll.Show()
        End If
        NoteScroll.Maximum = listHeight + 50
        NoteScroll.LargeChange = CInt(NoteScroll.Maximum / NoteScroll.Height + NoteListFocusPanel.Height)
        ' The panel fills the visible area unless the list is within 20 pixels of it or taller, in
        ' which case it takes the list height.
        If NoteListFocusPanel.Height > listHeight + 20 Then
            _notePanel.Height = NoteListFocusPanel.Height
        Else
            _notePanel.Height = listHeight
        End If
        ' Existing rows are cleared first so notes from the previous query or page do not remain.
        _notePanel.ClearAllNotes()
        _notePanel.AddNotes(notes, currentBook, nQuery)
    End Sub

End Class
