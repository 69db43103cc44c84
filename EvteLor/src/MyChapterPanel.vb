' Draws a vertical list of chapters: each has a 60 pixel header with an icon, a title, download
' progress and a button, then one 60 pixel row per section, and chapters of Type "P" are drawn as
' separator headings. AddChapter fills _chapter and a parallel _loadImg list of loading icons,
' which OnPaint shows or hides by the same index, and ClearAllChapter empties both lists. OnPaint,
' MouseMove and AddChapter each find every chapter's vertical offset by adding up the heights of
' the chapters before it, so their layout arithmetic has to stay in step. MouseMove records which
' download button or section is under the pointer, and Click reads that state to raise
' DownloadButtonOnClick or ChapterTitleOrImageOnClick.
Imports System.Drawing.Drawing2D
Public Class MyChapterPanel
    Inherits System.Windows.Forms.UserControl

    Private _chapter As List(Of Chapter)   '所有章话内容列表
    ''' <summary>
    ''' MouseMove refills this with the sections of the chapter it is currently hit-testing, so it
    ''' only describes the last chapter walked.
    ''' </summary>
    Private _section As List(Of Section)
    ''' <summary>
    ''' Holds one loading icon per chapter at the same index as _chapter, because OnPaint calls
    ''' _loadImg(i) for every non-separator chapter i.
    ''' </summary>
    Private _loadImg As List(Of PictureBox)
    Private currentBook As Book = Nothing
    ''' <summary>
    ''' Sections with this SectionId get the highlight title colour when their chapter is Ready.
    ''' RecalcSectionSection sets it.
    ''' </summary>
    Private currentSectionId As String = ""

    Private WithEvents _imageCacheCenter As ImageCacheCenter = ImageCacheCenter.Instance
    Private WithEvents _downloadCenter As DownloadCenter = DownloadCenter.Instance


    Private Const SECTION_HEIGHT As Integer = 60        '每个section的高度，包含上面一条线
    Private Const HEAD_HEIGHT As Integer = 60           '每个Chapter的开头部分的高度，包括上面一条线到title的底部
    Private Const LEFT_SECTION As Integer = 80          '每个section距离最左边的距离

    Public Event ChapterTitleOrImageOnClick(ByVal sender As Object, ByVal chapterId As String, ByVal fileUrl As String, ByVal SectionTitle As String, ByVal sectionId As String)
    Public Event DownloadButtonOnClick(ByVal sender As Object, ByVal clazzId As String)
    ''' <summary>
    ''' _hoverIndex is the chapter whose download button is under the pointer, and
    ''' _sectionHoverIndex with _chapterIndex names the hovered section title. -1 means none, and
    ''' MouseMove resets all four on every move.
    ''' </summary>
    Private _hoverIndex As Integer = -1
    Private _sectionIndex As Integer = -1
    Private _sectionHoverIndex As Integer = -1
    Private _chapterIndex As Integer = -1

    '_section 记录当前鼠标的section的信息，用于点击事件的时候传递给打开函数
    Private sectionId As String
    ''' <summary>
    ''' MouseMove copies these from a Section and Click passes them on unchanged. Each move clears
    ''' sectionId, while the other three keep their last values.
    ''' </summary>
    Private chapterId As String
    Private fileUrl As String
    Private sectionTitle As String

    Public Sub New()
        ' 此调用是设计器所必需的。
        InitializeComponent()

        '添加任何初始化代码。
        Me.DoubleBuffered = True
        ' OnPaint and AddChapter assume these lists exist, so they are created before any chapter
        ' can be added or painted.
        _chapter = New List(Of Chapter)
        _section = New List(Of Section)
        _loadImg = New List(Of PictureBox)
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        g.Clear(Me.BackColor)

        Dim titleHeight As Integer = 120

        Dim forMat0 As New StringFormat
        forMat0.Trimming = StringTrimming.EllipsisCharacter
        Dim forMat1 = New StringFormat
        forMat1.Trimming = StringTrimming.EllipsisCharacter
        forMat1.Alignment = StringAlignment.Center

        Dim fontChapter As Font = New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim fontSP As Font = New Font("微软雅黑", 18, FontStyle.Regular, GraphicsUnit.Pixel)

        Dim _pen As New Pen(Color.FromArgb(222, 214, 195))
        ' With no chapters only the hint is drawn, and the height is left as it is.
        If _chapter.Count = 0 Then
            Dim hint As String = "加载章节失败，请再次加载！"
            Dim sz As SizeF = g.MeasureString(hint, fontChapter)
            g.DrawString(hint, fontChapter, Brushes.Gray, New Point(((Me.Width - sz.Width) / 2), 40))
        Else
            '绘制第一条线
            g.DrawLine(_pen, 20, 0, 340, 0)

            ' lastChapterHeight is the running top offset of the current chapter. For example,
            ' with a first chapter of 2 sections the next one starts at 0 + 2*60 + 60 = 180.
            Dim lastChapterHeight As Integer = 0  '前面一个chapter的高度
            Dim totalHeight As Integer = 0    '所有chapter的cell的高度

            For i As Integer = 0 To _chapter.Count - 1
                Dim curChapter As Chapter = _chapter(i)
                If curChapter.Type = "P" Then '当确定条目的是分隔符的时候
                    If i <> 0 Then
                        ' A separator adds the full height of the entry before it, header plus
                        ' sections, whatever that entry's type.
                        lastChapterHeight = _chapter(i - 1).Sections.Count * 60 + 60 + lastChapterHeight
                    End If
                    '绘制分隔符题目 Sp title
                    Using spBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
                        g.DrawString(curChapter.Title, fontSP, spBrush, New Rectangle(20, lastChapterHeight + 20, 320, 25), forMat0)
                    End Using
                    '绘制线
                    g.DrawLine(_pen, 20, lastChapterHeight + 60, 340, lastChapterHeight + 60)
                Else
                    If i <> 0 Then
                        If _chapter(i - 1).Type = "P" Then
                            ' After a separator only its 60 pixel heading is added, so a chapter
                            ' following a separator at 0 starts at 60.
                            lastChapterHeight = 60 + lastChapterHeight
                        Else
                            lastChapterHeight = _chapter(i - 1).Sections.Count * 60 + 60 + lastChapterHeight
                        End If
                    End If
                    '绘制chapter 中的图片
                    g.DrawImage(curChapter.Image, New Rectangle(20, lastChapterHeight + 10, 40, 40))
                    ' A chapter that is neither free nor paid is drawn grey, gets no download
                    ' button, and its click is ignored.
                    If curChapter.FreeFlag <> "Y" AndAlso curChapter.PayFlag <> "Y" Then
                        '   ChangeToGrayImage可能导致异常，黑色区域内的四边不为透明的情况下，会导致绘制显示黑色轮廓
                        UM.ChangeToGrayImage(curChapter.Image)
                    End If
                    '当确定条目是chapter的时候

                    '绘制链接占的长度
                    Dim wid As Integer
                    'Chapter标题绘制
                    Chapter.DrawTitle(curChapter.Title, Color.FromArgb(117, 91, 43), fontChapter, forMat0, g, LEFT_SECTION, lastChapterHeight + 15)

                    ' The loading icon shows while copying, or while unzipping when no download is
                    ' active or paused. It is hidden once the chapter is Ready, and otherwise
                    ' while not copying.
                    If curChapter.isCopying Then
                        _loadImg(i).Show()
                    ElseIf curChapter.Status = Chapter.ChapterStatus.Downloading OrElse curChapter.Status = Chapter.ChapterStatus.DownloadPaused Then
                        wid = 0
                        If curChapter.DownloadPercent <> 0 Then
                            ' The bar is 235 pixels wide at 100%. At 50% this gives CInt(117.5),
                            ' which rounds to even as 118 pixels.
                            wid = CInt(curChapter.DownloadPercent * 235 / 100)
                        End If
                        'start point 上，最粗4，图片到摘要 8

                        ' set style
                        Using backBrush As New SolidBrush(Color.FromArgb(225, 225, 225)), barBrush As New SolidBrush(Color.FromArgb(0, 120, 133))
                            g.FillRectangle(backBrush, New Rectangle(LEFT_SECTION, lastChapterHeight + 47, 235, 3))
                            g.FillRectangle(barBrush, New Rectangle(LEFT_SECTION, lastChapterHeight + 47, wid, 3))
                        End Using
                        ' end style
                    ElseIf curChapter.IsUnzipping Then

                        _loadImg(i).Show()
                    ElseIf curChapter.Status = Chapter.ChapterStatus.Ready AndAlso Not curChapter.IsUnzipping Then

                        _loadImg(i).Hide()
                    ElseIf curChapter.isCopying = False Then
                        _loadImg(i).Hide()
                    End If
                    ' The button appears only for free or paid chapters. The hovered variant is
                    ' used when the pointer is over this chapter's button.
                    If curChapter.FreeFlag <> "Y" AndAlso curChapter.PayFlag <> "Y" Then
                        '不需要显示按钮的时候直接什么都不做
                    ElseIf _hoverIndex = i Then


                        ' No button while Ready, Unzipping or copying. A running download shows
                        ' the stop icon, and a paused or not yet started one shows the download
                        ' icon.
                        If curChapter.Status <> Chapter.ChapterStatus.Ready AndAlso curChapter.Status <> Chapter.ChapterStatus.Unzipping AndAlso curChapter.isCopying = False Then
                            If curChapter.Status = Chapter.ChapterStatus.DownloadPaused Then
                                g.DrawImage(My.Resources.Resources.ReaddownHover, New Rectangle(324, lastChapterHeight + 40, 16, 16))
                            ElseIf curChapter.Status = Chapter.ChapterStatus.Downloading Then
                                g.DrawImage(My.Resources.Resources.ReadStopHover, New Rectangle(324, lastChapterHeight + 40, 16, 16))
                            Else
                                g.DrawImage(My.Resources.Resources.ReaddownHover, New Rectangle(324, lastChapterHeight + 40, 16, 16))
                            End If
                        End If
                    Else
                        If curChapter.Status <> Chapter.ChapterStatus.Ready AndAlso curChapter.Status <> Chapter.ChapterStatus.Unzipping AndAlso curChapter.isCopying = False Then
                            If curChapter.Status = Chapter.ChapterStatus.DownloadPaused Then
                                g.DrawImage(My.Resources.Resources.Readdown, New Rectangle(324, lastChapterHeight + 40, 16, 16))
                            ElseIf curChapter.Status = Chapter.ChapterStatus.Downloading Then
                                g.DrawImage(My.Resources.Resources.ReadStop, New Rectangle(324, lastChapterHeight + 40, 16, 16))
                            Else
                                g.DrawImage(My.Resources.Resources.Readdown, New Rectangle(324, lastChapterHeight + 40, 16, 16))
                            End If

                        End If
                    End If

                    Dim sectionIndex As Integer = 0
                    For j As Integer = 0 To curChapter.Sections.Count - 1
                        ' The separator line at the top of section row j is at y = offset + 60 +
                        ' j*60.
                        g.DrawLine(_pen, LEFT_SECTION, lastChapterHeight + 60 + sectionIndex * 60, 340, lastChapterHeight + 60 + sectionIndex * 60)
                        '绘制section标题及右边的进度
                        If curChapter.Status = Chapter.ChapterStatus.Ready Then
                            ' Title colour priority is the hovered section first, then the current
                            ' section, then the default. Sections of chapters that are not Ready
                            ' all use one muted colour.
                            If _sectionHoverIndex = j AndAlso _chapterIndex = i Then
                                ' The title y is offset + 80 + j*60, which places it 20 pixels
                                ' into its 60 pixel row.
                                Chapter.DrawTitle(curChapter.Sections(j).Title, Color.FromArgb(120, 120, 120), fontChapter, forMat0, g, LEFT_SECTION, lastChapterHeight + LEFT_SECTION + sectionIndex * 60)
                            ElseIf curChapter.Sections(j).SectionId = currentSectionId Then
                                Chapter.DrawTitle(curChapter.Sections(j).Title, Color.FromArgb(199, 130, 3), fontChapter, forMat0, g, LEFT_SECTION, lastChapterHeight + LEFT_SECTION + sectionIndex * 60)
                            Else
                                Chapter.DrawTitle(curChapter.Sections(j).Title, Color.FromArgb(133, 91, 43), fontChapter, forMat0, g, LEFT_SECTION, lastChapterHeight + LEFT_SECTION + sectionIndex * 60)
                            End If
                        Else
                            Chapter.DrawTitle(curChapter.Sections(j).Title, Color.FromArgb(176, 161, 139), fontChapter, forMat0, g, LEFT_SECTION, lastChapterHeight + LEFT_SECTION + sectionIndex * 60)
                        End If

                        ' This closes the chapter at offset + 60 + count*60. A chapter with no
                        ' sections never enters the loop, so it gets no closing line.
                        g.DrawLine(_pen, 20, lastChapterHeight + 60 + curChapter.Sections.Count * 60, 340, lastChapterHeight + 60 + curChapter.Sections.Count * 60)
                        sectionIndex = sectionIndex + 1

                    Next
                End If
                ' This is overwritten on each pass, so after the loop it is the bottom edge of the
                ' last entry.
                totalHeight = lastChapterHeight + 60 + curChapter.Sections.Count * 60
            Next

            ' Under Mono a resize during paint drops what was painted, so a changed height paints again.
            If Me.Height <> totalHeight Then
                ' Changing Height fires a new paint that measures the same total again, so the
                ' resize settles after one extra pass.
                Me.Height = totalHeight
                Me.Invalidate()
            End If
        End If
        ' The fonts, formats and pen are created on every paint and released here. The stock
        ' Brushes and resource images are not disposed.
        forMat0.Dispose()
        forMat1.Dispose()
        fontChapter.Dispose()
        fontSP.Dispose()
        _pen.Dispose()
    End Sub

    Public Sub AddChapter(ByRef newChapter As Chapter)
        If newChapter Is Nothing Then
            Return
        End If
        ' The list overload adds the chapter's loading icon, which OnPaint looks up by index.
        AddChapter(New List(Of Chapter) From {newChapter})
    End Sub

    Public Sub AddChapter(ByRef newChapter As List(Of Chapter))
        If newChapter Is Nothing Then
            Return
        End If
        Dim lastChapterHeight As Integer
        ' Offsets start below the chapters already listed (at 0 after ClearAllChapter). Each icon
        ' sits at x 326, y offset+40, inside the 16 pixel button square drawn at 324.
        For Each listed As Chapter In _chapter
            ' The new icons start below the chapters already held. For example, existing chapters
            ' of 1 and 3 sections give 120 + 240 = 360.
            lastChapterHeight = listed.Sections.Count * 60 + lastChapterHeight + 60
        Next
        _chapter.AddRange(newChapter)
        For i As Integer = 0 To newChapter.Count - 1
            ' The first new chapter uses the offset summed above, and each later one adds the
            ' height of the new chapter before it.
            If i <> 0 Then
                lastChapterHeight = newChapter(i - 1).Sections.Count * 60 + lastChapterHeight + 60
            End If
            Dim loadImg As PictureBox = New PictureBox()
            ' The icon is placed at offset + 40 and starts hidden until OnPaint decides to show
            ' it.
            loadImg.Location = New Point(326, lastChapterHeight + 40)
            loadImg.Size = New Size(12, 12)
            loadImg.Image = My.Resources.Resources.ReadLoading
            loadImg.Hide()
            _loadImg.Add(loadImg)
            Me.Controls.Add(loadImg)
        Next
        RecalcHeight()
    End Sub

    Public Sub ClearAllChapter()
        _chapter.Clear()
        _loadImg.Clear()
        ' This removes every child control, including the loading icons, so _loadImg and Controls
        ' stay matched.
        Me.Controls.Clear()
        ' Later paints only resize the control when chapters exist, so an empty panel keeps this
        ' height.
        Me.Height = 1000
        Me.Invalidate()
    End Sub

    Private Sub RecalcHeight()
        ' When chapters exist the height is left to OnPaint, which sets it to the painted total.
        If _chapter.Count = 0 Then
            Me.Height = 100
        End If
        Me.Invalidate()
    End Sub

    Public Sub RecalcSectionSection(ByRef _sectionId As String)
        ' The new id takes effect on the next paint through the title colour choice in OnPaint.
        currentSectionId = _sectionId
        Me.Invalidate()
    End Sub
    Private Sub NewChapterPanel_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        If _chapter.Count = 0 Then
            Return
        End If
        ' This is the hit area of the download button, a 16 pixel square at x 324 that is moved to
        ' each chapter's offset + 40.
        Dim rc As Rectangle = New Rectangle(324, 0, 16, 16)

        Dim lastChapterHeight As Integer
        ' All hover state is cleared first, so a move that hits nothing leaves no stale highlight.
        _sectionIndex = -1
        _hoverIndex = -1
        _sectionHoverIndex = -1
        _chapterIndex = -1
        sectionId = ""

        For i As Integer = 0 To _chapter.Count - 1
            If i <> 0 Then

                If _chapter(i - 1).Type = "P" Then
                    lastChapterHeight = 60 + lastChapterHeight
                Else
                    lastChapterHeight = _chapter(i - 1).Sections.Count * 60 + 60 + lastChapterHeight
                End If

            End If

            ' The offset arithmetic here matches OnPaint, so the hit box lines up with the drawn
            ' button.
            rc.Location = New Point(rc.Left, lastChapterHeight + 40)
            If rc.Contains(e.X, e.Y) Then
                If _hoverIndex = i Then
                    Return
                End If
                ' A button hit takes priority over section hits for this chapter and ends the
                ' walk.
                _hoverIndex = i
                Me.Invalidate(GetRedrawRectangle(i))
                Return
            Else
                Dim rect As Rectangle = New Rectangle(92, 0, 188, 60)
                ' rect covers a section row from x 80 with width 188. rectSection covers x 0 to
                ' 281 over the chapter's header row, and it stays the same for every j.
                Dim rectSection As Rectangle = New Rectangle(0, 0, 281, 60)
                _section.Clear()
                For j As Integer = 0 To _chapter(i).Sections.Count - 1
                    _section.Add(_chapter(i).Sections(j))
                    If j = 0 Then
                        rect.Location = New Point(LEFT_SECTION, lastChapterHeight + 60)
                    Else
                        rect.Location = New Point(LEFT_SECTION, lastChapterHeight + 60 + j * 60)
                    End If

                    rectSection.Location = New Point(0, lastChapterHeight)

                    ' Over the header row, j = 0 is tested first while _sectionIndex is -1, so the
                    ' chapter's first section is selected.
                    If rectSection.Contains(e.X, e.Y) Then
                        If _sectionIndex <> j Then
                            ' A selection already captured earlier in this same walk is kept.
                            If chapterId <> "" AndAlso fileUrl <> "" AndAlso sectionId <> "" Then
                                Return
                            End If
                            chapterId = _section(j).ChapterId
                            sectionTitle = _section(j).Title
                            fileUrl = _section(j).FileUrl
                            sectionId = _section(j).SectionId
                            Invalidate(GetRedrawRectangle(_sectionIndex))
                            _sectionIndex = j
                            Invalidate(GetRedrawRectangle(i))
                            Return
                        End If

                    ElseIf rect.Contains(e.X, e.Y) Then
                        ' Hovering a section title marks it for the hover colour and captures its
                        ' data for Click. The walk then continues through later rows.
                        If _sectionIndex <> j Then

                            _sectionHoverIndex = j
                            _chapterIndex = i
                            chapterId = _section(j).ChapterId
                            sectionTitle = _section(j).Title
                            fileUrl = _section(j).FileUrl
                            sectionId = _section(j).SectionId
                            Invalidate(GetRedrawRectangle(_sectionIndex))
                            Invalidate(GetRedrawRectangle(i))
                        End If
                    End If
                Next
            End If
        Next
        ' This is reached only when no button was hit, so the button hover is cleared and the area
        ' repainted.
        rc = GetRedrawRectangle(_hoverIndex)
        _hoverIndex = -1
        Invalidate(rc)

    End Sub
    Private Sub NewChapterPanel_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.Click
        ' Click relies on the state left by the last MouseMove, not on the click position.
        If _hoverIndex <> -1 Then    '处理下载请求
            ' Locked chapters draw no button, so a click on that spot does nothing.
            If _chapter(_hoverIndex).FreeFlag <> "Y" AndAlso _chapter(_hoverIndex).PayFlag <> "Y" Then
                Exit Sub
            End If
            RaiseEvent DownloadButtonOnClick(Me, _chapter(_hoverIndex).ChapterId)
        Else
            ' A click away from any section has an empty sectionId after the last move, so no
            ' event is raised.
            If sectionId <> "" Then
                RaiseEvent ChapterTitleOrImageOnClick(Me, chapterId, fileUrl, sectionTitle, sectionId)
            End If
        End If
    End Sub


    ''' <summary>
    ''' This returns the whole client area for any index, in range or not, so every Invalidate that
    ''' uses it repaints the entire panel.
    ''' </summary>
    Private Function GetRedrawRectangle(ByVal index As Integer) As Rectangle
        If index < 0 OrElse index > _chapter.Count - 1 Then
            Return New Rectangle(0, 0, Me.Width, Me.Height)
        End If
        Return New Rectangle(0, 0, Me.Width, Me.Height)
    End Function

End Class
