Imports System.Drawing.Drawing2D

Partial Public Class MyDiscussList
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents MyVScrollBar As System.Windows.Forms.VScrollBar
    Friend WithEvents DiscussPanel As System.Windows.Forms.Panel
    Friend WithEvents PictureBox7 As System.Windows.Forms.PictureBox
    Friend WithEvents But_NewMsg As System.Windows.Forms.Button
    ''' <summary>
    ''' Used as a measuring box by RecalcRects: each topic's text is loaded into it at CONTENTWIDTH
    ''' and its Height is then read as the height of the text.
    ''' </summary>
    Friend WithEvents jSRichTextBoxn As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox3 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox2 As System.Windows.Forms.RichTextBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox

    ''' <summary>
    ''' One row per displayed item, optionally starting with a new-message banner row; each row's
    ''' BoundingRect is stacked under the previous row's Bottom, so rows must be laid out in order.
    ''' </summary>
    Private _postRows As List(Of ForumPostRow)
    ''' <summary>
    ''' Bottom of the last row plus a 20 pixel margin; RecalcRects uses it to size the scroll bar
    ''' range.
    ''' </summary>
    Private _totalHeight As Long
    ''' <summary>
    ''' Layout widths are public; whenever CONTENTWIDTH is 350, AddRange sets READMARGIN to 200,
    ''' READANOPOST to 94 and LABELWIDTH to 355.
    ''' </summary>
    Public CONTENTWIDTH As Integer
    Public LABELWIDTH As Integer
    Public READMARGIN As Integer
    Public READANOPOST As Integer
    Private fromIndex As Integer
    Private toIndex As Integer
    Public Event ChangeImg()
    ''' <summary>
    ''' Set to True next to each DiscussPanel invalidation in this class.
    ''' </summary>
    Private isRePaint As Boolean
    Public bookId As String
    Private itemsLabel As List(Of LinkLabel)
    Private WithEvents _imageCacheCenter As ImageCacheCenter
    Private itemsRichtext As List(Of RichTextBox)
    ''' <summary>
    ''' True for detail loads (type 3), which turns off the NeedGetMoreDate paging request.
    ''' </summary>
    Private isDetialForm As Boolean
    Private invalidateDouble As Boolean
    ''' <summary>
    ''' Looks up the labels and text boxes by name, so DiscussPanel must contain LinkLabel1..39 and
    ''' RichTextBox1..20; a missing name returns Nothing and setting its Font then throws.
    ''' </summary>
    Private Sub MyDiscussList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        _postRows = New List(Of ForumPostRow)
        Dim lbfont As New Font("微软雅黑", 14, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        For i As Integer = 1 To 39
            DiscussPanel.Controls("LinkLabel" & i.ToString).Font = lbfont
            itemsLabel.Add(DiscussPanel.Controls("LinkLabel" & i.ToString))
        Next
        For i As Integer = 1 To 20
            DiscussPanel.Controls("RichTextBox" & i.ToString).Font = lbfont
            DiscussPanel.Controls("RichTextBox" & i.ToString).BackColor = Color.FromArgb(245, 245, 245)
            itemsRichtext.Add(DiscussPanel.Controls("RichTextBox" & i.ToString))
        Next
        Me.DiscussPanel.Focus()
        isRePaint = True
    End Sub
    Public Sub SetFocus()
        MyVScrollBar.Focus()
    End Sub

    ''' <summary>
    ''' Gives rows fromIndex..toIndex their BoundingRect, each placed at the previous row's Bottom,
    ''' then updates _totalHeight and the scroll range; rows before fromIndex must already have
    ''' rects.
    ''' </summary>
    Private Sub RecalcRects(ByVal fromIndex As Integer, ByVal toIndex As Integer)
        Dim row As ForumPostRow = Nothing

        ' offset and height build up across every row in the range; only height is used, and only
        ' for the rect of row 0, while rectHeight is reset for each row.
        Dim offset As Integer = 15
        Dim height As Integer = 15

        'calc the lower part of the thread.
        Dim g As Graphics = CreateGraphics()

        g.Clear(BackColor)
        g.PageUnit = GraphicsUnit.Pixel
        g.SmoothingMode = SmoothingMode.HighQuality

        Dim fontRegular As New Font("微软雅黑", 14, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Dim sf As New System.Drawing.StringFormat
        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        sf.Trimming = StringTrimming.EllipsisCharacter

        ' An empty range returns here, leaving _totalHeight and the scroll bar unchanged.
        If toIndex < 0 Then Exit Sub
        For i As Integer = fromIndex To toIndex
            row = _postRows(i)

            If row.PostData IsNot Nothing Then
                ' CRLF is first folded to LF and every LF then expanded back to CRLF, so mixed
                ' line endings all become CRLF; Content is changed in place, and calling this
                ' again gives the same text.
                row.PostData.Content = row.PostData.Content.Replace(vbCrLf, vbLf).Replace(Chr(10), vbCrLf)
            End If

            Dim rectHeight As Long = 0
            '绘制新消息提示条
            If row.HaveNewPost = True Then
                ' The banner row is a fixed 60 pixels at y 0, replacing the 550 by 70 rect given
                ' in AddRange.
                rectHeight = 60
                row.BoundingRect = New Rectangle(0, 0, CONTENTWIDTH, 60)
            ElseIf row.PostData.Level = "0" Then
                offset = offset + 50
                height = height + 28
                rectHeight = rectHeight + 28
                Dim richstring As String = row.PostData.Content

                '显示发布内容
                jSRichTextBoxn.Clear()
                jSRichTextBoxn.Width = CONTENTWIDTH
                jSRichTextBoxn.SelectedText = richstring

                If row.PostData.RefContent <> "" Then
                    AddRbText(jSRichTextBoxn, " 引用" & row.PostData.RefContent)
                End If
                Dim ExamineFlag As Boolean = False
                ' Posts still awaiting review show only a placeholder text, and their attachments
                ' are skipped below.
                If row.PostData.ReviewNeeded.ToString = "Y" AndAlso row.PostData.ReviewFlag.ToString = "N" Then
                    richstring = "审核中"
                    ExamineFlag = True
                    jSRichTextBoxn.Clear()
                    jSRichTextBoxn.SelectionColor = Color.Black
                    jSRichTextBoxn.SelectedText = richstring
                End If
                Dim size As Integer = 0
                size = jSRichTextBoxn.Height
                ' Body height is at least 26: a box 20 high adds 26, a box 40 high adds 46.
                If size < 25 Then
                    height = height + 26
                    rectHeight = rectHeight + 26
                    offset = offset + 26
                Else
                    height = height + size + 6
                    offset = offset + size + 6
                    rectHeight = rectHeight + size + 6
                End If

                '显示附件
                If row.PostData.Attachments.Count > 0 AndAlso ExamineFlag = False Then
                    Try
                        Dim widthAt As Integer = 70
                        For j As Integer = 0 To row.PostData.Attachments.Count - 1
                            widthAt = widthAt + 130

                        Next

                        height = height + 112
                        offset = offset + 112
                        rectHeight = rectHeight + 112
                    Catch ex As Exception

                    End Try

                End If
                height = height + 30
                offset = offset + 30
                rectHeight = rectHeight + 30
                '最后一行话题的下方增加15间距，并把分割线向上调动15间距
                If (i + 1 <= toIndex) AndAlso (_postRows(i + 1).PostData.Level = "0") Then
                    height = height + 15
                    offset = offset + 15
                    rectHeight = rectHeight + 15
                End If


                ' height started at 15, so 15 is taken off here: a topic with a 20 pixel body, no
                ' attachments and no following topic has height 15+28+26+30 = 99 and a rect 84
                ' high, matching rectHeight.
                If i <= 0 Then
                    row.BoundingRect = New Rectangle(0, 0, CONTENTWIDTH, height - 15)

                Else
                    row.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect.Bottom, _
                        CONTENTWIDTH, rectHeight)
                End If
            Else
                Dim labelString As String
                If row.PostData.ReplyCommentId = "0" Then
                    labelString = row.PostData.Creater & "：" & row.PostData.Content
                Else
                    labelString = row.PostData.Creater & "回复" _
                            & row.PostData.ReplyUserName & "：" & row.PostData.Content
                End If

                ' Measured with wrapping at LABELWIDTH, using trailing spaces and ellipsis
                ' trimming.
                Dim size As SizeF = g.MeasureString(labelString, fontRegular, LABELWIDTH, sf)

                ' Adds 1.5 pixels of spacing per 18 pixels of text: a measured height of 36
                ' becomes 39.
                size.Height = size.Height + (size.Height / 18) * 1.5

                ' Short labels that are wider than CONTENTWIDTH are given two lines (39 plus 5),
                ' other short ones 25; taller labels get 7 plus 5 extra, so 39 adds 51.
                If size.Height < 25 Then
                    If size.Width > CONTENTWIDTH Then
                        size.Height = 39

                        height = height + size.Height + 5
                        offset = offset + size.Height + 5
                        rectHeight = rectHeight + size.Height + 5
                    Else
                        height = height + 25
                        offset = offset + 25
                        rectHeight = rectHeight + 25
                    End If
                Else
                    size.Height = size.Height + 7
                    height = height + size.Height + 5
                    offset = offset + size.Height + 5
                    rectHeight = rectHeight + size.Height + 5

                End If
                ' A 20 pixel gap separates the last comment from the next topic.
                If (i + 1 <= toIndex) AndAlso (_postRows(i + 1).PostData.Level = "0") Then
                    height = height + 20
                    offset = offset + 20
                    rectHeight = rectHeight + 20
                End If
                row.BoundingRect = New Rectangle(0, _postRows(i - 1).BoundingRect. _
                    Bottom, CONTENTWIDTH, rectHeight)
            End If
        Next i

        g.Dispose()
        fontRegular.Dispose()
        ' The total is taken from the last row of the whole list, not from toIndex.
        _totalHeight = _postRows(_postRows.Count - 1).BoundingRect.Bottom + 20
        ' Content that fits disables scrolling; otherwise Maximum is the overflow (1500 total in a
        ' 600 high control gives 900), with Value clamped first so it stays in range.
        If _totalHeight <= Me.Height Then
            MyVScrollBar.Value = 0
            MyVScrollBar.Maximum = 0
        Else
            Dim maxV As Integer = _totalHeight - Me.Height
            If MyVScrollBar.Value > maxV Then
                MyVScrollBar.Value = maxV
            End If
            MyVScrollBar.Maximum = maxV
        End If

    End Sub
    Private isRefresh As Boolean
    ''' <summary>
    ''' type 1 reloads with a new-message banner, 2 appends a page and 3 loads a detail view without
    ''' paging; a Nothing or empty list clears the rows and shows the empty placeholder.
    ''' </summary>
    Public Sub AddRange(ByRef newPosts As List(Of DiscussList), ByRef type As Integer, ByVal id As String)

        If newPosts Is Nothing Then
            _postRows.Clear()
            If CONTENTWIDTH = 350 Then
                READMARGIN = 200
                READANOPOST = 94
                LABELWIDTH = 355

            End If
            isRePaint = True
            If type = 3 Then
                isDetialForm = True
                But_NewMsg.Visible = False
            End If

            Me.PictureBox7.Visible = True
            ' The placeholder's x is 275 minus READANOPOST, which is 181 at the narrow width.
            Me.PictureBox7.Location = New Point(275 - READANOPOST, 277)

            DiscussPanel.Invalidate()
            Exit Sub
        End If

        If newPosts.Count = 0 Then
            _postRows.Clear()
            If CONTENTWIDTH = 350 Then
                READMARGIN = 200
                READANOPOST = 94
                LABELWIDTH = 355

            End If
            If type = 3 Then
                isDetialForm = True
                But_NewMsg.Visible = False
            End If
            isRePaint = True

            Me.PictureBox7.Visible = True
            Me.PictureBox7.Location = New Point(275 - READANOPOST, 277)

            DiscussPanel.Invalidate()
            Exit Sub
        End If
        If type = 1 Then
            '最后阅读处显示用
            If CONTENTWIDTH = 350 Then
                READMARGIN = 200
                READANOPOST = 94
                LABELWIDTH = 355

            End If
            invalidateDouble = True
            PictureBox7.Visible = False
            isDetialForm = False
            bookId = id
            ' Resetting Value raises ValueChanged, which repaints and may raise ChangeImg.
            MyVScrollBar.Value = 0
            _postRows.Clear()
            Dim row As New ForumPostRow
            ' fromIndex is 0 after Clear; toIndex grows by one if a banner row is put first, so
            ' that RecalcRects covers it.
            Dim fromIndex As Integer = _postRows.Count
            Dim toIndex As Integer = newPosts.Count - 1
            Dim newCount As String = 0

            '新消息显示用 begin
            newCount = MssvcClient.GetNewMessageCount(bookId)
            If Not newCount Is Nothing Then
                If newCount <> "0" Then
                    row = New ForumPostRow
                    row.BoundingRect = New Rectangle(0, 0, 550, 70)
                    row.HaveNewPost = True
                    But_NewMsg.Visible = True
                    But_NewMsg.Text = newCount & "条新消息"
                    If CONTENTWIDTH = 350 Then
                        ' Both widths centre the button horizontally at y 16.
                        But_NewMsg.Location = New Point((Me.Width - But_NewMsg.Width) / 2, 16)
                    Else
                        But_NewMsg.Location = New Point((Me.Width - But_NewMsg.Width) / 2, 16)
                    End If
                    Dim rect As New Rectangle()
                    rect = New Rectangle(0, 0, But_NewMsg.Width, But_NewMsg.Height)
                    ' Clips the button to the region built by GetRoundedRect with radius 12.
                    But_NewMsg.Region = New Region(GetRoundedRect(rect, 12))

                    _postRows.Add(row)
                    toIndex = toIndex + 1
                End If
            End If
            '新消息显示用 end


            For Each postData As DiscussList In newPosts
                row = New ForumPostRow
                row.PostData = postData
                _postRows.Add(row)
            Next
            isRefresh = True
            RecalcRects(fromIndex, toIndex)

            isRePaint = True
            DiscussPanel.Invalidate()
        ElseIf type = 2 Then
            '下翻分页
            PictureBox7.Visible = False
            isDetialForm = False

            Dim row As New ForumPostRow
            Dim fromIndex As Integer = _postRows.Count
            ' Appended rows keep the current scroll position.
            Dim toIndex As Integer = fromIndex + newPosts.Count - 1

            For Each postData As DiscussList In newPosts
                row = New ForumPostRow
                row.PostData = postData
                _postRows.Add(row)
            Next
            ' Layout restarts at 0 because the previous last row was laid out without knowing
            ' whether the next row is a topic, and so was missing its gap.
            RecalcRects(0, toIndex)
            isRePaint = True
            DiscussPanel.Invalidate()
        ElseIf type = 3 Then
            PictureBox7.Visible = False
            bookId = id
            isDetialForm = True
            ' Detail loads return to the top and never get a banner row.
            MyVScrollBar.Value = 0
            _postRows.Clear()
            Dim row As New ForumPostRow
            Dim fromIndex As Integer = _postRows.Count
            Dim toIndex As Integer = fromIndex + newPosts.Count - 1

            For Each postData As DiscussList In newPosts
                row = New ForumPostRow
                row.PostData = postData
                _postRows.Add(row)
            Next
            isRefresh = True
            RecalcRects(fromIndex, toIndex)

            isRePaint = True
            DiscussPanel.Invalidate()
        End If

    End Sub
    Public Event NeedGetMoreDate()
    ''' <summary>
    ''' Every scroll repaints, asks for more data once past 80 percent, and always raises ChangeImg.
    ''' </summary>
    Private Sub MyVScrollBar_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyVScrollBar.ValueChanged
        isRePaint = True
        DiscussPanel.Invalidate()
        ' With Maximum 0 and Value 0 this is 0/0, which is NaN; NaN > 0.8 is False, so no request
        ' is raised. At Maximum 900, a Value of 721 triggers it, and each further change past that
        ' point raises it again.
        Dim ratio As Double = CDbl(CDbl(MyVScrollBar.Value) / CDbl(MyVScrollBar.Maximum))
        If ratio > 0.8 AndAlso isDetialForm = False Then
            RaiseEvent NeedGetMoreDate()
        End If
        RaiseEvent ChangeImg()
    End Sub
    Public Sub RelatedPhone()
        ' Users whose PhoneFlag is "N" get the phone binding dialog as a modal form, which is
        ' disposed once it closes.
        If GM.currentUser.PhoneFlag = "N" Then
            Dim relatedPhoneForm As New FormRelatedPhone()
            relatedPhoneForm.ShowDialog()
            relatedPhoneForm.Dispose()

        End If
    End Sub
End Class
