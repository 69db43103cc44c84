' Paints a three-column grid of the user's local books under a "本地" header, then a "云端" header
' with the cloud books that are not yet synced to local. It pulls covers from the local files,
' then from ImageCacheCenter, then falls back to a loading image. Download progress from
' DownloadCenter and finished cover downloads trigger repaints of just the affected cell. Mouse
' handlers turn hover and clicks into delete, open and download events. A background thread
' started in the constructor consumes hover indexes from _showingIndexes to animate the floating
' button, and exits when Disposed queues the -2 sentinel.
Imports System.Drawing.Text
Imports System.Web

Public Class NewLocalPanel
    Private WithEvents _imageCacheCenter As ImageCacheCenter = ImageCacheCenter.Instance
    Private WithEvents _downloadCenter As DownloadCenter = DownloadCenter.Instance


    Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.DoubleBuffered = True

        ' 初始化数据。
        _books = New List(Of Book)
        _cloudBooks = New List(Of Book)

        ' The thread blocks on _showingIndexes and only ends when NewLocalPanel_Disposed queues
        ' -2, so each panel instance owns one long-lived animation thread.
        _showThread = New Threading.Thread(AddressOf ShowFloatingBar)
        _showThread.Start()
    End Sub


    Private _books As List(Of Book)
    Private _cloudBooks As List(Of Book)

    Private _hoverIndex As Integer = -1
    ''' <summary>
    ''' Raw index into _cloudBooks of the last clicked download icon, or -1; GetSelectedBook reads
    ''' it.
    ''' </summary>
    Private _downloadIndex As Integer = -1
    ''' <summary>
    ''' Shared with the animation thread: it climbs from 0 in steps of 19 and is then pinned to 100,
    ''' and OnPaint uses it to size the rising button.
    ''' </summary>
    Private _animationPercent As Integer = 0
    ''' <summary>
    ''' Work queue for ShowFloatingBar, used as its own lock and monitor; hover indexes go in, and
    ''' -2 means stop.
    ''' </summary>
    Private _showingIndexes As New List(Of Integer)
    Private _showThread As Threading.Thread = Nothing

    '绘制设定
    ' 一行的高度
    Const ROW_HEIGHT As Integer = 240
    ' 一列的宽度
    Const COL_WIDTH As Integer = 255
    ' 一行的列数
    Const ITEMS_PER_ROW As Integer = 3
    ' 图片宽度
    Const IMG_WIDTH As Integer = 200
    ' 图片高度
    Const IMG_HEIGHT As Integer = 200
    ' 水平间距
    Const HPAD As Integer = 40
    ' 垂直间距
    Const VPAD As Integer = 30
    ''' <summary>
    ''' Also used as the height of the header text boxes.
    ''' </summary>
    Const CIRCLE_RADIUS As Integer = 20

    ''' <summary>
    ''' Y offset of the cloud header, written by OnPaint and read by the Click hit test, so clicks
    ''' use the layout of the last paint.
    ''' </summary>
    Dim cloudHeight As Integer

    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        ' statu starts as a string and takes c.NewCoverImage; the later "= 1" and "= 2" tests
        ' compare it as a number, with 1 meaning the framed cover style.
        Dim statu = "2"
        MyBase.OnPaint(e)
        Dim g = e.Graphics
        g.Clear(Me.BackColor)
        Dim colIndex = 0
        Dim rowIndex = 0
        Dim c As Book = Nothing
        Dim ffont As Font
        ffont = New Font("Arial", 9)
        Dim title As Font
        title = New Font("微软雅黑", 16, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim font1 As Font
        font1 = New Font("微软雅黑", 16, FontStyle.Regular, GraphicsUnit.Pixel)

        If _books.Count > 0 Then
            ' 画标题
            g.DrawImage(My.Resources.read_title, New Rectangle(0, 0, Me.Width, 38))
            Using titleBrush As New SolidBrush(Color.FromArgb(51, 51, 3))
                g.DrawString("本地", title, titleBrush, New Rectangle(HPAD, 8, 60, CIRCLE_RADIUS))
            End Using
        End If
        ' 画格子

        ' 首先画本地书
        For i = 0 To _books.Count - 1
            ' Grid slot from the list position, e.g. i = 4 gives column 1, row 1, so imgRect
            ' starts at x = 255 + 40 = 295 and y = 240 + 30 + 38 = 308, with 38 being the header
            ' bar height.
            colIndex = i Mod ITEMS_PER_ROW
            rowIndex = i \ ITEMS_PER_ROW

            c = _books(i)
            statu = c.NewCoverImage
            Dim newcoverImg As Drawing.Image = Nothing
            Dim coverImg As Drawing.Image = Nothing

            ' Only books whose MetaFlag is "Y" have local cover files; which file is used depends
            ' on statu.
            If c.MetaFlag = "Y" AndAlso statu = 1 Then
                newcoverImg = c.GetLocalCoverImage()
            ElseIf c.MetaFlag = "Y" AndAlso statu = 2 Then
                newcoverImg = c.GetLocalNewCoverImage()
            End If

            ' 只有当新图片或者本地没有图片，并且新图片尚未下载时，才获取新图片
            If newcoverImg Is Nothing Then
                newcoverImg = _imageCacheCenter.GetImage(c.CoverImageURL)
            End If


            ' 如果连网络图片也还没有下载，则显示默认的下载动画
            If newcoverImg Is Nothing Then
                newcoverImg = My.Resources.coverLoading
            End If
            ' 图片的rect
            Dim imgRect As Drawing.Rectangle = New Drawing.Rectangle(colIndex * COL_WIDTH + HPAD, rowIndex * ROW_HEIGHT + VPAD + 38, IMG_WIDTH, IMG_HEIGHT)

            ' Framed style: the cover is stretched over the full 200x200 cell, overlaid with
            ' backgroud2, then redrawn 150 wide inset by 25 on top.
            If statu = 1 Then
                Dim imgRect2 As Drawing.Rectangle = New Drawing.Rectangle(colIndex * COL_WIDTH + HPAD + 25, rowIndex * ROW_HEIGHT + VPAD + 38, 150, IMG_HEIGHT)
                g.DrawImage(newcoverImg, imgRect)
                g.DrawImage(My.Resources.backgroud2, imgRect)
                g.DrawImage(newcoverImg, imgRect2)

                If c.PayFlag = "N" AndAlso c.FreeReadFlag = "Y" Then
                    ' 95+25+25 equals the 95+50 used in the plain branch, so the sample badge sits
                    ' at the same x in both styles.
                    g.DrawImage(My.Resources.sample, New Rectangle(colIndex * COL_WIDTH + HPAD + 95 + 25 + 25, rowIndex * ROW_HEIGHT + VPAD + 38, 55, 55))
                End If
                ' 鼠标上去，浮起一个框框
                If Me._hoverIndex = i Then
                    Dim rawBtn As Rectangle = New Rectangle(imgRect.Left + 25, imgRect.Bottom - My.Resources.LocalBookFloatButton.Height * 2, IMG_WIDTH, My.Resources.LocalBookFloatButton.Height)
                    If _animationPercent >= 100 Then
                        g.DrawImage(My.Resources.LocalBookFloatButton, rawBtn.Location)
                    Else
                        ' The Double product is converted to Integer, so for a button H pixels
                        ' tall at 38% the visible slice is 0.38H rounded. The source rectangle
                        ' takes the bottom rows of the image and draws them at the bottom of the
                        ' slot, so the button appears to rise upward.
                        Dim height As Integer = My.Resources.LocalBookFloatButton.Height * (_animationPercent / 100)
                        g.DrawImage(My.Resources.LocalBookFloatButton, _
                                    New Rectangle(rawBtn.Left, rawBtn.Top + My.Resources.LocalBookFloatButton.Height - height, rawBtn.Width, height), _
                                    New Rectangle(0, rawBtn.Height - height, rawBtn.Width, height), GraphicsUnit.Pixel)
                    End If
                End If
            Else
                g.DrawImage(newcoverImg, imgRect)
                If c.PayFlag = "N" AndAlso c.FreeReadFlag = "Y" Then
                    g.DrawImage(My.Resources.sample, New Rectangle(colIndex * COL_WIDTH + HPAD + 95 + 50, rowIndex * ROW_HEIGHT + VPAD + 38, 55, 55))
                End If
                ' 鼠标上去，浮起一个框框
                If Me._hoverIndex = i Then
                    Dim rawBtn As Rectangle = New Rectangle(imgRect.Left + 25, imgRect.Bottom - My.Resources.LocalBookFloatButton.Height * 2, IMG_WIDTH, My.Resources.LocalBookFloatButton.Height)
                    If _animationPercent >= 100 Then
                        g.DrawImage(My.Resources.LocalBookFloatButton, rawBtn.Location)
                    Else
                        Dim height As Integer = My.Resources.LocalBookFloatButton.Height * (_animationPercent / 100)
                        g.DrawImage(My.Resources.LocalBookFloatButton, _
                                    New Rectangle(rawBtn.Left, rawBtn.Top + My.Resources.LocalBookFloatButton.Height - height, rawBtn.Width, height), _
                                    New Rectangle(0, rawBtn.Height - height, rawBtn.Width, height), GraphicsUnit.Pixel)
                    End If
                End If
            End If


        Next

        ' 画一个分隔符
        ' 个数
        colIndex = 0
        rowIndex = 0
        ' The cloud header goes below the local rows, e.g. 4 local books give 2 rows, so 2*240 +
        ' 78 = 558. With no local books it starts at 0, and the local header is not drawn.
        cloudHeight = IIf(_books.Count > 0, CType((_books.Count - 1) \ ITEMS_PER_ROW + 1, Integer) * ROW_HEIGHT + 78, 0)
        g.DrawImage(My.Resources.read_title, New Rectangle(0, cloudHeight, Me.Width, 38))
        Using titleBrush As New SolidBrush(Color.FromArgb(51, 51, 3))
            g.DrawString("云端", title, titleBrush, New Rectangle(HPAD, cloudHeight + 8, 60, CIRCLE_RADIUS))
        End Using

        If _cloudBooks.Count = 0 Then
            ' An empty cloud list shows a "not found" message when a real search term is set, with
            ' anything other than the placeholder counting as a search term. Terms longer than 25
            ' characters are cut and given "...". Otherwise it shows a prompt to buy books.
            If GM.theMainFormBeautiful.selectbook <> "" AndAlso GM.theMainFormBeautiful.selectbook <> "请输入书名、作者、出版社" Then
                Dim str As String = ""
                If GM.theMainFormBeautiful.selectbook.Length > 25 Then
                    str = "找不到与" & """" & GM.theMainFormBeautiful.selectbook.Substring(0, 25) & "..." & """" & "相关的书籍,请尝试其他关键词"
                Else
                    str = "找不到与" & """" & GM.theMainFormBeautiful.selectbook & """" & "相关的书籍,请尝试其他关键词"
                End If
                Dim size As SizeF = g.MeasureString(str, font1)
                g.DrawString(str, font1, Brushes.Gray, New Point((Me.Width - size.Width) / 2, cloudHeight + 295))
                g.DrawImage(My.Resources.pc_not_data, New Rectangle(Me.Width / 2 - 60, cloudHeight + 148, 120, 120))
            Else
                Dim str As String = "你尚未添加书籍，请点击工具栏的 悦读书城 购买"
                Dim size As SizeF = g.MeasureString(str, font1)
                g.DrawString(str, font1, Brushes.Gray, New Point((Me.Width - size.Width) / 2, cloudHeight + 78))
            End If
        Else
            Dim num As Integer = 0

            ' 画云端书架
            For i = 0 To _cloudBooks.Count - 1
                c = _cloudBooks(i)


                ' Synced books are skipped, and num counts them so the remaining books pack into
                ' consecutive slots, e.g. [synced, B, C] puts B in slot 0 and C in slot 1.
                If c.HasSyncedToLocal Then
                    num += 1
                    Continue For
                End If

                statu = c.NewCoverImage
                colIndex = (i - num) Mod ITEMS_PER_ROW
                rowIndex = (i - num) \ ITEMS_PER_ROW
                Dim coverImg As Image = _imageCacheCenter.GetImage(c.CoverImageURL)

                ' While the cover is still downloading, the loading image is drawn in the plain
                ' style whatever NewCoverImage says.
                If coverImg Is Nothing Then
                    coverImg = My.Resources.coverLoading
                    statu = 2
                End If

                ' 图片的rect
                Dim imgRect As Rectangle = New Rectangle(colIndex * COL_WIDTH + HPAD, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38, IMG_WIDTH, IMG_HEIGHT)

                If CStr(statu) = 1 Then
                    Dim imgRect2 As Rectangle = New Rectangle(colIndex * COL_WIDTH + HPAD + 25, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38, 150, IMG_HEIGHT)
                    g.DrawImage(coverImg, imgRect)
                    g.DrawImage(My.Resources.backgroud2, imgRect)
                    g.DrawImage(coverImg, imgRect2)
                    If c.PayFlag = "N" AndAlso c.FreeReadFlag = "Y" Then
                        g.DrawImage(My.Resources.sample, New Rectangle(colIndex * COL_WIDTH + HPAD + 95 + 25 + 25, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38, 55, 55))
                    End If
                    ' 下载中？
                    If c.IsDownloading Then
                        If c.MetaFlag <> "Y" Then
                            If c.MetaFileLength > 0 Then
                                ' Whole-number percent from the counts that
                                ' DownloadStatusChangeEvent copies in, e.g. 512 of 2048 gives 25;
                                ' it is skipped while the total length is still 0.
                                Dim percent As Integer = (CType(c.MetaFileDownloadedLength * 100, Long) / c.MetaFileLength)
                                g.DrawImage(My.Resources.cloud_downloade, New Rectangle(colIndex * COL_WIDTH + HPAD + 90 + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 152 - 12, 60, 60))
                                g.DrawString(percent & "%", title, Brushes.White, New Rectangle(colIndex * COL_WIDTH + HPAD + 110 + 50 - 4, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 178 - 12, 60, CIRCLE_RADIUS))
                            End If
                        ElseIf c.IsUnzipping Then
                            g.DrawImage(My.Resources.cloud_downloade, New Rectangle(colIndex * COL_WIDTH + HPAD + 90 + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 152 - 12, 60, 60))
                            g.DrawString("处理中", title, Brushes.White, New Rectangle(colIndex * COL_WIDTH + HPAD + 100 + 50 - 1, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 178 - 12, 60, CIRCLE_RADIUS))
                        End If
                    ElseIf c.Synchronizable Then
                        If c.HasSyncedToLocal Then
                        Else
                            g.DrawImage(My.Resources.cloud_download_active, New Rectangle(colIndex * COL_WIDTH + HPAD + 90 + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 152 - 12, 60, 60))
                        End If
                    Else
                        ' Books that are neither downloading nor synchronizable get the Book_tab
                        ' strip instead of a download icon.
                        g.DrawImage(My.Resources.Book_tab, New Rectangle(colIndex * COL_WIDTH + HPAD + CIRCLE_RADIUS + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 182 - 12, 130, 30))
                    End If
                Else
                    g.DrawImage(coverImg, imgRect)
                    If c.PayFlag = "N" AndAlso c.FreeReadFlag = "Y" Then
                        g.DrawImage(My.Resources.sample, New Rectangle(colIndex * COL_WIDTH + HPAD + 95 + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38, 55, 55))
                    End If
                    ' 下载中？
                    If c.IsDownloading Then
                        If c.MetaFlag <> "Y" Then
                            If c.MetaFileLength > 0 Then
                                Dim percent As Integer = (CType(c.MetaFileDownloadedLength * 100, Long) / c.MetaFileLength)
                                g.DrawImage(My.Resources.cloud_downloade, New Rectangle(colIndex * COL_WIDTH + HPAD + 90 + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 152 - 12, 60, 60))
                                g.DrawString(percent & "%", title, Brushes.White, New Rectangle(colIndex * COL_WIDTH + HPAD + 110 + 50 - 4, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 178 - 12, 60, CIRCLE_RADIUS))
                            End If
                        ElseIf c.IsUnzipping Then
                            g.DrawImage(My.Resources.cloud_downloade, New Rectangle(colIndex * COL_WIDTH + HPAD + 90 + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 152 - 12, 60, 60))
                            g.DrawString("处理中", title, Brushes.White, New Rectangle(colIndex * COL_WIDTH + HPAD + 100 + 50 - 1, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 178 - 12, 60, CIRCLE_RADIUS))
                        End If
                    ElseIf c.Synchronizable Then
                        If c.HasSyncedToLocal Then
                        Else
                            g.DrawImage(My.Resources.cloud_download_active, New Rectangle(colIndex * COL_WIDTH + HPAD + 90 + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 152 - 12, 60, 60))
                        End If
                    Else
                        g.DrawImage(My.Resources.Book_tab, New Rectangle(colIndex * COL_WIDTH + HPAD + CIRCLE_RADIUS + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 182 - 12, 130, 30))
                    End If
                End If
            Next
        End If
        ' The fonts are created on every paint, so they are released here.
        ffont.Dispose()
        title.Dispose()
        font1.Dispose()

    End Sub

    ''' <summary>
    ''' Appends one local book and resizes the panel; Nothing is ignored.
    ''' </summary>
    Public Sub AddBook(ByRef newBook As Book)
        If newBook Is Nothing Then Return
        _books.Add(newBook)
        RecalcHeight()
    End Sub

    Public Sub UpdateBook(ByRef newBook As Book)
        If newBook Is Nothing Then Return
        ' The lookup relies on Book's equality matching a probe that carries only BookId; unknown
        ' ids are ignored, and a found entry is replaced by the passed object.
        Dim index = _cloudBooks.IndexOf(New Book With {.BookId = newBook.BookId})
        If index = -1 Then Return
        _cloudBooks(index) = newBook
        RecalcHeight()
    End Sub

    ''' <summary>
    ''' Appends both lists and recalculates the height once; a Nothing local list leaves both lists
    ''' unchanged.
    ''' </summary>
    Public Sub AddBooks(ByRef newBooks As List(Of Book), ByRef newCloudBooks As List(Of Book))
        If newBooks Is Nothing Then Return
        _books.AddRange(newBooks)
        _cloudBooks.AddRange(newCloudBooks)
        RecalcHeight()
    End Sub

    Public Sub RemoveBook(bookId As String)
        Dim index = _books.IndexOf(New Book With {.BookId = bookId})
        If index = -1 Then Return
        _books.RemoveAt(index)
        ' Removing shifts later indexes, so the hover slot is cleared so it does not point at a
        ' different book.
        _hoverIndex = -1

        RecalcHeight()
    End Sub

    Private Sub RecalcHeight()
        ' The height covers the local rows, the cloud rows and the headers, e.g. 4 local and 2
        ' cloud books give 2*240 + 1*240 + 156 = 876. The cloud count here includes synced books,
        ' and an empty list still counts as one row because (-1)\3 is 0.
        Me.Height = IIf(_books.Count = 0, (CType((_cloudBooks.Count - 1) \ 3 + 1, Integer) * ROW_HEIGHT + 78), (CType((_books.Count - 1) \ 3 + 1, Integer) * ROW_HEIGHT + CType((_cloudBooks.Count - 1) \ 3 + 1, Integer) * ROW_HEIGHT + 156))
        Me.Invalidate()
    End Sub

    Private Sub DownloadStatusChangeEvent(sender As Object, ByRef task As DownloadTaskInfo) Handles _downloadCenter.DownloadStatusChangeEvent
        If task Is Nothing Then Return
        ' Only metadata downloads affect this panel; other task types are ignored.
        If task.TaskType <> DownloadTaskInfo.EnumTaskType.META_INF Then Return

        Dim index As Integer = _cloudBooks.IndexOf(New Book() With {.BookId = task.BookId})
        If index = -1 Then Return
        Dim book = _cloudBooks(index)

        If book.BookId = task.BookId Then
            ' OK marks the metadata as present, which ends the percentage display in OnPaint. Any
            ' other status copies the byte counts for the progress figure.
            If task.Status = DownloadTaskInfo.StatusCode.OK Then
                '完成了
                book.MetaFlag = "Y"
            Else
                book.MetaFileLength = task.TotalLength
                book.MetaFileDownloadedLength = task.DownloadedLength
            End If
            ' Only the book's own cell is repainted.
            Me.Invalidate(GetCloudrawRectangle(index))
        End If

    End Sub

    ''' <summary>
    ''' Repaints the cell of the first book whose cover URL matches, checking local books before
    ''' cloud ones; a URL matching a local book does not also repaint a cloud cell.
    ''' </summary>
    Public Sub ImageDownloadCompleteEvent(surl As String) Handles _imageCacheCenter.ImageDownloadCompleteEvent
        If surl Is Nothing Then Return
        For i = 0 To _books.Count - 1
            If surl = _books(i).CoverImageURL Then
                Me.Invalidate(GetLocalrawRectangle(i))
                Exit Sub
            End If
        Next

        For i = 0 To _cloudBooks.Count - 1
            If surl = _cloudBooks(i).CoverImageURL Then
                Me.Invalidate(GetCloudrawRectangle(i))
                Exit For
            End If
        Next

    End Sub

    ' 获取一本本地书的rect
    Private Function GetLocalrawRectangle(index As Integer) As Rectangle
        ' An out-of-range index such as -1 returns the whole panel, so Invalidate repaints
        ' everything. A valid index such as 4 gives (255, 278, 255, 240).
        If index < 0 OrElse index > _books.Count - 1 Then
            Return New Rectangle(0, 0, Me.Width, Me.Height)
        Else
            Return New Rectangle((index Mod 3) * COL_WIDTH, (index \ 3) * ROW_HEIGHT + 38, COL_WIDTH, ROW_HEIGHT)
        End If
    End Function

    ' 云端的绘制区域
    Private Function GetCloudrawRectangle(index As Integer) As Rectangle
        If index < 0 OrElse index > _cloudBooks.Count - 1 Then
            Return New Rectangle(0, 0, Me.Width, Me.Height)
        Else
            ' As in OnPaint, the cloud section starts at the top when there is no local book.
            Dim indexHeight = IIf(_books.Count > 0, ((_books.Count - 1) \ 3 + 1) * ROW_HEIGHT + 78, 0)
            Return New Rectangle((index Mod 3) * COL_WIDTH, indexHeight + (index \ 3) * ROW_HEIGHT + 38, COL_WIDTH, ROW_HEIGHT)
        End If
    End Function


    Private Sub NewLocalPanel_Disposed(sender As Object, e As EventArgs) Handles MyBase.Disposed
        ' Queues the -2 sentinel and pulses the monitor so a waiting ShowFloatingBar wakes, sees
        ' it and leaves its loop.
        SyncLock _showingIndexes
            _showingIndexes.Add(-2)
            Threading.Monitor.Pulse(_showingIndexes)
        End SyncLock
    End Sub

    ' 鼠标移动时，判断悬停在哪个格子上
    Private Sub NewLocalPanel_MouseMove(sender As Object, e As MouseEventArgs) Handles MyBase.MouseMove
        For i = 0 To _books.Count - 1
            Dim c As Book = _books(i)
            Dim rect As Rectangle = GetLocalrawRectangle(i)
            ' The hit area starts half a cc_close_plus icon above and left of the cover and
            ' extends past its 200x200 size by that same half.
            rect.Location = New Point(rect.Left + HPAD - My.Resources.cc_close_plus.Width / 2, rect.Top + VPAD - My.Resources.cc_close_plus.Height / 2)
            rect.Size = New Size(200 + My.Resources.cc_close_plus.Width / 2, 200 + My.Resources.cc_close_plus.Height / 2)
            If rect.Contains(e.X, e.Y) Then
                ' Staying on the same book does nothing, so the animation is queued only once per
                ' entry into a cell.
                If _hoverIndex = i Then Exit Sub
                ' Repaints the previous cell, or the whole panel when nothing was hovered, before
                ' the new index is queued for the rise animation.
                Invalidate(GetLocalrawRectangle(_hoverIndex))
                _hoverIndex = i
                ' 显示缩小动画
                SyncLock _showingIndexes
                    _showingIndexes.Add(i)
                    Threading.Monitor.Pulse(_showingIndexes)
                End SyncLock
                Exit Sub
            End If
        Next

        ' Pointer is over no cover: the old hover cell is repainted and hovering is cleared; with
        ' no previous hover this repaints the whole panel.
        Invalidate(GetLocalrawRectangle(_hoverIndex))
        _hoverIndex = -1
    End Sub

    ' 绘制的时候，再次根据index判断图片或者书名是否在范围内，再处理逻辑
    Private Sub NewLocalPanel_MouseUp(sender As Object, e As MouseEventArgs) Handles MyBase.MouseUp
        ' Buttons act only on the hovered local book, so a release outside every cover does
        ' nothing.
        If _hoverIndex = -1 Then Exit Sub

        Dim colIndex = 0
        Dim rowIndex = 0
        Dim c As Book = Nothing
        colIndex = _hoverIndex Mod ITEMS_PER_ROW
        rowIndex = _hoverIndex \ ITEMS_PER_ROW

        Dim rawImage2 As Rectangle = New Rectangle(colIndex * COL_WIDTH + HPAD, rowIndex * ROW_HEIGHT + VPAD + 38, IMG_WIDTH, IMG_HEIGHT)

        Dim rawBtn As Rectangle = New Rectangle(rawImage2.Left + VPAD, rawImage2.Bottom - My.Resources.LocalBookFloatButton.Height * 2, IMG_WIDTH, My.Resources.LocalBookFloatButton.Height)
        ' 删除按钮
        Dim rawBtnDelete As Rectangle = New Rectangle(rawBtn.Left + 25, rawBtn.Top, 26, HPAD)
        ' 打开按钮
        Dim rawBtnOpen As Rectangle = New Rectangle(rawBtn.Right - VPAD - 26 - 50, rawBtn.Top, 26, HPAD)

        Dim c2 = _books(_hoverIndex)

        ' Delete and open fire only for books whose metadata is present and that are not being
        ' unpacked.
        If c2.MetaFlag = "Y" AndAlso Not c2.IsUnzipping Then
            If rawBtnDelete.Contains(e.X, e.Y) Then
                ' 删除
                RaiseEvent LocalBookDeleteEvent(Me, _books(_hoverIndex).BookId)
            ElseIf rawBtnOpen.Contains(e.X, e.Y) Then
                ' 打开
                RaiseEvent LocalBookOpenEvent(Me, _books(_hoverIndex).BookId)
            End If
        End If

    End Sub


    ''' <summary>
    ''' Hit-tests the 60x60 download icon of each unsynced cloud book, packing slots the same way
    ''' OnPaint does and using cloudHeight from the last paint.
    ''' </summary>
    Private Sub NewLocalPanel_Click(sender As Object, e As MouseEventArgs) Handles MyBase.Click
        If _cloudBooks.Count = 0 Then Exit Sub
        Dim colIndex = 0
        Dim rowIndex = 0
        Dim rawDownloadBtn As Rectangle = New Rectangle(0, 0, 60, 60)

        Dim num = 0
        For i = 0 To _cloudBooks.Count - 1
            If _cloudBooks(i).HasSyncedToLocal Then
                num += 1
                Continue For
            End If

            colIndex = (i - num) Mod 3
            rowIndex = (i - num) \ 3
            rawDownloadBtn.Location = New Point(colIndex * COL_WIDTH + HPAD + 90 + 50, cloudHeight + rowIndex * ROW_HEIGHT + VPAD + 38 + 152 - 12)
            If rawDownloadBtn.Contains(e.X, e.Y) Then
                ' A second click on the same book's icon is ignored, and only synchronizable books
                ' raise the download event. _downloadIndex is stored as the raw _cloudBooks index,
                ' not the visible slot.
                If _downloadIndex = i Then
                    Exit Sub
                Else
                    _downloadIndex = i
                    If _cloudBooks(_downloadIndex).Synchronizable Then
                        RaiseEvent DownloadButtonOnClickEvent(Me, _cloudBooks(_downloadIndex).BookId)
                    End If
                    Exit Sub
                End If
            End If
        Next
        ' A click that hits no icon clears the selection, so GetSelectedBook returns Nothing.
        _downloadIndex = -1
    End Sub

    ' 双击打开本地书
    Private Sub NewLocalPanel_DoubleClick(sender As Object, e As MouseEventArgs) Handles MyBase.DoubleClick
        ' Double-click opens the hovered local book under the same readiness rule as the open
        ' button.
        If _hoverIndex = -1 Then Exit Sub
        Dim c2 = _books(_hoverIndex)

        If c2.MetaFlag = "Y" AndAlso Not c2.IsUnzipping Then
            ' 打开
            If _hoverIndex = -1 Then Exit Sub
            RaiseEvent LocalBookOpenEvent(Me, _books(_hoverIndex).BookId)
        End If

    End Sub

    Private Sub ShowFloatingBar()
        Dim newIndex = -1

        While (True)
            SyncLock _showingIndexes
                ' Waits only when the queue is empty; Pulse from the UI thread wakes it, and the
                ' item is then removed while the lock is still held.
                If _showingIndexes.Count = 0 Then
                    Threading.Monitor.Wait(_showingIndexes)
                End If
                newIndex = _showingIndexes.Item(0)
                _showingIndexes.RemoveAt(0)
            End SyncLock

            If newIndex = -2 Then Exit While

            ' Animates only if the queued index is still the hovered one, so stale entries from
            ' fast mouse movement are dropped.
            If newIndex = _hoverIndex Then
                _animationPercent = 0
                While _animationPercent < 100
                    If _hoverIndex <> newIndex Then
                        Exit While
                    End If
                    ' 19 per 16 ms frame goes 19, 38, 57, 76, 95, 114, so about six frames; the
                    ' value is then fixed at 100 so OnPaint draws the full button. Moving off the
                    ' book stops it early.
                    _animationPercent += 19
                    Invalidate(GetLocalrawRectangle(newIndex))
                    Threading.Thread.Sleep(16)
                End While
                _animationPercent = 100
            End If


        End While

    End Sub

    Public Function GetSelectedBook() As Book
        ' Returns the book whose download icon was last clicked, or Nothing when there is none or
        ' the list has since shrunk.
        If _downloadIndex = -1 OrElse _downloadIndex > _cloudBooks.Count - 1 Then
            Return Nothing
        End If
        Return _cloudBooks(_downloadIndex)
    End Function

    Public Sub ClearAllBooks()
        _books.Clear()
        _hoverIndex = -1
        _cloudBooks.Clear()
        ' Resets the panel to a fixed 100 pixels instead of using RecalcHeight.
        Me.Height = 100
        Invalidate()
    End Sub

    ''' <summary>
    ''' Raised from MouseUp with the hovered local book's id.
    ''' </summary>
    Public Event LocalBookDeleteEvent(sender As Object, bookId As String)
    Public Event LocalBookOpenEvent(sender As Object, bookId As String)

    ''' <summary>
    ''' Raised from Click only for synchronizable cloud books; the selected book stays available
    ''' through GetSelectedBook.
    ''' </summary>
    Public Event DownloadButtonOnClickEvent(sender As Object, bookId As String)
End Class
