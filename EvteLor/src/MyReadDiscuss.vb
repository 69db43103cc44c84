' Shows one book's discussion posts with an all/mine tab, an optional chapter or section filter
' picked from a catalog overlay, and two bottom overlays: one for writing a post and one for new
' messages. AddDate loads a book. After that, catalog clicks, tab clicks and overlay-close events
' each call MssvcClient.GetPostList with the stored bookId, chapterId, sectionId and tab, passing
' "MINE" as the last argument on the mine tab, and give the result to MyDiscussList1.AddRange.
' Before a bottom overlay opens, the visible strip above it is captured into picBoxZ so a still
' image covers the list; closing an overlay hides picBoxZ again. AddDate must run before the query
' handlers, since they read bookId.
Imports System.Drawing.Drawing2D
Public Class MyReadDiscuss
    ''' <summary>
    ''' Set only by AddDate. Every GetPostList, GetNewMessage and editor call here uses it, and
    ''' ChangeDiscussChapter compares catalog ids against it to spot the book's own root entry.
    ''' </summary>
    Private bookId As String = ""
    Private bookName As String = ""
    Private WithEvents _discussBookCatalog As New MyDiscussBookCatalog
    Private WithEvents _discussSavePost As New MyReadSavePost
    Private WithEvents _discussNewMsg As New MyReadDiscussNewMsg
    Public isMineOrAll As Boolean = False '定义All为false;Mine为true
    ''' <summary>
    ''' Cover image for the bottom overlays. The overlay handlers fill its background with a
    ''' snapshot of the strip above the overlay and bring it to front; SavePostClose and
    ''' CancleNewMsg hide it.
    ''' </summary>
    Dim picBoxZ As New PictureBox
    ''' <summary>
    ''' ChangeDiscussChapter clears sectionId when it sets this, and ChangeSections does the
    ''' reverse, so after any handler here runs at most one of the two is non-empty.
    ''' </summary>
    Public chapterId As String = "" '当前章节
    Public sectionId As String = "" '当前小节
    ''' <summary>
    ''' Resets both filters and the all tab and hides every overlay before loading the unfiltered
    ''' list for the new book.
    ''' </summary>
    Public Sub AddDate(bid As String, bName As String)
        chapterId = ""
        sectionId = ""
        isMineOrAll = False
        _discussNewMsg.Visible = False
        _discussSavePost.Visible = False
        picBoxZ.Visible = False
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        bookId = bid
        MyDiscussList1.CONTENTWIDTH = 350
        ' Mode 1 is passed on every fresh load; only AddRePostDate passes 2.
        MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", "", "", "", ""), 1, bookId)
        ' The catalog is rebuilt from this book's structure, so later chapter and section clicks
        ' carry ids of this book.
        _discussBookCatalog.AddRange(MssvcClient.GetBookStructure(bookId))
        LabBookName.Text = bName
        Chapter.AddRbTextForDiscuss(RichTextBoxBookName, bName, Color.Black)
        bookName = bName
        Lab_AllPost.ForeColor = Color.FromArgb(39, 187, 201)
        Lab_AllDiscussLine.Visible = True
        Lab_MinePost.ForeColor = Color.Black
        Lab_MyDiscussLine.Visible = False
        MyDiscussList1.HideTextPanel()
    End Sub
    ''' <summary>
    ''' 点击章节下拉列表
    ''' </summary>
    Private Sub PicBoxBookCatalog_Click(sender As Object, e As EventArgs) Handles PicBoxBookCatalog.Click, Panel4.Click
        ' The panel's visibility is the toggle state, and the icon switches between the opened and
        ' clossed resources to match it. Closing also returns focus to the list and repaints it.
        If MyDiscussBookCatalogPanel.Visible Then
            PicBoxBookCatalog.Image = My.Resources.opened
            _discussBookCatalog.Visible = False
            MyDiscussBookCatalogPanel.Visible = False
            MyDiscussList1.Focus()
            MyDiscussList1.RePaint()
        Else
            PicBoxBookCatalog.Image = My.Resources.clossed
            _discussBookCatalog.Visible = True
            MyDiscussBookCatalogPanel.Visible = True
            MyDiscussBookCatalogPanel.BringToFront()
            MyDiscussBookCatalogPanel.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Builds a closed rounded rectangle from four quarter arcs, going clockwise from the top-left
    ''' (start angles 180, 270, 0, 90), each inside a square corner box of side radius-1. Example:
    ''' rect (0,0,100,60) with radius 50 is offset to Right=99 and Bottom=59, so the boxes sit at
    ''' x=-1 or 49 and y=-1 or 9. Rectangle is a structure passed by value, so the offset does not
    ''' change the caller's rect.
    ''' </summary>
    Private Function GetRoundedRect(rect As Rectangle, radius As Integer) As GraphicsPath
        ' To make the border inside the region try this
        rect.Offset(-1, -1)
        Dim corner As New Rectangle(rect.Location, New Size(radius - 1, radius - 1))
        Dim path As New GraphicsPath()
        path.AddArc(corner, 180, 90)
        corner.X = rect.Right - radius
        path.AddArc(corner, 270, 90)
        corner.Y = rect.Bottom - radius
        path.AddArc(corner, 0, 90)
        corner.X = rect.Left
        path.AddArc(corner, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Adds and sizes the child controls once. Both bottom overlays are 550 high, placed at
    ''' Me.Height - 550 and hidden until a button or list event opens them. After its second setup,
    ''' picBoxZ ends hidden at (0,40).
    ''' </summary>
    Private Sub MyReadDiscuss_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        picBoxZ.Visible = False
        picBoxZ.Image = My.Resources.touming
        picBoxZ.Location = New System.Drawing.Point(0, 0)
        picBoxZ.Visible = True
        picBoxZ.Width = 550
        Me.Controls.Add(picBoxZ)
        ' The system vertical scroll bar width is subtracted so the catalog fits inside the
        ' panel's client width when the panel shows that scroll bar.
        _discussBookCatalog.Width = MyDiscussBookCatalogPanel.Width - SystemInformation.VerticalScrollBarWidth
        _discussBookCatalog.Height = MyDiscussBookCatalogPanel.Height
        MyDiscussBookCatalogPanel.Controls.Add(_discussBookCatalog)
        _discussSavePost.Width = Me.Width
        _discussSavePost.Visible = False
        _discussSavePost.Location = New System.Drawing.Point(0, Me.Height - 550)
        _discussSavePost.Height = 550
        Me.Controls.Add(_discussSavePost)
        ' ReInvite reapplies this same offset of 260 from the bottom.
        PictureBox2.Location = New Point(355, Me.Height - 260)
        _discussNewMsg.Visible = False
        _discussNewMsg.Location = New System.Drawing.Point(0, Me.Height - 550)
        _discussNewMsg.Height = 550
        Me.Controls.Add(_discussNewMsg)

        picBoxZ.Visible = False
        picBoxZ.Location = New System.Drawing.Point(0, 40)
        Me.Controls.Add(picBoxZ)

        Dim buttonRange As Rectangle = Nothing
        buttonRange = New Rectangle(0, 0, PictureBox2.Width, PictureBox2.Height)
        ' Control.Region limits both painting and mouse hit-testing of the button to the rounded
        ' path.
        PictureBox2.Region = New Region(GetRoundedRect(buttonRange, 50))

    End Sub

    ''' <summary>
    ''' 更新目录
    ''' </summary>
    Public Sub ChangeDiscussChapter(sender As Object, b As String) Handles _discussBookCatalog.ClickChatperEvent
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        PicBoxBookCatalog.Image = My.Resources.opened
        ' b has the form "id,name". An id equal to bookId is the book's root entry, so both
        ' filters are cleared and the whole book reloads; any other id becomes the chapter filter.
        ' Example: with bookId "B1", "B1,Title" clears the filters, while "C7,Ch 3" sets chapterId
        ' to "C7". b needs at least one comma, or indexing element 1 throws.
        If b.Split(","c)(0) = bookId Then
            chapterId = ""
            sectionId = ""
            If isMineOrAll Then
                MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", "", "", "", "MINE"), 1, bookId)
            Else
                MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", "", "", "", ""), 1, bookId)
            End If
            LabBookName.Text = b.Split(","c)(1)
            Chapter.AddRbTextForDiscuss(RichTextBoxBookName, b.Split(","c)(1), Color.Black)
        Else
            Dim ar() As String = b.Split(","c)
            LabBookName.Text = ar(1)
            Chapter.AddRbTextForDiscuss(RichTextBoxBookName, ar(1), Color.Black)
            chapterId = ar(0)
            sectionId = ""
            If isMineOrAll Then
                MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, ar(0), "", "", "", "MINE"), 1, bookId)
            Else
                MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, ar(0), "", "", "", ""), 1, bookId)
            End If
        End If
        MyDiscussList1.HideTextPanel()
    End Sub

    ''' <summary>
    ''' Takes the same "id,name" payload as ChangeDiscussChapter. Here the id becomes the section
    ''' filter and chapterId is cleared, which keeps the two filters exclusive.
    ''' </summary>
    Public Sub ChangeSections(sender As Object, b As String) Handles _discussBookCatalog.ClickSectionsEvent
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        PicBoxBookCatalog.Image = My.Resources.opened
        Dim ar() As String = b.Split(","c)
        LabBookName.Text = ar(1)
        Chapter.AddRbTextForDiscuss(RichTextBoxBookName, ar(1), Color.Black)
        chapterId = ""
        sectionId = ar(0)
        If isMineOrAll Then
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", ar(0), "", "", "MINE"), 1, bookId)
        Else
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", ar(0), "", "", ""), 1, bookId)
        End If
        MyDiscussList1.HideTextPanel()
    End Sub


    ''' <summary>
    ''' 全部讨论
    ''' </summary>
    Private Sub Lab_AllPost_Click(sender As Object, e As EventArgs) Handles Lab_AllPost.Click
        isMineOrAll = False
        '1.隐藏目录图标更新
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        PicBoxBookCatalog.Image = My.Resources.opened
        Lab_AllPost.ForeColor = Color.FromArgb(39, 187, 201)
        Lab_AllDiscussLine.Visible = True
        Lab_MinePost.ForeColor = Color.Black
        Lab_MyDiscussLine.Visible = False
        ' Only one filter is applied: chapterId first, then sectionId, otherwise the whole book.
        ' Lab_MinePost_Click and SavePostClose use the same order, adding "MINE" as the last
        ' argument.
        If chapterId <> "" Then
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, chapterId, "", "", "", ""), 1, bookId)
        ElseIf sectionId <> "" Then
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", sectionId, "", "", ""), 1, bookId)
        Else
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", "", "", "", ""), 1, bookId)
        End If
        MyDiscussList1.HideTextPanel()
    End Sub


    ''' <summary>
    ''' 我的讨论
    ''' </summary>
    Private Sub Lab_MinePost_Click(sender As Object, e As EventArgs) Handles Lab_MinePost.Click
        isMineOrAll = True
        '1.隐藏目录
        _discussBookCatalog.Visible = False
        MyDiscussBookCatalogPanel.Visible = False
        PicBoxBookCatalog.Image = My.Resources.opened

        '2.3.变色,下划线可见
        Lab_MinePost.ForeColor = Color.FromArgb(39, 187, 201)
        Lab_MyDiscussLine.Visible = True
        Lab_AllPost.ForeColor = Color.Black
        Lab_AllDiscussLine.Visible = False
        If chapterId <> "" Then
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, chapterId, "", "", "", "MINE"), 1, bookId)
        ElseIf sectionId <> "" Then
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", sectionId, "", "", "MINE"), 1, bookId)
        Else
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", "", "", "", "MINE"), 1, bookId)
        End If
        ' Every list reload in this class ends with HideTextPanel.
        MyDiscussList1.HideTextPanel()
    End Sub
    ''' <summary>
    ''' 显示保存图片
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' The capture is 550 wide and covers the strip above the 550-high overlay. For example,
        ' with Me.Height 800 the bitmap is 550x250 and the overlay starts at y=250. Me.Height must
        ' be above 550, because a Bitmap cannot have a zero or negative height.
        Dim height As Integer = Me.Height - 550
        Dim bitmap1 As New Bitmap(550, height)
        Dim myRectangle As New Rectangle(0, 0, 550, height)
        ' The list is repainted before DrawToBitmap so the snapshot records its current drawing.
        MyDiscussList1.RePaint()
        Me.DrawToBitmap(bitmap1, myRectangle)
        ' The touming resource is drawn as the Image, on top of the snapshot set as
        ' BackgroundImage.
        picBoxZ.Image = My.Resources.touming
        picBoxZ.BackgroundImage = bitmap1
        picBoxZ.Location = New System.Drawing.Point(0, 0)
        picBoxZ.Visible = True
        picBoxZ.Width = 550
        picBoxZ.Height = height
        picBoxZ.BringToFront()

        _discussSavePost.Height = 550
        _discussSavePost.bookid = bookId
        _discussSavePost.Visible = True
        _discussSavePost.AddBookDate(bookId, chapterId, sectionId)
        _discussSavePost.BringToFront()
        _discussSavePost.Focus()
    End Sub
    ''' <summary>
    ''' A type of "1" reloads the list for the tab and filter that were active when the editor
    ''' opened; any other value keeps the current list. In both cases picBoxZ is hidden and the list
    ''' is repainted.
    ''' </summary>
    Public Sub SavePostClose(type As String) Handles _discussSavePost.backPostList
        If type = "1" Then
            If isMineOrAll Then
                isMineOrAll = True
                '1.隐藏目录
                _discussBookCatalog.Visible = False
                MyDiscussBookCatalogPanel.Visible = False

                '2.3.变色,下划线可见
                Lab_MinePost.ForeColor = Color.FromArgb(39, 187, 201)
                Lab_MyDiscussLine.Visible = True
                Lab_AllPost.ForeColor = Color.Black
                Lab_AllDiscussLine.Visible = False
                If chapterId <> "" Then
                    MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, chapterId, "", "", "", "MINE"), 1, bookId)
                ElseIf sectionId <> "" Then
                    MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", sectionId, "", "", "MINE"), 1, bookId)
                Else
                    MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", "", "", "", "MINE"), 1, bookId)
                End If
            Else
                isMineOrAll = False
                '1.隐藏目录图标更新
                _discussBookCatalog.Visible = False
                MyDiscussBookCatalogPanel.Visible = False
                Lab_AllPost.ForeColor = Color.FromArgb(39, 187, 201)
                Lab_AllDiscussLine.Visible = True
                Lab_MinePost.ForeColor = Color.Black
                Lab_MyDiscussLine.Visible = False
                If chapterId <> "" Then
                    MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, chapterId, "", "", "", ""), 1, bookId)
                ElseIf sectionId <> "" Then
                    MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", sectionId, "", "", ""), 1, bookId)
                Else
                    MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, "", "", "", "", ""), 1, bookId)
                End If
            End If
        End If
        picBoxZ.Visible = False
        MyDiscussList1.RePaint()
    End Sub
    ''' <summary>
    ''' 新消息
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim height As Integer = Me.Height - 550
        Dim bitmap1 As New Bitmap(550, height)
        Dim myRectangle As New Rectangle(0, 0, 550, height)
        MyDiscussList1.RePaint()
        Me.DrawToBitmap(bitmap1, myRectangle)
        picBoxZ.Image = My.Resources.touming
        picBoxZ.BackgroundImage = bitmap1
        picBoxZ.Location = New System.Drawing.Point(0, 0)
        picBoxZ.Visible = True
        picBoxZ.Width = 550
        picBoxZ.Height = height
        picBoxZ.BringToFront()

        ' Here the new messages are fetched from the service for this book, whereas NewMsgEvent
        ' shows a list that the list control supplies.
        _discussNewMsg.AddDate(MssvcClient.GetNewMessage(bookId))
        _discussNewMsg.Visible = True
        _discussNewMsg.BringToFront()
    End Sub
    ''' <summary>
    ''' 取消新消息取消
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub CancleNewMsg() Handles _discussNewMsg.CancleEvent
        picBoxZ.Visible = False
        _discussNewMsg.Visible = False
        If isMineOrAll Then
            isMineOrAll = True
            '1.隐藏目录
            _discussBookCatalog.Visible = False
            MyDiscussBookCatalogPanel.Visible = False

            '2.3.变色,下划线可见
            Lab_MinePost.ForeColor = Color.FromArgb(39, 187, 201)
            Lab_MyDiscussLine.Visible = True
            Lab_AllPost.ForeColor = Color.Black
            Lab_AllDiscussLine.Visible = False
            ' The stored chapterId and sectionId filter the reload, as they filter each later page.
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, chapterId, sectionId, "", "", "MINE"), 1, bookId)
        Else
            isMineOrAll = False
            '1.隐藏目录图标更新
            _discussBookCatalog.Visible = False
            MyDiscussBookCatalogPanel.Visible = False
            Lab_AllPost.ForeColor = Color.FromArgb(39, 187, 201)
            Lab_AllDiscussLine.Visible = True
            Lab_MinePost.ForeColor = Color.Black
            Lab_MyDiscussLine.Visible = False
            ' Passing chapterId and sectionId together gives the same query as the tab handlers'
            ' If/ElseIf, as long as at most one of them is set, which the catalog handlers and
            ' AddDate ensure.
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, chapterId, sectionId, "", "", ""), 1, bookId)
        End If
        MyDiscussList1.Focus()
        MyDiscussList1.RePaint()
    End Sub
    ''' <summary>
    ''' Raised by the list when it asks for more items. ReadForm.DISCUSSMARK goes in as the fifth
    ''' argument, together with the current filters and tab, and with mode 2 instead of 1. When the
    ''' mark is "0", no request is made.
    ''' </summary>
    Public Sub AddRePostDate() Handles MyDiscussList1.NeedGetMoreDate
        If ReadForm.DISCUSSMARK <> "0" Then
            MyDiscussList1.AddRange(MssvcClient.GetPostList(True, bookId, chapterId, sectionId, ReadForm.DISCUSSMARK, "", If(isMineOrAll, "MINE", "")), 2, bookId)
        End If
    End Sub
    ''' <summary>
    ''' Runs the same snapshot-and-show sequence as Button2_Click, but the messages arrive with the
    ''' event instead of coming from GetNewMessage.
    ''' </summary>
    Public Sub NewMsgEvent(list As List(Of MyDiscussNewMessage)) Handles MyDiscussList1.HaveNewMsgEvent
        Dim height As Integer = Me.Height - 550
        Dim bitmap1 As New Bitmap(550, height)
        Dim myRectangle As New Rectangle(0, 0, 550, height)
        MyDiscussList1.RePaint()
        Me.DrawToBitmap(bitmap1, myRectangle)
        picBoxZ.Image = My.Resources.touming
        picBoxZ.BackgroundImage = bitmap1
        picBoxZ.Location = New System.Drawing.Point(0, 0)
        picBoxZ.Visible = True
        picBoxZ.Width = 550
        picBoxZ.Height = height
        picBoxZ.BringToFront()

        _discussNewMsg.AddDate(list)
        _discussNewMsg.Visible = True
        _discussNewMsg.BringToFront()
    End Sub
    ''' <summary>
    ''' Opens the post editor with the same snapshot steps as Button1_Click, without the phone check
    ''' that PictureBox2_Click_1 performs.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs)
        Dim height As Integer = Me.Height - 550
        Dim bitmap1 As New Bitmap(550, height)
        Dim myRectangle As New Rectangle(0, 0, 550, height)
        MyDiscussList1.RePaint()
        Me.DrawToBitmap(bitmap1, myRectangle)
        picBoxZ.Image = My.Resources.touming
        picBoxZ.BackgroundImage = bitmap1
        picBoxZ.Location = New System.Drawing.Point(0, 0)
        picBoxZ.Visible = True
        picBoxZ.Width = 550
        picBoxZ.Height = height
        picBoxZ.BringToFront()

        _discussSavePost.Height = 550
        _discussSavePost.bookid = bookId
        _discussSavePost.Visible = True
        _discussSavePost.AddBookDate(bookId, chapterId, sectionId)
        _discussSavePost.BringToFront()
        _discussSavePost.Focus()
    End Sub

    Private Sub PictureBox2_Click_1(sender As Object, e As EventArgs) Handles PictureBox2.Click
        ' When the current user's PhoneFlag is "N", the FormRelatedPhone dialog is shown modally
        ' and then disposed, and the editor does not open on this click.
        If GM.currentUser.PhoneFlag = "N" Then
            Dim formPhone As New FormRelatedPhone
            formPhone.ShowDialog()
            formPhone.Dispose()
            Return
        End If
        Dim height As Integer = Me.Height - 550
        Dim bitmap1 As New Bitmap(550, height)
        Dim myRectangle As New Rectangle(0, 0, 550, height)
        MyDiscussList1.RePaint()
        Me.DrawToBitmap(bitmap1, myRectangle)
        picBoxZ.Image = My.Resources.touming
        picBoxZ.BackgroundImage = bitmap1
        picBoxZ.Location = New System.Drawing.Point(0, 0)
        picBoxZ.Visible = True
        picBoxZ.Width = 550
        picBoxZ.Height = height
        picBoxZ.BringToFront()

        _discussSavePost.Height = 550
        _discussSavePost.bookid = bookId
        _discussSavePost.Visible = True
        ' The editor receives the book id both through its property and through AddBookDate, along
        ' with the active chapter and section filters.
        _discussSavePost.AddBookDate(bookId, chapterId, sectionId)
        _discussSavePost.BringToFront()
        _discussSavePost.Focus()
    End Sub

    ''' <summary>
    ''' The list's ReSavePost event hides the floating post button, and CancleReSavePost shows it
    ''' again.
    ''' </summary>
    Public Sub ShowSavePicBox() Handles MyDiscussList1.CancleReSavePost
        PictureBox2.Visible = True
    End Sub
    Public Sub HideSavePicBox() Handles MyDiscussList1.ReSavePost
        PictureBox2.Visible = False
    End Sub
    ''' <summary>
    ''' Applies the same phone check and editor opening as PictureBox2_Click_1, started by the
    ''' list's saveNewPost event.
    ''' </summary>
    Public Sub SaveNewPost() Handles MyDiscussList1.saveNewPost
        If GM.currentUser.PhoneFlag = "N" Then
            Dim formPhone As New FormRelatedPhone
            formPhone.ShowDialog()
            formPhone.Dispose()
            Return
        End If
        Dim height As Integer = Me.Height - 550
        Dim bitmap1 As New Bitmap(550, height)
        Dim myRectangle As New Rectangle(0, 0, 550, height)
        MyDiscussList1.RePaint()
        Me.DrawToBitmap(bitmap1, myRectangle)
        picBoxZ.Image = My.Resources.touming
        picBoxZ.BackgroundImage = bitmap1
        picBoxZ.Location = New System.Drawing.Point(0, 0)
        picBoxZ.Visible = True
        picBoxZ.Width = 550
        picBoxZ.Height = height
        picBoxZ.BringToFront()

        _discussSavePost.Height = 550
        _discussSavePost.bookid = bookId
        _discussSavePost.Visible = True
        _discussSavePost.AddBookDate(bookId, chapterId, sectionId)
        _discussSavePost.BringToFront()
        _discussSavePost.Focus()
    End Sub
    ''' <summary>
    ''' Redoes the layout from the current Me.Height. The snapshot is retaken only while picBoxZ is
    ''' showing, so an open overlay keeps a cover that matches the height, and the floating button
    ''' and both overlays move back to their bottom offsets.
    ''' </summary>
    Public Sub ReInvite()
        If picBoxZ.Visible Then
            Dim height As Integer = Me.Height - 550
            Dim bitmap1 As New Bitmap(550, height)
            Dim myRectangle As New Rectangle(0, 0, 550, height)
            MyDiscussList1.RePaint()
            Me.DrawToBitmap(bitmap1, myRectangle)
            picBoxZ.Image = My.Resources.touming
            picBoxZ.BackgroundImage = bitmap1
            picBoxZ.Location = New System.Drawing.Point(0, 0)
            picBoxZ.Visible = True
            picBoxZ.Width = 550
            picBoxZ.Height = height
            picBoxZ.BringToFront()
        End If
        ' These are the positions Load uses: the button 260 above the bottom and the overlays 550
        ' above it.
        PictureBox2.Location = New Point(355, Me.Height - 260)
        _discussNewMsg.Location = New System.Drawing.Point(0, Me.Height - 550)
        _discussSavePost.Location = New System.Drawing.Point(0, Me.Height - 550)
        MyDiscussList1.RePaint()
        _discussNewMsg.ReNewMsgList()
    End Sub
    ''' <summary>
    ''' A lighter refresh than ReInvite: it repaints the list and calls ReNewMsgList, without moving
    ''' any control or retaking the snapshot.
    ''' </summary>
    Public Sub InviteDate()
        MyDiscussList1.RePaint()
        _discussNewMsg.ReNewMsgList()
    End Sub
End Class
