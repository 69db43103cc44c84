' Connects the main form to the server client MssvcClient for start-up and sign-in, note download
' and sync, book and chapter download queuing, browser pages opened with one-time tokens, and
' log-out. Most server calls are awaited inside Async Sub methods, so a caller gets control back
' at the first Await and the later steps run when the reply arrives. Files are not fetched here;
' they are handed to DownloadCenter.Instance as queued tasks. Local records are written through
' the Save methods of Book, Chapter, Note and Attachment. Log-out works on the server first and
' clears the local database only after the unbind and logout calls have all succeeded.
Imports System.IO
Imports System.Threading

Partial Public Class MainFormBeautiful

    Private Sub MainFormBeautiful_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The form is published through GM before the upgrade check, UI setup and mark-colour
        ' loading run.
        GM.theMainFormBeautiful = Me
        MssvcClient.CheckUpgrade()
        InitUI()
        LoadMarkColor()
        LoadMarkColorForRGB()
        ' The activity upload timer starts only after the UI and mark colours are set up.
        timmerUploadUserActivity.Enabled = True
    End Sub

    Private Sub MainFormBeautiful_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' The upgrade waiter exists only if something opened it before this point, so the check
        ' against Nothing is needed.
        If UpgradeAPIWaiter IsNot Nothing Then
            UpgradeAPIWaiter.Close()

        End If
        ' Without a signed-in user the log-in dialog comes first; closing it ends the application.
        If GM.currentUser Is Nothing AndAlso ShowLoginDialog() <> DialogResult.OK Then
            Application.Exit()
            Return
        End If
        ' A user kept from the last start has no organisation keys yet: RESTfulClient signs with them.
        If String.IsNullOrEmpty(ORG.ACCESS_ID) Then ORG = MssvcClient.GetOrjSecret()
        ' Books load only once a user is signed in and the organisation keys are present.
        LoadBooks()
    End Sub

    Private Sub AddNoteWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles AddNoteWorker.DoWork

        ' Any failure during sync is swallowed, so the worker ends quietly and the user sees no
        ' message.
        Try
            MssvcClient.SyncMarksAndAttachments(currentUser, True)
        Catch ex As Exception
            Return
        End Try


    End Sub

    Private Async Sub DownloadNotesWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Try
            ' e.Argument carries the book id, and only notes created by the current user are
            ' requested.
            Dim query As New NoteQuery()
            query.QueryCreators = "mine"
            query.QueryBookId = CStr(e.Argument)
            ' PageIndex is raised before the first request, so the first call asks for the page
            ' one above the query's default.
            query.PageIndex += 1
            Dim notes As List(Of Note) = Await MssvcClient.ListNote(query)
            If notes IsNot Nothing AndAlso notes.Count > 0 Then
                For i As Integer = 0 To notes.Count - 1
                    ' Each note is saved before its attachments, which are taken from the note's
                    ' own ListAttachment.
                    notes(i).Save()
                    For j As Integer = 0 To notes(i).ListAttachment.Count - 1
                        notes(i).ListAttachment(j).Save()
                    Next
                Next
                ' PageCount is read from the query after the first call, so more pages are fetched
                ' only if ListNote fills it in. For example, with PageIndex 1 and PageCount 3, k
                ' runs from 1 to 2 and pages 2 and 3 are requested.
                If query.PageCount > 0 AndAlso query.PageCount > query.PageIndex Then
                    For k As Integer = query.PageIndex To query.PageCount - 1
                        query.PageIndex += 1
                        Dim moreNotes As List(Of Note) = Await MssvcClient.ListNote(query)
                        For m As Integer = 0 To moreNotes.Count - 1
                            moreNotes(m).Save()
                            For n As Integer = 0 To moreNotes(m).ListAttachment.Count - 1
                                moreNotes(m).ListAttachment(n).Save()
                            Next
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            ' A failure on any page, including the first, shows this one message, and notes saved
            ' before the failure stay saved.
            MessageBox.Show("请求服务器失败，请稍后再试", "网络异常", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End Try
    End Sub

    Private Async Sub OpenWebHome()
        Dim url As String = "https://www.portal.example/web?onetimeToken=" & Await MssvcClient.OneTimeToken(GM.currentUser)
        Me.OpenBrowserUrl(url)
    End Sub

    Private Async Sub SaveBookWithKey(bookInfo As Book)
        ' A new Book is built with only the id, images and title copied from bookInfo, and
        ' MetaFlag "N" marks its meta data as not yet present.
        Dim newBook As New Book()
        newBook.BookId = bookInfo.BookId
        newBook.CoverImageURL = bookInfo.CoverImageURL
        newBook.SmallImageURL = bookInfo.SmallImageURL
        newBook.MetaFlag = "N"
        newBook.Title = bookInfo.Title
        Dim bookKey As String = Await MssvcClient.RequestBookKey(newBook.BookId)
        newBook.EncryptKey = bookKey
        ' The book is saved only after the key arrives; if RequestBookKey throws, nothing is
        ' written.
        newBook.SaveBook()
    End Sub

    Friend Async Sub DownloadFreeChapters(book As Book)
        Dim payStatus As List(Of List(Of String)) = Await MssvcClient.CheckBookPayStatus(book.BookId)
        ' The reply must hold exactly two lists, and the second one is read as the ids of paid
        ' chapters.
        If payStatus IsNot Nothing AndAlso payStatus.Count = 2 Then
            Dim paidIds As List(Of String) = payStatus(1)
            If paidIds IsNot Nothing Then
                For Each chapterId As String In paidIds
                    Dim paidChapter As Chapter = Chapter.GetById(chapterId)
                    If paidChapter IsNot Nothing Then
                        ' A paid id with no local chapter is skipped; each chapter that is found
                        ' is marked "Y" and saved.
                        paidChapter.PayFlag = "Y"
                        paidChapter.Save()
                    End If
                Next
            End If
        End If
        ' The unzipping flag is cleared and the panel redrawn before chapter downloads begin.
        book.IsUnzipping = False
        Me._localPanel.Invalidate()
        Dim chapters As List(Of Chapter) = Chapter.ListByBookId(book.BookId)
        If chapters IsNot Nothing AndAlso chapters.Count > 0 Then
            Dim coverQueued As Boolean = False
            For Each ch As Chapter In chapters
                If ch.FreeFlag <> "Y" Then Continue For
                ' Only the first free chapter of type "C" is queued. For example, with free
                ' chapters of types C, X and C, the first C and the X are queued and the second C
                ' is skipped.
                If coverQueued AndAlso ch.Type = "C" Then Continue For
                If ch.Type = "C" Then
                    coverQueued = True
                End If
                Dim downloadTask As New DownloadTaskInfo()
                Dim info As Chapter = Await MssvcClient.GetChapterInfo(ch.ChapterId)
                ' If chapter info cannot be fetched, the loop stops, and no chapter after this one
                ' is queued.
                If info Is Nothing Then Exit For
                Dim copyPath = GM.theReadForm.getCopyPath(info.ZipFileName.Replace(".zip", ""), info.BookId)
                If copyPath IsNot Nothing Then
                    ' BackgroundWorker rejects RunWorkerAsync while it is busy, so the code either
                    ' starts it at once or polls every 500 ms until it is idle. The polling sleeps
                    ' on the thread that resumed this method.
                    If Not GM.theReadForm.CopyChapterWorker.IsBusy Then
                        ch.SrcPath = copyPath.SrcPath
                        ch.AimPath = copyPath.AimPath
                        ch.isCopying = True
                        GM.theReadForm._chapterPanel.Invalidate()
                        GM.theReadForm.CopyChapterWorker.RunWorkerAsync(ch)
                    Else
                        While True
                            If GM.theReadForm.CopyChapterWorker.IsBusy Then
                                Thread.Sleep(500)
                            Else
                                ch.SrcPath = copyPath.SrcPath
                                ch.AimPath = copyPath.AimPath
                                ch.isCopying = True
                                GM.theReadForm._chapterPanel.Invalidate()
                                GM.theReadForm.CopyChapterWorker.RunWorkerAsync(ch)
                                Exit While
                            End If
                        End While
                    End If
                End If
                ' The download task is queued whether or not a copy path was found. Its file goes
                ' to the book directory under the chapter's zip file name.
                downloadTask.BookId = ch.BookId
                downloadTask.Status = DownloadTaskInfo.StatusCode.Queued
                downloadTask.ChapterId = ch.ChapterId
                downloadTask.FileUrlString = info.DataFileUrl
                downloadTask.TaskType = DownloadTaskInfo.EnumTaskType.Chapter
                downloadTask.TargetFileName = Path.Combine(book.GetBookDirectory(), info.ZipFileName)
                DownloadCenter.Instance.AddTask(downloadTask)
                ' The chapter is marked Downloading and saved once its task is in the queue.
                ch.Status = Chapter.ChapterStatus.Downloading
                ch.Save()
            Next
        End If
    End Sub

    Private Async Sub Logout(needConfirm As Boolean)
        ' Log-out needs the network, because every book is unbound on the server before any local
        ' data is removed.
        If Not My.Computer.Network.IsAvailable Then
            MessageBox.Show("当前不具备网络，请在网络恢复之后再删除", "无网络", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End If
        Dim asyncNotes As List(Of Note) = Note.GetAsyncNotes()
        If asyncNotes IsNot Nothing AndAlso asyncNotes.Count > 0 Then
            ' With unsynced notes present, any answer other than Yes pushes the pending
            ' attachments and then the notes to the server and returns without logging out. The
            ' book id for each attachment is looked up from its MarkId. A Yes answer continues to
            ' log-out without the needConfirm prompt.
            If MessageBox.Show(String.Format("你有{0}条未完成同步的标注，确定注销？", asyncNotes.Count), "请确认", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
                Dim asyncAttachments As List(Of Attachment) = Attachment.GetAsyncAttachments()
                If asyncAttachments IsNot Nothing AndAlso asyncAttachments.Count > 0 Then
                    For i As Integer = 0 To asyncAttachments.Count - 1
                        MssvcClient.SaveAttachment(asyncAttachments(i), Note.GetBookId(asyncAttachments(i).MarkId))
                    Next
                End If
                For i As Integer = 0 To asyncNotes.Count - 1
                    MssvcClient.SaveNote(asyncNotes(i))
                Next
                Return
            End If
        ElseIf needConfirm AndAlso MessageBox.Show("注销后本地书籍以及数据被删除，确认注销？", "请确认", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Return
        End If
        ' Reading info is committed and downloads are stopped before the server calls, so nothing
        ' writes to the tables that are cleared later.
        GM.theReadForm.commitReadInfo(GM.theReadForm)
        DownloadCenter.Instance.StopAll()
        Try
            Dim books As List(Of IDictionary(Of String, Object)) = Nothing
            books = DBM.DBQuery(DBM.GetConnection("DS_MBP"), "SELECT BOOK_ID,TITLE FROM T_BOOK", Nothing)
            Dim i As Integer
            For i = 0 To books.Count - 1
                Dim bookId As String = CStr(books(i)("BOOK_ID"))
                Dim unbound As Boolean = Await MssvcClient.UnbindBook(bookId)
                ' The first book that fails to unbind stops the log-out; books unbound before it
                ' stay unbound, and local data is kept.
                If Not unbound Then
                    MessageBox.Show(String.Format("移除书籍 {0} 失败，请稍后再试", books(i)("TITLE")), "网络异常", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If
            Next
            Dim loggedOut As Boolean = Await MssvcClient.logout()
            If Not loggedOut Then
                MessageBox.Show("注销失败，请稍后再试", "网络异常", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return
            End If
        Catch ex As Exception
            MessageBox.Show("请求服务器失败，请稍后再试", "网络异常", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End Try
        ' Each table is cleared by its own DELETE on the DS_MBP connection, then the user row is
        ' removed.
        Dim sql As String = "DELETE FROM T_SECTION"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_CHAPTER"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_BOOK"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_FILE"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_NOTE"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_READ_TIME"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_READ_PROGRESS"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_USER_GEN_DATA"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_USER_SEND_MAIL"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_USER_BEHAVIOR"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_SEARCH"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_MARK_ATTACHMENT"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        sql = "DELETE FROM T_ACTIVITY"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
        User.DeleteById(GM.currentUser.UserId)
        ' DBM.Cleanup runs after all deletes, and the form is disposed last.
        DBM.Cleanup()
        Me.Dispose()
    End Sub

    Private Async Sub OpenBookStore()
        Dim url As String = "https://www.shop.example/ms2/?onetimeToken=" & Await MssvcClient.OneTimeToken(GM.currentUser)
        Me.OpenBrowserUrl(url)
    End Sub

    Private Async Sub DownloadSelectedBook(bookFolder As String)
        ' Isdownloadbook is set even when the selected book is already local and the method
        ' returns at once.
        Me.Isdownloadbook = True
        Dim selectedBook As Book = Me._localPanel.GetSelectedBook()
        If Me.localBooks.Contains(selectedBook) Then
            Return
        End If
        Dim downloadTask As New DownloadTaskInfo()
        Dim metaUrl As String = ""
        Dim bookKey As String = ""
        Try
            ' The meta URL and the book key are both fetched before any local change, so a failure
            ' leaves the book unsaved and no task queued.
            metaUrl = Await MssvcClient.GetMetaInfoUrl(selectedBook.BookId)
            bookKey = Await MssvcClient.RequestBookKey(selectedBook.BookId)
        Catch ex As Exception
            MessageBox.Show("请求服务器失败，请稍后再试", "网络异常", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Return
        End Try
        selectedBook.EncryptKey = bookKey
        selectedBook.MetaFlag = "N"
        selectedBook.IsDownloading = True
        ' The book is saved as a temporary record flagged as downloading, and the panel is
        ' refreshed before the META-INF task is queued.
        selectedBook.SaveTempBook()
        Me._localPanel.UpdateBook(selectedBook)
        downloadTask.BookId = selectedBook.BookId
        downloadTask.Status = DownloadTaskInfo.StatusCode.Queued
        downloadTask.FileUrlString = metaUrl
        downloadTask.TaskType = DownloadTaskInfo.EnumTaskType.META_INF
        ' The meta archive goes to GM.userDataPath, then bookFolder, then META-INF.zip. For
        ' example, bookFolder "b1" gives GM.userDataPath\b1\META-INF.zip.
        downloadTask.TargetFileName = Path.Combine(GM.userDataPath, bookFolder, "META-INF.zip")
        DownloadCenter.Instance.AddTask(downloadTask)
    End Sub

    Private Async Sub OpenRecharge()
        ' Each of these page openers asks for a new one-time token on every call and appends it to
        ' its page URL.
        Dim url As String = "https://www.shop.example/ms2/index.php/trade/recharge?onetimeToken=" & Await MssvcClient.OneTimeToken(GM.currentUser)
        Me.OpenBrowserUrl(url)
    End Sub

    Private Async Sub OpenTradeRecords()
        Dim url As String = "https://www.shop.example/ms2/index.php/trade/records?onetimeToken=" & Await MssvcClient.OneTimeToken(GM.currentUser)
        Me.OpenBrowserUrl(url)
    End Sub

    Private Async Sub OpenSecurityHome()
        Dim url As String = "https://www.shop.example/ms2/index.php/security/home?onetimeToken=" & Await MssvcClient.OneTimeToken(GM.currentUser)
        Me.OpenBrowserUrl(url)
    End Sub

    Private Async Sub OpenSecuritySettings()
        Dim url As String = "https://www.shop.example/ms2/index.php/security/home?onetimeToken=" & Await MssvcClient.OneTimeToken(GM.currentUser)
        Me.OpenBrowserUrl(url)
    End Sub

    Private Async Sub OpenUserProfile()
        Dim url As String = "https://www.shop.example/ms2/index.php/user/profile?onetimeToken=" & Await MssvcClient.OneTimeToken(GM.currentUser)
        Me.OpenBrowserUrl(url)
    End Sub


    Private Sub CoverShower_MouseClick(sender As Object, e As MouseEventArgs) Handles CoverShower.MouseClick
        ' Clicking the cover opens ReceiveVerificationForm as a modal dialog.
        Dim recFrom As New ReceiveVerificationForm()
        recFrom.ShowDialog()
    End Sub


    Private Sub ApplicationView_MouseClick(sender As Object, e As MouseEventArgs) Handles ApplicationView.MouseClick
        Dim bookid As String = "0000000000123"
        Dim uniquekey As String = "YOUR_UNIQUE_KEY"
        Dim filepath As String = "D:\UserData\sampleuser\1044a78402f9e519c9980c91f75ecf6a_4\EPUB\Text\EPUB_mosobooks2.0.html"
        ' CrossCheck.checkPage gets fixed values here; neither the selected book nor the current
        ' user is used.
        CrossCheck.checkPage(bookid, uniquekey, filepath)
    End Sub
End Class
