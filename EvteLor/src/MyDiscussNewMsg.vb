' A user control that shows a list of new discussion messages, opens a post's detail view and
' sends replies through MssvcClient. TextBox1.Tag holds "prompt|targetId": the part before the bar
' is the grey placeholder text, and the part after it is the id that a reply is sent to.
' ReplyEvent and RepDetial fill the Tag, the text box handlers compare against its prompt, and
' PictureBox3_Click sends the reply. Whether Panel_Detial is visible decides which list gets
' refreshed after a reply is sent or cancelled.
Imports System.Windows.Forms
Public Class MyDiscussNewMsg
    ''' <summary>
    ''' Resets the control to the list view: the detail panel and reply panel are hidden, and only
    ''' the main return button is shown.
    ''' </summary>
    Public Sub AddDate(ByVal list As List(Of MyDiscussNewMessage))
        Panel_Detial.Visible = False
        PictureBox2.Visible = True
        MyDiscussNewPostList1.AddDate(list, "0", Nothing)
        Panel_MainFormReply.Visible = False
        Me.PanelNoScrollOnFocus1.Focus()
    End Sub
    Public Event ClickDetialEvent()
    Public Event CancleDetialEvent()
    Private newMsg As New MyDiscussNewMessage
    ''' <summary>
    ''' Raises ClickDetialEvent before the detail panel is filled, so listeners react before the
    ''' server call to GetPostDetial runs.
    ''' </summary>
    Public Sub DetialEvent(ByVal postId As String) Handles MyDiscussNewPostList1.DetialEvent
        RaiseEvent ClickDetialEvent()
        Me.Panel_Detial.Location = New Point(0, 0)
        Me.Panel_Detial.Visible = True
        MyDetialList.AddRange(MssvcClient.GetPostDetial(postId), 3, "")
        Panel_MainFormReply.Visible = False
    End Sub
    ''' <summary>
    ''' Prepares a reply to a comment from the main list. For example, ReplyUserNickName "N" and
    ''' ReplyCommentId "42" give Tag "回复N：|42" and visible text "回复N：". Any exception is swallowed,
    ''' so a failure leaves the panel in whatever state it reached.
    ''' </summary>
    Public Sub ReplyEvent(ByVal newMsg As MyDiscussNewMessage) Handles MyDiscussNewPostList1.ReplyEvent
        Try
            Me.TextBox1.Tag = "回复" & newMsg.ReplyUserNickName & "：" & "|" & newMsg.ReplyCommentId
            Me.TextBox1.Text = "回复" & newMsg.ReplyUserNickName & "："
            Panel_MainFormReply.Visible = True
            Panel_MainFormReply.BringToFront()
            ' The grey colour marks the text as placeholder, and the send button stays disabled
            ' until TextBox1_KeyUp sees real input.
            TextBox1.ForeColor = Color.FromArgb(153, 153, 153)
            PictureBox2.Visible = False
            PictureBox3.Image = My.Resources.send_unable
            PictureBox3.Enabled = False
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs)
        Me.Panel_Detial.Visible = False
    End Sub
    Public Event CancleEvent()
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        RaiseEvent CancleEvent()
    End Sub

    Private Sub PictureBox2_Click(sender As Object, e As EventArgs) Handles PictureBox2.Click
        RaiseEvent CancleEvent()
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        RaiseEvent CancleDetialEvent()
        Me.Panel_Detial.Visible = False
        Me.PictureBox2.Visible = True
        MyDiscussNewPostList1.ReInvalidate()
        MyDetialList.RePaint()
    End Sub
    Public Sub HideDetialNavigation()
        RaiseEvent CancleDetialEvent()
        Me.Panel_Detial.Visible = False
    End Sub
    Public Sub ReNewMsgList()
        MyDiscussNewPostList1.ReInvalidate()
        MyDetialList.RePaint()
    End Sub
    ''' <summary>
    ''' Raises both cancel events in order: detail first, then the whole view.
    ''' </summary>
    Public Sub HideNewMsg()
        RaiseEvent CancleDetialEvent()
        Me.Panel_Detial.Visible = False
        RaiseEvent CancleEvent()
    End Sub

    ''' <summary>
    ''' This one instance is reused for every send, so each reply overwrites the fields set by the
    ''' previous one.
    ''' </summary>
    Dim forum As New BookForum

    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        ' Rejects both empty input and unchanged placeholder text. Or evaluates both sides, so the
        ' Tag is split even when the text is empty.
        If TextBox1.Text.Trim = "" Or TextBox1.Text.Trim() = TextBox1.Tag.Split("|")(0) Then
            MessageBox.Show("请输入要回复的内容！")
            Exit Sub
        End If
        ' The part after the bar, for example "42" in "回复N：|42", becomes the reply target.
        forum.ReplyToId = TextBox1.Tag.Split("|")(1)
        forum.BookId = MainFormBeautiful.MydiscussBookId
        ' Windows line breaks are turned into bare line feeds before saving.
        forum.Content = TextBox1.Text.Trim().Replace(vbNewLine, vbLf)
        Dim list As DiscussList = MssvcClient.SaveForum(forum)

        ' A Nothing result from SaveForum is treated as a failed save. The reply panel is closed
        ' and both return buttons come back.
        If list Is Nothing Then
            Me.Panel_MainFormReply.Visible = False
            Me.PictureBox2.Visible = True
            Me.PictureBox1.Visible = True
            MessageBox.Show("回复失败，请稍后重试。", "提示")
            Exit Sub
        Else
            Try
                Me.Panel_MainFormReply.Visible = False
                Me.PictureBox2.Visible = True
                PictureBox1.Visible = True
                ' Reloads the detail list for the post that the server reports as replied to, even
                ' when the detail panel is hidden.
                MyDetialList.AddRange(MssvcClient.GetPostDetial(list.ReplyPostId), 3, "")
                ' When the reply came from the main list, the saved item gets the raw typed text
                ' and is added to the list in mode "1".
                If Me.Panel_Detial.Visible = False Then
                    list.Content = TextBox1.Text
                    MyDiscussNewPostList1.AddDate(Nothing, "1", list)
                End If
            Catch ex As Exception
                Me.Panel_MainFormReply.Visible = False
                Me.PictureBox2.Visible = True
                Me.PictureBox1.Visible = True
            End Try
            End If
    End Sub

    ''' <summary>
    ''' Cancels the reply. The main list is repainted only when the detail view is not showing.
    ''' </summary>
    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Me.Panel_MainFormReply.Visible = False
        Me.PictureBox2.Visible = True
        PictureBox1.Visible = True
        If Me.Panel_Detial.Visible = False Then
            MyDiscussNewPostList1.ReInvalidate()
        End If
    End Sub
    ''' <summary>
    ''' str already has the "prompt|targetId" form, so it is stored in the Tag whole. PictureBox1 is
    ''' hidden while the reply panel is open.
    ''' </summary>
    Public Sub RepDetial(ByVal str As String) Handles MyDetialList.ReplyPostForDetial
        Me.Panel_MainFormReply.Visible = True
        Me.Panel_MainFormReply.BringToFront()
        TextBox1.Text = str.Split("|")(0)
        TextBox1.Tag = str
        TextBox1.ForeColor = Color.FromArgb(153, 153, 153)
        PictureBox3.Image = My.Resources.send_unable
        PictureBox3.Enabled = False
        PictureBox1.Visible = False


    End Sub
    ''' <summary>
    ''' Clears the placeholder on focus so typing starts in an empty black box. TextBox1_MouseDown
    ''' does the same on a click.
    ''' </summary>
    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter
        If TextBox1.Text = TextBox1.Tag.Split("|")(0) Then
            TextBox1.Text = ""
            TextBox1.ForeColor = Color.Black

        End If
    End Sub

    ''' <summary>
    ''' Restores the grey placeholder when the box is left empty. Whitespace-only text is kept as
    ''' is.
    ''' </summary>
    Private Sub TextBox1_Leave(sender As Object, e As EventArgs) Handles TextBox1.Leave
        If TextBox1.Text = "" Then
            TextBox1.Text = TextBox1.Tag.Split("|")(0)
            TextBox1.ForeColor = Color.FromArgb(153, 153, 153)

        End If
    End Sub

    Private Sub PictureBox4_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox4.MouseEnter
        PictureBox4.Image = My.Resources.cancel_hover
    End Sub

    Private Sub PictureBox4_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox4.MouseLeave
        PictureBox4.Image = My.Resources.cancel
    End Sub

    Private Sub PictureBox4_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox4.MouseClick
        PictureBox4.Image = My.Resources.cancel_click
    End Sub

    Private Sub PictureBox3_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox3.MouseClick
        PictureBox3.Image = My.Resources.Send_click
    End Sub

    Private Sub PictureBox3_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox3.MouseEnter
        PictureBox3.Image = My.Resources.Send_hover
    End Sub

    Private Sub PictureBox3_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox3.MouseLeave
        PictureBox3.Image = My.Resources.Send
    End Sub

    ''' <summary>
    ''' PictureBox1 and PictureBox2 share these hover and click images, so both always change
    ''' together.
    ''' </summary>
    Private Sub PictureBox2_MouseEnter(sender As Object, e As EventArgs) Handles PictureBox2.MouseEnter, PictureBox1.MouseEnter
        PictureBox2.Image = My.Resources.Return_hover
        PictureBox1.Image = My.Resources.Return_hover
    End Sub

    Private Sub PictureBox2_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox2.MouseLeave, PictureBox1.MouseLeave
        PictureBox2.Image = My.Resources.Returnbtn
        PictureBox1.Image = My.Resources.Returnbtn
    End Sub

    Private Sub PictureBox2_MouseClick(sender As Object, e As MouseEventArgs) Handles PictureBox2.MouseClick, PictureBox1.MouseClick
        PictureBox2.Image = My.Resources.Return_click
        PictureBox1.Image = My.Resources.Return_click
    End Sub

    Private Sub TextBox1_MouseDown(sender As Object, e As MouseEventArgs) Handles TextBox1.MouseDown
        If TextBox1.Text = TextBox1.Tag.Split("|")(0) Then
            TextBox1.Text = ""
            TextBox1.ForeColor = Color.Black

        End If
    End Sub

    ''' <summary>
    ''' Enables send only when the trimmed text is non-empty and differs from the prompt, using the
    ''' same test as PictureBox3_Click.
    ''' </summary>
    Private Sub TextBox1_KeyUp(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyUp
        If TextBox1.Text.Trim = "" Or TextBox1.Text.Trim() = TextBox1.Tag.Split("|")(0) Then
            PictureBox3.Image = My.Resources.send_unable
            PictureBox3.Enabled = False
        Else
            PictureBox3.Enabled = True
            PictureBox3.Image = My.Resources.Send
        End If

    End Sub

End Class
