''' <summary>
''' Draws a clickable table of contents for one book as an owner-painted control: a book-title row,
''' then each chapter, then that chapter's sections, each row 25 px high and indented 60, 75 or 90
''' px. AddRange takes the list, sizes the control to fit every row and requests a repaint. OnPaint
''' redraws all rows and rebuilds two maps from row rectangle to an "Id,Title" string. MouseMove
''' uses those maps to record the hovered row in tempRe, which OnPaint compares against to pick the
''' highlight colour. MouseUp uses the same maps to raise ClickChatperEvent or ClickSectionsEvent.
''' DrawTitle renders each title one character at a time and interprets a small set of inline tags
''' and entities.
''' </summary>
Public Class MyDiscussBookCatalog

    Dim booklist As New List(Of BookCatalog)

    ''' <summary>
    ''' Rebuilt on every paint and maps each book-title and chapter row rectangle to "Id,Title"; the
    ''' book row uses BookId and BookName. Every row gets a Y 25 px below the previous one, so the
    ''' Add calls never meet a duplicate key.
    ''' </summary>
    Dim postionChapter As New Dictionary(Of Rectangle, String)

    ''' <summary>
    ''' Section rows only, keyed the same way, with "SectionId,Title" values; MouseUp checks this
    ''' map after postionChapter.
    ''' </summary>
    Dim postionSecion As New Dictionary(Of Rectangle, String)

    ''' <summary>
    ''' Serves both as the height of one row and as the vertical step between rows, so AddRange's
    ''' height formula and OnPaint's layout stay in step.
    ''' </summary>
    Private Const CONTENTHEIGHT As Integer = 25

    ''' <summary>
    ''' X of the book-title row; the chapter rows (75) and section rows (90) use literal offsets in
    ''' OnPaint.
    ''' </summary>
    Private Const LEFTMARGIN As Integer = 60

    ''' <summary>
    ''' Raised from MouseUp for the book-title row as well as chapter rows, with the stored
    ''' "Id,Title" string as Id.
    ''' </summary>
    Public Event ClickChatperEvent(ByVal sender As Object, ByVal Id As String)

    ''' <summary>
    ''' Takes the catalog, sizes the control to fit it and schedules a paint; OnPaint does the
    ''' actual layout.
    ''' </summary>
    Public Sub AddRange(ByRef list As List(Of BookCatalog))


        ' booklist holds the caller's list itself, so clearing here also empties the list given on
        ' an earlier call.
        If booklist IsNot list Then booklist.Clear()
        ' A Nothing or empty list returns before resizing or invalidating, so the control keeps
        ' its old height until something else repaints it.
        If list Is Nothing Then
            Exit Sub
        End If

        If list.Count = 0 Then
            Exit Sub
        End If
        ' Stored by reference, not copied: later changes to the list appear on the next paint, but
        ' Height is only recomputed here.
        booklist = list

        '计算控件高度
        Dim height As Integer = CONTENTHEIGHT
        ' One row for the book title plus one per chapter and one per section, e.g. two chapters
        ' with 3 and 0 sections give 25 + 25 + 75 + 25 = 150 px.
        For i As Integer = 0 To booklist.Count - 1
            height += CONTENTHEIGHT

            height += booklist(i).Sections.Count * CONTENTHEIGHT

        Next
        Me.Height = height
        '渲染数据

        Invalidate()

    End Sub

    ''' <summary>
    ''' Lays out every row top to bottom, draws each title through DrawTitle and records each row's
    ''' rectangle for the mouse handlers.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        ' With nothing to draw, the maps are still emptied so hover and click find no rows.
        If booklist.Count <= 0 Then
            postionChapter.Clear()
            postionSecion.Clear()
            Exit Sub
        End If
        Dim postionY As Integer = 0
        ' Partial invalidations from MouseMove still run this whole method, so the maps are
        ' rebuilt with identical rectangles each time.
        postionChapter.Clear()
        postionSecion.Clear()

        Dim gr As Graphics = e.Graphics

        '清除上一次由此Graphics对象绘制的所有内容。
        gr.Clear(Color.White)
        gr.PageUnit = GraphicsUnit.Pixel


        ' Pixel units at size 14 match the default size "14" that DrawTitle uses for styled text;
        ' disposed at the end of this method.
        Dim font As Font = New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)

        Dim sf As StringFormat = New StringFormat
        sf.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        '长出部分用...省略,使用Ellipsis可解决
        sf.Trimming = StringTrimming.EllipsisCharacter


        '绘制章节的序号和名称
        Dim iC As Integer

        Dim [iS] As Integer
        ' Rectangles compare by value, so a row is highlighted only when MouseMove stored exactly
        ' this rectangle in tempRe.
        Dim tempLocation As Rectangle = New Rectangle(LEFTMARGIN, postionY, 550, CONTENTHEIGHT)
        If tempLocation = tempRe Then

            DrawTitle(booklist(0).BookName, Color.FromArgb(39, 186, 201), font, sf, gr, LEFTMARGIN, postionY)
        Else
            DrawTitle(booklist(0).BookName, Color.FromArgb(100, 100, 100), font, sf, gr, LEFTMARGIN, postionY)
        End If

        ' The title row always comes from the first entry's BookName and BookId, whatever the
        ' other entries hold.
        postionChapter.Add(New Rectangle(LEFTMARGIN, postionY, 550, CONTENTHEIGHT), booklist(0).BookId & "," & booklist(0).BookName)

        postionY += CONTENTHEIGHT

        For iC = 0 To booklist.Count - 1

            tempLocation = New Rectangle(75, postionY, 550, CONTENTHEIGHT)
            If tempLocation = tempRe Then

                DrawTitle(booklist(iC).Title, Color.FromArgb(39, 186, 201), font, sf, gr, 75, postionY)
            Else
                DrawTitle(booklist(iC).Title, Color.FromArgb(100, 100, 100), font, sf, gr, 75, postionY)
            End If

            ' The same rectangle that was just drawn is stored so a MouseUp inside it maps back to
            ' this chapter.
            postionChapter.Add(New Rectangle(75, postionY, 550, CONTENTHEIGHT), booklist(iC).ChapterId & "," & booklist(iC).Title)

            postionY += CONTENTHEIGHT
            '如果章节下面有小节，研究小节名称和序号
            If booklist(iC).Sections IsNot Nothing AndAlso booklist(iC).Sections.Count > 0 Then

                ' Unlike AddRange, this loop guards against a Nothing Sections list.
                For [iS] = 0 To booklist(iC).Sections.Count - 1
                    tempLocation = New Rectangle(90, postionY, 550, CONTENTHEIGHT)
                    If tempLocation = tempRe Then

                        DrawTitle(booklist(iC).Sections([iS]).Title, Color.FromArgb(39, 186, 201), font, sf, gr, 90, postionY)
                    Else
                        DrawTitle(booklist(iC).Sections([iS]).Title, Color.FromArgb(100, 100, 100), font, sf, gr, 90, postionY)
                    End If

                    postionSecion.Add(New Rectangle(90, postionY, 550, CONTENTHEIGHT), booklist(iC).Sections([iS]).SectionId & "," & booklist(iC).Sections([iS]).Title)
                    postionY += CONTENTHEIGHT
                Next

            End If

        Next

        ' The font and StringFormat are created on every paint, so they are released here.
        font.Dispose()
        sf.Dispose()

    End Sub
    ''' <summary>
    ''' The row currently under the pointer, set only by MouseMove; it starts as an empty rectangle,
    ''' which never equals a 550-px-wide row.
    ''' </summary>
    Dim tempRe As Rectangle
    ''' <summary>
    ''' Chapter rows are tested first, and only the first hit raises an event; rows do not overlap,
    ''' so at most one matches anyway.
    ''' </summary>
    Private Sub MyDiscussBookCatalog_MouseUp(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        ' 点击章节
        If postionChapter.Count > 0 Then

            For Each item As KeyValuePair(Of Rectangle, String) In postionChapter
                Dim re As Rectangle = item.Key
                Dim p As Point = New Point(e.X, e.Y)
                If re.Contains(p) Then
                    RaiseEvent ClickChatperEvent(Me, item.Value)
                    Exit Sub
                End If
            Next
        End If

        ' 点击小节
        If postionSecion.Count > 0 Then

            For Each item As KeyValuePair(Of Rectangle, String) In postionSecion
                Dim re As Rectangle = item.Key
                Dim p As Point = New Point(e.X, e.Y)
                If re.Contains(p) Then
                    ' Section clicks pass the "SectionId,Title" string, split by neither handler
                    ' here.
                    RaiseEvent ClickSectionsEvent(Me, item.Value)
                    Exit Sub
                End If
            Next
        End If

    End Sub

    ''' <summary>
    ''' The previously highlighted row, kept so it can be repainted in grey when another row takes
    ''' the highlight.
    ''' </summary>
    Dim tempRe2 As Rectangle
    ''' <summary>
    ''' Switches the highlight only when the pointer enters a different row; moving off every row
    ''' leaves tempRe unchanged.
    ''' </summary>
    Private Sub MyDiscussBookCatalog_MouseMove(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        For Each item As KeyValuePair(Of Rectangle, String) In postionChapter
            Dim re As Rectangle = item.Key
            If re.Contains(e.X, e.Y) AndAlso item.Key <> tempRe Then
                tempRe = item.Key
                Invalidate(tempRe)
                ' Repainting both the new and the old row lets OnPaint recolour just those two
                ' rectangles.
                Invalidate(tempRe2)
                tempRe2 = tempRe
                Exit Sub
            End If
        Next

        For Each item As KeyValuePair(Of Rectangle, String) In postionSecion
            Dim re As Rectangle = item.Key
            If re.Contains(e.X, e.Y) AndAlso item.Key <> tempRe Then
                tempRe = item.Key
                Invalidate(tempRe)
                Invalidate(tempRe2)
                tempRe2 = tempRe
                Exit Sub
            End If
        Next

    End Sub
    ''' <summary>
    ''' 绘制，考虑样式问题
    ''' </summary>
    Public Sub DrawTitle(ByVal strtitle As String, ByVal strColor As Color, ByVal f14 As Font, sf As StringFormat, g As Graphics, ByVal x As Integer, ByVal y As Integer)
        ' Room kept free on the right: with Width 600, x 75 and linew 130, characters are drawn
        ' while left - 75 < 470.
        Dim linew As Integer = 0
        If Me.Width > 500 Then
            linew = 130
        Else
            linew = 125
        End If
        '特殊字体
        Dim fontname As String = "微软雅黑"

        '临时绘制数据
        Dim content As String = strtitle
        Dim isSub As Boolean = False
        Dim isSup As Boolean = False
        Dim doshow As Boolean = False '如果超了一行 不再显示
        Dim isfont As Boolean = False '是否font
        Dim oldfontsize As String = "14"
        Dim oldcolor As Color = strColor
        Dim showspanstyle As Boolean = False '是否显示span样式

        Dim left As Integer = x
        Dim top As Integer = y
        ' Drawing stays on one line (top never changes), so left - nextline is simply the width
        ' used so far.
        Dim nextline As Integer = x '换行的时候是此坐标
        ' i is advanced inside the loop to skip over whole tags and entities; the Next then moves
        ' one past them.
        For i As Integer = 0 To content.Length - 1
            Dim s As String = content.Substring(i, 1)

            Try
                '如果是标记
                If s = "<" AndAlso content.Substring(i).StartsWith("<sub>", StringComparison.Ordinal) Then
                    ' If the tags are not paired, nothing else in this ElseIf chain runs and "<"
                    ' is drawn as a literal character.
                    If Chapter.TagsPaired(content, "sub") Then
                        isSub = True
                        ' "<sub>" is 5 characters: 4 skipped here plus the loop's own step.
                        i = i + 4
                        Continue For
                    End If
                ElseIf s = "<" AndAlso content.Substring(i).StartsWith("</sub>", StringComparison.Ordinal) Then
                    isSub = False
                    i = i + 5
                    Continue For
                ElseIf s = "<" AndAlso content.Substring(i).StartsWith("<sup>", StringComparison.Ordinal) Then
                    If Chapter.TagsPaired(content, "sup") Then
                        isSup = True
                        i = i + 4
                        Continue For
                    End If
                ElseIf s = "<" AndAlso content.Substring(i).StartsWith("</sup>", StringComparison.Ordinal) Then
                    isSup = False
                    i = i + 5
                    Continue For
                ElseIf s = "<" Then
                    ' A "<" with no later ">" yields -1, fails this test and is drawn as text.
                    Dim firstindex As Integer = content.IndexOf(">", i)
                    If firstindex > i AndAlso firstindex - i > 0 Then


                        Dim stylecontent As String = content.Substring(i, firstindex - i + 1)
                        ' Lowercased, so every tag test and the extracted face name are lowercase,
                        ' matching the "sjqy" and "pinyin" checks below.
                        stylecontent = stylecontent.ToLower
                        '比如<font color=''></font>，就是一个完整的style样式
                        If stylecontent.Length > 6 AndAlso stylecontent.Substring(0, 7) = "</font>" Then
                            isfont = False
                            fontname = "微软雅黑"
                            i = i + 6
                            Continue For

                        ElseIf stylecontent.Length > 6 AndAlso stylecontent.Substring(0, 7) = "</span>" Then
                            showspanstyle = False
                            oldcolor = strColor
                            oldfontsize = "14"
                            i = i + 6
                            Continue For

                        ElseIf stylecontent.Length > 5 AndAlso stylecontent.Contains("span") Then
                            ' The style value is taken between the first two single quotes, e.g.
                            ' "font-size:16px;color:#ff0000" from a style='...' attribute.
                            Dim styleleftindex As Integer = stylecontent.IndexOf("'")
                            Dim styleendindex As Integer = stylecontent.IndexOf("'", styleleftindex + 1)
                            Dim style As String = ""
                            If styleleftindex > 0 AndAlso styleendindex > styleleftindex Then
                                style = stylecontent.Substring(styleleftindex + 1, styleendindex - styleleftindex - 1)
                                Dim stylearr() As String = style.Split(";")
                                If stylearr.Length > 0 Then
                                    For j As Integer = 0 To stylearr.Length - 1
                                        Try

                                            ' An entry without a colon throws here, and the Catch
                                            ' skips just that entry; an unparsable colour does the
                                            ' same.
                                            Dim name As String = stylearr(j).Split(":")(0)
                                            Dim value As String = stylearr(j).Split(":")(1)

                                            Select Case name
                                                Case "font-size"
                                                    Dim sizevalue As Single
                                                    ' oldfontsize is only replaced when the number
                                                    ' parses, so the later CType(oldfontsize, Single)
                                                    ' conversions get numeric text.
                                                    If Single.TryParse(value.Replace("px", ""), sizevalue) Then
                                                        oldfontsize = value.Replace("px", "")
                                                        showspanstyle = True
                                                    End If
                                                Case "color"
                                                    oldcolor = ColorTranslator.FromHtml(value)
                                                    showspanstyle = True
                                            End Select


                                        Catch ex As Exception

                                        End Try
                                    Next
                                End If
                                ' Skips the whole tag; a span with no quoted style does not reach
                                ' this line and instead falls through to the font handling.
                                i = i + stylecontent.Length - 1
                                Continue For

                            End If

                        End If

                        If stylecontent.Length > 5 AndAlso stylecontent.Contains("font") Then
                            ' The +6 steps over face= and its opening quote, so <font
                            ' face='pinyin'> yields fontname "pinyin".
                            Dim fontnameleftindex As Integer = stylecontent.IndexOf("face=")
                            If fontnameleftindex > 0 Then
                                Dim fontnameendindex As Integer = stylecontent.IndexOf("'", fontnameleftindex + 6)
                                If fontnameendindex > fontnameleftindex Then
                                    fontname = stylecontent.Substring(fontnameleftindex + 6, fontnameendindex - fontnameleftindex - 6)
                                End If

                            End If

                        End If

                        '找到最后
                        isfont = True
                        ' Every other tag, recognised or not, ends here: styled drawing is
                        ' switched on and the whole tag is skipped.
                        i = i + stylecontent.Length - 1
                        Continue For

                    End If

                End If
            Catch ex As Exception


            End Try


            '特殊字符处理
            If s = "&" Then
                Try
                    ' Near the end of the string a Substring overruns and throws; the Catch leaves
                    ' s as "&", which is then drawn.
                    If content.Substring(i, 4) = "&lt;" Then
                        s = "<"
                        i = i + 3
                    ElseIf content.Substring(i, 4) = "&gt;" Then
                        s = ">"
                        i = i + 3
                    ElseIf content.Substring(i, 5) = "&amp;" Then

                        s = "&"
                        i = i + 4
                    ElseIf content.Substring(i, 6) = "&nbsp;" Then
                        s = " "
                        i = i + 5
                    ElseIf content.Substring(i, 6) = "&quot;" Then
                        s = """"
                        i = i + 5

                    End If
                Catch ex As Exception

                End Try
            End If

            '在范围内就绘制
            If left - nextline < Me.Width - linew Then

                Dim currentsize As SizeF
                ' Every branch uses oldcolor, so a span colour also applies to sub, sup and font
                ' text.
                Using br As New SolidBrush(oldcolor)


                '下标
                If isSub Then


                    ' Subscript and superscript are offset 4 px down or up and always use the base
                    ' 14 px font; they take priority over font and span styling.
                    g.DrawString(s, f14, br, New Rectangle(left, top + 4, 30, 30), sf)

                    currentsize = g.MeasureString(s, f14, 50, sf)

                ElseIf isSup Then
                    g.DrawString(s, f14, br, New Rectangle(left, top - 4, 30, 30), sf)

                    currentsize = g.MeasureString(s, f14, 50, sf)
                ElseIf isfont Then
                    ' Font size comes from the last span font-size, or "14" if none.
                    Dim nf As Font = New Font("微软雅黑", CType(oldfontsize, Single), FontStyle.Regular, GraphicsUnit.Pixel)
                    Dim pfc As System.Drawing.Text.PrivateFontCollection = Nothing

                    ' These two face names load a font file from the application folder; on any
                    ' failure the Catch keeps the font built from fontname.
                    If fontname = "sjqy" Then
                        Dim sjqy As String
                        sjqy = Application.StartupPath & "\sjqy.ttf"
                        Try
                            pfc = New System.Drawing.Text.PrivateFontCollection()
                            pfc.AddFontFile(sjqy)
                            Chapter.ReplaceFont(nf, New Font(pfc.Families(0), CType(oldfontsize, Single)))
                        Catch ex As Exception

                        End Try
                    ElseIf fontname = "pinyin" Then
                        Dim pinyin As String
                        pinyin = Application.StartupPath & "\pinyin.ttf"
                        Try
                            pfc = New System.Drawing.Text.PrivateFontCollection()
                            pfc.AddFontFile(pinyin)
                            Chapter.ReplaceFont(nf, New Font(pfc.Families(0), CType(oldfontsize, Single)))
                        Catch ex As Exception

                        End Try
                    Else
                        Chapter.ReplaceFont(nf, New Font(fontname, CType(oldfontsize, Single), FontStyle.Regular, GraphicsUnit.Pixel))
                    End If

                    ' Each character gets its own 30 x 30 box at the running left position.
                    g.DrawString(s, nf, br, New Rectangle(left, top, 30, 30), sf)

                    currentsize = g.MeasureString(s, nf, 50, sf)
                    ' The per-character font and collection are released straight after measuring,
                    ' so each styled character builds them anew.
                    nf.Dispose()
                    If pfc IsNot Nothing Then pfc.Dispose()

                ElseIf showspanstyle Then

                    '先合并
                    Dim nf As Font = New Font(fontname, CType(oldfontsize, Single), FontStyle.Regular, GraphicsUnit.Pixel)
                    Dim pfc As System.Drawing.Text.PrivateFontCollection = Nothing

                    If fontname = "sjqy" Then
                        Dim sjqy As String
                        sjqy = Application.StartupPath & "\sjqy.ttf"
                        Try
                            pfc = New System.Drawing.Text.PrivateFontCollection()
                            pfc.AddFontFile(sjqy)
                            Chapter.ReplaceFont(nf, New Font(pfc.Families(0), CType(oldfontsize, Single)))
                        Catch ex As Exception

                        End Try
                    ElseIf fontname = "pinyin" Then
                        Dim pinyin As String
                        pinyin = Application.StartupPath & "\pinyin.ttf"
                        Try
                            pfc = New System.Drawing.Text.PrivateFontCollection()
                            pfc.AddFontFile(pinyin)
                            Chapter.ReplaceFont(nf, New Font(pfc.Families(0), CType(oldfontsize, Single)))
                        Catch ex As Exception

                        End Try
                    Else
                        Chapter.ReplaceFont(nf, New Font(fontname, CType(oldfontsize, Single), FontStyle.Regular, GraphicsUnit.Pixel))
                    End If

                    g.DrawString(s, nf, br, New Rectangle(left, top, 30, 30), sf)

                    currentsize = g.MeasureString(s, nf, 50, sf)
                    nf.Dispose()
                    If pfc IsNot Nothing Then pfc.Dispose()

                Else
                    '普通字符

                    g.DrawString(s, f14, br, New Rectangle(left, top, 30, 30), sf)

                    currentsize = g.MeasureString(s, f14, 50, sf)
                End If
                End Using


                ' A full-width space advances 15 px and an ASCII space, including one from &nbsp;,
                ' advances 7 px; measured widths are not used for either.
                If s = "　" Then
                    left = left + 15
                ElseIf s = " " Then
                    left = left + 7
                Else
                    ' Measured width minus GM.glyphPadding (5 px) trims the padding MeasureString adds around a
                    ' single glyph. For example, left 60 with a measured width of 19.4 gives
                    ' CInt(74.4) = 74. Full-width and ASCII spaces use fixed advances instead.
                    left = CInt(left + currentsize.Width - GM.glyphPadding)
                End If

            Else
                '超过每行的长度
                If Not doshow Then
                    '如果还不显示那就显示
                    doshow = True

                    ' Drawn once in the row's base colour; after that the remaining characters are
                    ' skipped, though tags are still parsed.
                    Using br As New SolidBrush(strColor)
                        g.DrawString("...", f14, br, New Rectangle(left, top, 30, 30), sf)
                    End Using
                End If


            End If

        Next

    End Sub

    ''' <summary>
    ''' Raised from MouseUp for section rows only, carrying the "SectionId,Title" string stored in
    ''' postionSecion.
    ''' </summary>
    Public Event ClickSectionsEvent(ByVal sender As Object, ByVal Id As String)
End Class
