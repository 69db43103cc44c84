' Shows a reader's marks of types N, H and B as a painted list with chapter headings and a bottom
' pager, and turns pointer actions into events for the host. AddNotes appends rows and stores the
' book and paging query, and OnPaint lays the rows out from the top. MouseMove, Click and
' DoubleClick rebuild the same layout to hit-test. MouseMove keeps the hover indices that OnPaint
' highlights, Click acts on the pager hover flags and on delete boxes, and DoubleClick picks a row
' to jump to. Row heights and heading spacing must match across all four walks.
Option Strict Off
Public Class MyNotePanel
    Private currentBook As New Book
    Private _notes As List(Of Note)
    Private infoOfQuery As NoteQuery
    ''' <summary>
    ''' Row hover fields hold the index in _notes of the row under the pointer, pager hover fields
    ''' use 1 for hovered, and -1 means none for both.
    ''' </summary>
    Private _DeleteHoverIndex As Integer = -1
    Private _NoteHoverIndex As Integer = -1
    Private _HighlightHoverIndex As Integer = -1
    Private _BookmarkHoverIndex As Integer = -1
    Private _FirstHoverIndex As Integer = -1
    Private _PrevHoverIndex As Integer = -1
    Private _NextHoverIndex As Integer = -1
    Private _EndHoverIndex As Integer = -1
    Private _IsLastPage As Integer = -1
    Private shouye As Rectangle
    Private shangye As Rectangle
    ''' <summary>
    ''' Host-facing actions: a page change request, a row to open, and the MarkId of a row to
    ''' delete.
    ''' </summary>
    Public Event LoadMoreNoteOnClick(ByVal sender As Object)
    Public Event JumpToNoteOnClick(ByVal sender As Object, ByVal tmpNote As Note)
    Public Event DeleteToNoteOnClick(ByVal sender As Object, ByVal markId As String)

    Public Sub New()
        MyBase.new()
        Me.DoubleBuffered = True
        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        _notes = New List(Of Note)()
    End Sub

    ''' <summary>
    ''' Outlines a rectangle whose corners are 10-pixel arcs (radius 5); each straight edge stops 5
    ''' pixels short of the corners, and the arcs join the edges.
    ''' </summary>
    Private Sub DrawRoundRectange(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim pen As Pen = New Pen(Color.FromArgb(233, 223, 213))
        '画上边框
        g.DrawLine(pen, x + 5, y, width + x - 5, y)
        '画下边框
        g.DrawLine(pen, x + 5, y + height, width + x - 5, y + height)
        '画左边
        g.DrawLine(pen, x, y + 5, x, y + height - 5)
        '画右边
        g.DrawLine(pen, x + width, y + 5, x + width, y + height - 5)
        '左上角
        g.DrawArc(pen, x, y, 10, 10, 180, 90)
        '右下角
        g.DrawArc(pen, x + width - 10, y + height - 10, 10, 10, 360, 90)
        '右上角
        g.DrawArc(pen, x + width - 10, y, 10, 10, 270, 90)
        '左下角
        g.DrawArc(pen, x, y + height - 10, 10, 10, 90, 90)
        pen.Dispose()
    End Sub
    ''' <summary>
    ''' Fills the same shape from a center strip, two 10-pixel side strips and four 11-pixel pie
    ''' corners, which overlap the strips.
    ''' </summary>
    Private Sub FillRoundRectangle(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal color As Color)
        Dim back As Brush = New SolidBrush(color)
        '中间
        g.FillRectangle(back, x + 5, y, width - 10, height)
        '左边
        g.FillRectangle(back, x, y + 5, 10, height - 10)
        '右边
        g.FillRectangle(back, x + width - 10, y + 5, 10, height - 10)
        '左上角
        g.FillPie(back, x, y, 11, 11, 180, 90)
        '右下角
        g.FillPie(back, x + width - 11, y + height - 11, 11, 11, 360, 90)
        '右上角
        g.FillPie(back, x + width - 11, y, 11, 11, 270, 90)
        '左下角
        g.FillPie(back, x, y + height - 11, 11, 11, 90, 90)
        back.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the rows in the walk MouseMove, Click and DoubleClick repeat, then the pager in the
    ''' bottom 50 px for the lists the server pages (all but "mine").
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.Clear(BackColor)
        Dim sFormat As New StringFormat()
        sFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim aFont As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim grey As New SolidBrush(Color.FromArgb(200, 200, 200))
        Dim brown As New SolidBrush(Color.FromArgb(117, 91, 43))
        Dim orange As New SolidBrush(Color.FromArgb(244, 125, 49))
        Dim dark As New SolidBrush(Color.FromArgb(100, 100, 100))
        Dim linePen As New Pen(Color.FromArgb(222, 214, 195))
        ' Text columns are the control width less 100, but never under 100.
        Dim textWidth As Integer = Math.Max(Me.Width - 100, 100)
        ' An empty list shows only the centered message, and the pager is not drawn either.
        If _notes.Count = 0 Then
            g.DrawString("暂无标注", aFont, dark, New Rectangle(0, 40, Me.Width, 20), New StringFormat With {.Alignment = StringAlignment.Center})
            Return
        End If
        ' The first note's chapter is compared against a new Chapter; if GetById returns Nothing,
        ' tmpChapter stays Nothing, and no later heading is drawn or spaced, here and in the three
        ' hit-test walks alike.
        Dim tmpChapter As Chapter = New Chapter
        Dim topPadding As Integer = 0
        For i As Integer = 0 To _notes.Count - 1
            Dim tmp As Note = _notes(i)
            If tmpChapter IsNot Nothing AndAlso tmpChapter.ChapterId <> tmp.ChapterUuid Then
                tmpChapter = Chapter.GetById(tmp.ChapterUuid)
                If tmpChapter IsNot Nothing Then
                    '章节标题
                    g.DrawString(tmpChapter.Title, New Font("微软雅黑", 16, FontStyle.Bold, GraphicsUnit.Pixel), brown, New Rectangle(20, topPadding + 25, Me.Width - 40, 25), sFormat)
                    g.DrawLine(linePen, 20, topPadding + 55, Me.Width - 20, topPadding + 55)
                    ' A heading takes 60 pixels, with the title at +25 and the rule at +55.
                    topPadding += 60
                End If
            End If
            Dim rowHeight As Integer = 0
            Select Case tmp.NoteType
                Case "N"
                    ' Row heights per type are N 142, H 70 and B 60; any other type gets no row,
                    ' though a chapter change just before it still adds a heading.
                    rowHeight = 142
                Case "H"
                    rowHeight = 70
                Case "B"
                    rowHeight = 60
            End Select
            If rowHeight = 0 Then Continue For
            If _NoteHoverIndex = i OrElse _HighlightHoverIndex = i OrElse _BookmarkHoverIndex = i Then
                ' The hover background starts at x 75, just left of the 80-pixel text column, and
                ' is inset 3 pixels top and bottom.
                FillRoundRectangle(g, 75, topPadding + 3, Me.Width - 85, rowHeight - 6, Color.FromArgb(244, 241, 236))
            End If
            ' The icon is ReadNotes for N, ReadHighLight for H and ReadBookMarks otherwise; only
            ' N, H and B rows get this far.
            g.DrawImage(If(tmp.NoteType = "N", My.Resources.ReadNotes, If(tmp.NoteType = "H", My.Resources.ReadHighLight, My.Resources.ReadBookMarks)), New Rectangle(35, topPadding + 12, 24, 24))
            '日期与作者
            Dim who As String = If(tmp.CreatorId <> "" AndAlso GM.currentUser IsNot Nothing AndAlso tmp.CreatorId <> GM.currentUser.UserId, tmp.CreatorNickName & "  ", "")
            ' Strings.Left keeps the first 10 characters of SaveDate.
            g.DrawString(who & Strings.Left(tmp.SaveDate, 10), aFont, grey, New Rectangle(80, topPadding + 12, 220, 20), sFormat)
            ' Only the reader's own stored marks (Id <> -1) can be deleted; Click tests this box.
            If tmp.Id <> -1 Then
                g.DrawString("删除", aFont, If(_DeleteHoverIndex = i, orange, dark), New Rectangle(310, topPadding + 12, 40, 20))
            End If
            Select Case tmp.NoteType
                Case "N"
                    ' An N row shows the selection in up to two lines, a 52-pixel rounded box with
                    ' the note text, the image and audio counts, and a public or private label.
                    g.DrawString(tmp.SelectionContent, aFont, brown, New Rectangle(80, topPadding + 35, textWidth, 40), sFormat)
                    DrawRoundRectange(g, 80, topPadding + 80, textWidth, 52)
                    g.DrawString(tmp.Content, aFont, dark, New Rectangle(88, topPadding + 85, textWidth - 16, 20), sFormat)
                    g.DrawImage(My.Resources.ReadAttachmentIco, New Rectangle(90, topPadding + 110, 20, 15))
                    g.DrawString(tmp.ImageCount, aFont, dark, New Rectangle(114, topPadding + 108, 40, 20))
                    g.DrawImage(My.Resources.ReadAttachmentVoiceDisable, New Rectangle(150, topPadding + 108, 12, 20))
                    g.DrawString(tmp.AudioCount, aFont, dark, New Rectangle(168, topPadding + 108, 40, 20))
                    g.DrawString(If(tmp.IsPublic = Note.IsPublicFlag.Yes, "公开", "私有"), aFont, dark, New Rectangle(220, topPadding + 108, 50, 20))
                Case "H"
                    Dim markBrush As Brush = New SolidBrush(Color.FromArgb(254, 235, 107))
                    Try
                        ' If MarkColor cannot be parsed, the default yellow brush is kept.
                        markBrush = New SolidBrush(ColorTranslator.FromHtml(tmp.MarkColor))
                    Catch ex As Exception
                    End Try
                    g.FillRectangle(markBrush, New Rectangle(80, topPadding + 36, 4, 24))
                    g.DrawString(tmp.SelectionContent, aFont, brown, New Rectangle(90, topPadding + 35, textWidth - 10, 30), sFormat)
                Case "B"
                    g.DrawString(tmp.SelectionContent, aFont, brown, New Rectangle(80, topPadding + 33, textWidth, 22), sFormat)
            End Select
            topPadding += rowHeight
            ' The divider is drawn on the last pixel row of each row's band.
            g.DrawLine(linePen, 20, topPadding - 1, Me.Width - 20, topPadding - 1)
        Next
        '翻页
        If infoOfQuery IsNot Nothing AndAlso infoOfQuery.MineOrOurs <> NoteQuery.MineOrOursFlag.Mine Then
            ' The pager buttons sit 35 pixels above the bottom edge at x 70, 130, 190 and 260, the
            ' rectangles MouseMove tests, and the page counter is drawn at x 300.
            Dim y As Integer = Me.Height - 50 + 15
            g.DrawString("首页", aFont, If(_FirstHoverIndex = 1, orange, dark), New Rectangle(70, y, 35, 20))
            g.DrawString("上页", aFont, If(_PrevHoverIndex = 1, orange, dark), New Rectangle(130, y, 50, 20))
            g.DrawString("下页", aFont, If(_NextHoverIndex = 1, orange, dark), New Rectangle(190, y, 50, 20))
            g.DrawString("尾页", aFont, If(_EndHoverIndex = 1, orange, dark), New Rectangle(260, y, 35, 20))
            g.DrawString(infoOfQuery.PageIndex & "/" & infoOfQuery.PageCount, aFont, grey, New Rectangle(300, y, 50, 20))
        End If
    End Sub

    ''' <summary>
    ''' Appends to the current list rather than replacing it; a Nothing list returns before the book
    ''' and query are stored.
    ''' </summary>
    Public Sub AddNotes(ByRef newNote As List(Of Note), ByRef tmpBook As Book, ByRef tmpQuery As NoteQuery)
        If newNote Is Nothing Then
            Return
        End If
        _notes.AddRange(newNote)
        currentBook = tmpBook
        infoOfQuery = tmpQuery
        Me.RecalcHeight()
    End Sub
    ''' <summary>
    ''' The query and hover indices are kept; with no notes, OnPaint returns before the pager, so
    ''' the pager disappears.
    ''' </summary>
    Public Sub ClearAllNotes()
        _notes.Clear()
        currentBook = Nothing
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Only an empty list forces a height of 100 pixels; otherwise the current height is kept.
    ''' </summary>
    Private Sub RecalcHeight()
        If _notes.Count = 0 Then
            Me.Height = 100
        End If
        Me.Invalidate()
    End Sub

    Private Sub MyNoetPanel_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim firstRect As Rectangle = New Rectangle
        Dim prevRect As Rectangle = New Rectangle
        Dim nextRect As Rectangle = New Rectangle
        Dim endRect As Rectangle = New Rectangle
        If _IsLastPage = 1 Then
            firstRect = shouye
            prevRect = shangye
            nextRect = New Rectangle(190, Me.Height - 100 + 15, 50, 20)
            endRect = New Rectangle(260, Me.Height - 100 + 15, 35, 20)
        Else
            firstRect = New Rectangle(70, Me.Height - 50 + 15, 35, 20)
            prevRect = New Rectangle(130, Me.Height - 50 + 15, 50, 20)
            nextRect = New Rectangle(190, Me.Height - 50 + 15, 50, 20)
            endRect = New Rectangle(260, Me.Height - 50 + 15, 35, 20)
        End If
        ' A pointer over a pager button returns here before any row hover is updated, and each
        ' button clears the flags of the buttons tested before it.
        If firstRect.Contains(e.X, e.Y) Then
            If _FirstHoverIndex <> 1 Then
                _FirstHoverIndex = 1
                Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
            End If
            Return
        ElseIf prevRect.Contains(e.X, e.Y) Then
            _FirstHoverIndex = -1
            If _PrevHoverIndex <> 1 Then
                _PrevHoverIndex = 1
                Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
            End If
            Return
        ElseIf nextRect.Contains(e.X, e.Y) Then
            _FirstHoverIndex = -1
            _PrevHoverIndex = -1
            If _NextHoverIndex <> 1 Then
                _NextHoverIndex = 1
                Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
            End If
            Return
        ElseIf endRect.Contains(e.X, e.Y) Then
            _FirstHoverIndex = -1
            _PrevHoverIndex = -1
            _NextHoverIndex = -1
            If _EndHoverIndex <> 1 Then
                _EndHoverIndex = 1
                Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
            End If
            Return
        Else
            _FirstHoverIndex = -1
            _PrevHoverIndex = -1
            _NextHoverIndex = -1
            _EndHoverIndex = -1
            ' Outside the pager, the bottom 50-pixel strip is repainted on every move.
            Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
        End If
        ' Row hovers are cleared before the walk without a repaint; a changed hover in the walk,
        ' or the final reset, repaints.
        _DeleteHoverIndex = -1
        _NoteHoverIndex = -1
        _HighlightHoverIndex = -1
        _BookmarkHoverIndex = -1
        Dim deleteRect As Rectangle = New Rectangle(310, 0, 40, 20)
        ' Row hit boxes start at x 80 and are 340 wide, with the height of each type's row.
        Dim noteRect As Rectangle = New Rectangle(80, 0, 340, 142)
        Dim hightRect As Rectangle = New Rectangle(80, 0, 340, 70)
        Dim bookRect As Rectangle = New Rectangle(80, 0, 340, 60)
        Dim tmpChapter As Chapter = New Chapter
        If _notes.Count = 0 Then
            Return
        End If
        Dim leftPadding As Integer = 20
        Dim topPadding As Integer = 0
        For i As Integer = 0 To _notes.Count - 1
            Dim tmp As Note = _notes(i)
            ' Hit-testing stops at the first note with Id -1, so that row and every row after it
            ' get no hover.
            If tmp.Id = -1 Then
                Return
            End If
            If tmpChapter IsNot Nothing AndAlso tmpChapter.ChapterId <> tmp.ChapterUuid Then
                tmpChapter = Chapter.GetById(tmp.ChapterUuid)
                If tmpChapter IsNot Nothing Then
                    topPadding += 60
                End If
            End If
            ' The delete hover box spans topPadding + 5 to topPadding + 25.
            deleteRect.Location = New Point(310, topPadding + 5)
            ' A delete hover does not end the walk; the row test below also matches, since the box
            ' lies inside the row, so both hovers stay set.
            If tmp.Id <> -1 AndAlso deleteRect.Contains(e.X, e.Y) Then
                If _DeleteHoverIndex <> i Then
                    _DeleteHoverIndex = i
                    Me.Invalidate(New Rectangle(310, topPadding + 5, 40, 20))
                End If
            End If
            Select Case tmp.NoteType
                Case "N"
                    '笔记类
                    noteRect.Location = New Point(80, topPadding)
                    topPadding += 142
                    If noteRect.Contains(e.X, e.Y) Then
                        If _NoteHoverIndex <> i Then
                            _NoteHoverIndex = i
                            Me.Invalidate()
                        End If
                        Return
                    End If
                Case "H"
                    '高亮
                    hightRect.Location = New Point(80, topPadding)
                    topPadding += 70
                    If hightRect.Contains(e.X, e.Y) Then
                        If _HighlightHoverIndex <> i Then
                            _HighlightHoverIndex = i
                            Me.Invalidate()
                        End If
                        Return
                    End If
                Case "B"
                    '书签
                    bookRect.Location = New Point(80, topPadding)
                    topPadding += 60
                    If bookRect.Contains(e.X, e.Y) Then
                        If _BookmarkHoverIndex <> i Then
                            _BookmarkHoverIndex = i
                            Me.Invalidate()
                        End If
                        Return
                    End If
            End Select
        Next
        ' When nothing matched, all row hovers are cleared and the whole control is repainted.
        _NoteHoverIndex = -1
        _HighlightHoverIndex = -1
        _BookmarkHoverIndex = -1
        _DeleteHoverIndex = -1
        Me.Invalidate()
    End Sub

    Private Sub MyNoetPanel_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.Click
        ' The pager branches act on the flags MouseMove left rather than on e, set
        ' ReadForm.nQuery.PageStatus before raising the event, and do not return, so the row walk
        ' below still runs.
        If _FirstHoverIndex <> -1 Then
            ReadForm.nQuery.PageStatus = NoteQuery.PageFlag.First
            RaiseEvent LoadMoreNoteOnClick(Me)
        ElseIf _PrevHoverIndex <> -1 Then
            ReadForm.nQuery.PageStatus = NoteQuery.PageFlag.Prev
            RaiseEvent LoadMoreNoteOnClick(Me)
        ElseIf _NextHoverIndex <> -1 Then
            ReadForm.nQuery.PageStatus = NoteQuery.PageFlag._Next
            RaiseEvent LoadMoreNoteOnClick(Me)
        ElseIf _EndHoverIndex <> -1 Then
            ReadForm.nQuery.PageStatus = NoteQuery.PageFlag._End
            RaiseEvent LoadMoreNoteOnClick(Me)
        End If
        Dim deleteRect As Rectangle = New Rectangle(310, 0, 40, 20)
        Dim tmpChapter As Chapter = New Chapter
        If _notes.Count = 0 Then
            Return
        End If
        Dim leftPadding As Integer = 20
        Dim topPadding As Integer = 0
        For i As Integer = 0 To _notes.Count - 1
            Dim tmp As Note = _notes(i)
            ' Headings are counted as in OnPaint, so the offsets follow the drawn rows.
            If tmpChapter IsNot Nothing AndAlso tmpChapter.ChapterId <> tmp.ChapterUuid Then
                tmpChapter = Chapter.GetById(tmp.ChapterUuid)
                If tmpChapter IsNot Nothing Then
                    topPadding += 60
                End If
            End If
            ' Click's delete box spans topPadding + 14 to topPadding + 34, around the text drawn
            ' at + 12.
            deleteRect.Location = New Point(310, topPadding + 5 + 9)
            If tmp.Id <> -1 AndAlso deleteRect.Contains(e.X, e.Y) Then
                ' Only the first matching row raises the event, passing its MarkId.
                RaiseEvent DeleteToNoteOnClick(Me, tmp.MarkId)
                Return
            End If
            Select Case tmp.NoteType
                Case "N"
                    '笔记类
                    topPadding += 142
                Case "H"
                    '高亮
                    topPadding += 70
                Case "B"
                    '书签
                    topPadding += 60
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Raises JumpToNoteOnClick for the first row whose box contains the point; unlike MouseMove,
    ''' it does not stop at notes with Id -1.
    ''' </summary>
    Private Sub MyNoetPanel_DoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.DoubleClick
        Dim noteRect As Rectangle = New Rectangle(80, 0, 340, 142)
        Dim hightRect As Rectangle = New Rectangle(80, 0, 340, 70)
        Dim bookRect As Rectangle = New Rectangle(80, 0, 340, 60)
        Dim tmpChapter As Chapter = New Chapter
        If _notes.Count = 0 Then
            Return
        End If
        Dim leftPadding As Integer = 20
        Dim topPadding As Integer = 0
        For i As Integer = 0 To _notes.Count - 1
            Dim tmp As Note = _notes(i)
            If tmpChapter IsNot Nothing AndAlso tmpChapter.ChapterId <> tmp.ChapterUuid Then
                tmpChapter = Chapter.GetById(tmp.ChapterUuid)
                If tmpChapter IsNot Nothing Then
                    topPadding += 60
                End If
            End If
            Select Case tmp.NoteType
                Case "N"
                    '笔记类
                    noteRect.Location = New Point(80, topPadding)
                    topPadding += 142
                    If noteRect.Contains(e.X, e.Y) Then
                        RaiseEvent JumpToNoteOnClick(Me, tmp)
                        Return
                    End If
                Case "H"
                    '高亮
                    hightRect.Location = New Point(80, topPadding)
                    topPadding += 70
                    If hightRect.Contains(e.X, e.Y) Then
                        RaiseEvent JumpToNoteOnClick(Me, tmp)
                        Return
                    End If
                Case "B"
                    '书签
                    bookRect.Location = New Point(80, topPadding)
                    topPadding += 60
                    If bookRect.Contains(e.X, e.Y) Then
                        RaiseEvent JumpToNoteOnClick(Me, tmp)
                        Return
                    End If
            End Select
        Next
    End Sub
End Class
