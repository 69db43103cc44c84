Imports System.Drawing.Drawing2D

Partial Public Class MyDiscussList

    ''' <summary>
    ''' One row of the list: a post or reply (PostData) or the new-message bar (HaveNewPost), and
    ''' where it lies on DiscussPanel.
    ''' </summary>
    Private Class ForumPostRow
        Public Property BoundingRect As Rectangle
        Public Property PostData As DiscussList
        Public Property HaveNewPost As Boolean = False
    End Class

    Public Event saveNewPost()
    Public Event ReSavePost()
    Public Event CancleReSavePost()

    Public Sub RePaint()
        isRePaint = True
        DiscussPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Closes both reply panels; as on every other closing path, CancleReSavePost is raised.
    ''' </summary>
    Public Sub HideTextPanel()
        Panel_MainFormReply.Visible = False
        Panel_ReadFormReply.Visible = False
        RaiseEvent CancleReSavePost()
    End Sub

    ''' <summary>
    ''' Appends text at the end of the box in its current font.
    ''' </summary>
    Public Sub AddRbText(richText As RichTextBox, text As String)
        richText.SelectionStart = richText.TextLength
        richText.SelectedText = text
    End Sub

    Public Sub New()
        InitializeComponent()
        itemsLabel = New List(Of LinkLabel)
        itemsRichtext = New List(Of RichTextBox)
        positionXY = New Dictionary(Of Rectangle, String)
        imgPositionXY = New Dictionary(Of Rectangle, String)
        _postRows = New List(Of ForumPostRow)
        forum = New BookForum
        _imageCacheCenter = ImageCacheCenter.Instance
        ' The main form's layout; the reader's hosts set CONTENTWIDTH to 350 and AddRange then
        ' switches the other three.
        CONTENTWIDTH = 550
        LABELWIDTH = 550
        READMARGIN = 0
        READANOPOST = 0
        For i As Integer = 1 To 39
            Dim link As Control = DiscussPanel.Controls("LinkLabel" & i.ToString)
            AddHandler link.Click, AddressOf LinkLabel1_Click
            AddHandler link.MouseEnter, AddressOf LinkLabel1_MouseEnter
            AddHandler link.MouseLeave, AddressOf LinkLabel1_MouseLeave
        Next
    End Sub

    ''' <summary>
    ''' The measuring box takes the height of its text, which RecalcRects reads.
    ''' </summary>
    Private Sub jSRichTextBoxn_ContentsResized(sender As Object, e As ContentsResizedEventArgs) Handles jSRichTextBoxn.ContentsResized
        jSRichTextBoxn.Height = e.NewRectangle.Height
    End Sub

    ''' <summary>
    ''' Draws the rows RecalcRects laid out, from the scroll position down: a topic is a 28 px
    ''' header (author, time), its text in one of RichTextBox1..20, the 112 px picture strip and the
    ''' 30 px footer (删除 or 举报, 赞, 回复); a reply is one of LinkLabel1..39 on a grey block. The
    ''' hit boxes of the footer go to positionXY and those of the pictures to imgPositionXY.
    ''' </summary>
    Private Sub DiscussPanel_Paint(sender As Object, e As PaintEventArgs) Handles DiscussPanel.Paint
        ' New maps rather than Clear: DiscussPanel_MouseUp may still be walking the old ones while a
        ' dialog it opened (举报, 删除) lets the panel paint.
        positionXY = New Dictionary(Of Rectangle, String)
        imgPositionXY = New Dictionary(Of Rectangle, String)
        Dim g As Graphics = e.Graphics
        g.Clear(Color.FromArgb(245, 245, 245))
        g.SmoothingMode = SmoothingMode.HighQuality
        Dim f As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim sf As New StringFormat With {.FormatFlags = StringFormatFlags.MeasureTrailingSpaces, .Trimming = StringTrimming.EllipsisCharacter}
        Dim grey As New SolidBrush(Color.FromArgb(153, 153, 153))
        Dim blue As New SolidBrush(Color.FromArgb(39, 186, 201))
        Dim left As Integer = 60
        Dim right As Integer = left + CONTENTWIDTH
        Dim j As Integer = 0
        Dim k As Integer = 0
        Dim newMsgShown As Boolean = False
        For i As Integer = 0 To _postRows.Count - 1
            Dim row As ForumPostRow = _postRows(i)
            Dim y As Integer = row.BoundingRect.Top - MyVScrollBar.Value
            If y + row.BoundingRect.Height < 0 OrElse y > DiscussPanel.Height Then Continue For
            Dim nextIsPost As Boolean = i + 1 < _postRows.Count AndAlso _postRows(i + 1).PostData IsNot Nothing AndAlso _postRows(i + 1).PostData.Level = "0"
            If row.HaveNewPost Then
                But_NewMsg.Location = New Point((DiscussPanel.Width - But_NewMsg.Width) / 2, y + 16)
                newMsgShown = True
            ElseIf row.PostData.Level = "0" Then
                Dim post As DiscussList = row.PostData
                Dim examine As Boolean = post.ReviewNeeded = "Y" AndAlso post.ReviewFlag = "N"
                Dim hasImages As Boolean = post.Attachments.Count > 0 AndAlso Not examine
                If i > 0 Then g.DrawLine(New Pen(Color.FromArgb(204, 204, 204)), 0, y, DiscussPanel.Width, y)
                Dim avatar As Image = _imageCacheCenter.GetImage(post.CreaterImageUrl)
                If avatar Is Nothing Then
                    g.FillEllipse(New SolidBrush(Color.FromArgb(202, 205, 211)), left - 48, y + 6, 36, 36)
                Else
                    g.DrawImage(avatar, New Rectangle(left - 48, y + 6, 36, 36))
                End If
                g.DrawString(post.Creater, f, blue, New Rectangle(left, y + 6, CONTENTWIDTH - 170, 20), sf)
                g.DrawString(post.CreateTime, f, grey, New Rectangle(right - 160, y + 6, 160, 20), New StringFormat With {.Alignment = StringAlignment.Far})
                ' The text's height is what RecalcRects gave the topic less its fixed parts.
                Dim textHeight As Integer = row.BoundingRect.Height - 28 - 30 - If(hasImages, 112, 0) - If(nextIsPost, 15, 0)
                If k < itemsRichtext.Count Then
                    Dim rtb As RichTextBox = itemsRichtext(k)
                    If rtb.Tag IsNot row Then
                        rtb.Clear()
                        If examine Then
                            rtb.Text = "审核中"
                        Else
                            rtb.Text = post.Content
                            If post.RefContent <> "" Then AddRbText(rtb, " 引用" & post.RefContent)
                        End If
                        rtb.Tag = row
                    End If
                    rtb.Bounds = New Rectangle(left, y + 28, CONTENTWIDTH, Math.Max(textHeight - 6, 20))
                    rtb.Visible = True
                    k += 1
                End If
                Dim yy As Integer = y + 28 + textHeight
                If hasImages Then
                    Dim ids As String = String.Join(",", post.Attachments.Select(Function(a) a.ImageId))
                    For n As Integer = 0 To post.Attachments.Count - 1
                        Dim rect As New Rectangle(left + n * 110, yy + 6, 100, 100)
                        Dim thumb As Image = _imageCacheCenter.GetImage(post.Attachments(n).ImageUrl)
                        g.DrawImage(If(thumb, MyDiscussBookList.coverLoadingImage), rect)
                        imgPositionXY(rect) = post.Attachments(n).ImageId & "|" & ids
                    Next
                    yy += 112
                End If
                Dim replyRect As New Rectangle(right - 40, yy + 5, 40, 20)
                g.DrawString("回复", f, blue, replyRect, sf)
                positionXY(replyRect) = "回复 " & post.Creater & "：|" & post.DiscussListId
                Dim likeRect As New Rectangle(right - 120, yy + 5, 70, 20)
                If post.HaveLike = "True" Then
                    g.DrawString("已赞(" & post.LikeCount & ")", f, grey, likeRect, sf)
                Else
                    g.DrawString("赞(" & post.LikeCount & ")", f, blue, likeRect, sf)
                    positionXY(likeRect) = "赞|" & post.DiscussListId
                End If
                Dim ownRect As New Rectangle(right - 170, yy + 5, 40, 20)
                If post.Creater = currentUser.NickName Then
                    g.DrawString("删除", f, blue, ownRect, sf)
                    positionXY(ownRect) = "删除|" & post.DiscussListId
                Else
                    g.DrawString("举报", f, grey, ownRect, sf)
                    positionXY(ownRect) = "举报|" & post.DiscussListId
                End If
            ElseIf j < itemsLabel.Count Then
                Dim reply As DiscussList = row.PostData
                Dim blockHeight As Integer = row.BoundingRect.Height - If(nextIsPost, 20, 0)
                g.FillRectangle(New SolidBrush(Color.FromArgb(232, 235, 240)), left, y, CONTENTWIDTH, blockHeight)
                Dim link As LinkLabel = itemsLabel(j)
                If link.Tag IsNot row Then
                    link.Links.Clear()
                    If reply.ReplyCommentId = "0" Then
                        link.Text = reply.Creater & "：" & reply.Content
                    Else
                        link.Text = reply.Creater & "回复" & reply.ReplyUserName & "：" & reply.Content
                        link.Links.Add(reply.Creater.Length + 2, reply.ReplyUserName.Length)
                    End If
                    link.Links.Add(0, reply.Creater.Length)
                    link.BackColor = Color.FromArgb(232, 235, 240)
                    link.Tag = row
                End If
                link.Bounds = New Rectangle(left, y, CONTENTWIDTH, blockHeight - 5)
                link.Visible = True
                j += 1
            End If
        Next
        For n As Integer = j To itemsLabel.Count - 1
            If itemsLabel(n).Visible Then itemsLabel(n).Visible = False
            itemsLabel(n).Tag = Nothing
        Next
        For n As Integer = k To itemsRichtext.Count - 1
            If itemsRichtext(n).Visible Then itemsRichtext(n).Visible = False
            itemsRichtext(n).Tag = Nothing
        Next
        If But_NewMsg.Visible <> newMsgShown Then But_NewMsg.Visible = newMsgShown
        isRePaint = False
    End Sub

    ''' <summary>
    ''' Pictures and avatars arrive on a pool thread; the rows are drawn again on the UI thread.
    ''' </summary>
    Private Sub _imageCacheCenter_ImageDownloadCompleteEvent(surl As String) Handles _imageCacheCenter.ImageDownloadCompleteEvent
        If IsHandleCreated Then BeginInvoke(New MethodInvoker(AddressOf RePaint))
    End Sub

    ''' <summary>
    ''' The empty-list picture starts a new post.
    ''' </summary>
    Private Sub PictureBox7_Click(sender As Object, e As EventArgs) Handles PictureBox7.Click
        RaiseEvent saveNewPost()
    End Sub

    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        If TextBox1.Text = "" Then
            TextBox1.Text = TextBox1.Tag.Split("|")(0)
            TextBox1.ForeColor = Color.FromArgb(153, 153, 153)
        End If
    End Sub

    ''' <summary>
    ''' A reply box's send button (PictureBox3 for TextBox1, PictureBox5 for TextBox2) is enabled
    ''' once the text differs from the placeholder, as in MyDiscussNewMsg.
    ''' </summary>
    Private Sub TextBox_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp, TextBox2.KeyUp
        Dim box As TextBox = sender
        Dim send As PictureBox = If(box Is TextBox1, PictureBox3, PictureBox5)
        If box.Text.Trim = "" Or box.Text.Trim() = box.Tag.Split("|")(0) Then
            send.Image = My.Resources.send_unable
            send.Enabled = False
        Else
            send.Enabled = True
            send.Image = My.Resources.Send
        End If
    End Sub
End Class
