''' <summary>
''' Draws a scrollable list of discussion posts and their replies onto Panel_PostList. Post rows are
''' drawn as text, and reply rows use a pool of LinkLabel controls. AddDate either loads a full list
''' or inserts one reply; RecalcRects then lays every row out top to bottom into BoundingRect and
''' sets the VSBar range. The Paint handler draws only the rows that overlap the scrolled window and
''' records hit rectangles for the "回复" and "详情" texts, which MouseUp turns into ReplyEvent and
''' DetialEvent. Setting isRePaint before each Invalidate makes the next paint reset the label pool,
''' and clicking a reply label offers to delete it through MssvcClient.DelPost and then lays out the
''' remaining rows again.
''' </summary>
Public Class MyDiscussNewPostList

    Private Sub MyDiscussNewPostList_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim f As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        For i As Integer = 1 To 39
            ' Labels are looked up by name and kept in name order, so paint can hand them out to
            ' reply rows by index.
            Panel_PostList.Controls("LinkLabel" + i.ToString).Font = f
            itemsLabel.Add(CType(Panel_PostList.Controls("LinkLabel" + i.ToString), LinkLabel))
        Next
        isRePaint = True
    End Sub
    ''' <summary>
    ''' Rows in display order, each post row followed by its replies. BoundingRect holds each row's
    ''' laid-out Top and Height in scroll coordinates; X and Width stay 0.
    ''' </summary>
    Private _postRows As New List(Of ForumPostRow)()
    ''' <summary>
    ''' Bottom of the last row plus a 20 px margin, compared with the control height to size the
    ''' scroll range.
    ''' </summary>
    Private _totalHeight As Long = 0
    Private listData As List(Of MyDiscussNewMessage) = New List(Of MyDiscussNewMessage)()
    ''' <summary>
    ''' Hit rectangles of each drawn "回复" text mapped to its post, in panel coordinates for the
    ''' scroll position of the last paint.
    ''' </summary>
    Private dicRePostion As New Dictionary(Of Rectangle, MyDiscussNewMessage)
    ''' <summary>
    ''' Hit rectangles of each drawn "详情" text mapped to that post's PostId, with the same
    ''' coordinates and lifetime as dicRePostion.
    ''' </summary>
    Private dicDetialPostion As New Dictionary(Of Rectangle, String)
    ''' <summary>
    ''' When True, the next paint focuses the panel and hides, untags and unhooks every label before
    ''' drawing; paint sets it back to False at the end of a full pass.
    ''' </summary>
    Private isRePaint As Boolean = False '重绘
    Private itemsLabel As New List(Of LinkLabel)
    ''' <summary>
    ''' Width in pixels of reply text. Measuring in RecalcRects and drawing in paint both use it, so
    ''' their heights agree.
    ''' </summary>
    Private CONTENTWIDTH = 600 + 5
    ''' <summary>
    ''' First and last row index drawn by the latest paint; the locals in AddDate and the parameters
    ''' of RecalcRects with the same names shadow these fields.
    ''' </summary>
    Private fromIndex As Integer = 0
    Private toIndex As Integer = 0
    ''' <summary>
    ''' 添加数据
    ''' </summary>
    ''' <param name="list"></param>
    ''' <param name="type">主类型0:新增多个 1:新增单个</param>
    ''' <param name="d">当主类型为单个时 所需的DiscussList 属性值</param>
    ''' <remarks></remarks>
    Public Sub AddDate(ByVal list As List(Of MyDiscussNewMessage), ByVal type As String, d As DiscussList)


        ' Type "0" replaces every row with one post row per message and ignores d, and a null or
        ' empty list leaves the current rows untouched. Type "1" builds a reply row from d. Any
        ' other type, or "1" with d Nothing, does nothing.
        If list Is Nothing AndAlso type = "0" Then
            Return
        ElseIf type = "0" Then
            If list.Count = 0 Then
                Return
            End If
            _postRows.Clear()
            Dim fromIndex As Integer
            Dim ff As ForumPostRow = New ForumPostRow()

            fromIndex = 0
            For Each row In list
                ff = New ForumPostRow()
                ff.PostData = row
                _postRows.Add(ff)
            Next
            ' The whole new list is laid out from index 0.
            RecalcRects(fromIndex, list.Count - 1)

            isRePaint = True
            Panel_PostList.Invalidate()
        ElseIf type = "1" AndAlso d IsNot Nothing Then
            '回复
            Dim ff As ForumPostRow = New ForumPostRow()
            Dim fromIndex As Integer
            Dim dd As MyDiscussNewMessage
            fromIndex = 0
            dd = New MyDiscussNewMessage
            ff = New ForumPostRow()
            ff.PostData = dd
            ' The reply's data object is new and carries only Id, taken from DiscussListId, and
            ' ReplyCommentId; its text goes in Content.
            ff.IsRePost = True
            ff.Content = d.Content
            ff.PostData.Id = d.DiscussListId
            ff.PostData.ReplyCommentId = d.ReplyCommentId
            ' The reply goes after the run of rows that begins at the first row sharing its
            ' ReplyCommentId. With ids A, A, B and a new A, jj stops at index 2 and inserts before
            ' B; with B, A, A it reaches the last index and appends. If no row shares the id,
            ' nothing is added, but layout and repaint still run.
            For ii = 0 To _postRows.Count - 1
                If _postRows.Item(ii).PostData.ReplyCommentId = ff.PostData.ReplyCommentId Then
                    For jj As Integer = ii To _postRows.Count - 1
                        If _postRows.Item(jj).PostData.ReplyCommentId <> ff.PostData.ReplyCommentId Then
                            _postRows.Insert(jj, ff) '插入数据
                            ' Leaves both loops at once after the insert.
                            GoTo 000
                        End If
                        ' This is reached only when every row from ii to the end shares the id.
                        ' The For bound was evaluated before Add, so the loop ends right after.
                        If jj = _postRows.Count - 1 Then
                            _postRows.Add(ff) '添加数据
                        End If
                    Next
                    Exit For
                End If
            Next
000:

            ' Layout restarts at 0 because an insert shifts the Top of every later row.
            RecalcRects(fromIndex, _postRows.Count - 1)

            isRePaint = True
            Panel_PostList.Invalidate()
        End If

    End Sub
    ''' <summary>
    ''' 重新绘制
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ReInvalidate()
        ' Lets callers force a repaint that also resets the label pool.
        isRePaint = True
        Panel_PostList.Invalidate()
    End Sub
    ''' <summary>
    ''' Lays rows fromIndex to toIndex out top to bottom, each Top taken from the previous row's
    ''' Bottom, so rows before fromIndex must already be laid out; then sizes VSBar from the last
    ''' row in the list. These heights must match the y advances in Panel_PostList_Paint, or labels
    ''' and hit rectangles drift from their rows. A negative toIndex returns before the scroll range
    ''' is touched.
    ''' </summary>
    Public Sub RecalcRects(ByVal fromIndex As Integer, ByVal toIndex As Integer)
        If toIndex < 0 Then
            Return
        End If
        Dim row As ForumPostRow = Nothing
        Dim height As Long = 0
        ' The Graphics is used to measure text with the same font, width and format as paint; the
        ' Clear also fills the control's surface with BackColor.
        Dim g As Graphics = Me.CreateGraphics()
        g.Clear(Me.BackColor)
        g.PageUnit = GraphicsUnit.Pixel
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
        Dim f As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim stringFormat As New StringFormat()
        stringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        stringFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim contentString As String
        Dim textSize As SizeF

        For i As Integer = fromIndex To toIndex
            height = 0
            row = _postRows(i)
            If row.IsRePost = True Then
                ' A reply row takes the nickname of the nearest post row above it, so a reply row can
                ' never be first in the list.
                contentString = GM.currentUser.NickName + "回复" + PrecedingPostNickName(i) + "：" + row.Content

                textSize = g.MeasureString(contentString, f, CONTENTWIDTH, stringFormat)

                ' Adds 1.5 px per 18 px of measured height. For example, one line measured at 18
                ' gives 19.5, which is under 25, so the row gets 20. Two lines measured at 36 give
                ' 39, then 46 after the extra 7.
                textSize.Height += (textSize.Height / 18 * 1.5)  '确定高度
                If textSize.Height < 25 Then
                    height += 20
                Else
                    textSize.Height += 7  '确定高度
                    height += textSize.Height
                End If
                ' Gap below a reply is 5 px before another reply and 11 before a post; none is
                ' added when the reply is the last row of the range.
                If i + 1 <= toIndex Then
                    If _postRows(i + 1).IsRePost = True Then
                        height += 5
                    Else
                        height += 11
                    End If
                End If
                row.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, 0, CInt(height))
            Else
                ' Post rows are a fixed 97 px when a reply follows and 100 px otherwise. This
                ' matches paint's advances of 16, 25, 28 and 20 (89 px), plus 8 or 11.
                If i + 1 <= toIndex Then
                    If _postRows(i + 1).IsRePost = True Then
                        ' Index 0 starts at Top 0; later rows chain from the row above.
                        If i <= 0 Then
                            row.BoundingRect = New Rectangle(0, 0, 0, 97)
                        Else
                            row.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, 0, 97)
                        End If
                    Else
                        If i <= 0 Then
                            row.BoundingRect = New Rectangle(0, 0, 0, 100)
                        Else
                            row.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, 0, 100)
                        End If
                    End If
                Else
                    If i <= 0 Then
                        row.BoundingRect = New Rectangle(0, 0, 0, 100)
                    Else
                        row.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, 0, 100)
                    End If
                End If
            End If

        Next

        g.Dispose()
        f.Dispose()

        ' Example: a last Bottom of 700 and a control Height of 500 give _totalHeight 720 and a
        ' scroll Maximum of 220; a total at or under 500 collapses the range to 0. Value is
        ' brought within range before Maximum changes. A changed Value raises ValueChanged, which
        ' repaints.
        _totalHeight = _postRows(_postRows.Count - 1).BoundingRect.Bottom + 20
        If _totalHeight <= Me.Height Then
            VSBar.Value = 0
            VSBar.Maximum = 0
        Else
            Dim maxScroll As Integer = CInt(_totalHeight - Me.Height)
            If VSBar.Value > maxScroll Then
                VSBar.Value = maxScroll
            End If
            VSBar.Maximum = maxScroll
        End If
    End Sub
    ''' <summary>
    ''' Walks back to the nearest post row and returns its ReplyUserNickName, the name shown after
    ''' "回复" in a reply. Returns "" when no post row precedes index, including index 0.
    ''' </summary>
    Private Function PrecedingPostNickName(ByVal index As Integer) As String
        For k As Integer = index - 1 To 0 Step -1
            If Not _postRows(k).IsRePost Then
                Return _postRows(k).PostData.ReplyUserNickName
            End If
        Next
        Return ""
    End Function
    ''' <summary>
    ''' 重绘帖子列表
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub Panel_PostList_Paint(sender As Object, e As PaintEventArgs) Handles Panel_PostList.Paint


        If (Me._postRows Is Nothing) Or (Me._postRows.Count = 0) Then
            Return
        End If

        ' Rows are drawn on every paint. Only while isRePaint is set are the labels reset first.
        ' Every caller that changes the rows sets it before Invalidate, and it is cleared at the end.
            dicRePostion.Clear()
            dicDetialPostion.Clear()
            If Me.isRePaint = True Then Me.Panel_PostList.Focus()
            MyBase.OnPaintBackground(e)

            Dim stringFormat As New StringFormat()
            stringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
            stringFormat.Trimming = StringTrimming.EllipsisCharacter
            Dim f As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim bgPen As New Pen(Color.FromArgb(232, 235, 240))
            Dim bgBrush As New SolidBrush(Color.FromArgb(232, 235, 240))
            Dim linePen As New Pen(Color.FromArgb(204, 204, 204))
            Dim grayBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
            Dim linkBrush As New SolidBrush(Color.FromArgb(39, 186, 201))


            ' On a rebuild, handlers are removed from all labels before being added again only to the
            ' labels in use. Each label in use also drops them just before they are added, so
            ' repeated repaints never stack duplicate hover handlers.
            If Me.isRePaint = True Then
                For labelIndex As Integer = 1 To 40
                    Panel_PostList.Controls("LinkLabel" + labelIndex.ToString).Visible = False
                    Panel_PostList.Controls("LinkLabel" + labelIndex.ToString).Tag = ""
                    RemoveHandler Panel_PostList.Controls("LinkLabel" + labelIndex.ToString).MouseEnter, AddressOf LinkLabel1_MouseEnter
                    RemoveHandler Panel_PostList.Controls("LinkLabel" + labelIndex.ToString).MouseLeave, AddressOf LinkLabel1_MouseLeave
                Next
            End If
            Dim j As Integer = 0

            Me.VSBar.Visible = True

            fromIndex = -1
            toIndex = -1

            Dim i As Integer
            ' scrollpos is the scroll offset in layout pixels, and screenBottom is the layout y at
            ' the bottom edge of the control.
            Dim scrollpos = VSBar.Value
            Dim screenBottom = scrollpos + Me.Height
            Dim row As ForumPostRow = Nothing

            ' fromIndex is the row spanning the top edge: with scrollpos 150 and rows at 0–100 and
            ' 100–200, it is row 1.
            For i = 0 To _postRows.Count - 1
                row = _postRows(i)

                If (row.BoundingRect.Top <= scrollpos) AndAlso (row.BoundingRect.Bottom > scrollpos) Then
                    fromIndex = i
                    Exit For
                End If
            Next
            ' toIndex is the row straddling the bottom edge; when the list ends above it, no row
            ' matches.
            For i = _postRows.Count - 1 To 0 Step -1
                row = _postRows(i)
                If row.BoundingRect.Bottom >= screenBottom Then
                    If row.BoundingRect.Top < screenBottom Then
                        toIndex = i
                        Exit For
                    End If
                End If
            Next

            If toIndex < 0 Then
                '到底了
                toIndex = _postRows.Count - 1
            End If
            ' Starting y in panel coordinates is zero or negative: in the example above, 100 - 150
            ' = -50, so row 1 is drawn with its top 50 px hidden. From here y advances by the same
            ' amounts RecalcRects used.
            Dim scrolltop_y As Integer = _postRows(fromIndex).BoundingRect.Top - scrollpos
            Dim rowGraphics = e.Graphics
            rowGraphics.Clear(Color.FromArgb(245, 245, 245))
            rowGraphics.PageUnit = GraphicsUnit.Pixel
            rowGraphics.SmoothingMode = Drawing2D.SmoothingMode.HighQuality
            ' Holds the nickname of the latest post row drawn in this pass, and the replies after
            ' it use that name. If the first visible row is a reply, the name comes from the post above it.
            Dim replyNickName As String = PrecedingPostNickName(fromIndex)
            Dim contentString As String

            For i = fromIndex To toIndex
                row = _postRows(i)
                If _postRows(i).IsRePost = True Then
                    contentString = GM.currentUser.NickName + "回复" + replyNickName + "：" + row.Content
                    ' Each visible reply takes the next label in itemsLabel, so j counts the
                    ' replies drawn in this pass.
                    Dim linkLabel As LinkLabel = itemsLabel(j)
                    RemoveHandler linkLabel.MouseEnter, AddressOf LinkLabel1_MouseEnter
                    RemoveHandler linkLabel.MouseLeave, AddressOf LinkLabel1_MouseLeave
                    AddHandler linkLabel.MouseEnter, AddressOf LinkLabel1_MouseEnter
                    AddHandler linkLabel.MouseLeave, AddressOf LinkLabel1_MouseLeave
                    linkLabel.Links.Clear()
                    linkLabel.BackColor = Color.FromArgb(232, 235, 240)
                    linkLabel.LinkColor = Color.FromArgb(39, 186, 201)
                    linkLabel.Tag = Nothing
                    Dim textSize As SizeF = rowGraphics.MeasureString(contentString, f, CONTENTWIDTH, stringFormat)
                    ' Same arithmetic as RecalcRects: a measured height under 25 gives a 20 px
                    ' row; otherwise the row is the measured height plus 7.
                    textSize.Height += (textSize.Height / 18 * 1.5)  '确定高度
                    If textSize.Height < 25 Then
                        If i + 1 <= toIndex Then
                            If _postRows(i + 1).IsRePost = False Then
                                rowGraphics.DrawRectangle(bgPen, New Rectangle(20, scrolltop_y, CONTENTWIDTH, 20))
                                rowGraphics.FillRectangle(bgBrush, 20, scrolltop_y, CONTENTWIDTH, 20)
                            Else
                                ' When another reply follows, the shaded block is 10 px taller
                                ' than the row and runs through the 5 px gap into the next reply.
                                ' That reply's fill is the same colour, so consecutive replies
                                ' show as one block.
                                rowGraphics.DrawRectangle(bgPen, New Rectangle(20, scrolltop_y, CONTENTWIDTH, 30))
                                rowGraphics.FillRectangle(bgBrush, 20, scrolltop_y, CONTENTWIDTH, 30)
                            End If
                        Else
                            rowGraphics.DrawRectangle(bgPen, New Rectangle(20, scrolltop_y, CONTENTWIDTH, 20))
                            rowGraphics.FillRectangle(bgBrush, 20, scrolltop_y, CONTENTWIDTH, 20)
                        End If

                        linkLabel.Text = contentString
                        ' The first link covers the current user's nickname. The second starts 2
                        ' characters later, past "回复", and covers the replied nickname: for a
                        ' 3-character nickname, links start at 0 and at 5.
                        linkLabel.Links.Add(0, GM.currentUser.NickName.Length)
                        ' Tag carries the reply's data for the click handler, which deletes by its
                        ' Id.
                        linkLabel.Tag = row.PostData
                        linkLabel.Links.Add(GM.currentUser.NickName.Length + 2, replyNickName.Length)
                        linkLabel.Location = New Point(20, scrolltop_y)
                        linkLabel.Width = CONTENTWIDTH
                        linkLabel.Height = 20  '该高度与文字大小一样
                        linkLabel.Visible = True
                        j += 1
                        scrolltop_y += 20
                    Else
                        textSize.Height += 7  '确定高度
                        If i + 1 <= toIndex Then
                            If _postRows(i + 1).IsRePost = False Then
                                rowGraphics.DrawRectangle(bgPen, New Rectangle(20, scrolltop_y, CONTENTWIDTH, CInt(textSize.Height)))
                                rowGraphics.FillRectangle(bgBrush, 20, scrolltop_y, CONTENTWIDTH, textSize.Height)
                            Else
                                rowGraphics.DrawRectangle(bgPen, New Rectangle(20, scrolltop_y, CONTENTWIDTH, CInt(textSize.Height + 10)))
                                rowGraphics.FillRectangle(bgBrush, 20, scrolltop_y, CONTENTWIDTH, textSize.Height + 10)
                            End If
                        Else
                            rowGraphics.DrawRectangle(bgPen, New Rectangle(20, scrolltop_y, CONTENTWIDTH, CInt(textSize.Height + 10)))
                            rowGraphics.FillRectangle(bgBrush, 20, scrolltop_y, CONTENTWIDTH, textSize.Height + 10)
                        End If

                        linkLabel.Text = contentString
                        linkLabel.Links.Add(0, GM.currentUser.NickName.Length)
                        linkLabel.Tag = row.PostData
                        linkLabel.Links.Add(GM.currentUser.NickName.Length + 2, replyNickName.Length)
                        linkLabel.Location = New Point(20, scrolltop_y)
                        linkLabel.Width = CONTENTWIDTH
                        linkLabel.Height = CInt(textSize.Height)
                        linkLabel.Visible = True
                        j += 1
                        scrolltop_y += textSize.Height
                    End If

                    ' Before a post row, or after the last row drawn, the gap is 11 px and a
                    ' separator line spans the full width from 0 to 642.
                    If i + 1 <= toIndex Then
                        If _postRows(i + 1).IsRePost = True Then
                            scrolltop_y += 5
                        Else
                            scrolltop_y += 11
                            rowGraphics.DrawLine(linePen, 0, scrolltop_y, 642, scrolltop_y)
                        End If
                    Else
                        scrolltop_y += 11
                        rowGraphics.DrawLine(linePen, 0, scrolltop_y, 642, scrolltop_y)
                    End If
                Else
                    ' Post row layout: 16 px top padding, the nickname line (25), the reply
                    ' summary (25 + 3), then the line holding the time and the actions (20).
                    scrolltop_y += 16
                    '呈现文字
                    rowGraphics.DrawString(row.PostData.Summary.Replace(vbLf, " "), f, grayBrush, New Rectangle(514, scrolltop_y - 6, 116, 60), stringFormat)
                    rowGraphics.DrawString(row.PostData.ReplyUserNickName, f, linkBrush, New Rectangle(20, scrolltop_y, 450, 20), stringFormat)
                    scrolltop_y += 25

                    ' ReplySummary keeps its line breaks, but the box is one 20 px line tall, so
                    ' text beyond it is trimmed.
                    rowGraphics.DrawString(row.PostData.ReplySummary.Replace(vbLf, vbCrLf), f, grayBrush, New Rectangle(20, scrolltop_y, 450, 20), stringFormat)

                    scrolltop_y = scrolltop_y + 25 + 3

                    rowGraphics.DrawString(row.PostData.CreateTime, f, grayBrush, New Rectangle(20, scrolltop_y, 150, 20), stringFormat)

                    rowGraphics.DrawString("回复", f, linkBrush, New Rectangle(433, scrolltop_y, 40, 20), stringFormat)
                    ' These hit rectangles are in panel coordinates for the current scroll
                    ' position and are rebuilt on every repaint. scrolltop_y only grows
                    ' within a pass, so two keys never collide.
                    dicRePostion.Add(New Rectangle(433, scrolltop_y, 40, 20), row.PostData)
                    rowGraphics.DrawString("详情", f, linkBrush, New Rectangle(514, scrolltop_y, 40, 20), stringFormat)
                    dicDetialPostion.Add(New Rectangle(514, scrolltop_y, 40, 20), row.PostData.PostId)
                    scrolltop_y += 20
                    replyNickName = row.PostData.ReplyUserNickName
                    If i + 1 <= toIndex Then
                        If _postRows(i + 1).IsRePost = True Then
                            scrolltop_y += 8
                        Else
                            scrolltop_y += 11
                            rowGraphics.DrawLine(linePen, 0, scrolltop_y, 642, scrolltop_y)
                        End If
                    Else
                        scrolltop_y += 11
                        rowGraphics.DrawLine(linePen, 0, scrolltop_y, 642, scrolltop_y)
                    End If
                End If
            Next
            f.Dispose()
            bgPen.Dispose()
            bgBrush.Dispose()
            linePen.Dispose()
            grayBrush.Dispose()
            linkBrush.Dispose()
        ' Cleared only after a full pass; the early return on an empty list leaves the flag as it
        ' was.
        isRePaint = False
    End Sub
    Public Event ReplyEvent(ByVal message As MyDiscussNewMessage)
    Public Event DetialEvent(ByVal id As String)

    ''' <summary>
    ''' Hit-tests the release point against the rectangles from the last paint. Every rectangle
    ''' containing it raises its event: ReplyEvent with the post's message, DetialEvent with its
    ''' PostId as text.
    ''' </summary>
    Private Sub Panel_PostList_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel_PostList.MouseUp
        For Each dic In dicRePostion
            Dim r As Rectangle
            r = dic.Key
            If r.Contains(e.X, e.Y) Then
                RaiseEvent ReplyEvent(dic.Value)
            End If
        Next
        For Each dic In dicDetialPostion
            Dim r As Rectangle
            r = dic.Key
            If r.Contains(e.X, e.Y) Then
                RaiseEvent DetialEvent(dic.Value.ToString)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Finds the label by the sender's name among the panel's controls and darkens its background
    ''' while hovered.
    ''' </summary>
    Private Sub LinkLabel1_MouseEnter(sender As Object, e As EventArgs)
        Dim ll As LinkLabel
        ll = Panel_PostList.Controls.Item(sender.Name)
        ll.BackColor = Color.FromArgb(219, 222, 228)
    End Sub

    ''' <summary>
    ''' Restores the reply fill colour that paint gives every reply label.
    ''' </summary>
    Private Sub LinkLabel1_MouseLeave(sender As Object, e As EventArgs)
        Dim ll As LinkLabel
        ll = Panel_PostList.Controls.Item(sender.Name)
        ll.BackColor = Color.FromArgb(232, 235, 240)
    End Sub

    ''' <summary>
    ''' Any scroll change, whether from the bar, the wheel or RecalcRects, rebuilds the labels on
    ''' the next paint, because their positions depend on the scroll offset.
    ''' </summary>
    Private Sub VSBar_ValueChanged(sender As Object, e As EventArgs) Handles VSBar.ValueChanged
        isRePaint = True
        Panel_PostList.Invalidate()
    End Sub

    ''' <summary>
    ''' Only the sign of Delta is used, so each wheel event moves 20 px, clamped to the bar's range:
    ''' from Value 15 with Minimum 0, scrolling up sets 0 rather than -5.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        If e.Delta > 0 Then
            If VSBar.Minimum < VSBar.Value - 20 Then
                VSBar.Value -= 20
            Else
                VSBar.Value = VSBar.Minimum
            End If
        ElseIf e.Delta < 0 Then
            If VSBar.Maximum > VSBar.Value + 20 Then
                VSBar.Value += 20
            Else
                VSBar.Value = VSBar.Maximum

            End If
        End If
        MyBase.OnMouseWheel(e)
    End Sub

    ''' <summary>
    ''' One display row: a post, or a reply when IsRePost is set, whose text is in Content.
    ''' </summary>
    Private Class ForumPostRow
        Public Property BoundingRect As Rectangle
        Public Property PostData As MyDiscussNewMessage
        Public Property IsRePost As Boolean = False
        Public Property Content As String = ""
    End Class

    ''' <summary>
    ''' The message of the reply label last clicked, read from its Tag.
    ''' </summary>
    Private postRow As MyDiscussNewMessage
    ''' <summary>
    ''' Clicking anywhere on a reply label asks whether to delete that reply. On OK and a True
    ''' result from MssvcClient.DelPost, the first row with a matching Id is removed, all rows are
    ''' laid out again and the list repaints. Cancel or a False result leaves the rows unchanged.
    ''' </summary>
    Private Sub LinkLabel1_Click(sender As Object, e As EventArgs) Handles LinkLabel1.Click, LinkLabel9.Click, LinkLabel8.Click, LinkLabel7.Click, LinkLabel6.Click, LinkLabel5.Click, LinkLabel4.Click, LinkLabel39.Click, LinkLabel38.Click, LinkLabel37.Click, LinkLabel36.Click, LinkLabel35.Click, LinkLabel34.Click, LinkLabel33.Click, LinkLabel32.Click, LinkLabel31.Click, LinkLabel30.Click, LinkLabel3.Click, LinkLabel29.Click, LinkLabel28.Click, LinkLabel27.Click, LinkLabel26.Click, LinkLabel25.Click, LinkLabel24.Click, LinkLabel23.Click, LinkLabel22.Click, LinkLabel21.Click, LinkLabel20.Click, LinkLabel2.Click, LinkLabel19.Click, LinkLabel18.Click, LinkLabel17.Click, LinkLabel16.Click, LinkLabel15.Click, LinkLabel14.Click, LinkLabel13.Click, LinkLabel12.Click, LinkLabel11.Click, LinkLabel10.Click, LinkLabel40.Click
        Dim ll As LinkLabel
        Dim i As Integer
        ll = Panel_PostList.Controls.Item(sender.Name)
        postRow = sender.tag

        If MessageBox.Show("确定删除这条回复吗？", "提示", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
            If MssvcClient.DelPost(postRow.Id) Then
                For i = 0 To _postRows.Count - 1
                    If Not _postRows(i).PostData Is Nothing Then
                        ' Reply rows carry the DiscussListId given to AddDate as their Id, which
                        ' is what the label's Tag holds.
                        If _postRows(i).PostData.Id = postRow.Id Then
                            _postRows.RemoveAt(i)
                            RecalcRects(0, _postRows.Count - 1)
                            isRePaint = True
                            Panel_PostList.Invalidate()
                            Exit For
                        End If
                    End If
                Next
            End If

        End If
    End Sub


End Class
