' Handles the user actions on a drawn discussion list: replying, deleting, reporting and liking
' posts, opening pictures and scrolling. Clickable areas are stored as rectangles in positionXY
' and imgPositionXY, mapped to a "label|id" string or an image id, and DiscussPanel_MouseUp tests
' the mouse point against them. Link labels reach the same reply and delete actions through
' LinkLabel1_Click. Every change to _postRows is followed by RecalcRects over the whole list,
' setting isRePaint and invalidating DiscussPanel so the list is laid out and drawn again. Replies
' are typed in one of two overlay panels, chosen by CONTENTWIDTH, or passed to the container
' through ReplyPostForDetial; ReSavePost is raised when a panel opens and CancleReSavePost each
' time one is hidden here.
Imports System.Drawing.Drawing2D
Imports EvteLor.MssvcClient

Partial Public Class MyDiscussList
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Maps each clickable action area to a "label|id" string. Index 0 of the split is the label or
    ''' reply prompt, index 1 is the DiscussListId that the action works on.
    ''' </summary>
    Private positionXY As Dictionary(Of Rectangle, String)
    ''' <summary>
    ''' Maps each drawn picture area to the image id given to FormPicture. Picture areas are tested
    ''' before action areas on mouse up.
    ''' </summary>
    Private imgPositionXY As Dictionary(Of Rectangle, String)

    ''' <summary>
    ''' Reply overlay used when CONTENTWIDTH is 550. TextBox1 holds the text and PictureBox3 is its
    ''' send button, which starts disabled each time the panel opens.
    ''' </summary>
    Friend WithEvents Panel_MainFormReply As System.Windows.Forms.Panel
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    ''' <summary>
    ''' Reply overlay used for any other CONTENTWIDTH, with TextBox2 as input and PictureBox5 as
    ''' send button. It is moved to the bottom of the control each time it opens.
    ''' </summary>
    Friend WithEvents Panel_ReadFormReply As System.Windows.Forms.Panel
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Hover highlight. The label is found again by name in DiscussPanel.Controls, so it must be a
    ''' direct child of DiscussPanel with a unique Name.
    ''' </summary>
    Private Sub LinkLabel1_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim link As LinkLabel = DiscussPanel.Controls.Item(sender.Name)
        link.BackColor = Color.FromArgb(219, 222, 228)
    End Sub

    ''' <summary>
    ''' Restores the resting background that MouseEnter replaced.
    ''' </summary>
    Private Sub LinkLabel1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim link As LinkLabel = DiscussPanel.Controls.Item(sender.Name)
        link.BackColor = Color.FromArgb(232, 235, 240)
    End Sub
    ''' <summary>
    ''' Reply or delete through a link label whose Tag holds the ForumPostRow. Rows by other users
    ''' open a reply, and the current user's own rows are offered for deletion. Users whose
    ''' PhoneFlag is "N" get FormRelatedPhone instead and nothing else happens.
    ''' </summary>
    Private Sub LinkLabel1_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        If currentUser.PhoneFlag = "N" Then
            Dim frp As New FormRelatedPhone
            frp.ShowDialog()
            frp.Dispose()
            Exit Sub
        End If
        Dim link As LinkLabel = DiscussPanel.Controls.Item(sender.Name)
        ' Kept in the postRow field so the reply prompt and id below come from the clicked row.
        postRow = sender.tag
        If postRow.PostData.Creater <> currentUser.NickName Then
            ' Both branches build the same prompt, "回复 <creator>：", and Tag
            ' "prompt|DiscussListId". They differ only in which overlay panel receives it, or, in
            ' detail-form mode, in handing the string to the container.
            If Me.CONTENTWIDTH = 550 Then
                If isDetialForm = True Then
                    RaiseEvent ReplyPostForDetial("回复 " + postRow.PostData.Creater + "：|" + postRow.PostData.DiscussListId)
                Else
                    RaiseEvent ReSavePost()
                    Panel_MainFormReply.Visible = True
                    Panel_MainFormReply.BringToFront()
                    ' The prompt doubles as greyed placeholder text. The Enter and Leave handlers
                    ' compare the text with Tag's part before "|" to clear or restore it.
                    TextBox1.Text = "回复 " + postRow.PostData.Creater + "："
                    TextBox1.Tag = "回复 " + postRow.PostData.Creater + "：|" + postRow.PostData.DiscussListId
                    TextBox1.ForeColor = Color.FromArgb(153, 153, 153)
                    PictureBox3.Image = My.Resources.Resources.send_unable
                    PictureBox3.Enabled = False
                    RePaint()
                End If
            Else
                If isDetialForm = True Then
                    RaiseEvent ReplyPostForDetial("回复 " + postRow.PostData.Creater + "：|" + postRow.PostData.DiscussListId)
                Else
                    RaiseEvent ReSavePost()
                    ' Placed 134 pixels above the control's bottom edge. The reply path in MouseUp
                    ' uses 154 instead.
                    Panel_ReadFormReply.Location = New Point(0, Me.Height - 134)
                    Panel_ReadFormReply.Visible = True
                    Panel_ReadFormReply.BringToFront()
                    TextBox2.Text = "回复 " + postRow.PostData.Creater + "："
                    TextBox2.Tag = "回复 " + postRow.PostData.Creater + "：|" + postRow.PostData.DiscussListId
                    TextBox2.ForeColor = Color.FromArgb(153, 153, 153)
                    PictureBox5.Image = My.Resources.Resources.send_unable
                    PictureBox5.Enabled = False
                    RePaint()
                End If
            End If
        Else
            ' Rows with Level "0" are never deleted from here. Only the current user's other rows
            ' reach the confirmation.
            If postRow.PostData.Level = "0" Then
                Exit Sub
            End If
            If MessageBox.Show("确定删除这条回复吗？", "提示", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                If DelPost(postRow.PostData.DiscussListId) Then
                    ' Removes only the first row with the deleted id and returns at once, so the
                    ' loop never runs past the removed index. Unlike MouseUp's delete, following
                    ' replies are kept.
                    For i As Integer = 0 To _postRows.Count - 1
                        If _postRows.Item(i).PostData IsNot Nothing Then
                            If _postRows.Item(i).PostData.DiscussListId = postRow.PostData.DiscussListId Then
                                _postRows.RemoveAt(i)
                                RecalcRects(0, _postRows.Count - 1)
                                isRePaint = True
                                DiscussPanel.Invalidate()
                                Exit Sub
                            End If
                        End If
                    Next
                End If
            End If
        End If
    End Sub

    Public Event CommentEvent()
    ''' <summary>
    ''' Scrolls 20 units per wheel notch and clamps at the scroll bar's limits. Example with Minimum
    ''' 0: Value 30 becomes 10, while Value 15 or 20 fails the strict test and jumps straight to 0.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        If e.Delta > 0 Then
            If MyVScrollBar.Minimum < MyVScrollBar.Value - 20 Then
                MyVScrollBar.Value -= 20
            Else
                MyVScrollBar.Value = MyVScrollBar.Minimum
            End If
        ElseIf e.Delta < 0 Then

            If MyVScrollBar.Maximum > MyVScrollBar.Value + 20 Then
                MyVScrollBar.Value += 20
            Else
                MyVScrollBar.Value = MyVScrollBar.Maximum
            End If
        End If
        MyBase.OnMouseWheel(e)
    End Sub

    ''' <summary>
    ''' Picture areas win over action areas. After an action area is handled the loop goes on to the
    ''' remaining areas unless a branch exits. The action checks are separate Ifs tested with
    ''' Contains, so a label matching more than one marker runs each matching branch.
    ''' </summary>
    Private Sub DiscussPanel_MouseUp(sender As Object, e As MouseEventArgs) Handles DiscussPanel.MouseUp
        For Each rect As Rectangle In imgPositionXY.Keys
            If rect.Contains(e.X, e.Y) Then
                ' If setting imgId or showing the dialog throws, the form is closed and the search
                ' goes on through the other picture areas.
                Dim formp As New FormPicture
                Try
                    formp.imgId = imgPositionXY.Item(rect)
                    formp.ShowDialog()
                    Exit Sub
                Catch ex As Exception
                    formp.Close()
                End Try
            End If
        Next
        For Each rect As Rectangle In positionXY.Keys
            If rect.Contains(e.X, e.Y) Then
                ' Deletion removes the post row and then the rows right after it whose ReplyPostId
                ' is the deleted id. It stops at the first row with no PostData or with another
                ' ReplyPostId.
                If positionXY.Item(rect).Contains("删除") Then
                    If MessageBox.Show("确认删除吗？", "提示", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                        If DelPost(positionXY.Item(rect).Split("|")(1)) Then
                            Dim l As Integer = _postRows.Count - 1
                            For i As Integer = 0 To _postRows.Count - 1
                                If _postRows.Item(i).PostData IsNot Nothing Then
                                    If _postRows.Item(i).PostData.DiscussListId = positionXY.Item(rect).Split("|")(1) Then
                                        _postRows.RemoveAt(i)
                                        ' Any exception during the cascade is swallowed so the
                                        ' layout refresh below still runs.
                                        Try
                                            For m As Integer = i To _postRows.Count - 1
                                                If _postRows.Item(m).PostData Is Nothing Then
                                                    Exit For
                                                Else
                                                    ' After RemoveAt the next row shifts into index m,
                                                    ' so m is stepped back to test that index again.
                                                    If _postRows.Item(m).PostData.ReplyPostId = positionXY.Item(rect).Split("|")(1) Then
                                                        _postRows.RemoveAt(m)
                                                        m = m - 1
                                                    Else
                                                        Exit For
                                                    End If
                                                End If
                                            Next
                                        Catch ex As Exception
                                        End Try
                                        RecalcRects(0, _postRows.Count - 1)
                                        isRePaint = True
                                        DiscussPanel.Invalidate()
                                        Exit Sub
                                    End If
                                End If
                            Next
                        End If
                    End If
                End If
                ' Opens the report dialog for the id after "|", and the dialog sets the post id
                ' itself.
                If positionXY.Item(rect).Contains("举报") Then
                    Dim r As New FormReport
                    r.postId = positionXY.Item(rect).Split("|")(1)
                    r.ShowDialog()
                End If

                '点赞
                If positionXY.Item(rect).Contains("赞") Then
                    ' HaveLike returns the new like count. The matching row is marked liked with
                    ' that count and redrawn without relayout, since row heights do not change.
                    Dim m = HaveLike(positionXY.Item(rect).Split("|")(1))
                    For i As Integer = 0 To _postRows.Count - 1
                        If _postRows.Item(i).PostData IsNot Nothing Then
                            If _postRows.Item(i).PostData.DiscussListId = positionXY.Item(rect).Split("|")(1) Then
                                _postRows.Item(i).PostData.HaveLike = "True"
                                _postRows.Item(i).PostData.LikeCount = m
                                isRePaint = True
                                DiscussPanel.Invalidate()
                                Exit Sub
                            End If
                        End If
                    Next
                End If

                '回复 
                If positionXY.Item(rect).Contains("回复 ") Then
                    If currentUser.PhoneFlag = "N" Then
                        Dim frp As New FormRelatedPhone
                        frp.ShowDialog()
                        frp.Dispose()
                        Exit Sub
                    Else
                        If Me.CONTENTWIDTH = 550 Then
                            If isDetialForm = True Then
                                RaiseEvent ReplyPostForDetial(positionXY.Item(rect))
                            Else
                                Panel_MainFormReply.Visible = True
                                RaiseEvent ReSavePost()
                                Panel_MainFormReply.BringToFront()
                                TextBox1.Text = positionXY.Item(rect).Split("|")(0)
                                TextBox1.Tag = positionXY.Item(rect)
                                TextBox1.ForeColor = Color.FromArgb(153, 153, 153)
                                PictureBox3.Image = My.Resources.Resources.send_unable
                                PictureBox3.Enabled = False
                                RePaint()
                            End If
                        Else
                            If isDetialForm = True Then
                                RaiseEvent ReplyPostForDetial(positionXY.Item(rect))
                            Else
                                Panel_ReadFormReply.Location = New Point(0, Me.Height - 154)
                                RaiseEvent ReSavePost()
                                Panel_ReadFormReply.Visible = True
                                Panel_ReadFormReply.BringToFront()
                                TextBox2.Text = positionXY.Item(rect).Split("|")(0)
                                TextBox2.Tag = positionXY.Item(rect)
                                PictureBox5.Image = My.Resources.Resources.send_unable
                                PictureBox5.Enabled = False
                                TextBox2.ForeColor = Color.FromArgb(153, 153, 153)
                                RePaint()
                            End If
                        End If

                    End If
                End If

            End If

        Next
    End Sub

    ''' <summary>
    ''' Carries the "prompt|id" reply string to a container in detail-form mode, in place of opening
    ''' a local panel.
    ''' </summary>
    Public Event ReplyPostForDetial(str As String)

    ''' <summary>
    ''' Cancels the main-form reply: hides the panel, signals CancleReSavePost and repaints.
    ''' </summary>
    Private Sub PictureBox4_Click(sender As Object, e As EventArgs) Handles PictureBox4.Click
        Panel_MainFormReply.Visible = False
        RaiseEvent CancleReSavePost()
        RePaint()
    End Sub

    ''' <summary>
    ''' Sends the reply typed in the main-form panel. Text that is empty or still equal to the
    ''' placeholder prompt is refused. The target id is taken from Tag after "|". Line breaks are
    ''' sent as LF only.
    ''' </summary>
    Private Sub PictureBox3_Click(sender As Object, e As EventArgs) Handles PictureBox3.Click
        If TextBox1.Text.Trim() = "" Or TextBox1.Text.Trim() = TextBox1.Tag.Split("|")(0) Then
            MessageBox.Show("请输入要回复的内容！", "提示")
            Exit Sub
        End If
        forum.ReplyToId = TextBox1.Tag.ToString.Split("|")(1)
        forum.BookId = bookId
        forum.Content = TextBox1.Text.Trim().Replace(vbCrLf, vbLf)
        ' SaveForum returns the saved DiscussList, or Nothing on failure. On failure the panel
        ' closes and the list is redrawn without changes.
        Dim disList As DiscussList = SaveForum(forum)
        If disList Is Nothing Then
            MessageBox.Show("回复失败，请稍后重试。", "提示")
            Panel_MainFormReply.Visible = False
            isRePaint = True
            DiscussPanel.Invalidate()
            RaiseEvent CancleReSavePost()
            Exit Sub
        Else
            Try
                ' The local row shows the current nickname and the untrimmed text as typed, not
                ' the content as sent.
                disList.Creater = currentUser.NickName

                Dim m As New ForumPostRow
                m.PostData = disList
                m.PostData.Content = TextBox1.Text
                ' ReplyCommentId "0" marks a reply straight to a post. It goes after the post's
                ' run of replies. Example: rows [P, r1, r2, Q] with r1 and r2 replying to P give
                ' n=3 and insert at 3, before Q.
                If disList.ReplyCommentId = "0" Then
                    For i As Integer = 0 To _postRows.Count - 1
                        If i < _postRows.Count - 1 Then
                            If _postRows.Item(i).PostData IsNot Nothing Then
                                If _postRows.Item(i).PostData.DiscussListId = disList.ReplyPostId Then
                                    For n As Integer = i + 1 To _postRows.Count
                                        ' This reads PostData without a null check. If every row
                                        ' after the post belongs to the same post, the reply goes
                                        ' at the end of the list.
                                        If n = _postRows.Count OrElse _postRows.Item(n).PostData.ReplyPostId <> disList.ReplyPostId Then
                                            _postRows.Insert(n, m)
                                            RaiseEvent CancleReSavePost()
                                            Panel_MainFormReply.Visible = False
                                            RecalcRects(0, _postRows.Count - 1)
                                            isRePaint = True
                                            DiscussPanel.Invalidate()
                                            Exit Sub
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            ' The post is the last row, so the reply is appended after it.
                            If _postRows.Item(i).PostData IsNot Nothing Then
                                If _postRows.Item(i).PostData.DiscussListId = disList.ReplyPostId Then
                                    _postRows.Insert(i + 1, m)
                                    RaiseEvent CancleReSavePost()
                                    Panel_MainFormReply.Visible = False
                                    RecalcRects(0, _postRows.Count - 1)
                                    isRePaint = True
                                    DiscussPanel.Invalidate()
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                Else
                    ' A reply to a comment goes directly after that comment's row, ahead of any
                    ' earlier replies to it.
                    For i As Integer = 0 To _postRows.Count - 1
                        If _postRows.Item(i).PostData IsNot Nothing Then
                            If _postRows.Item(i).PostData.DiscussListId = disList.ReplyCommentId Then
                                _postRows.Insert(i + 1, m)
                                Panel_MainFormReply.Visible = False
                                RaiseEvent CancleReSavePost()
                                RecalcRects(0, _postRows.Count - 1)
                                isRePaint = True
                                DiscussPanel.Invalidate()
                                Exit Sub
                            End If
                        End If
                    Next
                End If
                ' No row matched the target. The panel closes, but the new reply is not added to
                ' the list.
                Panel_MainFormReply.Visible = False
                RaiseEvent CancleReSavePost()
            Catch ex As Exception
                Panel_MainFormReply.Visible = False
                isRePaint = True
                DiscussPanel.Invalidate()
                RaiseEvent CancleReSavePost()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Reused for each send. ReplyToId, BookId and Content are overwritten before every SaveForum
    ''' call.
    ''' </summary>
    Private forum As BookForum
    Public Event HaveNewMsgEvent(list As List(Of MyDiscussNewMessage))

    Dim newMsg As List(Of MyDiscussNewMessage)
    ''' <summary>
    ''' Fetches new messages for the current book, stores them in newMsg, hides the text panel and
    ''' passes the list to listeners.
    ''' </summary>
    Private Sub PicBox_NewMsg_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles But_NewMsg.Click
        newMsg = GetNewMessage(bookId)
        HideTextPanel()
        RaiseEvent HaveNewMsgEvent(newMsg)
    End Sub

    ''' <summary>
    ''' Cancels the read-form reply, mirroring PictureBox4_Click.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Panel_ReadFormReply.Visible = False
        RaiseEvent CancleReSavePost()
        RePaint()
    End Sub

    ''' <summary>
    ''' Same send flow as PictureBox3_Click, using TextBox2 and Panel_ReadFormReply.
    ''' </summary>
    Private Sub PictureBox5_Click(sender As Object, e As EventArgs) Handles PictureBox5.Click
        If TextBox2.Text.Trim() = "" Or TextBox2.Text.Trim() = TextBox2.Tag.Split("|")(0) Then
            MessageBox.Show("请输入要回复的内容！", "提示")
            Exit Sub
        End If
        forum.ReplyToId = TextBox2.Tag.ToString.Split("|")(1)
        forum.BookId = bookId
        forum.Content = TextBox2.Text.Trim().Replace(vbCrLf, vbLf)
        Dim disList As DiscussList = SaveForum(forum)
        If disList Is Nothing Then
            MessageBox.Show("回复失败，请稍后重试。", "提示")
            Panel_ReadFormReply.Visible = False
            isRePaint = True
            DiscussPanel.Invalidate()
            RaiseEvent CancleReSavePost()
            Exit Sub

        Else
            Try
                disList.Creater = currentUser.NickName
                Dim m As New ForumPostRow
                m.PostData = disList
                m.PostData.Content = TextBox2.Text
                ' ReplyCommentId "0": insert after the post's run of replies, otherwise directly
                ' after the comment replied to.
                If disList.ReplyCommentId = "0" Then
                    For i As Integer = 0 To _postRows.Count - 1
                        ' As in PictureBox3_Click: after the post's run of replies, or after the
                        ' post when it is the last row.
                        If i < _postRows.Count - 1 Then
                            If _postRows.Item(i).PostData IsNot Nothing Then
                                If _postRows.Item(i).PostData.DiscussListId = disList.ReplyPostId Then
                                    For n As Integer = i + 1 To _postRows.Count
                                        If n = _postRows.Count OrElse _postRows.Item(n).PostData.ReplyPostId <> disList.ReplyPostId Then
                                            _postRows.Insert(n, m)
                                            RaiseEvent CancleReSavePost()
                                            Panel_ReadFormReply.Visible = False
                                            RecalcRects(0, _postRows.Count - 1)
                                            isRePaint = True
                                            DiscussPanel.Invalidate()
                                            Exit Sub
                                        End If
                                    Next
                                End If
                            End If
                        Else
                            If _postRows.Item(i).PostData IsNot Nothing Then
                                If _postRows.Item(i).PostData.DiscussListId = disList.ReplyPostId Then
                                    _postRows.Insert(i + 1, m)
                                    RaiseEvent CancleReSavePost()
                                    Panel_ReadFormReply.Visible = False
                                    RecalcRects(0, _postRows.Count - 1)
                                    isRePaint = True
                                    DiscussPanel.Invalidate()
                                    Exit Sub
                                End If
                            End If
                        End If
                    Next
                Else
                    For i As Integer = 0 To _postRows.Count - 1
                        If _postRows.Item(i).PostData IsNot Nothing Then
                            If _postRows.Item(i).PostData.DiscussListId = disList.ReplyCommentId Then
                                _postRows.Insert(i + 1, m)
                                RaiseEvent CancleReSavePost()
                                Panel_ReadFormReply.Visible = False
                                RecalcRects(0, _postRows.Count - 1)
                                isRePaint = True
                                DiscussPanel.Invalidate()
                                Exit Sub
                            End If
                        End If
                    Next
                End If
                Panel_ReadFormReply.Visible = False
                RaiseEvent CancleReSavePost()
            Catch ex As Exception
                Panel_ReadFormReply.Visible = False
                isRePaint = True
                DiscussPanel.Invalidate()
                RaiseEvent CancleReSavePost()
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Builds a closed rounded-rectangle path from four quarter arcs, clockwise from the top-left
    ''' corner. Example: rect (0,0,100,40), radius 8 is shifted to (-1,-1). Arc boxes are 7x7 at x
    ''' -1 or 91 and y -1 or 31.
    ''' </summary>
    Private Function GetRoundedRect(ByVal rect As Rectangle, ByVal radius As Integer) As GraphicsPath
        rect.Offset(-1, -1)

        ' prepare the rounding
        Dim cornerSize As Size = New Size(radius - 1, radius - 1)
        Dim area As New Rectangle(rect.Location, cornerSize)
        Dim path As New GraphicsPath()
        ' top left arc  
        path.AddArc(area, 180, 90)
        ' top right arc  
        area.X = rect.Right - radius
        path.AddArc(area, 270, 90)
        ' bottom right arc 
        area.Y = rect.Bottom - radius
        path.AddArc(area, 0, 90)
        ' bottom left arc 
        area.X = rect.Left
        path.AddArc(area, 90, 90)
        path.CloseFigure()
        Return path
    End Function

    ''' <summary>
    ''' Row last chosen through a link label. Only LinkLabel1_Click sets and reads it here.
    ''' </summary>
    Private postRow As ForumPostRow

    ''' <summary>
    ''' Restores the greyed prompt when the box is left empty, so the send check sees the
    ''' placeholder again.
    ''' </summary>
    Private Sub TextBox2_Leave(sender As Object, e As EventArgs) Handles TextBox2.Leave
        If TextBox2.Text = "" Then
            TextBox2.Text = TextBox2.Tag.Split("|")(0)
            TextBox2.ForeColor = Color.FromArgb(153, 153, 153)
        End If
    End Sub

    ''' <summary>
    ''' Clears the placeholder on focus so typing starts on an empty box in black.
    ''' </summary>
    Private Sub TextBox2_Enter(sender As Object, e As EventArgs) Handles TextBox2.Enter
        If TextBox2.Text = TextBox2.Tag.Split("|")(0) Then
            TextBox2.Text = ""
            TextBox2.ForeColor = Color.Black
        End If
    End Sub

    ''' <summary>
    ''' Same placeholder clearing for the main-form reply box.
    ''' </summary>
    Private Sub TextBox1_Enter(sender As Object, e As EventArgs) Handles TextBox1.Enter
        If TextBox1.Text = TextBox1.Tag.Split("|")(0) Then
            TextBox1.Text = ""
            TextBox1.ForeColor = Color.Black
        End If
    End Sub
End Class
