Option Strict Off
''' <summary>
''' Rows are laid out by walking _notes in order: a 60 px heading whenever the chapter changes, then
''' 142 px for a note, 70 for a highlight and 60 for a bookmark. MouseMove, Click and DoubleClick
''' each repeat this walk, so their offsets must stay in step.
''' </summary>
Public Class MyNotePanel
    Private currentBook As New Book
    Private _notes As List(Of Note)
    Private infoOfQuery As NoteQuery
    Private _DeleteHoverIndex As Integer = -1
    Private _NoteHoverIndex As Integer = -1
    Private _HighlightHoverIndex As Integer = -1
    Private _BookmarkHoverIndex As Integer = -1
    Private _FirstHoverIndex As Integer = -1
    Private _PrevHoverIndex As Integer = -1
    Private _NextHoverIndex As Integer = -1
    Private _EndHoverIndex As Integer = -1
    ''' <summary>
    ''' Only the value 1 changes anything: MouseMove then takes the first and previous buttons from
    ''' shouye and shangye, and puts next and end 100 px above the bottom instead of 50.
    ''' </summary>
    Private _IsLastPage As Integer = -1
    Private shouye As Rectangle
    Private shangye As Rectangle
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
    End Sub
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
    End Sub
    ''' <summary>
    ''' Appends to the current list rather than replacing it, so call ClearAllNotes first for a
    ''' fresh page. A Nothing list returns early and leaves the book and query untouched.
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
    Public Sub ClearAllNotes()
        _notes.Clear()
        ' The height is left as it is; only RecalcHeight on an empty list sets it back to 100.
        currentBook = Nothing
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Only an empty list changes the height; a non-empty list keeps whatever height the owner set.
    ''' </summary>
    Private Sub RecalcHeight()
        If _notes.Count = 0 Then
            Me.Height = 100
        End If
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Pager buttons are tested first and return early, so while the pointer is on one, the row
    ''' hover indices keep their last values.
    ''' </summary>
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
            ' Buttons sit 15 px into the bottom 50 px strip; with Height 600 they span y 565 to
            ' 585.
            firstRect = New Rectangle(70, Me.Height - 50 + 15, 35, 20)
            prevRect = New Rectangle(130, Me.Height - 50 + 15, 50, 20)
            nextRect = New Rectangle(190, Me.Height - 50 + 15, 50, 20)
            endRect = New Rectangle(260, Me.Height - 50 + 15, 35, 20)
        End If
        If firstRect.Contains(e.X, e.Y) Then
            If _FirstHoverIndex <> 1 Then
                _FirstHoverIndex = 1
                Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
            End If
            Return
        ElseIf prevRect.Contains(e.X, e.Y) Then
            If _PrevHoverIndex <> 1 Then
                _PrevHoverIndex = 1
                Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
            End If
            Return
        ElseIf nextRect.Contains(e.X, e.Y) Then
            If _NextHoverIndex <> 1 Then
                _NextHoverIndex = 1
                Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
            End If
            Return
        ElseIf endRect.Contains(e.X, e.Y) Then
            If _EndHoverIndex <> 1 Then
                _EndHoverIndex = 1
                Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
            End If
            Return
        Else
            ' Any position off the buttons clears all four pager flags. Click reads these flags,
            ' so a click acts on the button hovered by the last move.
            _FirstHoverIndex = -1
            _PrevHoverIndex = -1
            _NextHoverIndex = -1
            _EndHoverIndex = -1
            Me.Invalidate(New Rectangle(0, Me.Height - 50, Me.Width, 50))
        End If
        _DeleteHoverIndex = -1
        _NoteHoverIndex = -1
        _HighlightHoverIndex = -1
        _BookmarkHoverIndex = -1
        Dim deleteRect As Rectangle = New Rectangle(310, 0, 40, 20)
        Dim noteRect As Rectangle = New Rectangle(80, 0, 340, 142)
        Dim hightRect As Rectangle = New Rectangle(80, 0, 340, 70)
        Dim bookRect As Rectangle = New Rectangle(80, 0, 340, 60)
        ' Starting from a new Chapter rather than Nothing makes the first note look up its
        ' chapter. If GetById returns Nothing, tmpChapter stays Nothing and no later note adds a
        ' heading offset.
        Dim tmpChapter As Chapter = New Chapter
        If _notes.Count = 0 Then
            Return
        End If
        Dim leftPadding As Integer = 20
        Dim topPadding As Integer = 0
        For i As Integer = 0 To _notes.Count - 1
            Dim tmp As Note = _notes(i)
            ' An Id of -1 ends the walk at once. Every row hover index is left at -1, and the
            ' repaint at the end is skipped.
            If tmp.Id = -1 Then
                Return
            End If
            If tmpChapter IsNot Nothing AndAlso tmpChapter.ChapterId <> tmp.ChapterUuid Then
                tmpChapter = Chapter.GetById(tmp.ChapterUuid)
                If tmpChapter IsNot Nothing Then
                    topPadding += 60
                End If
            End If
            deleteRect.Location = New Point(310, topPadding + 5)
            ' There is no Return here: the delete box (x 310 to 350) lies inside the row body (x
            ' 80 to 420), so the row hover below is set too. Click tests this box 9 px lower.
            If tmp.Id <> -1 AndAlso deleteRect.Contains(e.X, e.Y) Then
                If _DeleteHoverIndex <> i Then
                    _DeleteHoverIndex = i
                    Me.Invalidate(New Rectangle(310, topPadding + 5, 40, 20))
                End If
            End If
            ' The rectangle is placed at the row's top before topPadding moves past it. A NoteType
            ' other than N, H or B takes no height.
            Select Case tmp.NoteType
                Case "N"
                    '笔记类
                    noteRect.Location = New Point(80, topPadding)
                    topPadding += 142
                    If noteRect.Contains(e.X, e.Y) Then
                        If _NoteHoverIndex <> i Then
                            _NoteHoverIndex = i
                            ' The whole control is repainted because the previously hovered row
                            ' may be anywhere in the list.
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
        ' Reached when the pointer is over no row; this repaints the whole control on every such
        ' move.
        _NoteHoverIndex = -1
        _HighlightHoverIndex = -1
        _BookmarkHoverIndex = -1
        _DeleteHoverIndex = -1
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The pager flags come from the last MouseMove. After LoadMoreNoteOnClick is raised, this
    ''' falls through to the delete test against the current list.
    ''' </summary>
    Private Sub MyNoetPanel_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.Click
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
        ' Unlike MouseMove, an Id of -1 does not stop this walk; such a row only skips the delete
        ' test.
        For i As Integer = 0 To _notes.Count - 1
            Dim tmp As Note = _notes(i)
            If tmpChapter IsNot Nothing AndAlso tmpChapter.ChapterId <> tmp.ChapterUuid Then
                tmpChapter = Chapter.GetById(tmp.ChapterUuid)
                If tmpChapter IsNot Nothing Then
                    topPadding += 60
                End If
            End If
            deleteRect.Location = New Point(310, topPadding + 5 + 9)
            If tmp.Id <> -1 AndAlso deleteRect.Contains(e.X, e.Y) Then
                ' Passes MarkId, not Id, and stops at the first row whose delete box holds the
                ' point.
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
    ''' Raises JumpToNoteOnClick for the first row whose body contains the point. The delete box
    ''' area is part of the body, so a double-click there also jumps.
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
