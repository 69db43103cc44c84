' Draws a custom-painted, scrollless list of notes and turns mouse clicks into a selected note.
' AddNotes replaces the held notes and optionally the selected index, then invalidates so OnPaint
' redraws every note in a fixed 154-pixel row. The click handler maps the click's Y position to a
' row, stores it as the selection, raises NoteCheckChange, and then raises NoteListInfoOnClick
' depending on ReadForm.MessageForNoteColse: directly when it is 0, or after an OK confirmation
' when it is 2. _notes and _selectIndex are the state shared by painting and clicking.
Imports EvteLor.NoteReading

Public Class MyNoteListPanel

    ''' <summary>
    ''' Created in the constructor, so painting and clicking can rely on it being non-null.
    ''' </summary>
    Private _notes As List(Of Note)
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        DoubleBuffered = True

        _notes = New List(Of Note)()

    End Sub

    ''' <summary>
    ''' Holds -1 when no note is highlighted; otherwise it is a row index into _notes.
    ''' </summary>
    Private _selectIndex As Integer = -1
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics
        g = e.Graphics
        g.Clear(BackColor)
        Dim stringFormat = New StringFormat()
        stringFormat.Trimming = StringTrimming.EllipsisCharacter

        Dim dataFont = New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)

        '绘制panel的外边框

        g.DrawRectangle(New Pen(New SolidBrush(Color.FromArgb(178, 178, 178))), New Rectangle(0, 0, 293, Height - 1))

        ' With no notes, only the outer border is drawn.
        If _notes.Count = 0 Then
            Return
        End If

        ' Row i starts at y = i * 154. For i = 2, the date is at y 318, the snippet at 343, the
        ' content box at 388, and the attachment icons at 425.
        For i As Integer = 0 To _notes.Count - 1
            Dim currentNote = _notes(i)
            ' DateTime.Parse throws if SaveDate is not a parseable date, which aborts the paint.
            g.DrawString(DateTime.Parse(currentNote.SaveDate).ToString("yyyy-MM-dd"), dataFont, New SolidBrush(Color.FromArgb(200, 200, 200)), New Rectangle(15, i * 154 + 10, 100, 20))

            ' The selected row's snippet uses the orange brush and the others use brown, so
            ' changing _selectIndex only shows after a repaint.
            If _selectIndex = i Then
                g.DrawString(currentNote.SelectionContent, dataFont, New SolidBrush(Color.FromArgb(244, 125, 49)), New Rectangle(15, i * 154 + 35, 261, 40), stringFormat)
            Else
                g.DrawString(currentNote.SelectionContent, dataFont, New SolidBrush(Color.FromArgb(117, 91, 43)), New Rectangle(15, i * 154 + 35, 261, 40), stringFormat)
            End If

            g.DrawRectangle(New Pen(New SolidBrush(Color.FromArgb(233, 223, 213))), New Rectangle(15, i * 154 + 80, 261, 62))

            g.DrawString(currentNote.Content, dataFont, New SolidBrush(Color.FromArgb(100, 100, 100)), New Rectangle(25, i * 154 + 87, 240, 20), stringFormat)


            g.DrawImage(My.Resources.ReadAttachmentIco, New Rectangle(27, i * 154 + 100 + 17, 20, 15))
            g.DrawString(currentNote.ImageCount, dataFont, New SolidBrush(Color.FromArgb(101, 100, 100)), New Rectangle(53, i * 154 + 100 + 15, 50, 20))

            g.DrawImage(My.Resources.ReadAttachmentVoiceDisable, New Rectangle(80, i * 154 + 100 + 17, 12, 20))
            g.DrawString(currentNote.AudioCount, dataFont, New SolidBrush(Color.FromArgb(101, 100, 100)), New Rectangle(105, i * 154 + 100 + 15, 50, 20))

            If currentNote.IsPublic = Note.IsPublicFlag.Yes Then
                g.DrawImage(My.Resources.ReadNoteCreatePublic, New Rectangle(212, i * 154 + 100 + 17, 14, 16))
                g.DrawString("公开", dataFont, New SolidBrush(Color.FromArgb(101, 100, 100)), New Rectangle(231, i * 154 + 100 + 15, 50, 20))
            Else
                g.DrawImage(My.Resources.ReadNoteCreatePrivate, New Rectangle(212, i * 154 + 100 + 17, 14, 16))
                g.DrawString("私有", dataFont, New SolidBrush(Color.FromArgb(101, 100, 100)), New Rectangle(231, i * 154 + 100 + 15, 50, 20))
            End If
            If i <> 0 Then
                g.DrawLine(New Pen(Color.FromArgb(222, 214, 195)), 15, i * 154, 364, i * 154)
            End If
        Next

        g.DrawLine(New Pen(Color.FromArgb(222, 214, 195)), 15, _notes.Count * 154, 364, _notes.Count * 154)

    End Sub

    ''' <summary>
    ''' A null list is ignored and the previous notes stay. A tmpSelect of -1 keeps the current
    ''' selection instead of clearing it. Neither ByRef argument is assigned here.
    ''' </summary>
    Public Sub AddNotes(ByRef newNote As List(Of Note), ByRef tmpSelect As Integer)
        If newNote Is Nothing Then
            Return
        End If

        _notes.Clear()
        _notes.AddRange(newNote)

        If tmpSelect <> -1 Then
            _selectIndex = tmpSelect
        End If
        Me.Invalidate()

    End Sub

    Private WithEvents _noteRoundList As New MyRoundPanel()

    Public Event NoteCheckChange(ByVal sender As Object)

    ''' <summary>
    ''' Hit rows are 261 by 154 pixels starting at x 15. A click at y 400 falls in row 2 (308 to
    ''' 461).
    ''' </summary>
    Private Sub MyNoteListPanel_Click(sender As Object, e As MouseEventArgs) Handles MyBase.Click
        Dim tmpRnt As Rectangle = New Rectangle(15, 0, 261, 154)
        ' The selection is cleared before hit-testing, so a click outside every row leaves nothing
        ' selected.
        _selectIndex = -1

        If _notes.Count = 0 Then
            Return
        End If
        Dim i As Integer
        For i = 0 To _notes.Count - 1
            tmpRnt.Location = New Point(15, i * 154)
            If tmpRnt.Contains(e.X, e.Y) Then
                If _selectIndex = i Then
                    Exit For
                Else
                    _selectIndex = i
                End If
                ' Fires for every hit, before the MessageForNoteColse check, so listeners see the
                ' new selection even when NoteListInfoOnClick is not raised.
                RaiseEvent NoteCheckChange(Me)


                If ReadForm.MessageForNoteColse = 0 Then
                    RaiseEvent NoteListInfoOnClick(Me, _notes, i)
                    Me.Invalidate(GetRedrawRectangle(i))

                    tmpRnt = GetRedrawRectangle(_selectIndex)
                    Me.Invalidate(tmpRnt)
                ElseIf ReadForm.MessageForNoteColse = 2 Then

                    ' When cancelled, _selectIndex still holds the clicked row, but no repaint is
                    ' requested here.
                    If MessageBox.Show("放弃当前修改的笔记？", "提示", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                        RaiseEvent NoteListInfoOnClick(Me, _notes, i)
                        Me.Invalidate(GetRedrawRectangle(i))

                        tmpRnt = GetRedrawRectangle(_selectIndex)
                        Me.Invalidate(tmpRnt)
                    End If
                End If

                ' Only the first matching row is handled.
                Return
            End If
        Next

    End Sub

    ''' <summary>
    ''' Returns the whole client area for any index, so each invalidation in the click handler
    ''' repaints the full list.
    ''' </summary>
    Private Function GetRedrawRectangle(ByVal index As Integer) As Rectangle
        If index < 0 OrElse index > _notes.Count - 1 Then
            Return New Rectangle(0, 0, Width, Height)
        End If
        Return New Rectangle(0, 0, Width, Height)
    End Function

    ''' <summary>
    ''' Only the right-hand corners get 10-pixel arcs; the left corners stay square.
    ''' </summary>
    Private Sub DrawRoundRectange(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim p As Pen = New Pen(Color.FromArgb(233, 223, 213))
        g.DrawLine(p, x, y, width + x - 5, y)
        g.DrawLine(p, x, y + height, width + x - 5, y + height)
        g.DrawLine(p, x, y, x, y + height)
        g.DrawLine(p, x + width, y + 5, x + width, y + height - 5)
        g.DrawArc(p, x + width - 10, y + height - 10, 10, 10, 360, 90)
        g.DrawArc(p, x + width - 10, y, 10, 10, 270, 90)
    End Sub

    ''' <summary>
    ''' Fills a body 5 pixels short on the right, then a side strip and two quarter pies to round
    ''' the right-hand corners.
    ''' </summary>
    Private Sub FillRoundRectangle(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal color As Color)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        Dim b As Brush = New SolidBrush(color)
        g.FillRectangle(b, x, y, width - 5, height)
        g.FillRectangle(b, x + width - 10, y + 5, 10, height - 10)
        g.FillPie(b, x + width - 11, y + height - 11, 11, 11, 360, 90)
        g.FillPie(b, x + width - 11, y, 11, 11, 270, 90)
    End Sub

    ''' <summary>
    ''' Carries the full note list and the clicked row index, so a handler can read the note as
    ''' note(currentInfo).
    ''' </summary>
    Public Event NoteListInfoOnClick(ByVal sender As Object, ByVal note As List(Of Note), ByVal currentInfo As Integer)

End Class
