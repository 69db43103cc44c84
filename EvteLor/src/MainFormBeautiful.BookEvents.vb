' Handles the main window's book events: deleting a book in the background, signing out and in,
' switching panels, searching, and showing the settings panel and balance. It also runs a book's
' META-INF package from download to import. A finished META_INF download queues an unzip task.
' When the unzip finishes, chapters, sections and T_FILE rows go into the DS_MBP database inside
' one transaction. ReadLocal then refreshes the shelf on the form's thread. The handlers share the
' form's localBooks and cloudBooks lists and the filtered copies used by search.
Imports System.ComponentModel
Imports System.Data
Imports System.Data.SQLite
Imports System.Threading
Imports System.IO
Imports System.IO.Compression
Imports Newtonsoft.Json.JsonConvert
Imports Newtonsoft.Json.Linq
Partial Public Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

#Region "custom panel"
#End Region


    ''' <summary>
    ''' Runs on the worker thread with the book id as its argument. Each pass stops at the first
    ''' chapter that is still busy. A Downloading chapter is paused, saved and has its download
    ''' cancelled. An Unzipping chapter is left to finish by itself. The loop then waits 500 ms and
    ''' rereads the chapter list. A book with three downloading chapters therefore needs at least
    ''' three passes before deletion starts. No file is removed while a chapter is still being
    ''' written.
    ''' </summary>
    Private Sub DeleteBookWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles DeleteBookWorker.DoWork
        Dim bookId As String = e.Argument
        Try
            Dim localBook As Book
            While True
                Dim chapters As List(Of Chapter) = Chapter.ListByBookId(bookId)
                Dim allReleased As Boolean = True

                For i As Integer = 0 To chapters.Count - 1
                    If chapters(i).Status = Chapter.ChapterStatus.Downloading Then
                        chapters(i).Status = Chapter.ChapterStatus.DownloadPaused
                        chapters(i).Save()
                        DownloadCenter.Instance.CancelTask(DownloadTaskInfo.EnumTaskType.Chapter, chapters(i).ChapterId)
                        allReleased = False
                    End If

                    If chapters(i).Status = Chapter.ChapterStatus.Unzipping Then
                        allReleased = False
                    End If

                    If Not allReleased Then
                        Exit For
                    End If
                Next
                If allReleased Then Exit While
                Thread.Sleep(500)
            End While

            ' The Book row is read before DeleteById so that its directory and id are still
            ' available. The content is closed before the directory is removed, and the database
            ' row is deleted last.
            localBook = Book.GetById(bookId)
            DBM.CloseContent(bookId)
            UM.DeleteDirectory(localBook.GetBookDirectory())
            MssvcClient.DeleteUnbindBook(bookId)
            Book.DeleteById(bookId)

            Dim result = New Dictionary(Of [String], Object)
            result.Add("result", True)
            result.Add("bookId", localBook.BookId)
            ' RunWorkerCompleted reads the "result" and "bookId" keys to decide which shelf entry
            ' to drop.
            e.Result = result

        Catch ex As Exception
            ' On failure "result" is also True but "bookId" is empty. The completed handler then
            ' matches no book and only hides the progress dialog.
            Dim result = New Dictionary(Of [String], Object)
            result.Add("result", True)
            result.Add("bookId", "")
            e.Result = result
            MessageBox.Show("删除失败，请稍后重试!", "失败", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Runs on the form's thread after DoWork. Only the first localBooks entry with the returned id
    ''' is removed. Exit For is needed because a For Each cannot continue over a list that was just
    ''' changed.
    ''' </summary>
    Private Sub DeleteBookWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles DeleteBookWorker.RunWorkerCompleted
        Dim result As IDictionary(Of String, Object) = e.Result
        If result("result") Then
            For Each localBook As Book In localBooks
                If localBook.BookId = CStr(result("bookId")) Then
                    localBooks.Remove(localBook)
                    Exit For
                End If
            Next
            pDialog.Hide()
        Else
            pDialog.Hide()
            MessageBox.Show("删除书籍时发生错误", "错误", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub MyLogoutButton_Click(sender As Object, e As EventArgs) Handles MyLogoutButton.Click
        ' True is handed on to Logout if the user does not sign in again.
        logot(True)
    End Sub
    ''' <summary>
    ''' Leaving the login dialog without signing in again is the full log-out (Logout), which
    ''' clears this machine's books and data and closes the window.
    ''' </summary>
    Private Async Sub logot(ByVal tmpLook As Boolean)
        ' The account is signed out before the dialog opens, so a user who cancels is already
        ' signed out.
        AccountClient.Logout()
        Dim dialog = ShowLoginDialog()

        If Not (dialog = Windows.Forms.DialogResult.OK) Then
            Logout(tmpLook)
            Return
        End If
        ' Reached only after a successful sign-in, so the shelf is reloaded for the account now
        ' signed in.
        LoadBooks()
    End Sub

    ''' <summary>
    ''' Each OK signs in with the boxes of the chosen mode; a refused log-in shows its message and
    ''' the dialog again. Returns OK once signed in, or the result the dialog was closed with.
    ''' </summary>
    Private Function ShowLoginDialog() As DialogResult
        Dim dialog = New LoginDialog()
        ' The dialog is prefilled with the previous user's account name when one is known.
        If GM.currentUser IsNot Nothing Then dialog.userName = GM.currentUser.AccountName
        Do
            Dim result = dialog.ShowDialog(Me)
            If result <> Windows.Forms.DialogResult.OK Then Return result
            ' Login returns Nothing when the server could not be reached, an empty string on
            ' success, and otherwise an error id. The error id is handed to Error_Info before the
            ' dialog is shown again. Network errors and refused logins both loop back. Only
            ' success or a non-OK close leaves the loop.
            Dim errorId = AccountClient.Login(dialog.accountNameText.Text, dialog.passwordText.Text, dialog.txtphoneNumber.Text, dialog.txtCodes.Text)
            If errorId Is Nothing Then
                MessageBox.Show("请求服务器失败，请稍后再试", "网络异常", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf errorId = "" Then
                Return result
            Else
                dialog.Error_Info(errorId)
            End If
        Loop
    End Function

    ''' <summary>
    ''' Shows the class panel. The chosen button gets the highlight colour (31,113,109) and its
    ''' pressed image. The other buttons go back to grey (68,68,68), and the search, setting, shelf
    ''' and discussion panels are hidden.
    ''' </summary>
    Private Sub MyClassButton_Click(sender As Object, e As EventArgs) Handles MyClassButton.Click
        Pan_Search.Visible = False
        MyForumButton.Image = My.Resources.Discussicon
        MyForumButton.ForeColor = Color.FromArgb(68, 68, 68)
        MyLocalButton.ForeColor = Color.FromArgb(68, 68, 68)
        MyLocalButton.Image = My.Resources.mac_48
        MyClassButton.ForeColor = Color.FromArgb(31, 113, 109)
        MyClassButton.Image = My.Resources.teach_class48_pressed
        MySettingButton.ForeColor = Color.FromArgb(68, 68, 68)
        MySettingButton.Image = My.Resources.setting
        Pan_Setting.Visible = False

        LocalBookListPanel.Hide()
        CloudBookListPanel.Hide()
        ClazzPanel.Show()
        ClazzPanel.Select()
        DiscussPanel.Visible = False

    End Sub

    ''' <summary>
    ''' There is no Await in the body, so OpenBookStore runs to completion on the click.
    ''' </summary>
    Private Async Sub MyShopButton_Click(sender As Object, e As EventArgs) Handles MyShopButton.Click
        OpenBookStore()
    End Sub

    ''' <summary>
    ''' The two lookups run one after the other because the company query needs the book's
    ''' PACKAGING_NAME. The company name found is passed on to DirectlyDownloadBook.
    ''' </summary>
    Private Async Sub CloudPanelDownloadButtonOnClick(sender As Object, bookId As String) Handles _localPanel.DownloadButtonOnClickEvent

        Dim bookInfo = Await AccountClient.GetBookInfo(bookId)
        Dim cNameInfo = Await MssvcClient.GetCompanyNameInfoFromPubid(bookInfo("PACKAGING_NAME"))

        Await DirectlyDownloadBook(bookInfo, cNameInfo("COMPANY_NAME"))

    End Sub

    ''' <summary>
    ''' Chapter downloads and other task types pass through untouched. A META_INF task for a book
    ''' not in cloudBooks is ignored as well.
    ''' </summary>
    Private Sub DownloadStatusChangeEvent(sender As Object, ByRef task As DownloadTaskInfo) Handles _downloadCenter.DownloadStatusChangeEvent
        '只关注meta下载是否完成，完成之后就加入阅读区域
        If task Is Nothing Then Return

        If task.TaskType <> DownloadTaskInfo.EnumTaskType.META_INF Then
            Return
        End If

        ' The probe Book carries only the id, so finding the entry relies on how Book instances
        ' compare.
        Dim bi = cloudBooks.IndexOf(New Book() With {.BookId = task.BookId})
        If bi = -1 Then
            Return
        End If

        Dim targetBook = cloudBooks(bi)
        Select Case task.Status
            Case DownloadTaskInfo.StatusCode.OK
                '更新书籍状态，并将MetaInfo加入到解压队列中
                Dim unzipTask As New UnzipTaskInfo()
                unzipTask.BookId = targetBook.BookId
                ' The archive lies in the book's own directory and is extracted back into it. For
                ' a directory D, D\META-INF.zip later gives D\META-INF\mibook.xml, which
                ' OnUnzipTaskStatusChange reads.
                unzipTask.FileName = IO.Path.Combine(targetBook.GetBookDirectory(), "META-INF.zip")
                unzipTask.BaseDirectory = targetBook.GetBookDirectory()
                unzipTask.TaskType = UnzipTaskInfo.TaskTypeEnum.META_INF

                '标记一下xx书正在解压
                targetBook.IsUnzipping = True
                _localPanel.Invalidate()

                _unzipCenter.AddTask(unzipTask)


            Case DownloadTaskInfo.StatusCode.Fail
                ' A failed META-INF download removes the book record through the same path as a
                ' failed unzip.
                OnBookDownloadFail(targetBook)
        End Select
    End Sub

    ''' <summary>
    ''' Runs after the unzip centre changes a META_INF task's status. Success imports the package
    ''' contents. Failure removes the book through OnBookDownloadFail.
    ''' </summary>
    Private Sub OnUnzipTaskStatusChange(sender As Object, task As UnzipTaskInfo) Handles _unzipCenter.UnzipTaskStatusChangeEvent
        If task Is Nothing Then Return

        If task.TaskType <> UnzipTaskInfo.TaskTypeEnum.META_INF Then
            Return
        End If

        '如果状态是初始化，不处理了，也不用回调
        If task.Status = UnzipTaskInfo.TaskStatus.Init Then Return

        ' Only books queued by DownloadStatusChangeEvent reach the unzip centre, and those come
        ' from cloudBooks.
        Dim i As Integer = cloudBooks.IndexOf(New Book() With {.BookId = task.BookId})
        If i = -1 Then '一定要找到，所以上面不需要判定逻辑
            Throw New Exception("Must met big problem.")
        End If

        Dim targetBook As Book = cloudBooks(i)
        ' localBooks is reloaded from storage on each status change. The encryption key recorded
        ' during extraction can then be copied onto the cloud entry.
        localBooks = Book.ListLocal()
        '记录解压之后的本地加密key用于书籍主页读取
        If Not targetBook Is Nothing Then
            Dim localbookIndex = localBooks.IndexOf(New Book() With {.BookId = targetBook.BookId})
            If localbookIndex > -1 Then
                targetBook.EncryptKey = localBooks(localbookIndex).EncryptKey
            End If
        End If


        If task.Status = UnzipTaskInfo.TaskStatus.Fail Then
            OnBookDownloadFail(targetBook)
            Return
        End If


        Dim bookId As String = targetBook.BookId

        ' MetaFlag is saved before the XML is parsed. A later import failure still deletes the
        ' whole book in OnBookDownloadFail.
        targetBook.MetaFlag = "Y"
        targetBook.SaveBook()

        Dim xmlString As String = targetBook.GetFileAsString(IO.Path.Combine(targetBook.GetBookDirectory(), "META-INF\mibook.xml"))
        Dim chapterList As List(Of Chapter) = Chapter.CreateFromXMLContent(xmlString)

        'meta解析之后入库，update到t_file
        '章节和section在入库meta中已经处理过
        '这里再处理一遍只是为了更新和新增重复处理，零时处理方法不管
        Dim transactionOpen As Boolean = False
        Try
            ' OpenOneTransaction(True) begins the shared transaction and OpenOneTransaction(False)
            ' ends it. transactionOpen lets the Catch end it only when it was begun and not yet
            ' ended.
            DBM.OpenOneTransaction(True)
            transactionOpen = True

            For Each chapterItem In chapterList
                chapterItem.Save()
                For Each sectionItem In chapterItem.Sections
                    sectionItem.Save()
                Next
            Next

            Dim fileList As New List(Of IDictionary(Of String, Object))()
            Dim selectSQL As String = "SELECT * FROM T_FILE"
            Dim updateSQL As String = "INSERT INTO T_FILE(BOOK_ID, CHAPTER_ID, SECTION_ID, FILE_ID, FILE_URL, TITLE, TEXT_CONTENT)VALUES(:BOOK_ID, :CHAPTER_ID, :SECTION_ID, :FILE_ID, :FILE_URL, :TITLE, :TEXT_CONTENT)"
            Dim db As SQLiteConnection

            ' Rows are read from the T_FILE table of the book's own database. Each row is copied
            ' into DS_MBP's T_FILE with BOOK_ID added. The row dictionary supplies the named
            ' parameters, so its column names must match :CHAPTER_ID, :FILE_ID and the rest. A
            ' book with 3 file rows gives 3 inserts.
            db = DBM.GetConnection(bookId)
            fileList = DBM.DBQueryV(db, selectSQL)
            For j As Integer = 0 To fileList.Count - 1
                ' IDictionary.Add throws if the row already has a BOOK_ID key, and the Catch then
                ' treats the whole book as failed.
                fileList(j).Add("BOOK_ID", bookId)
                db = DBM.GetConnection("DS_MBP")

                DBM.DBUpdate(db, updateSQL, fileList(j))
            Next

            ' A commit that fails is not tried again in the Catch.
            transactionOpen = False
            DBM.OpenOneTransaction(False)


            ' Invoke runs ReadLocal on the form's thread so the shelf picks up the newly imported
            ' book.
            Invoke(Sub() ReadLocal())
        Catch ex As Exception
            ' Any error in saving or copying ends the open transaction and removes the book
            ' instead of leaving it half imported.
            If transactionOpen Then DBM.OpenOneTransaction(False)
            OnBookDownloadFail(targetBook)
            Return
        End Try

        ' Queued only when the import above succeeded, because the catch returns.
        ThreadPool.QueueUserWorkItem(Sub() BookStoreClient.OnBookDownloadComplete(targetBook), targetBook)

    End Sub

    ''' <summary>
    ''' Shared failure path for both download and unzip. It clears the downloading flag, deletes the
    ''' book's record by id and refreshes the shelf on the form's thread.
    ''' </summary>
    Private Sub OnBookDownloadFail(books As Book)
        books.IsDownloading = False
        Book.DeleteById(books.BookId)
        Invoke(Sub() ReadLocal())
    End Sub

    Private Sub OnLocalBookDeleteEvent(sender As Object, bookId As String) Handles _localPanel.LocalBookDeleteEvent
        ' Deletion goes through DeleteBook rather than DeleteBookWorker directly.
        DeleteBook(bookId)
    End Sub
    Private Sub OnLocalBookOpenEvent(sender As Object, bookId As String) Handles _localPanel.LocalBookOpenEvent
        Dim targetBook = Book.GetById(bookId)

        ' The book's minimum reader version is compared as a number. For example, a book needing
        ' 2.5 is refused when GM.theVersionNumber is "2.3", and the reader is not opened.
        If targetBook.AppMinVerPC > CDbl(GM.theVersionNumber) Then
            MessageBox.Show("为了更好的体验请更新应用阅读此书", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        OpenBook = targetBook
        '打开阅读窗口

        GM.theReadForm.Show()
        GM.theReadForm.WindowState = FormWindowState.Normal


        ' Reading info for the book already open is committed before ReadBook loads the new one.
        GM.theReadForm.commitReadInfo(GM.theReadForm)
        GM.theReadForm.ReadBook(bookId)
        GM.theReadForm.Top = 10

        ' Notes are listed in the background only when the worker is idle. If it is still busy,
        ' this book's notes are not requested.
        If Not Me.ListNotesWorker.IsBusy Then
            Me.ListNotesWorker.RunWorkerAsync(bookId)
        End If
    End Sub

    Private Sub RText_Search_TextChanged(sender As Object, e As EventArgs) Handles RText_Search.TextChanged
        ' Set after a download, so the first keystroke reloads the shelf before filtering.
        If Isdownloadbook = True Then
            LoadBooks()
            Isdownloadbook = False
        End If
        Try


            ' The placeholder text is not searched. The panel keeps its current books until real
            ' text is entered.
            If Not RText_Search.Text = RTEXTSERRCH Then
                _localPanel.ClearAllBooks()
                localBooksForSelect.Clear()
                cloudBooksForSelect.Clear()




                ' String.Contains is ordinal and case-sensitive. A match in any of title, author
                ' or press keeps the book. Empty text, reached after Enter clears the placeholder,
                ' keeps every book.
                Dim q = From c In localBooks
            Where c.Title.Contains(RText_Search.Text) Or c.Author.Contains(RText_Search.Text) Or c.Press.Contains(RText_Search.Text)

                For i As Integer = 0 To q.Count - 1
                    localBooksForSelect.Add(q(i))
                Next
                Dim w = From c In cloudBooks
              Where c.Title.Contains(RText_Search.Text) Or c.Author.Contains(RText_Search.Text) Or c.Press.Contains(RText_Search.Text)
                For i As Integer = 0 To w.Count - 1
                    cloudBooksForSelect.Add(w(i))
                Next
                selectbook = RText_Search.Text
                ' Both filtered lists are shown together after the panel was cleared above.
                ' selectbook remembers the term in use.
                _localPanel.AddBooks(localBooksForSelect, cloudBooksForSelect)
            End If

        Catch ex As Exception
        End Try

    End Sub

    Private Sub RText_Search_Enter(sender As Object, e As EventArgs) Handles RText_Search.Enter
        ' Clears the placeholder on focus so typing starts from an empty box and no filter term is
        ' kept.
        If RText_Search.Text = RTEXTSERRCH Then
            RText_Search.Text = ""
            selectbook = ""
        End If
    End Sub

    Private Sub RText_Search_Leave(sender As Object, e As EventArgs) Handles RText_Search.Leave
        ' Restores the placeholder when focus leaves an empty box, which TextChanged then ignores.
        If RText_Search.Text = "" Then
            RText_Search.Text = RTEXTSERRCH
            selectbook = ""
        End If
    End Sub


    Private Sub RText_Search_KeyPress(sender As Object, e As KeyPressEventArgs) Handles RText_Search.KeyPress
        If RText_Search.Text = "" Then
            ' Backspace (character code 8) in an already empty box is swallowed.
            If Asc(e.KeyChar) = 8 Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub RText_Search_KeyDown(sender As Object, e As KeyEventArgs) Handles RText_Search.KeyDown
        ' Enter is marked handled, so it adds nothing to the box and the filter stays driven by
        ' text changes only.
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
        End If
    End Sub

    Private Sub Pic_Search_Click(sender As Object, e As EventArgs) Handles Pic_Search.Click


    End Sub

    Private Sub MySettingButton_Click(sender As Object, e As EventArgs) Handles MySettingButton.Click
        ' The settings panel is placed just below the top bar at (0, 99) before it is shown.
        Pan_Setting.Location = New Point(0, 99)
        Pan_Search.Visible = False
        MyForumButton.Image = My.Resources.Discussicon
        MyForumButton.ForeColor = Color.FromArgb(68, 68, 68)
        MySettingButton.ForeColor = Color.FromArgb(31, 113, 109)

        panelNoBooks.Visible = False
        MySettingButton.Image = My.Resources.setting_link
        MyLocalButton.ForeColor = Color.FromArgb(68, 68, 68)
        MyLocalButton.Image = My.Resources.mac_48
        MyClassButton.ForeColor = Color.FromArgb(68, 68, 68)
        MyClassButton.Image = My.Resources.teach_class48


        Pan_Setting.Visible = True
        DiscussPanel.Visible = False
        ' An empty reply is treated as a failed fetch, and the balance cached on the current user
        ' is shown instead. A non-empty reply is saved and becomes the new cached value.
        UserMoney = RESTfulClient.GetUserMoneyInfo()
        If Not UserMoney = "" Then
            GM.currentUser.SaveUserBalance(UserMoney)

            GM.currentUser.Balance = UserMoney

            ' Short values get the unit appended, so "120" shows as "120 蓝豆" with Lab_Balance
            ' hidden. Values longer than five characters are shown as they are, with Lab_Balance
            ' visible.
            If UserMoney.Length > 5 Then
                Lab_UserMoney.Text = UserMoney
                Lab_Balance.Visible = True
            Else
                Lab_UserMoney.Text = UserMoney & " 蓝豆"
                Lab_Balance.Visible = False
            End If
        Else

            If GM.currentUser.Balance.Length > 5 Then
                Lab_UserMoney.Text = GM.currentUser.Balance
                Lab_Balance.Visible = True
            Else
                Lab_UserMoney.Text = GM.currentUser.Balance & " 蓝豆"
                Lab_Balance.Visible = False
            End If
        End If


    End Sub

    ''' <summary>
    ''' Each settings button cycles hover, active and click images on enter, leave and mouse-down.
    ''' For recharge, the two balance labels also change background to match.
    ''' </summary>
    Private Sub Pic_recharge_MouseEnter(sender As Object, e As EventArgs) Handles Pic_recharge.MouseEnter
        Pic_recharge.Image = My.Resources.recharge_hover
        Lab_UserMoney.BackColor = Color.FromArgb(255, 242, 185)
        Lab_Balances.BackColor = Color.FromArgb(255, 242, 185)
    End Sub


    Private Sub Pic_recharge_MouseLeave(sender As Object, e As EventArgs) Handles Pic_recharge.MouseLeave
        Pic_recharge.Image = My.Resources.recharge_active
        Lab_UserMoney.BackColor = Color.FromArgb(255, 239, 172)
        Lab_Balances.BackColor = Color.FromArgb(255, 239, 172)
    End Sub

    Private Sub Pic_recharge_MouseDown(sender As Object, e As MouseEventArgs) Handles Pic_recharge.MouseDown
        Pic_recharge.Image = My.Resources.recharge_click
        Lab_UserMoney.BackColor = Color.FromArgb(255, 232, 136)
        Lab_Balances.BackColor = Color.FromArgb(255, 232, 136)


    End Sub

    ''' <summary>
    ''' Same three image states as recharge, without the label colours.
    ''' </summary>
    Private Sub Pic_Detail_MouseEnter(sender As Object, e As EventArgs) Handles Pic_Detail.MouseEnter
        Pic_Detail.Image = My.Resources.detail_hover
    End Sub


    Private Sub Pic_Detail_MouseLeave(sender As Object, e As EventArgs) Handles Pic_Detail.MouseLeave
        Pic_Detail.Image = My.Resources.detail_active
    End Sub

    Private Sub Pic_Detail_MouseDown(sender As Object, e As MouseEventArgs) Handles Pic_Detail.MouseDown
        Pic_Detail.Image = My.Resources.detail_click
    End Sub

    ''' <summary>
    ''' Account, profile and password buttons follow the same enter, leave and mouse-down image
    ''' pattern.
    ''' </summary>
    Private Sub Pict_account_relating_MouseDown(sender As Object, e As MouseEventArgs) Handles Pict_account_relating.MouseDown
        Pict_account_relating.Image = My.Resources.account_relating_click
    End Sub

    Private Sub Pict_account_relating_MouseEnter(sender As Object, e As EventArgs) Handles Pict_account_relating.MouseEnter
        Pict_account_relating.Image = My.Resources.account_relating_hover
    End Sub

    Private Sub Pict_account_relating_MouseLeave(sender As Object, e As EventArgs) Handles Pict_account_relating.MouseLeave
        Pict_account_relating.Image = My.Resources.account_relating_active
    End Sub

    Private Sub Pict_account_set_MouseDown(sender As Object, e As MouseEventArgs) Handles Pict_account_set.MouseDown
        Pict_account_set.Image = My.Resources.account_set_click
    End Sub

    Private Sub Pict_account_set_MouseEnter(sender As Object, e As EventArgs) Handles Pict_account_set.MouseEnter
        Pict_account_set.Image = My.Resources.account_set_hover
    End Sub

    Private Sub Pict_account_set_MouseLeave(sender As Object, e As EventArgs) Handles Pict_account_set.MouseLeave
        Pict_account_set.Image = My.Resources.account_set_active
    End Sub

    Private Sub Pict_change_password_MouseEnter(sender As Object, e As EventArgs) Handles Pict_change_password.MouseEnter
        Pict_change_password.Image = My.Resources.change_password_hover
    End Sub

    Private Sub Pict_change_password_MouseDown(sender As Object, e As MouseEventArgs) Handles Pict_change_password.MouseDown
        Pict_change_password.Image = My.Resources.change_password_click
    End Sub

    Private Sub Pict_change_password_MouseLeave(sender As Object, e As EventArgs) Handles Pict_change_password.MouseLeave
        Pict_change_password.Image = My.Resources.change_password_active
    End Sub

    ''' <summary>
    ''' None of these click handlers awaits anything, so each Open call runs synchronously on the
    ''' click.
    ''' </summary>
    Private Async Sub Pic_recharge_Click(sender As Object, e As EventArgs) Handles Pic_recharge.Click
        OpenRecharge()
    End Sub

    Private Async Sub Pic_Detail_Click(sender As Object, e As EventArgs) Handles Pic_Detail.Click
        OpenTradeRecords()
    End Sub

    Private Async Sub Pict_account_relating_Click(sender As Object, e As EventArgs) Handles Pict_account_relating.Click
        OpenSecurityHome()
    End Sub

    Private Async Sub Pict_account_set_Click(sender As Object, e As EventArgs) Handles Pict_account_set.Click
        OpenUserProfile()
    End Sub

    Private Async Sub Pict_change_password_Click(sender As Object, e As EventArgs) Handles Pict_change_password.Click
        OpenSecuritySettings()
    End Sub

    Private Sub timmerUploadUserActivity_Tick(sender As Object, e As EventArgs) Handles timmerUploadUserActivity.Tick
        Try
            ' An upload starts only when the previous one has finished and a user is signed in.
            ' Any error on a tick is ignored and the next tick tries again.
            If Not Me.UploadUserActivityWorker.IsBusy Then
                If GM.currentUser Is Nothing Then
                Else
                    UploadUserActivityWorker.RunWorkerAsync()
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    Private Sub UploadUserActivityWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles UploadUserActivityWorker.DoWork
        ' Each stored activity is sent with its JSON_CONTENT and ACTIVITY_UUID. A failure on one
        ' entry is ignored so the rest are still sent.
        Dim activities As IList(Of IDictionary(Of String, Object)) = UserActivity.GetAllList()
        If activities.Count > 0 Then
            For i As Integer = 0 To activities.Count - 1
                Try
                    MssvcClient.UploadUserActivity(activities(i)("JSON_CONTENT").ToString(), activities(i)("ACTIVITY_UUID").ToString())
                Catch ex As Exception

                End Try
            Next
        End If
    End Sub
End Class
