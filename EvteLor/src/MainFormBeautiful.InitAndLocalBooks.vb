' Provides the main form's startup layout, the local bookshelf and book deletion. InitUI builds
' the local book list, discussion, empty-shelf and class panels in code, and SizeChanged keeps
' their sizes matched to the client area. LoadBooks reads the local books, tags each with a cover
' kind, hands the local and cloud lists to _localPanel and starts BackgroundWorker_LoadBooks.
' DeleteBook checks its guards and removes the book's text database, then updates the cloud list
' and the panel. It then closes the reader if that book is open, and hands the rest to
' DeleteBookWorker while the modal pDialog is up.
Imports System.Data.SQLite
Imports EvteLor.APIClient
Imports EvteLor.OMCS
Imports EvteLor.OMCS.ApiResolver
Imports System.IO
Imports System.ComponentModel
Imports Newtonsoft.Json
Imports Griffin.Networking.Protocol.Http
Partial Public Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

#Region "控件 & 变量"

    ''' <summary>
    ''' Local and cloud book lists are shared by LoadBooks, DeleteBook and the panel; cloudBooks
    ''' starts empty, so the first AddBooks call gets no cloud entries unless it is filled
    ''' elsewhere.
    ''' </summary>
    Private isLoadingCloudData As Boolean = False
    Private localBooks As List(Of Book) = New List(Of Book)
    Private cloudBooks As List(Of Book) = New List(Of Book)
    ''' <summary>
    ''' One ProgressForm is reused for every modal progress display instead of creating one per
    ''' operation.
    ''' </summary>
    Private pDialog As New ProgressForm

    Private WithEvents _discussBookCatalog As MyDiscussBookCatalog = New MyDiscussBookCatalog()
    Private WithEvents _localPanel As NewLocalPanel
    Private WithEvents _downloadCenter As DownloadCenter = DownloadCenter.Instance
    Private WithEvents _imageCacheCenter As ImageCacheCenter = ImageCacheCenter.Instance
    Private WithEvents _unzipCenter As UnzipCenter = UnzipCenter.Instance
    Private WithEvents _discussSavePost As MyDiscussSavePost = New MyDiscussSavePost()
    Private WithEvents _discussNewMsg As MyDiscussNewMsg = New MyDiscussNewMsg()

    Private CloudBookListPanel As PanelNoScrollOnFocus = New PanelNoScrollOnFocus

    Private LocalBookListPanel As PanelNoScrollOnFocus = New PanelNoScrollOnFocus
    Private ClazzPanel As New Panel()
    Private MoveClazzLabel As New Label()
    Private MoveDownLabel As New Label()
    Private WebClazzLabel As New Label()
    Private QuickMarkPicture As New PictureBox()
    Private WebLogoPicture As New PictureBox()
    Dim users As New User

    Dim Isdownloadbook As Boolean = False

    Private localBooksForSelect As New List(Of Book)
    Private cloudBooksForSelect As New List(Of Book)
    Private localBooksForCheck As New List(Of Book)
    ''' <summary>
    ''' Cleared to an empty string whenever the local tab is opened.
    ''' </summary>
    Friend selectbook As String = ""

    Private picBoxNoBooks As New PictureBox
    Private labNoBooks As New Label
    Private panelNoBooks As New Panel

    Private chapterId As String = ""
    Private sectionId As String = ""
    Private isMineOrAll As Boolean = False

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region "提问箱MyDiscussBookCatalog"

    ''' <summary>
    ''' Reading info is committed and all downloads are stopped before the form is disposed, so both
    ''' still run while their objects are alive; any exception from Application.Exit is swallowed so
    ''' closing always finishes.
    ''' </summary>
    Private Sub MainFormBeautiful_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        GM.theReadForm.commitReadInfo(GM.theReadForm)
        DownloadCenter.Instance.StopAll()
        Dispose()
        Try
            System.Windows.Forms.Application.Exit()

        Catch ex As Exception

        End Try


    End Sub

#End Region

#Region "Logic,DB,Object"

    ''' <summary>
    ''' Builds the outline clockwise from the top-left corner: top-left arc at 180°, top-right at
    ''' 270°, bottom-right at 0°, bottom-left at 90°, then CloseFigure joins the straight edges. The
    ''' radius argument is used directly as the corner box size. For example, rect (0,0,100,50) with
    ''' radius 20 is offset to (-1,-1); the corner boxes are 19x19 at X -1 or 79 (99-20) and Y -1 or
    ''' 29 (49-20).
    ''' </summary>
    Private Function GetRoundedRectPath(ByVal rect As Rectangle, ByVal radius As Integer) As System.Drawing.Drawing2D.GraphicsPath
        rect.Offset(-1, -1)
        Dim diameter As Integer = radius
        Dim arcRectangle As New Rectangle(rect.Location, New Size(diameter - 1, diameter - 1))
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        path.AddArc(arcRectangle, 180, 90)
        arcRectangle.X = rect.Right - diameter
        path.AddArc(arcRectangle, 270, 90)
        arcRectangle.Y = rect.Bottom - diameter
        path.AddArc(arcRectangle, 0, 90)
        arcRectangle.X = rect.Left
        path.AddArc(arcRectangle, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Maps hex colour strings to Color values. The first five keys are the same strings
    ''' LoadMarkColor stores as values, so a named colour can be resolved name → hex → Color;
    ''' #F5EEB4 has no name there.
    ''' </summary>
    Public Sub LoadMarkColorForRGB()
        MARKCOLORFORRGB.Add("#feeb6b", Color.FromArgb(254, 235, 107))
        MARKCOLORFORRGB.Add("#add9ff", Color.FromArgb(173, 217, 255))
        MARKCOLORFORRGB.Add("#c1ed72", Color.FromArgb(193, 237, 114))
        MARKCOLORFORRGB.Add("#ffb1cb", Color.FromArgb(255, 177, 203))
        MARKCOLORFORRGB.Add("#d8b2ff", Color.FromArgb(216, 178, 255))
        MARKCOLORFORRGB.Add("#F5EEB4", Color.FromArgb(245, 238, 180))

    End Sub

    ''' <summary>
    ''' Maps colour names to the hex strings that are keys in LoadMarkColorForRGB.
    ''' </summary>
    Public Sub LoadMarkColor()
        MARKCOLOR.Add("Yellow", "#feeb6b")
        MARKCOLOR.Add("Blue", "#add9ff")
        MARKCOLOR.Add("Green", "#c1ed72")
        MARKCOLOR.Add("Pink", "#ffb1cb")
        MARKCOLOR.Add("Purple", "#d8b2ff")
    End Sub

    ''' <summary>
    ''' Lays out the panels and labels declared as fields and adds them to the form; SizeChanged
    ''' later resizes the same panels, so the offsets here must match the ones there.
    ''' </summary>
    Public Sub InitUI()
        Me.ClientSize = New Point(800, 853)
        ' The maximum width equals the current width and the minimum size equals the current size,
        ' so the user can only make the window taller, up to 1200 pixels.
        MaximumSize = New Point(Me.Width, 1200)
        MinimumSize = Me.Size

        MyLocalButton.ForeColor = Color.FromArgb(31, 113, 109)
        MyLocalButton.Image = My.Resources.mac_48_pressed
        MyClassButton.ForeColor = Color.FromArgb(68, 68, 68)
        MyClassButton.Image = My.Resources.teach_class48

        LocalBookListPanel.AutoScroll = True
        LocalBookListPanel.BackColor = Color.FromArgb(250, 250, 250)
        ' The local list starts 50 pixels below the tool strip, not directly under it; SizeChanged
        ' keeps the same 50-pixel offset.
        LocalBookListPanel.Location = New Point(0, MainToolStrip.Height + 50)
        LocalBookListPanel.Width = Me.ClientSize.Width
        LocalBookListPanel.Height = Me.ClientSize.Height - MainToolStrip.Height - 50
        LocalBookListPanel.Show()
        LocalBookListPanel.Select()
        Controls.Add(LocalBookListPanel)

        _localPanel = New NewLocalPanel
        _localPanel.BackColor = Color.FromArgb(250, 250, 250)
        _localPanel.Location = New Point(0, 0)
        ' Narrowed by the vertical scrollbar width so the inner panel still fits when the
        ' scrolling parent shows its scrollbar, avoiding a horizontal scrollbar.
        _localPanel.Width = LocalBookListPanel.Width - SystemInformation.VerticalScrollBarWidth
        _localPanel.Height = 100
        LocalBookListPanel.Controls.Add(_localPanel)

        ' Both discussion controls start hidden at the same spot inside DiscussPanel, so only one
        ' should be made visible at a time.
        _discussSavePost.Visible = False
        _discussSavePost.Location = New Point(139, 36)

        _discussSavePost.Height = DiscussPanel.Height - 139
        DiscussPanel.Controls.Add(_discussSavePost)

        _discussNewMsg.Visible = False
        _discussNewMsg.Location = New Point(139, 36)

        _discussNewMsg.Height = DiscussPanel.Height - 139
        DiscussPanel.Controls.Add(_discussNewMsg)

        panelNoBooks.BackColor = Color.FromArgb(250, 250, 250)
        panelNoBooks.Visible = False
        Pan_Setting.Controls.Add(panelNoBooks)
        panelNoBooks.Location = New Point(0, 0)
        panelNoBooks.Height = DiscussPanel.Height
        panelNoBooks.Width = DiscussPanel.Width
        ' Dock Fill overrides the location and size set just above once the panel is laid out
        ' inside Pan_Setting.
        panelNoBooks.Dock = DockStyle.Fill

        picBoxNoBooks.Width = 108
        picBoxNoBooks.Height = 181
        picBoxNoBooks.Image = My.Resources.bignull
        panelNoBooks.Controls.Add(picBoxNoBooks)
        picBoxNoBooks.Location = New Point(346, 57)

        labNoBooks.Text = "你尚未添加书籍，请点击工具栏的 蓝墨书城 进行购买"
        labNoBooks.AutoSize = True
        labNoBooks.Font = New System.Drawing.Font("微软雅黑", 14)
        panelNoBooks.Controls.Add(labNoBooks)
        labNoBooks.Location = New Point(171, 259)

        MyDiscussBookListPanel.AutoScroll = True

        MyDiscussBookListPanel.Show()
        MyDiscussBookListPanel.Select()

        MyDiscussBookCatalogPanel.AutoScroll = True
        MyDiscussBookCatalogPanel.BackColor = Color.White
        _discussBookCatalog.Width = MyDiscussBookCatalogPanel.Width - SystemInformation.VerticalScrollBarWidth
        _discussBookCatalog.Height = MyDiscussBookCatalogPanel.Height - 2
        MyDiscussBookCatalogPanel.Controls.Add(_discussBookCatalog)

        ClazzPanel.BackColor = Color.FromArgb(240, 240, 243)
        ClazzPanel.AutoScroll = True
        ClazzPanel.Location = New Point(0, MainToolStrip.Height)
        ClazzPanel.Width = Me.ClientSize.Width
        ClazzPanel.Height = Me.ClientSize.Height - MainToolStrip.Height
        ' The class panel is created hidden; MyLocalButton_Click also hides it.
        ClazzPanel.Hide()
        Controls.Add(ClazzPanel)

        MoveClazzLabel.Text = "建议使用云班课移动版"
        MoveClazzLabel.Font = New Drawing.Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        MoveClazzLabel.ForeColor = Color.FromArgb(97, 159, 148)
        MoveClazzLabel.Location = New Point(180, 125)
        MoveClazzLabel.AutoSize = True
        MoveClazzLabel.Size = New System.Drawing.Size(100, 20)
        ClazzPanel.Controls.Add(MoveClazzLabel)

        WebClazzLabel.Text = "访问云班课 Web 版"
        WebClazzLabel.Font = New Drawing.Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        WebClazzLabel.ForeColor = Color.FromArgb(97, 159, 148)
        WebClazzLabel.Location = New Point(488, 125)
        WebClazzLabel.AutoSize = True
        WebClazzLabel.Size = New System.Drawing.Size(100, 20)
        ClazzPanel.Controls.Add(WebClazzLabel)

        QuickMarkPicture.Image = My.Resources.MainQrcode
        QuickMarkPicture.Size = New Size(120, 120)
        QuickMarkPicture.Location = New Point(195, 165)
        ClazzPanel.Controls.Add(QuickMarkPicture)

        WebLogoPicture.Image = My.Resources.MainWebIcon
        WebLogoPicture.Size = New Size(120, 120)
        WebLogoPicture.Location = New Point(495, 165)
        ' Attached by hand because WebLogoPicture is a plain field, not declared WithEvents, so
        ' Handles cannot be used.
        AddHandler WebLogoPicture.Click, AddressOf WebLogoPicture_Click
        ClazzPanel.Controls.Add(WebLogoPicture)

        MoveDownLabel.Text = "手机扫码下载客户端"
        MoveDownLabel.Font = New Drawing.Font("微软雅黑", 12, FontStyle.Regular, GraphicsUnit.Pixel)
        MoveDownLabel.ForeColor = Color.FromArgb(150, 150, 150)
        MoveDownLabel.Location = New Point(195, 290)
        MoveDownLabel.AutoSize = True
        MoveDownLabel.Size = New System.Drawing.Size(100, 20)
        ClazzPanel.Controls.Add(MoveDownLabel)
    End Sub

    ''' <summary>
    ''' Repeats the sizing rules from InitUI: the local list keeps its extra 50-pixel gap under the
    ''' tool strip, while the cloud and class panels fill everything below the strip.
    ''' </summary>
    Private Sub MainFormBeautiful_SizeChanged(sender As Object, e As EventArgs) Handles MyBase.SizeChanged

        LocalBookListPanel.Width = Me.ClientSize.Width
        LocalBookListPanel.Height = Me.ClientSize.Height - MainToolStrip.Height - 50

        CloudBookListPanel.Width = Me.ClientSize.Width
        CloudBookListPanel.Height = Me.ClientSize.Height - MainToolStrip.Height

        ClazzPanel.Width = Me.ClientSize.Width
        ClazzPanel.Height = Me.ClientSize.Height - MainToolStrip.Height

        ' Based on the outer form height (Me.Height), not the client area like the panels above.
        Pan_Setting.Height = Me.Height - 149
    End Sub

    ''' <summary>
    ''' Moves every chapter row in status 1 to status 2 in the DS_MBP database in a single update
    ''' with no parameters.
    ''' </summary>
    Private Sub CalibrateData()
        Dim strSQL As String = ""
        strSQL = "UPDATE T_CHAPTER SET STATUS = 2 WHERE STATUS = 1"
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), strSQL, Nothing)
    End Sub

#End Region


    ''' <summary>
    ''' Reloads local books and rebuilds the local panel from scratch. Any exception in this block
    ''' ends in a server-failure message, and the panel may be left part-way updated.
    ''' </summary>
    Private Sub LoadBooks()
        localBooks = Book.ListLocal

        Dim BookId As String
        Try
            Dim count As Integer = 0


            If localBooks IsNot Nothing Then
                For count = 0 To localBooks.Count - 1
                    localBooksForCheck.Clear()

                    ' Cover kind comes from the last path segment of CoverImageURL. For example,
                    ' ".../cover-1.jpg" contains "-1" and gets 2; ".../cover.jpg" gets 1, as does
                    ' an empty URL. Any name containing "-1", such as "cover-12.jpg", also gets 2.
                    If localBooks(count).CoverImageURL <> "" Then
                        Dim coverFileName As String = localBooks(count).CoverImageURL.Split("/")(localBooks(count).CoverImageURL.Split("/").Length - 1)
                        If coverFileName.Contains("-1") Then
                            localBooks(count).NewCoverImage = 2 '判断是否为旧版教师的 封面，是 赋值 2，否 赋值1
                        Else
                            localBooks(count).NewCoverImage = 1
                        End If
                    Else
                        localBooks(count).NewCoverImage = 1
                    End If

                    BookId = localBooks(count).Title.ToString
                Next
            End If
            ' The panel is cleared before AddBooks so books are not listed twice when this runs
            ' again, as it does on every local-tab click.
            _localPanel.ClearAllBooks()
            _localPanel.AddBooks(localBooks, cloudBooks)
            Try
                ' RunWorkerAsync throws if the worker is already running, so a reload that comes
                ' during a running load skips the background step; any other error from the call
                ' is ignored.
                If Not BackgroundWorker_LoadBooks.IsBusy Then
                    BackgroundWorker_LoadBooks.RunWorkerAsync()
                End If
            Catch ex As Exception
            End Try

        Catch ex As Exception
            MessageBox.Show("请求服务器失败，请稍后再试", "网络异常", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the same work as DownloadNotesWorker_DoWork with this worker's sender and event args,
    ''' so any result it sets goes to ListNotesWorker's completion.
    ''' </summary>
    Private Sub ListNotesWorker_DoWork(sender As Object, e As ComponentModel.DoWorkEventArgs) Handles ListNotesWorker.DoWork
        DownloadNotesWorker_DoWork(sender, e)
    End Sub


#Region "WebLogo 点击事件"

    Private Sub WebLogoPicture_Click(sender As Object, e As EventArgs)
        ' IE Browser, start ，webLogo's URL

        OpenBrowserUrl("http://www.classcloud.example")

    End Sub

#End Region

#Region "打开浏览器 OpenBrowserUrl"
    ''' <summary>
    ''' Tries the shell first, which opens the URL with the default handler for its scheme. If that
    ''' throws, Internet Explorer's executable is started directly with the URL as its argument, and
    ''' a message is shown only if both attempts fail.
    ''' </summary>
    Public Sub OpenBrowserUrl(ByVal browserUrl As String)
        Try
            Process.Start(browserUrl)
        Catch ex As Exception
            Try
                Dim processInfo As New ProcessStartInfo()
                processInfo.Arguments = browserUrl
                processInfo.FileName = "C:\\Program Files (x86)\\Internet Explorer\\iexplore.exe"
                processInfo.RedirectStandardInput = True
                processInfo.UseShellExecute = False
                Process.Start(processInfo)
            Catch excep As Exception
                MessageBox.Show("IE浏览器打开失败，请确认IE浏览器是否正常工作", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Try
        End Try
    End Sub
#End Region


#Region "本地书籍"
    ''' <summary>
    ''' Marks the local tab as active and resets the other three tool buttons to their normal look,
    ''' then reloads the books before showing the local list and hiding the cloud, class, settings
    ''' and discussion panels.
    ''' </summary>
    Private Sub MyLocalButton_Click(sender As Object, e As EventArgs) Handles MyLocalButton.Click
        Pan_Search.Visible = True
        RText_Search.Text = RTEXTSERRCH
        MyLocalButton.ForeColor = Color.FromArgb(31, 113, 109)
        MyLocalButton.Image = My.Resources.mac_48_pressed
        MyClassButton.ForeColor = Color.FromArgb(68, 68, 68)
        MyClassButton.Image = My.Resources.teach_class48
        MySettingButton.ForeColor = Color.FromArgb(68, 68, 68)
        MySettingButton.Image = My.Resources.setting
        MyForumButton.Image = My.Resources.Discussicon
        MyForumButton.ForeColor = Color.FromArgb(68, 68, 68)
        Pan_Setting.Visible = False

        selectbook = ""

        LoadBooks()
        LocalBookListPanel.Show()
        LocalBookListPanel.Select()
        CloudBookListPanel.Hide()
        ClazzPanel.Hide()

        DiscussPanel.Visible = False

    End Sub

#End Region


    Private Async Function PreClazzCourse(ByVal b As Book) As Task

    End Function

#Region "检查付费状态"
    Private Async Sub CheckBookPayStatus(ByVal b As Book)

    End Sub
#End Region

#Region "删除图书"
    ''' <summary>
    ''' Returns quietly on an empty id; needs the network, a Yes answer, and MetaFlag "Y" on the
    ''' book before deleting anything.
    ''' </summary>
    Private Sub DeleteBook(ByVal bookId As String)
        If String.IsNullOrEmpty(bookId) Then
            Exit Sub
        End If
        If My.Computer.Network.IsAvailable = False Then
            MessageBox.Show("当前不具备网络，请在网络恢复之后再删除", "无网络", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        ' The confirmation text reads targetBook.Title, so the id must resolve to a book here.
        Dim targetBook As Book = Book.GetById(bookId)
        Dim result As DialogResult = MessageBox.Show(String.Format("确认从本地删除书籍《 {0} 》吗？", targetBook.Title), "请确认", _
                                                 MessageBoxButtons.YesNo, MessageBoxIcon.Question)

        If result <> Windows.Forms.DialogResult.Yes Then
            Exit Sub
        End If
        If targetBook.MetaFlag <> "Y" Then
            pDialog.Hide()
            MessageBox.Show("处理中，请稍候", "请稍候", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' The content store is closed before its file is deleted so the delete is not blocked by
        ' an open handle. If this step fails the method returns before any list, panel or reader
        ' state changes.
        Try

            DBM.CloseContent(bookId)
            Dim strDBFile As String = Path.Combine(targetBook.GetBookDirectory, "META-INF", "text-content.db")
            If File.Exists(strDBFile) Then File.Delete(strDBFile)


        Catch ex As Exception
            MessageBox.Show("删除失败，请稍后重试", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        ' List.IndexOf compares with Equals, so this finds the cloud entry only if Book equality
        ' is based on BookId; with no match it returns -1 and the cloud flag is left unchanged.
        Dim intBookIndex As Integer = cloudBooks.IndexOf(New Book With {.BookId = bookId})
        If (intBookIndex <> -1) Then
            cloudBooks(intBookIndex).IsDownloading = False
        End If
        _localPanel.RemoveBook(bookId)

        ' The book stays known but is marked as not local and able to sync again, and the panel is
        ' updated with that state right after it is removed.
        targetBook.IsDownloading = False
        targetBook.HasSyncedToLocal = False


        targetBook.Synchronizable = True
        _localPanel.UpdateBook(targetBook)

        _localPanel.Invalidate()

        ' The reader is closed and hidden only when it shows the book being deleted, so it does
        ' not keep pointing at removed content.
        If GM.theReadForm.GetCurrentBookId() = bookId Then
            '关闭书籍
            GM.theReadForm.CloseBook("")
            GM.theReadForm.Hide()

        End If
        ' The remaining removal runs on DeleteBookWorker with the id as its argument. ShowDialog
        ' blocks here until pDialog is hidden or closed, which keeps the user from starting
        ' another delete while the worker is still busy.
        DeleteBookWorker.RunWorkerAsync(bookId)
        pDialog.Label1.Text = "删除中..."
        pDialog.ShowDialog(Me)
        ' Under Mono a modal dialog ended by Hide leaves its owner disabled.
        Me.Enabled = True


    End Sub

#End Region


End Class
