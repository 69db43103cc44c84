Public Class MyReadDiscussNewMsg
    ''' <summary>
    ''' Resets the view to the new-message list: the detail panel and reply box are hidden and the
    ''' list is loaded with mode "0" and no single item. Focus then goes to the list's panel.
    ''' </summary>
    Public Sub AddDate(ByVal list As List(Of MyDiscussNewMessage))
        Me.Panel_Detail.Visible = False
        Me.PictureBox1.Visible = True
        MyDiscussNewPostList1.AddDate(list, "0", Nothing)
        Me.Panel_ReadFormReply.Visible = False
        Me.PanelNoScrollOnFocus2.Focus()
    End Sub



    Public Event ClickDetialEvent()
    Public Event CancleDetialEvent()
    ''' <summary>
    ''' A single instance is reused for every send. PictureBox5_Click overwrites ReplyToId, BookId
    ''' and Content each time before saving.
    ''' </summary>
    Private forum As BookForum = New BookForum
    ''' <summary>
    ''' ClickDetialEvent is raised before the panel is shown, so listeners react first. The detail
    ''' panel is placed 45 pixels down, and the post's detail is fetched from the service and loaded
    ''' into MyDiscussList1 at a content width of 350.
    ''' </summary>
    Public Sub DetialEvent(ByVal postId As String) Handles MyDiscussNewPostList1.DetialEvent
        RaiseEvent ClickDetialEvent()
        Me.Panel_Detail.Location = New Point(0, 45)
        Me.Panel_Detail.Visible = True
        Me.MyDiscussList1.CONTENTWIDTH = 350
        Me.Panel_ReadFormReply.Visible = False
        Me.MyDiscussList1.AddRange(MssvcClient.GetPostDetial(postId), 3, "")
        Panel_Detail.BringToFront()
    End Sub

    ''' <summary>
    ''' Return button of the detail view. It goes back to the list, tells listeners through
    ''' CancleDetialEvent, and repaints the list.
    ''' </summary>
    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        Me.Panel_Detail.Visible = False
        Me.PictureBox1.Visible = True
        RaiseEvent CancleDetialEvent()
        MyDiscussNewPostList1.ReInvalidate()
    End Sub

    Public Sub ReNewMsgList()
        MyDiscussNewPostList1.ReInvalidate()
        MyDiscussList1.RePaint()
    End Sub
    Public Event CancleEvent()

    ''' <summary>
    ''' Return button of the list view. Closing is left to whoever handles CancleEvent.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        RaiseEvent CancleEvent()
    End Sub

    ''' <summary>
    ''' The incoming string has the form "placeholder|replyId". The text box shows only the part
    ''' before the first "|" as grey placeholder text, while Tag keeps the whole string for the send
    ''' and placeholder checks. Send stays disabled until TextBox2_KeyUp sees real text.
    ''' </summary>
    Public Sub ReplyPost(str As String) Handles MyDiscussList1.ReplyPostForDetial
        Me.Panel_ReadFormReply.Visible = True
        Me.Panel_ReadFormReply.BringToFront()
        Me.TextBox2.Text = str.Split("|")(0)
        Me.TextBox2.Tag = str
        Me.TextBox2.ForeColor = Color.FromArgb(CInt(153), CInt(153), CInt(153))
        Me.PictureBox5.Image = My.Resources.Resources.send_unable
        PictureBox5.Enabled = False
        Me.PictureBox2.Visible = False
    End Sub

    ''' <summary>
    ''' Builds the same "placeholder|id" shape from the message. For example, nickname Tom and
    ''' comment id 42 give Tag "回复Tom：|42" and placeholder "回复Tom：".
    ''' </summary>
    Public Sub ReplyEvent(s As MyDiscussNewMessage) Handles MyDiscussNewPostList1.ReplyEvent
        Me.Panel_ReadFormReply.Visible = True
        Me.Panel_ReadFormReply.BringToFront()
        Me.TextBox2.Tag = "回复" & s.ReplyUserNickName & "：|" & s.ReplyCommentId
        Me.TextBox2.Text = "回复" & s.ReplyUserNickName & "："
        Me.TextBox2.ForeColor = Color.FromArgb(CInt(153), CInt(153), CInt(153))
        Me.PictureBox5.Image = My.Resources.Resources.send_unable
        PictureBox5.Enabled = False
        Me.PictureBox1.Visible = False
    End Sub

    ''' <summary>
    ''' Cancel closes the reply box and restores both return buttons. Focus is returned to the list
    ''' only when the detail view is not showing.
    ''' </summary>
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        Me.PictureBox2.Visible = True
        Me.PictureBox1.Visible = True
        Me.Panel_ReadFormReply.Visible = False
        If Me.Panel_Detail.Visible = False Then
            Me.PanelNoScrollOnFocus2.Select()
            Me.PanelNoScrollOnFocus2.Focus()
            MyDiscussNewPostList1.ReInvalidate()
        End If
    End Sub

    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        ' Rejects input that is blank or still equal to the placeholder. With Tag "回复Tom：|42",
        ' sending "回复Tom：" unchanged shows the prompt.
        If Me.TextBox2.Text.Trim = "" Or Me.TextBox2.Text.Trim = Me.TextBox2.Tag.Split("|")(0) Then
            MessageBox.Show("请输入要回复的内容！")
            Exit Sub
        End If
        ' The reply target is the segment after the first "|" in Tag, for example "42".
        Me.forum.ReplyToId = Me.TextBox2.Tag.Split("|")(1)

        Me.forum.BookId = ReadForm.discussBookId
        ' Windows line breaks are reduced to LF before saving.
        Me.forum.Content = Me.TextBox2.Text.Trim.Replace(vbCrLf, vbLf)
        Dim discuss As DiscussList = MssvcClient.SaveForum(Me.forum)

        ' A Nothing result from the service is treated as failure: the reply box closes and a
        ' retry message is shown.
        If discuss Is Nothing Then
            Me.Panel_ReadFormReply.Visible = False
            Me.PictureBox2.Visible = True
            Me.PictureBox1.Visible = True
            MessageBox.Show("回复失败，请稍后重试。", "提示")
            Exit Sub
        End If
        Try
            Me.Panel_ReadFormReply.Visible = False
            Me.PictureBox2.Visible = True
            Me.PictureBox1.Visible = True
            ' The detail list is reloaded from the post the saved reply belongs to, whether or not
            ' the detail view is visible.
            Me.MyDiscussList1.AddRange(MssvcClient.GetPostDetial(discuss.ReplyPostId), 3, "")
            ' In list view, the new reply is appended with mode "1". Its content is the text as
            ' typed, not the trimmed and LF-normalized text that was sent.
            If Me.Panel_Detail.Visible = False Then
                discuss.Content = Me.TextBox2.Text

                Me.MyDiscussNewPostList1.AddDate(Nothing, "1", discuss)
            End If
        Catch ex As Exception
            Me.Panel_ReadFormReply.Visible = False
            Me.PictureBox2.Visible = True
            Me.PictureBox1.Visible = True
        End Try

    End Sub

    ''' <summary>
    ''' An emptied box gets its placeholder back in grey.
    ''' </summary>
    Private Sub TextBox2_Leave(sender As Object, e As EventArgs) Handles TextBox2.Leave
        If Me.TextBox2.Text = "" Then
            Me.TextBox2.Text = Me.TextBox2.Tag.Split("|")(0)
            Me.TextBox2.ForeColor = Color.FromArgb(CInt(153), CInt(153), CInt(153))
        End If
    End Sub

    ''' <summary>
    ''' Entering the box clears the placeholder so typing starts from empty in black.
    ''' </summary>
    Private Sub TextBox2_Enter(sender As Object, e As EventArgs) Handles TextBox2.Enter

        If Me.TextBox2.Text = Me.TextBox2.Tag.Split("|")(0) Then
            Me.TextBox2.Text = ""
            Me.TextBox2.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' The two return buttons share hover, leave and click images, so both always show the same
    ''' state.
    ''' </summary>
    Private Sub PictureBox2_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox2.MouseEnter, PictureBox1.MouseEnter
        Me.PictureBox2.Image = My.Resources.Resources.Return_hover
        Me.PictureBox1.Image = My.Resources.Resources.Return_hover
    End Sub

    Private Sub PictureBox2_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox2.MouseLeave, PictureBox1.MouseLeave
        Me.PictureBox2.Image = My.Resources.Resources.Returnbtn
        Me.PictureBox1.Image = My.Resources.Resources.Returnbtn
    End Sub

    Private Sub PictureBox2_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox2.MouseClick, PictureBox1.MouseClick
        Me.PictureBox2.Image = My.Resources.Resources.Return_click
        Me.PictureBox1.Image = My.Resources.Resources.Return_click
    End Sub

    Private Sub PictureBox3_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox3.MouseEnter
        Me.PictureBox3.Image = My.Resources.Resources.cancel_hover
    End Sub

    Private Sub PictureBox3_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox3.MouseLeave
        Me.PictureBox3.Image = My.Resources.Resources.cancel
    End Sub

    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick
        Me.PictureBox3.Image = My.Resources.Resources.cancel_click
    End Sub

    Private Sub PictureBox5_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox5.MouseClick
        Me.PictureBox5.Image = My.Resources.Resources.Send_click
    End Sub

    Private Sub PictureBox5_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox5.MouseEnter
        Me.PictureBox5.Image = My.Resources.Resources.Send_hover
    End Sub

    Private Sub PictureBox5_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox5.MouseLeave
        Me.PictureBox5.Image = My.Resources.Resources.Send
    End Sub

    ''' <summary>
    ''' A mouse press clears the placeholder the same way as entering the box.
    ''' </summary>
    Private Sub TextBox2_MouseDown(sender As Object, e As MouseEventArgs) Handles TextBox2.MouseDown
        If Me.TextBox2.Text = Me.TextBox2.Tag.Split("|")(0) Then
            Me.TextBox2.Text = ""
            Me.TextBox2.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Send is enabled only when the trimmed text is neither empty nor the placeholder, matching
    ''' the check in PictureBox5_Click.
    ''' </summary>
    Private Sub TextBox2_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox2.KeyUp
        If Me.TextBox2.Text.Trim = "" Or Me.TextBox2.Text.Trim = Me.TextBox2.Tag.Split("|")(0) Then
            Me.PictureBox5.Image = My.Resources.Resources.send_unable
            PictureBox5.Enabled = False
        Else
            PictureBox5.Enabled = True
            Me.PictureBox5.Image = My.Resources.Resources.Send
        End If
    End Sub

End Class
