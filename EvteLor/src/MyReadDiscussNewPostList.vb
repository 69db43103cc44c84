' Shows a scrollable list of discussion messages and the replies under them, drawn by hand on a
' panel, with each reply row shown through a pooled LinkLabel. AddDate either replaces the row
' list or inserts one new reply into it. RecalcRects then stacks the rows by giving each one a
' BoundingRect and sizes the scroll bar from the total height. The Paint handler draws only the
' rows that overlap the scrolled window, places labels over reply rows and records hit rectangles
' that MouseUp turns into ReplyEvent or DetialEvent. The isRePaint field is shared: callers set it
' before Invalidate so Paint resets the labels, and Paint clears it when done.
Imports System.Drawing.Drawing2D

Public Class MyReadDiscussNewPostList

    ''' <summary>
    ''' One laid-out row. It is either a message (IsRePost False) or a locally added reply whose
    ''' text is held in Content. Only the Top and Height of BoundingRect are used; its X and Width
    ''' stay 0.
    ''' </summary>
    Private Class ForumPostRow
        Public Sub New()
            BoundingRect = New Rectangle()
        End Sub

        Public Property BoundingRect() As Rectangle
            Get
                Return Me._rect
            End Get
            Set(ByVal value As Rectangle)
                Me._rect = value
            End Set
        End Property
        Private _rect As Rectangle
        Public Property PostData() As MyDiscussNewMessage

            Get
                Return Me._postData
            End Get
            Set(ByVal value As MyDiscussNewMessage)
                Me._postData = value
            End Set
        End Property
        Private _postData As MyDiscussNewMessage
        Public Property IsRePost() As Boolean
            Get
                Return Me._isRePost
            End Get
            Set(ByVal value As Boolean)
                Me._isRePost = value
            End Set
        End Property
        Private _isRePost As Boolean = False
        Public Property Content() As String
            Get
                Return Me._content
            End Get

            Set(ByVal value As String)
                Me._content = value
            End Set
        End Property
        Private _content As String = ""
    End Class
    ''' <summary>
    ''' Display order: each reply sits after the message rows of its group. Each row's Top is the
    ''' previous row's Bottom, so the rectangles form one continuous vertical stack.
    ''' </summary>
    Private _postRows As List(Of ForumPostRow) = New List(Of ForumPostRow)
    ''' <summary>
    ''' Bottom of the last row plus a 20-pixel margin; RecalcRects compares it with the control
    ''' height to set VSBar.Maximum.
    ''' </summary>
    Private _totalHeight As Long = 0
    Private listData As New List(Of MyDiscussNewMessage)
    ''' <summary>
    ''' Rectangles of the "回复" links drawn in the last paint, in panel coordinates, mapped to their
    ''' message; MouseUp hit-tests against them.
    ''' </summary>
    Private dicRePostion As New Dictionary(Of Rectangle, MyDiscussNewMessage)
    ''' <summary>
    ''' Rectangles of the "详情" links from the last paint, mapped to the message's PostId.
    ''' </summary>
    Private dicDetialPostion As New Dictionary(Of Rectangle, String)
    Dim isRePaint As Boolean = False
    ''' <summary>
    ''' 保存评论的Label控件
    ''' </summary>
    Dim itemsLabel As List(Of LinkLabel) = New List(Of LinkLabel)
    ''' <summary>
    ''' Caches LinkLabel1 to LinkLabel39 in order. Paint hands these out by a running index, one
    ''' label per visible reply row, so the list order decides which label a row gets.
    ''' </summary>
    Private Sub MyReadDiscussNewPostList_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim labelFont As Font = New Font("微软雅黑", 14.0!, FontStyle.Regular, GraphicsUnit.Pixel)
        For i As Integer = 1 To 39
            Panel_PostList.Controls("LinkLabel" & i.ToString).Font = labelFont
            itemsLabel.Add(Panel_PostList.Controls("LinkLabel" & i.ToString))
        Next
        ' Lets the first Paint set up the labels.
        isRePaint = True
    End Sub
    ''' <summary>
    ''' Pixel width of the reply text box. RecalcRects measures with it and Paint measures and draws
    ''' with it, so both must use the same value for the heights to agree.
    ''' </summary>
    Dim CONTENTWIDTH = 390
    ''' <summary>
    ''' Written by Paint as the first and last visible rows. AddDate and RecalcRects use local
    ''' variables or parameters with the same names, which shadow these fields.
    ''' </summary>
    Dim fromIndex As Integer = 0
    Dim toIndex As Integer = 0
    ''' <summary>
    ''' 获取数据
    ''' </summary>
    Public Sub AddDate(list As List(Of MyDiscussNewMessage), type As String, d As DiscussList)
        ' A null or empty list with type "0" returns early and leaves the current rows untouched.
        If list Is Nothing AndAlso type = "0" Then
            Return
        End If
        If type = "0" Then
            If list.Count = 0 Then
                Return
            End If
            _postRows.Clear()
            Dim fromIndex As Integer
            Dim toIndex As Integer
            Dim postRow As MyDiscussNewMessage
            Dim forumRow As New ForumPostRow
            fromIndex = 0
            toIndex = list.Count - 1
            For Each postRow In list
                forumRow = New ForumPostRow
                forumRow.PostData = postRow
                _postRows.Add(forumRow)
            Next
            RecalcRects(fromIndex, toIndex)
            isRePaint = True
            ' Paint rebuilds the labels only when isRePaint is set, so the flag is set before each Invalidate.
            Panel_PostList.Invalidate()
        ElseIf type = "1" AndAlso d IsNot Nothing Then    '添加新数据
            Dim forumRow As New ForumPostRow
            Dim fromIndex As Integer
            Dim toIndex As Integer
            ' The reply row gets a fresh message object that carries only Id and ReplyCommentId.
            ' Paint shows the row's Content, and deletion later matches rows on this Id.
            Dim postRow As MyDiscussNewMessage = New MyDiscussNewMessage
            forumRow = New ForumPostRow
            forumRow.PostData = postRow
            forumRow.IsRePost = True
            forumRow.Content = d.Content
            forumRow.PostData.Id = d.DiscussListId
            forumRow.PostData.ReplyCommentId = d.ReplyCommentId
            ' Finds the first row with the same ReplyCommentId, then walks forward to the first
            ' row that differs and inserts there; if the group runs to the end, the reply is
            ' appended. For example, with ids [A, A, B] a new A goes in at index 2, before B. If
            ' no row matches, nothing is inserted but the layout is still recalculated.
            For i As Integer = 0 To _postRows.Count - 1
                If _postRows(i).PostData.ReplyCommentId = forumRow.PostData.ReplyCommentId Then
                    For j As Integer = i To _postRows.Count - 1
                        If Not _postRows(j).PostData.ReplyCommentId = forumRow.PostData.ReplyCommentId Then
                            _postRows.Insert(j, forumRow)
                            Exit For
                        Else
                            If j = _postRows.Count - 1 Then
                                _postRows.Add(forumRow)
                            End If
                        End If
                    Next
                    Exit For
                End If
            Next
            fromIndex = 0
            toIndex = _postRows.Count - 1
            RecalcRects(fromIndex, toIndex)
            isRePaint = True
            Panel_PostList.Invalidate()
        End If
        Panel_PostList.Focus()
    End Sub

    ''' <summary>
    ''' Lets outside callers force a full repaint that also rebuilds the reply labels.
    ''' </summary>
    Public Sub ReInvalidate()
        isRePaint = True
        Panel_PostList.Invalidate()
    End Sub

    ''' <summary>
    ''' Walks upward from the row above index to the nearest message row and returns its
    ''' ReplyUserNickName, or "" if no message lies above. This is the name shown after "回复" in a
    ''' reply.
    ''' </summary>
    Private Function ReplyTargetNickName(ByVal index As Integer) As String
        For k As Integer = index - 1 To 0 Step -1
            If Not _postRows(k).IsRePost Then
                Return _postRows(k).PostData.ReplyUserNickName
            End If
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Assigns each row in the range a Top equal to the previous row's Bottom, plus a height.
    ''' Message rows get 97 if a reply follows and 100 otherwise; reply rows get a height from the
    ''' measured text. These heights must equal how far Paint advances y for the same rows, or the
    ''' visible-range search and hit rectangles drift. Rows before fromIndex must already be laid
    ''' out; every caller here passes 0.
    ''' </summary>
    Public Sub RecalcRects(ByVal fromIndex As Integer, ByVal toIndex As Integer)
        If toIndex < 0 Then
            Return
        End If
        Dim forumRow As ForumPostRow = Nothing
        Dim temp As Long
        ' A control Graphics is used so the measured heights come from the same font, width and
        ' StringFormat that Paint measures with.
        Dim myGraphics As Graphics = CreateGraphics()
        myGraphics.Clear(BackColor)
        myGraphics.PageUnit = GraphicsUnit.Pixel
        myGraphics.SmoothingMode = SmoothingMode.HighQuality

        Dim labelFont As Font = New Font("微软雅黑", 14.0!, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim noWrapStringFormat As StringFormat = New StringFormat
        noWrapStringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        noWrapStringFormat.Trimming = StringTrimming.EllipsisCharacter
        For i As Integer = fromIndex To toIndex
            temp = 0
            forumRow = _postRows(i)
            If forumRow.IsRePost Then
                ' Converts CRLF to LF first and then LF to vbNewLine, so existing CRLF pairs are
                ' not doubled. The result is stored back, so running this again leaves the text
                ' unchanged.
                forumRow.Content = forumRow.Content.Replace(vbCrLf, vbLf).Replace(vbLf, vbNewLine)
                ' A reply row takes its nickname from the nearest message row above it. AddDate only inserts
                ' replies after a matching row, so a reply never sits at index 0.
                Dim text As String = GM.currentUser.NickName & "回复" & ReplyTargetNickName(i) & "：" & forumRow.Content
                Dim drawDependSize As SizeF = myGraphics.MeasureString(text, labelFont, CONTENTWIDTH, noWrapStringFormat)
                ' A one-line reply gets a fixed 20 pixels. Taller text gets its measured height
                ' plus 7, e.g. 40 measured becomes 47, then 5 more if a reply follows or 11 if a
                ' message follows.
                If drawDependSize.Height < 25 Then
                    temp += 20
                Else
                    drawDependSize.Height = drawDependSize.Height + 7
                    temp += drawDependSize.Height
                End If
                ' The gap is added only when a next row exists inside the range, so the last row
                ' of the range gets no trailing gap.
                If i + 1 <= toIndex Then
                    If _postRows(i + 1).IsRePost Then
                        temp += 5
                    Else
                        temp += 11
                    End If
                End If
                forumRow.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, 0, temp)
            Else
                ' Message heights are fixed. For example, row 0 followed by a reply becomes
                ' (0,0,0,97), and that reply then starts at Top 97.
                If i + 1 <= toIndex Then
                    If _postRows(i + 1).IsRePost Then
                        If i <= 0 Then
                            forumRow.BoundingRect = New Rectangle(0, 0, 0, 97)
                        Else
                            forumRow.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, 0, 97)
                        End If
                    Else
                        If i <= 0 Then
                            forumRow.BoundingRect = New Rectangle(0, 0, 0, 100)
                        Else
                            forumRow.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, 0, 100)
                        End If
                    End If
                Else
                    If i <= 0 Then
                        forumRow.BoundingRect = New Rectangle(0, 0, 0, 100)
                    Else
                        forumRow.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, 0, 100)
                    End If
                End If
            End If
        Next
        myGraphics.Dispose()
        labelFont.Dispose()

        ' Uses the last row of the whole list, not toIndex. For example, a last Bottom of 500
        ' gives a total of 520, and with Height 300 the maximum scroll is 220.
        _totalHeight = _postRows(_postRows.Count - 1).BoundingRect.Bottom + 20

        ' When everything fits, the scroll bar is pinned to 0. Otherwise Value is clamped to the
        ' new maximum before Maximum is set, so the view does not point past the content after
        ' rows shrink.
        If _totalHeight <= Height Then
            VSBar.Value = 0
            VSBar.Maximum = 0
        Else
            Dim max As Integer = _totalHeight - Height
            If VSBar.Value > max Then
                VSBar.Value = max
            End If
            VSBar.Maximum = max
        End If
    End Sub

    ''' <summary>
    ''' Converts VSBar.Value into a content window, finds the rows that overlap it, then draws from
    ''' the first visible row with y shifted by the scroll offset. Message rows are drawn as text,
    ''' and reply rows get a background box plus a positioned label.
    ''' </summary>
    Private Sub Panel_PostList_Paint(sender As Object, e As PaintEventArgs) Handles Panel_PostList.Paint
        If (_postRows Is Nothing Or _postRows.Count = 0) Then
            Return
        End If
            dicRePostion.Clear()
            dicDetialPostion.Clear()
            If isRePaint = True Then Panel_PostList.Focus()

            MyBase.OnPaintBackground(e)

            Dim noWrapStringFormat As StringFormat = New StringFormat
            noWrapStringFormat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
            noWrapStringFormat.Trimming = StringTrimming.EllipsisCharacter
            '需要用到的到字体
            Dim labelFont As Font = New Font("微软雅黑", 14.0!, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim bgPen As New Pen(Color.FromArgb(232, 235, 240))
            Dim bgBrush As New SolidBrush(Color.FromArgb(232, 235, 240))
            Dim linePen As New Pen(Color.FromArgb(204, 204, 204))
            Dim grayBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
            Dim linkBrush As New SolidBrush(Color.FromArgb(39, 186, 201))

            '先隐藏当前显示的Label
            If isRePaint = True Then
                ' Hides every label, clears its Tag and detaches its hover handlers, so labels of
                ' rows that scrolled out stay hidden. Only labels reassigned in the loop below
                ' become visible again.
                For labelIndex As Integer = 1 To 40
                    Panel_PostList.Controls("LinkLabel" & labelIndex.ToString).Visible = False
                    Panel_PostList.Controls("LinkLabel" & labelIndex.ToString).Tag = ""
                    RemoveHandler Panel_PostList.Controls("LinkLabel" & labelIndex.ToString).MouseEnter, AddressOf LinkLabel1_MouseEnter
                    RemoveHandler Panel_PostList.Controls("LinkLabel" & labelIndex.ToString).MouseLeave, AddressOf LinkLabel1_MouseLeave
                Next
            End If
            Dim postLabel_Step As Integer = 0

            VSBar.Visible = True

            Dim y As Integer
            ' top and bottom are the visible window in content coordinates, the same space as
            ' BoundingRect.
            Dim top As Integer = VSBar.Value
            Dim bottom As Integer = top + Me.Height
            Dim i As Integer
            Dim forumRow As ForumPostRow = Nothing
            Dim linkText As String
            ' 先记录下开始区域到结束区域
            fromIndex = -1
            toIndex = -1
            y = 15
            Dim x As Integer = 15
            Dim myGraphics As Graphics = e.Graphics
            myGraphics.Clear(Color.FromArgb(245, 245, 245))
            myGraphics.PageUnit = GraphicsUnit.Pixel
            myGraphics.SmoothingMode = SmoothingMode.HighQuality
            ' 先计算从第几个开始， 因为一个个扫描比较慢
            For i = 0 To _postRows.Count - 1
                forumRow = _postRows(i)
                If forumRow.BoundingRect.Top <= top AndAlso forumRow.BoundingRect.Bottom > top Then ' 至少有一部分在可见区域
                    fromIndex = i
                    Exit For
                End If
            Next
            ' Scans from the end for the row that crosses the window bottom. If the content ends
            ' above that line, no row matches and toIndex falls back to the last row.
            For i = _postRows.Count - 1 To 0 Step -1
                forumRow = _postRows(i)
                If forumRow.BoundingRect.Bottom >= bottom AndAlso _
                    forumRow.BoundingRect.Top() < bottom Then
                    toIndex = i
                    Exit For
                End If
            Next
            If toIndex < 0 Then
                toIndex = _postRows.Count - 1
            End If
            Dim offsetWidth As Integer = 8
            '开始画可见区域的
            Dim drawDependSize As SizeF
            ' Converts to panel coordinates. A first row that is partly scrolled off starts at a
            ' negative y; for example, row Top 117 at scroll 150 gives y = -33.
            y = _postRows(fromIndex).BoundingRect.Top - top
            ' Seeds the target name from the nearest message above the first visible row, because
            ' that row may be a reply whose message has scrolled off. Each message row drawn below
            ' replaces it.
            linkText = ReplyTargetNickName(fromIndex)
            For i = fromIndex To toIndex
                forumRow = _postRows(i)
                If _postRows(i).IsRePost Then
                    Dim text As String = GM.currentUser.NickName & "回复" & linkText & "：" & forumRow.Content
                    Dim myLabel As LinkLabel = itemsLabel(postLabel_Step)
                    ' Removing before adding keeps each handler attached once, however many paints
                    ' reuse the label.
                    RemoveHandler myLabel.MouseEnter, AddressOf LinkLabel1_MouseEnter
                    RemoveHandler myLabel.MouseLeave, AddressOf LinkLabel1_MouseLeave
                    AddHandler myLabel.MouseEnter, AddressOf LinkLabel1_MouseEnter
                    AddHandler myLabel.MouseLeave, AddressOf LinkLabel1_MouseLeave
                    myLabel.Links.Clear() ' 清空链接集合
                    myLabel.BackColor = Color.FromArgb(232, 235, 240)
                    myLabel.LinkColor = Color.FromArgb(39, 186, 201)
                    myLabel.Tag = Nothing
                    drawDependSize = myGraphics.MeasureString(text, labelFont, CONTENTWIDTH, noWrapStringFormat)
                    ' Uses the same 25-pixel threshold as RecalcRects, so y advances by exactly
                    ' the row height that was laid out. When another reply follows, the background
                    ' is drawn taller than the row and reaches into the gap, which visually joins
                    ' consecutive replies.
                    If drawDependSize.Height < 25 Then
                        If i + 1 <= toIndex Then
                            If _postRows(i + 1).IsRePost Then
                                myGraphics.DrawRectangle(bgPen, New Rectangle(20, y, CONTENTWIDTH, 30))
                                myGraphics.FillRectangle(bgBrush, 20, y, CONTENTWIDTH, 30)
                            Else
                                myGraphics.DrawRectangle(bgPen, New Rectangle(20, y, CONTENTWIDTH, 20))
                                myGraphics.FillRectangle(bgBrush, 20, y, CONTENTWIDTH, 20)
                            End If
                        Else
                            myGraphics.DrawRectangle(bgPen, New Rectangle(20, y, CONTENTWIDTH, 20))
                            myGraphics.FillRectangle(bgBrush, 20, y, CONTENTWIDTH, 20)
                        End If

                        myLabel.Text = text
                        ' The first link covers the current user's nickname. The second starts
                        ' after the nickname plus the two characters of "回复"; for example, a
                        ' 3-character nickname puts it at index 5, with the length of the target
                        ' name.
                        myLabel.Links.Add(0, GM.currentUser.NickName.Length)
                        ' The Tag carries the row's message so the click handler can delete the
                        ' reply by its Id.
                        myLabel.Tag = _postRows(i).PostData
                        myLabel.Links.Add(GM.currentUser.NickName.Length + 2, linkText.Length)
                        myLabel.Location = New Point(20, y)
                        myLabel.Width = CONTENTWIDTH
                        myLabel.Height = 20
                        myLabel.Visible = True
                        postLabel_Step += 1

                        y += 20
                    Else
                        ' The same +7 as RecalcRects. The label gets the padded height so wrapped
                        ' text is not clipped.
                        drawDependSize.Height = drawDependSize.Height + 7
                        If i + 1 <= toIndex Then
                            If _postRows(i + 1).IsRePost Then
                                myGraphics.DrawRectangle(bgPen, New Rectangle(20, y, CONTENTWIDTH, drawDependSize.Height + 10))
                                myGraphics.FillRectangle(bgBrush, 20, y, CONTENTWIDTH, drawDependSize.Height + 10)
                            Else
                                myGraphics.DrawRectangle(bgPen, New Rectangle(20, y, CONTENTWIDTH, drawDependSize.Height))
                                myGraphics.FillRectangle(bgBrush, 20, y, CONTENTWIDTH, drawDependSize.Height)
                            End If
                        Else
                            myGraphics.DrawRectangle(bgPen, New Rectangle(20, y, CONTENTWIDTH, drawDependSize.Height + 10))
                            myGraphics.FillRectangle(bgBrush, 20, y, CONTENTWIDTH, drawDependSize.Height + 10)
                        End If
                        myLabel.Text = text
                        myLabel.Links.Add(0, GM.currentUser.NickName.Length)
                        myLabel.Tag = _postRows(i).PostData
                        myLabel.Links.Add(GM.currentUser.NickName.Length + 2, linkText.Length)
                        myLabel.Location = New Point(20, y)
                        myLabel.Width = CONTENTWIDTH
                        myLabel.Height = drawDependSize.Height
                        myLabel.Visible = True
                        postLabel_Step += 1

                        y += drawDependSize.Height
                    End If
                    ' After a reply: 5 pixels before another reply, or 11 pixels and a separator
                    ' line before a message or at the end of the visible range.
                    If i + 1 <= toIndex Then
                        y += If(_postRows(i + 1).IsRePost, 5, 11)
                        If Not _postRows(i + 1).IsRePost Then myGraphics.DrawLine(linePen, New Point(0, y), New Point(642, y))
                    Else
                        y += 11
                        myGraphics.DrawLine(linePen, New Point(0, y), New Point(642, y))
                    End If
                Else
                    ' The message layout advances 16 + 25 + 28 + 20 = 89 pixels, then 8 or 11
                    ' more, giving 97 or 100. These match the fixed heights in RecalcRects.
                    y = y + 16
                    ' "\n" in Visual Basic is a literal backslash followed by n, not a newline, so
                    ' this replaces that two-character sequence in the summary with a space.
                    myGraphics.DrawString(forumRow.PostData.Summary.Replace("\n", " "), labelFont, grayBrush, New Rectangle(335, y - 6, 85, 60), noWrapStringFormat)
                    myGraphics.DrawString(forumRow.PostData.ReplyUserNickName, labelFont, linkBrush, New Rectangle(20, y, 265, 20), noWrapStringFormat)

                    y += 25
                    myGraphics.DrawString(forumRow.PostData.ReplySummary.Replace(vbLf, vbNewLine), labelFont, grayBrush, New Rectangle(20, y, 265, 20), noWrapStringFormat)
                    y += 25 + 3
                    myGraphics.DrawString(forumRow.PostData.CreateTime, labelFont, grayBrush, New Rectangle(20, y, 150, 20), noWrapStringFormat)
                    myGraphics.DrawString("回复", labelFont, linkBrush, New Rectangle(335, y, 40, 20), noWrapStringFormat)
                    ' Hit rectangles are in panel coordinates at the current scroll offset and are
                    ' rebuilt on every paint, so MouseUp can compare mouse coordinates
                    ' directly. y only grows during a paint, so the keys never repeat.
                    dicRePostion.Add(New Rectangle(335, y, 40, 20), forumRow.PostData)
                    myGraphics.DrawString("详情", labelFont, linkBrush, New Rectangle(240, y, 40, 20), noWrapStringFormat)
                    dicDetialPostion.Add(New Rectangle(240, y, 40, 20), forumRow.PostData.PostId)
                    y = y + 20
                    ' Replies drawn after this row name this message's nickname as their target.
                    linkText = forumRow.PostData.ReplyUserNickName
                    If i + 1 <= toIndex Then
                        y += If(_postRows(i + 1).IsRePost, 8, 11)
                        If Not _postRows(i + 1).IsRePost Then myGraphics.DrawLine(linePen, New Point(0, y), New Point(642, y))
                    Else
                        y += 11
                        myGraphics.DrawLine(linePen, New Point(0, y), New Point(642, y))
                    End If
                End If
            Next
            labelFont.Dispose()
            bgPen.Dispose()
            bgBrush.Dispose()
            linePen.Dispose()
            grayBrush.Dispose()
            linkBrush.Dispose()
        ' A Paint event that arrives without isRePaint set redraws the rows but keeps the labels
        ' as they are. Every caller that changes the rows sets the flag before Invalidate.
        isRePaint = False
    End Sub


    ''' <summary>
    ''' 回复事件
    ''' </summary>
    Public Event ReplyEvent(ByVal b As MyDiscussNewMessage)

    ''' <summary>
    ''' 详情事件
    ''' </summary>
    Public Event DetialEvent(ByVal id As String)

    ''' <summary>
    ''' Mouse coordinates and the stored rectangles are both panel coordinates from the last paint.
    ''' The reply link spans x 335–375 and the detail link x 240–280, and each message row has its
    ''' own y, so one click matches at most one link per row.
    ''' </summary>
    Private Sub Panel_PostList_MouseUp(sender As Object, e As MouseEventArgs) Handles Panel_PostList.MouseUp
        For Each d As KeyValuePair(Of Rectangle, MyDiscussNewMessage) In dicRePostion
            If d.Key.Contains(e.X, e.Y) Then
                RaiseEvent ReplyEvent(d.Value)
            End If
        Next
        For Each d As KeyValuePair(Of Rectangle, String) In dicDetialPostion
            If d.Key.Contains(e.X, e.Y) Then
                RaiseEvent DetialEvent(d.Value.ToString)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Hover only shifts the background shade; the label is found again by its name in the panel.
    ''' </summary>
    Private Sub LinkLabel1_MouseEnter(sender As Object, e As EventArgs)
        Dim myLabel As LinkLabel = Panel_PostList.Controls(sender.Name)
        myLabel.BackColor = Color.FromArgb(226, 229, 235)
    End Sub
    Private Sub LinkLabel1_MouseLeave(sender As Object, e As EventArgs)
        Dim myLabel As LinkLabel = Panel_PostList.Controls(sender.Name)
        myLabel.BackColor = Color.FromArgb(232, 235, 240)
    End Sub


    ''' <summary>
    ''' Label positions depend on the scroll offset, so any scroll change triggers a repaint that
    ''' rebuilds them.
    ''' </summary>
    Private Sub VSBar_ValueChanged(sender As Object, e As System.EventArgs) Handles VSBar.ValueChanged
        isRePaint = True
        Panel_PostList.Invalidate()
    End Sub

    ''' <summary>
    ''' Moves 20 pixels per wheel event whatever the size of Delta, clamped to Minimum and Maximum;
    ''' for example, scrolling up from Value 10 lands on Minimum. Changing Value raises
    ''' ValueChanged, which repaints.
    ''' </summary>
    Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
        If e.Delta > 0 Then   '滚轮向上滚动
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
    ''' Holds the message of the most recently clicked reply label.
    ''' </summary>
    Dim postRow As MyDiscussNewMessage
    ''' <summary>
    ''' Every reply label shares this handler. After confirmation, the reply's Id is passed to
    ''' MssvcClient.DelPost. Only if that call returns True is the first row with the same Id
    ''' removed and the layout recalculated.
    ''' </summary>
    Private Sub LinkLabel1_Click(sender As System.Object, e As System.EventArgs) Handles LinkLabel40.Click, LinkLabel9.Click, LinkLabel8.Click, LinkLabel7.Click, LinkLabel6.Click, LinkLabel5.Click, LinkLabel39.Click, LinkLabel38.Click, LinkLabel37.Click, LinkLabel36.Click, LinkLabel35.Click, LinkLabel34.Click, LinkLabel33.Click, LinkLabel32.Click, LinkLabel31.Click, LinkLabel30.Click, LinkLabel4.Click, LinkLabel29.Click, LinkLabel28.Click, LinkLabel27.Click, LinkLabel26.Click, LinkLabel25.Click, LinkLabel24.Click, LinkLabel23.Click, LinkLabel22.Click, LinkLabel21.Click, LinkLabel20.Click, LinkLabel19.Click, LinkLabel18.Click, LinkLabel17.Click, LinkLabel16.Click, LinkLabel15.Click, LinkLabel14.Click, LinkLabel13.Click, LinkLabel12.Click, LinkLabel11.Click, LinkLabel10.Click, LinkLabel3.Click, LinkLabel2.Click, LinkLabel1.Click
        Dim myLabel As LinkLabel = Panel_PostList.Controls(sender.Name)
        postRow = sender.tag
        If MessageBox.Show("确定删除这条回复吗？", "提示", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
            If MssvcClient.DelPost(postRow.Id) Then
                For i As Integer = 0 To _postRows.Count - 1
                    If (_postRows(i).PostData IsNot Nothing) AndAlso (_postRows(i).PostData.Id = postRow.Id) Then
                        _postRows.RemoveAt(i)
                        ' If the last row was removed, RecalcRects returns at once and Paint
                        ' returns early on the empty list.
                        RecalcRects(0, _postRows.Count - 1)
                        isRePaint = True
                        Panel_PostList.Invalidate()
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub



End Class
