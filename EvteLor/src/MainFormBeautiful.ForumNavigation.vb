' Drives the discussion area of the main form. It reacts to events from the discussion list, the
' post editor and the new-message view, shows the matching child panel over DiscussPanel, and
' rebuilds a breadcrumb of up to three labels separated by two picture boxes. The crumb naming the
' current view is drawn in the highlight color (39, 187, 201) and the others in black. The hover
' handlers use each label's Tag as a flag, and the click handlers only navigate back when that
' flag is 1. Which panel a back-click closes is decided from LabelSecond.Text, so the texts
' written by the show handlers and the texts tested in the click handlers must stay identical.
Imports System.Windows.Forms
Imports Newtonsoft.Json
Imports System.IO
Imports System.Drawing.Imaging

Partial Public Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

    Public Delegate Sub VoidDelegate()

#Region "讨论"
    ''' <summary>
    ''' Raised by the discussion list to start a new post. A user whose PhoneFlag is "N" gets the
    ''' FormRelatedPhone dialog instead, shown modally and disposed as soon as it closes, and the
    ''' editor is not opened.
    ''' </summary>
    Public Sub SaveNewPost() Handles MyDiscussLists.saveNewPost
        If GM.currentUser.PhoneFlag = "N" Then
            Dim f As New FormRelatedPhone()
            f.ShowDialog()
            f.Dispose()
            Exit Sub
        End If
        ' Breadcrumb for the editor: "讨论列表" in black, then the first picture box, then "发布讨论"
        ' highlighted as the current step. LabelLoad runs first, so anything it sets on these
        ' labels is overwritten by the lines below.
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        ' Each crumb is placed 3 pixels right of the previous element's right edge. With
        ' LabelFirst at X=10 and Width=60 the picture box lands at X=73, and with a 12-pixel-wide
        ' picture box LabelSecond lands at X=88.
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "发布讨论"
        LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
        ' The third crumb and the second picture box belong to deeper steps, so they are hidden
        ' here. The third label's color is reset to black so a later step starts from the
        ' non-current state.
        LabelThird.Visible = False
        LabelThird.ForeColor = Color.Black
        PictureBoxSecond.Visible = False '隐藏图标
        ' The editor sits at (139, 39) and is made 39 pixels shorter than DiscussPanel, so its top
        ' plus its height equals DiscussPanel.Height.
        _discussSavePost.Location = New Point(139, 39)
        _discussSavePost.Height = DiscussPanel.Height - 39
        _discussSavePost.Visible = True
        ' The book id held in MyForumButton.Tag and the current chapterId and sectionId are passed
        ' to the editor before it is brought to the front.
        _discussSavePost.AddBookDate(MyForumButton.Tag, chapterId, sectionId)
        _discussSavePost.BringToFront()
    End Sub

    '发布新讨论
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs)
        ' Fetches the new messages for the book id in MyForumButton.Tag and shows them in the
        ' new-message panel, at the same position and height as the post editor.
        _discussNewMsg.AddDate(MssvcClient.GetNewMessage(MyForumButton.Tag))
        _discussNewMsg.Location = New Point(139, 39)
        _discussNewMsg.Height = DiscussPanel.Height - 39
        _discussNewMsg.Visible = True
        _discussNewMsg.BringToFront()
    End Sub

    ''' <summary>
    ''' Closes the new-message panel and reloads the discussion list for the tab chosen by
    ''' isMineOrAll. True highlights the "mine" tab and requests posts with the "MINE" filter; False
    ''' highlights the "all" tab and passes an empty filter. The book catalog is hidden in both
    ''' branches.
    ''' </summary>
    Public Sub CancleNewMsg() Handles _discussNewMsg.CancleEvent
        _discussNewMsg.Visible = False
        If isMineOrAll = True Then
            _discussBookCatalog.Visible = False
            MyDiscussBookCatalogPanel.Visible = False
            Lab_MyDiscuss.ForeColor = Color.FromArgb(39, 187, 201)
            Lab_MyDiscussLine.Visible = True
            Lab_AllDiscuss.ForeColor = Color.Black
            Lab_AllDiscussLine.Visible = False

            ' No fetch is made while no book is selected. AndAlso keeps the empty-string
            ' comparison from running on a Nothing Tag.
            If MyForumButton.Tag IsNot Nothing AndAlso MyForumButton.Tag <> "" Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, chapterId, sectionId, "", "", "MINE"), 1, MyForumButton.Tag)
            End If
        Else
            _discussBookCatalog.Visible = False
            MyDiscussBookCatalogPanel.Visible = False
            Lab_AllDiscuss.ForeColor = Color.FromArgb(39, 187, 201)
            Lab_AllDiscussLine.Visible = True
            Lab_MyDiscuss.ForeColor = Color.Black
            Lab_MyDiscussLine.Visible = False

            If MyForumButton.Tag IsNot Nothing AndAlso MyForumButton.Tag <> "" Then
                MyDiscussLists.AddRange(MssvcClient.GetPostList(False, MyForumButton.Tag, chapterId, sectionId, "", "", ""), 1, MyForumButton.Tag)
            End If
        End If
        ' After reloading, focus returns to the list and it is repainted so the refreshed entries
        ' show.
        LabelLoad()
        MyDiscussLists.Focus()
        MyDiscussLists.RePaint()
    End Sub

    ''' <summary>
    ''' Toggles the book catalog; clicks on both the picture box and Panel3 land here. The current
    ''' visibility of MyDiscussBookCatalogPanel decides the direction, and the icon is swapped to
    ''' match.
    ''' </summary>
    Private Sub PicBoxBookCatalog_Click(sender As Object, e As EventArgs) Handles PicBoxBookCatalog.Click, Panel3.Click
        If MyDiscussBookCatalogPanel.Visible Then
            PicBoxBookCatalog.Image = My.Resources.opened
            _discussBookCatalog.Visible = False
            MyDiscussBookCatalogPanel.Visible = False
            ' Closing hands focus back to the discussion list and repaints it; opening brings the
            ' catalog panel above the list and gives it focus.
            MyDiscussLists.Focus()
            MyDiscussLists.RePaint()
        Else
            PicBoxBookCatalog.Image = My.Resources.clossed
            _discussBookCatalog.Visible = True
            MyDiscussBookCatalogPanel.Visible = True
            MyDiscussBookCatalogPanel.BringToFront()
            MyDiscussBookCatalogPanel.Focus()
        End If

    End Sub

    Public Sub CutImage() Handles MyDiscussLists.ChangeImg

    End Sub

    ''' <summary>
    ''' Shows the messages handed over by the list's event, with "新消息" as the highlighted second
    ''' crumb. The panel is placed and sized like the post editor.
    ''' </summary>
    Public Sub OpenNewMsgForm(ByVal list As List(Of MyDiscussNewMessage)) Handles MyDiscussLists.HaveNewMsgEvent
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "新消息"
        LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)

        LabelThird.Visible = False
        LabelThird.ForeColor = Color.Black
        PictureBoxSecond.Visible = False

        _discussNewMsg.AddDate(list)
        _discussNewMsg.Location = New Point(139, 39)
        _discussNewMsg.Height = DiscussPanel.Height - 39
        _discussNewMsg.Visible = True
        _discussNewMsg.BringToFront()
    End Sub
    ''' <summary>
    ''' The editor moved to its invite step, so the breadcrumb grows to three levels. "发布讨论" turns
    ''' black so it can be clicked to go back, and "邀请参与讨论的人" becomes the highlighted crumb after
    ''' the second picture box.
    ''' </summary>
    Public Sub InviteeEvent() Handles _discussSavePost.InviteEvent
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "发布讨论"
        LabelSecond.ForeColor = Color.Black
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
        PictureBoxSecond.Visible = True
        PictureBoxSecond.Location = New Point(LabelSecond.Location.X + LabelSecond.Width + 3, PictureBoxSecond.Location.Y)
        LabelThird.Visible = True
        LabelThird.Text = "邀请参与讨论的人"
        LabelThird.ForeColor = Color.FromArgb(39, 187, 201)
        LabelThird.Location = New Point(PictureBoxSecond.Location.X + PictureBoxSecond.Width + 3, LabelThird.Location.Y)
    End Sub
    ''' <summary>
    ''' Undoes InviteeEvent by restoring the two-level editor breadcrumb. InviteeOk and the "发布讨论"
    ''' branch of LabelSecond_Click produce the same state.
    ''' </summary>
    Public Sub CancleInviteeEvent() Handles _discussSavePost.CancleInviteEvent
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "发布讨论"
        LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
        LabelThird.Visible = False
        LabelThird.ForeColor = Color.Black
        PictureBoxSecond.Visible = False
    End Sub
    ''' <summary>
    ''' Same three-level pattern as InviteeEvent, for opening a message's detail inside the
    ''' new-message panel. Here "新消息" becomes the black, clickable crumb.
    ''' </summary>
    Public Sub DetialEvent() Handles _discussNewMsg.ClickDetialEvent
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "新消息"
        LabelSecond.ForeColor = Color.Black
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
        PictureBoxSecond.Visible = True
        PictureBoxSecond.Location = New Point(LabelSecond.Location.X + LabelSecond.Width + 3, PictureBoxSecond.Location.Y)
        LabelThird.Visible = True
        LabelThird.Text = "进入详情"
        LabelThird.ForeColor = Color.FromArgb(39, 187, 201)
        LabelThird.Location = New Point(PictureBoxSecond.Location.X + PictureBoxSecond.Width + 3, LabelThird.Location.Y)
    End Sub
    ''' <summary>
    ''' Returns the breadcrumb to the two-level new-message state when the detail view is closed.
    ''' </summary>
    Public Sub CancleDetialEvent() Handles _discussNewMsg.CancleDetialEvent
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "新消息"
        LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
        LabelThird.Visible = False
        LabelThird.ForeColor = Color.Black
        PictureBoxSecond.Visible = False
    End Sub
    ''' <summary>
    ''' Focus follows the pointer. The book list takes focus on enter; on leave it is invalidated
    ''' and focus goes back to the discussion list through its SetFocus method.
    ''' </summary>
    Private Sub MyDiscussBookLists_MouseEnter(sender As Object, e As EventArgs) Handles MyDiscussBookLists.MouseEnter
        MyDiscussBookLists.Focus()
    End Sub
    Private Sub MyDiscussBookLists_MouseLeave(sender As Object, e As EventArgs) Handles MyDiscussBookLists.MouseLeave
        MyDiscussBookLists.ReInvalidate()
        MyDiscussLists.SetFocus()
    End Sub


    ''' <summary>
    ''' Builds a closed rounded-rectangle path from four quarter arcs, going clockwise from the
    ''' top-left corner, with CloseFigure adding the straight edges between them. Rectangle is a
    ''' value type, so Offset only moves the local copy. Example: rect (0, 0, 100, 40) with radius
    ''' 10 becomes (-1, -1, 100, 40), and the 9x9 corner box is placed at X=-1, then X=89, then
    ''' Y=29, then X=-1 again.
    ''' </summary>
    Private Function GetRoundedRect(ByVal rect As Rectangle, ByVal radius As Integer) As System.Drawing.Drawing2D.GraphicsPath

        Dim path As New System.Drawing.Drawing2D.GraphicsPath()
        rect.Offset(-1, -1)
        Dim corner As New Rectangle(rect.Location, New Size(radius - 1, radius - 1))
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
    ''' Same flow as SaveNewPost for the form's own post button, including the phone check. The only
    ''' difference is that the editor is placed 36 pixels down instead of 39.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        If GM.currentUser.PhoneFlag = "N" Then
            Dim f As New FormRelatedPhone()
            f.ShowDialog()
            f.Dispose()
            Exit Sub
        End If
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "发布讨论"
        LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
        LabelThird.Visible = False
        LabelThird.ForeColor = Color.Black
        PictureBoxSecond.Visible = False '隐藏图标
        _discussSavePost.Location = New Point(139, 36)
        _discussSavePost.Height = DiscussPanel.Height - 36
        _discussSavePost.Visible = True
        _discussSavePost.AddBookDate(MyForumButton.Tag, chapterId, sectionId)
        _discussSavePost.BringToFront()
    End Sub

    ''' <summary>
    ''' Hover highlight. A label already in the highlight color is the current crumb, so its Tag is
    ''' left alone. Otherwise it is lit and Tag is set to 1, marking a temporary highlight that
    ''' MouseLeave undoes and the click handlers accept as a back-click.
    ''' </summary>
    Private Sub LabelFirst_MouseEnter(sender As Object, e As EventArgs) Handles LabelFirst.MouseEnter
        If Not LabelFirst.ForeColor = Color.FromArgb(39, 187, 201) Then
            LabelFirst.ForeColor = Color.FromArgb(39, 187, 201)
            LabelFirst.Tag = 1
        End If
    End Sub
    ''' <summary>
    ''' Only a temporary highlight (Tag = 1) is turned back to black, so the current crumb keeps its
    ''' color when the pointer leaves it.
    ''' </summary>
    Private Sub LabelFirst_MouseLeave(sender As Object, e As EventArgs) Handles LabelFirst.MouseLeave
        If LabelFirst.Tag IsNot Nothing AndAlso LabelFirst.Tag = 1 Then
            LabelFirst.ForeColor = Color.Black
            LabelFirst.Tag = 0
        End If
    End Sub
    ''' <summary>
    ''' Same hover rule as LabelFirst, applied to the second crumb.
    ''' </summary>
    Private Sub LabelSecond_MouseEnter(sender As Object, e As EventArgs) Handles LabelSecond.MouseEnter
        If Not LabelSecond.ForeColor = Color.FromArgb(39, 187, 201) Then
            LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
            LabelSecond.Tag = 1
        End If
    End Sub
    Private Sub LabelSecond_MouseLeave(sender As Object, e As EventArgs) Handles LabelSecond.MouseLeave
        If LabelSecond.Tag IsNot Nothing AndAlso LabelSecond.Tag = 1 Then
            LabelSecond.ForeColor = Color.Black
            LabelSecond.Tag = 0
        End If
    End Sub
    ''' <summary>
    ''' Same hover rule as LabelFirst, applied to the third crumb.
    ''' </summary>
    Private Sub LabelThird_MouseEnter(sender As Object, e As EventArgs) Handles LabelThird.MouseEnter
        If Not LabelThird.ForeColor = Color.FromArgb(39, 187, 201) Then
            LabelThird.ForeColor = Color.FromArgb(39, 187, 201)
            LabelThird.Tag = 1
        End If
    End Sub
    Private Sub LabelThird_MouseLeave(sender As Object, e As EventArgs) Handles LabelThird.MouseLeave
        If LabelThird.Tag IsNot Nothing AndAlso LabelThird.Tag = 1 Then
            LabelThird.ForeColor = Color.Black
            LabelThird.Tag = 0
        End If
    End Sub
    ''' <summary>
    ''' The invite step was confirmed, so the breadcrumb goes back to the two-level editor state.
    ''' </summary>
    Public Sub InviteeOk() Handles _discussSavePost.InviteeOk
        LabelLoad()
        LabelFirst.Visible = True
        LabelFirst.ForeColor = Color.Black
        LabelFirst.Text = "讨论列表"
        PictureBoxFirst.Visible = True
        PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
        LabelSecond.Visible = True
        LabelSecond.Text = "发布讨论"
        LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
        LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
        LabelThird.Visible = False
        LabelThird.ForeColor = Color.Black
        PictureBoxSecond.Visible = False '隐藏图标
    End Sub
    ''' <summary>
    ''' Back-navigation through the second crumb. It acts only when Tag = 1, that is when the
    ''' pointer is over a crumb that was black, so clicking the current crumb does nothing. Example:
    ''' while "邀请参与讨论的人" is shown, "发布讨论" is black; hovering sets its Tag to 1, and the click closes
    ''' the invite step.
    ''' </summary>
    Private Sub LabelSecond_Click(sender As Object, e As EventArgs) Handles LabelSecond.Click
        If LabelSecond.Tag = 1 Then
            If LabelSecond.Text = "发布讨论" Then
                ' The editor hides its invite step before the breadcrumb is cut back to two
                ' levels.
                _discussSavePost.HideInvtieNavigation()
                LabelLoad()
                LabelFirst.Visible = True
                LabelFirst.ForeColor = Color.Black
                LabelFirst.Text = "讨论列表"
                PictureBoxFirst.Visible = True
                PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
                LabelSecond.Visible = True
                LabelSecond.Text = "发布讨论"
                LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
                LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
                LabelThird.Visible = False
                LabelThird.ForeColor = Color.Black
                PictureBoxSecond.Visible = False '隐藏图标
                ' The label is now highlighted as the current crumb. Tag is cleared so the coming
                ' MouseLeave does not turn it black.
                LabelSecond.Tag = 0
            ElseIf LabelSecond.Text = "新消息" Then
                ' Leaving message detail: the detail view is hidden and the message list refreshed
                ' before the breadcrumb is rebuilt.
                _discussNewMsg.HideDetialNavigation()
                _discussNewMsg.ReNewMsgList()
                LabelLoad()
                LabelFirst.Visible = True
                LabelFirst.ForeColor = Color.Black
                LabelFirst.Text = "讨论列表"
                PictureBoxFirst.Visible = True
                PictureBoxFirst.Location = New Point(LabelFirst.Location.X + LabelFirst.Width + 3, PictureBoxFirst.Location.Y)
                LabelSecond.Visible = True
                LabelSecond.Text = "新消息"
                LabelSecond.ForeColor = Color.FromArgb(39, 187, 201)
                LabelSecond.Location = New Point(PictureBoxFirst.Location.X + PictureBoxFirst.Width + 3, LabelSecond.Location.Y)
                LabelThird.Visible = False
                LabelThird.ForeColor = Color.Black
                PictureBoxSecond.Visible = False '隐藏图标
                LabelSecond.Tag = 0
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clicking "讨论列表" while it is a back-link shows the post button again and hides whichever
    ''' panel LabelSecond.Text names. The list's text panel is hidden on every click, whether or not
    ''' it was a back-link.
    ''' </summary>
    Private Sub LabelFirst_Click(sender As Object, e As EventArgs) Handles LabelFirst.Click
        If LabelFirst.Tag = 1 Then
            PictureBox2.Visible = True
            If LabelSecond.Text = "发布讨论" Then
                _discussSavePost.HideSavePost()
            ElseIf LabelSecond.Text = "新消息" Then
                _discussNewMsg.HideNewMsg()
            End If
            LabelFirst.Tag = 0
        End If
        MyDiscussLists.HideTextPanel()
    End Sub

    ''' <summary>
    ''' PictureBox2 is hidden when the list raises ReSavePost. It is shown again on CancleReSavePost
    ''' or on a back-click on LabelFirst.
    ''' </summary>
    Public Sub ShowSavePicBox() Handles MyDiscussLists.CancleReSavePost
        PictureBox2.Visible = True
    End Sub

    Public Sub HideSavePicBox() Handles MyDiscussLists.ReSavePost
        PictureBox2.Visible = False
    End Sub
#End Region
    ''窗体大小发生改变的时候
    Private Sub MainFormBeautiful_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Layout is redone in the Normal and Maximized states; minimized resizes skip it.
        If WindowState <> FormWindowState.Minimized Then
            ''发帖面板重新赋值宽度
            MyDiscussLists.RePaint()
            ' The new-message list is refreshed along with the discussion list on every resize
            ' that is not to the minimized state.
            _discussNewMsg.ReNewMsgList()
        End If
    End Sub


End Class
