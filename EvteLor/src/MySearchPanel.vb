''' <summary>
''' Search-results side panel that paints one of three lists (history, current-page matches, matches
''' elsewhere) as 60-pixel rows, and maps a double-click back onto the row under the cursor to raise
''' the matching event.
''' </summary>
Public Class MySearchPanel
    Public tmpChapter As Chapter
    ''' <summary>
    ''' Carries the index into _searchs of the double-clicked current-page row.
    ''' </summary>
    Public Event LoadSearchResultOnClick(sender As Object, tmpIndex As Integer)
    ''' <summary>
    ''' Carries the _searchList dictionary of the double-clicked row unchanged.
    ''' </summary>
    Public Event JumpSearchResultToNoteOnClick(sender As Object, tmpDict As IDictionary(Of String, Object))
    ''' <summary>
    ''' Carries the _historyList dictionary of the double-clicked row unchanged.
    ''' </summary>
    Public Event HistorySearchOnClick(sender As Object, tmpDict As IDictionary(Of String, Object))
    ''' <summary>
    ''' When True, both painting and hit-testing show only the history list and ignore the other two
    ''' lists.
    ''' </summary>
    Dim loadAndHistory As Boolean
    Dim searchText As String = ""
    ''' <summary>
    ''' Text lines of the current page; only lines containing searchText get a row.
    ''' </summary>
    Dim _searchs As List(Of String)
    ''' <summary>
    ''' Rows read from here use the keys "TITLE" and "SEARCH_COUNT".
    ''' </summary>
    Dim _searchList As IList(Of IDictionary(Of String, Object))
    ''' <summary>
    ''' Rows read from here use the key "SEARCH_TEXT".
    ''' </summary>
    Dim _historyList As IList(Of IDictionary(Of String, Object))

    Public Sub New()
        ' The panel is repainted in full on every Invalidate, so buffering keeps that redraw from
        ' flickering.
        Me.DoubleBuffered = True
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _searchs = New List(Of String)
        _searchList = New List(Of IDictionary(Of String, Object))
        _historyList = New List(Of IDictionary(Of String, Object))
    End Sub
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g = e.Graphics
        ' Every row is laid out from fixed offsets: sPx starts at 60, each row's text sits at sPx
        ' + 20 with a separator line at sPx, and sPx then grows by 60.
        g.Clear(BackColor)
        Dim sfFormatLeft As New StringFormat
        sfFormatLeft.Trimming = StringTrimming.EllipsisCharacter
        Dim sfFormatCenter As New StringFormat
        sfFormatCenter.Trimming = StringTrimming.EllipsisCharacter
        sfFormatCenter.Alignment = StringAlignment.Center
        Dim f As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim p As New Pen(Color.FromArgb(&HDE, &HD6, &HC3))
        g.DrawLine(New Pen(Color.FromArgb(&HD1, &HC0, &HA5)), 0, 0, 0, Height)
        Dim t As Integer = 20
        Dim sPx As Integer = 60
        ' History mode draws its own header and rows and returns, so the not-found message and the
        ' result lists are never drawn on top of it.
        If loadAndHistory Then
            g.DrawString("最近查找过的结果", f, New SolidBrush(Color.FromArgb(100, 100, 100)), New Rectangle(120, 20, 150, 30))
            If _historyList.Count > 0 Then
                For i As Integer = 0 To _historyList.Count - 1
                    g.DrawString(CStr(_historyList(i)("SEARCH_TEXT")), f, New SolidBrush(Color.FromArgb(&H75, &H5B, &H2B)), New Rectangle(20, sPx + 20, 330, 20), sfFormatLeft)
                    g.DrawLine(New Pen(Color.FromArgb(&HDE, &HD6, &HC3)), 20, sPx, 340, sPx)
                    sPx += 60
                Next
                ' Closes the last row with a separator; e.g. three history rows put separators at
                ' 60, 120, 180 and this final one at 240.
                g.DrawLine(New Pen(Color.FromArgb(&HDE, &HD6, &HC3)), 20, sPx, 340, sPx)
            End If
            Return
        End If
        ' With no current-page matches and no _searchList entries, only the not-found message
        ' is drawn and the method returns.
        If _searchs.Count = 0 AndAlso _searchList.Count = 0 Then
            '未找到
            Dim disText As String = searchText
            ' A 12-character search text is shown as its first 10 characters plus "..."; one of 11
            ' or fewer is shown whole.
            If searchText.Length > 11 Then
                disText = searchText.Substring(0, 10) & "..."
            End If
            Dim NoFindText As String = "未找到与""" & disText & """有关的内容"
            Dim sf As SizeF = g.MeasureString(NoFindText, f)
            ' The message is centred horizontally by subtracting its measured width from the panel
            ' width.
            g.DrawString(NoFindText, f, New SolidBrush(Color.FromArgb(100, 100, 100)), New Point(CInt((Width - sf.Width) / 2), 40))
            Return
        End If
        ' This branch uses the same sPx progression that the double-click handler retraces, so the
        ' two must change together.
        If _searchs.Count > 0 Then
            g.DrawString("当前页面查找结果", f, New SolidBrush(Color.FromArgb(100, 100, 100)), New Rectangle(120, 20, 150, 30))
            For i As Integer = 0 To _searchs.Count - 1
                Try
                    ' A line without searchText gives -1 here, Substring then throws, and the
                    ' Catch skips the row before sPx advances, which matches the Continue For in
                    ' the double-click handler.
                    Dim firstPos = _searchs(i).IndexOf(searchText)
                    Dim prefixSize = g.MeasureString(_searchs(i).Substring(0, firstPos), f)
                    ' Each line is drawn in three pieces, prefix, keyword in its own colour, then
                    ' the rest, with widths rounded up so the pieces do not overlap; a prefix
                    ' measuring 40.2 pixels puts the keyword at x = 20 + 41.
                    g.DrawString(_searchs(i).Substring(0, firstPos), f, New SolidBrush(Color.FromArgb(&H75, &H5B, &H2B)), New Rectangle(20, sPx + 20, CInt(Math.Ceiling(prefixSize.Width)), 20))
                    Dim lastWidth As Integer = CInt(Math.Ceiling(prefixSize.Width))
                    Dim keySize = g.MeasureString(searchText, f)
                    g.DrawString(searchText, f, New SolidBrush(Color.FromArgb(199, 130, 3)), New Rectangle(20 + lastWidth, sPx + 20, CInt(Math.Ceiling(keySize.Width)), 20))
                    lastWidth += Math.Ceiling(keySize.Width)
                    ' The remainder gets only the width left of 330, and the ellipsis trimming
                    ' cuts it off when it does not fit.
                    g.DrawString(_searchs(i).Substring(firstPos + searchText.Length), f, New SolidBrush(Color.FromArgb(&H75, &H5B, &H2B)), New Rectangle(20 + lastWidth, sPx + 20, 330 - lastWidth, 20), sfFormatLeft)
                    g.DrawLine(New Pen(Color.FromArgb(&HDE, &HD6, &HC3)), 20, sPx, 340, sPx)
                    sPx += 60
                Catch ex As Exception
                End Try
            Next
            g.DrawLine(New Pen(Color.FromArgb(&HDE, &HD6, &HC3)), 20, sPx, 340, sPx)
        End If
        If _searchList.Count > 0 Then
            ' sPx still 60 means no current-page row was drawn, so the heading takes the top slot
            ' at y = 20; otherwise it takes a row of its own, e.g. after two rows at sPx 180 the
            ' heading is at 200 and the first entry's text at 260.
            If sPx = 60 Then
                g.DrawString("更多查找结果", f, New SolidBrush(Color.FromArgb(100, 100, 100)), New Rectangle(130, 20, 150, 30))
            Else
                g.DrawString("更多查找结果", f, New SolidBrush(Color.FromArgb(100, 100, 100)), New Rectangle(130, sPx + 20, 150, 30))
                sPx += 60
            End If
            For i As Integer = 0 To _searchList.Count - 1
                ' DrawTitle stops drawing characters once it is 150 pixels past x = 20, which
                ' keeps the title clear of the count drawn at x = 200.
                Me.DrawTitle(CStr(_searchList(i)("TITLE")), Color.FromArgb(&H75, &H5B, &H2B), f, sfFormatLeft, g, 20, sPx + 20)
                g.DrawString(CStr(_searchList(i)("SEARCH_COUNT")), f, New SolidBrush(Color.FromArgb(&H99, &H99, &H99)), New Rectangle(200, sPx + 20, 150, 20), sfFormatLeft)
                g.DrawLine(New Pen(Color.FromArgb(&HDE, &HD6, &HC3)), 20, sPx, 340, sPx)
                sPx += 60
            Next
            g.DrawLine(New Pen(Color.FromArgb(&HDE, &HD6, &HC3)), 20, sPx, 340, sPx)
        End If
    End Sub
    ''' <summary>
    ''' Draws a title one character at a time, honouring &lt;sub&gt;, &lt;sup&gt;, &lt;span
    ''' style='...'&gt;, &lt;font face='...'&gt;, their closing tags and five entities. Each
    ''' character advances x by its measured width minus GM.glyphPadding (5).
    ''' </summary>
    Public Sub DrawTitle(strtitle As String, strColor As Color, f14 As Font, sf As StringFormat, g As Graphics, x As Integer, y As Integer)
        Dim temp As String = strtitle
        Dim startX As Integer = x
        Dim subFlag As Boolean = False
        Dim subBelow As Boolean
        Dim subAbove As Boolean
        Dim fontFlag As Boolean = False
        Dim fontFace As String = "微软雅黑"
        Dim fontSize As String = "14"
        Dim fontColor As Color = strColor
        Dim spanFlag As Boolean = False
        Dim charSize As SizeF
        ' The loop index is moved forward inside the body to skip over tags and entities; each
        ' skip is one less than the consumed length because Next adds the last 1.
        For i As Integer = 0 To temp.Length - 1
            Dim str = temp.Substring(i, 1)
            ' StartsWith does not throw near the end of the string, so a short tag there, such as
            ' "</b>", is handled by the general tag branch below.
            Try
                If str = "<" AndAlso temp.Substring(i).StartsWith("<sub>", StringComparison.Ordinal) Then
                    ' When the tag check fails, Exit Try leaves the tag handling, so this "<"
                    ' falls through and is drawn as an ordinary character.
                    If Not Chapter.TagsPaired(temp, "sub") Then Exit Try
                    subBelow = True
                    ' "<sub>" is five characters: 4 here plus the loop's 1.
                    i += 4
                    Continue For
                End If
                If str = "<" AndAlso temp.Substring(i).StartsWith("</sub>", StringComparison.Ordinal) Then
                    subBelow = False
                    i += 5
                    Continue For
                End If
                If str = "<" AndAlso temp.Substring(i).StartsWith("<sup>", StringComparison.Ordinal) Then
                    If Not Chapter.TagsPaired(temp, "sup") Then Exit Try
                    subAbove = True
                    i += 4
                    Continue For
                End If
                If str = "<" AndAlso temp.Substring(i).StartsWith("</sup>", StringComparison.Ordinal) Then
                    subAbove = False
                    i += 5
                    Continue For
                End If
                ' Tags not matched above are cut from "<" to the next ">" and lower-cased, so all
                ' later tag and attribute tests, and the fontFace values they produce, are
                ' case-insensitive.
                If str = "<" Then
                    Dim index As Integer = temp.IndexOf(">", i)
                    If index > i AndAlso (index - i) > 0 Then
                        Dim node As String = temp.Substring(i, (index - i + 1))
                        node = node.ToLower
                        ' "</font>" is seven characters, hence the check on the first 7 and the
                        ' skip of 6.
                        If node.Length > 6 AndAlso node.Substring(0, 7) = "</font>" Then
                            fontFlag = False
                            fontFace = "微软雅黑"
                            i += 6
                            Continue For
                        End If
                        If node.Length > 6 AndAlso node.Substring(0, 7) = "</span>" Then
                            spanFlag = False
                            fontColor = strColor
                            fontSize = "14"
                            i += 6
                            Continue For
                        End If
                        ' Only a node with single-quoted attribute text, found at an index above
                        ' 0, is read as a style here; otherwise it falls through to the font check
                        ' below.
                        If (node.Length > 5 AndAlso node.Contains("span")) Then
                            Dim str1 = node.IndexOf("'")
                            Dim str2 = node.IndexOf("'", str1 + 1)
                            Dim dicString As String = ""
                            If str1 > 0 AndAlso str2 > str1 Then
                                dicString = node.Substring(str1 + 1, str2 - str1 - 1)
                                Dim temps() As String = dicString.Split(";"c)
                                If temps.Length > 0 Then
                                    For j As Integer = 0 To temps.Length - 1
                                        Try
                                            ' Keys and values are used as split, without trimming;
                                            ' an entry with no colon makes the index (1) throw,
                                            ' and the inner Catch skips just that entry.
                                            Dim t0 = temps(j).Split(":"c)(0)
                                            Dim t1 = temps(j).Split(":"c)(1)
                                            Select Case t0
                                                Case "font-size"
                                                    Dim sizeValue As Single
                                                    ' fontSize only ever holds "14" or text that
                                                    ' Single.TryParse accepted, so the CSng calls in the
                                                    ' drawing branches receive a parseable value;
                                                    ' Continue For here moves to the next style entry.
                                                    If Not Single.TryParse(t1.Replace("px", ""), sizeValue) Then Continue For
                                                    fontSize = t1.Replace("px", "")
                                                    spanFlag = True
                                                    Continue For
                                                Case "color"
                                                    fontColor = ColorTranslator.FromHtml(t1)
                                                    spanFlag = True
                                                    Continue For
                                            End Select
                                        Catch ex As Exception
                                        End Try
                                    Next
                                End If
                                ' The whole span tag is consumed; e.g. a 30-character node moves i
                                ' by 29 before Next adds 1.
                                i += node.Length - 1
                                Continue For
                            End If
                        End If
                        If node.Length > 5 AndAlso node.Contains("font") Then
                            Dim str1 = node.IndexOf("face=")
                            If str1 > 0 Then
                                Dim str2 = node.IndexOf("'", str1 + 6)
                                If str2 > str1 Then
                                    ' The offset 6 skips "face=" and the opening quote; for "<font
                                    ' face='sjqy'>", face= is at 6, the quote search starts at 12,
                                    ' finds the closing quote at 16, and yields the 4 characters
                                    ' "sjqy".
                                    fontFace = node.Substring(str1 + 6, (str2 - str1 - 6))
                                End If
                            End If
                        End If
                        ' Any other complete tag, font or not, ends up here: it sets fontFlag and
                        ' is skipped without being drawn.
                        fontFlag = True
                        i += node.Length - 1
                        Continue For
                    End If
                End If
            Catch ex As Exception
            End Try
            ' Each recognised entity is replaced by its single character and the index moved past
            ' it; "&amp;" is five characters, so 4 plus the loop's 1. An unrecognised "&" is drawn
            ' as is.
            If str = "&" Then
                If temp.Substring(i).StartsWith("&lt;", StringComparison.Ordinal) Then
                    str = "<"
                    i += 3
                ElseIf temp.Substring(i).StartsWith("&gt;", StringComparison.Ordinal) Then
                    str = ">"
                    i += 3
                ElseIf temp.Substring(i).StartsWith("&amp;", StringComparison.Ordinal) Then
                    str = "&"
                    i += 4
                ElseIf temp.Substring(i).StartsWith("&nbsp;", StringComparison.Ordinal) Then
                    str = " "
                    i += 5
                ElseIf temp.Substring(i).StartsWith("&quot;", StringComparison.Ordinal) Then
                    str = """"
                    i += 5
                End If
            End If
            ' Once the pen is 150 pixels or more past the start, characters stop being drawn but
            ' the loop continues, so tags are still consumed to the end.
            If x - startX < 150 Then
                ' Sub and sup take priority over font and span settings and are drawn with f14,
                ' shifted 4 pixels down or up from the baseline row.
                If subBelow Then
                    Using br As New SolidBrush(fontColor)
                        g.DrawString(str, f14, br, New Rectangle(x, y + 4, 30, 30), sf)
                    End Using
                    charSize = g.MeasureString(str, f14, 50, sf)
                ElseIf subAbove Then
                    Using br As New SolidBrush(fontColor)
                        g.DrawString(str, f14, br, New Rectangle(x, y - 4, 30, 30), sf)
                    End Using
                    charSize = g.MeasureString(str, f14, 50, sf)
                ElseIf fontFlag Then
                    ' The base font uses the default face at the current size; the two named faces
                    ' then load a TTF file from the application folder, and a failure to load is
                    ' caught so drawing goes on with the font already made.
                    Dim drawFont As Font = New Font("微软雅黑", CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel)
                    If fontFace = "sjqy" Then
                        Dim fi = Application.StartupPath & "\sjqy.ttf"
                        Try
                            Dim pfc As New System.Drawing.Text.PrivateFontCollection
                            pfc.AddFontFile(fi)
                            Chapter.ReplaceFont(drawFont, New Font(pfc.Families(0), CSng(fontSize)))
                        Catch ex As Exception
                        End Try
                    ElseIf fontFace = "pinyin" Then
                        Dim fi = Application.StartupPath & "\pinyin.ttf"
                        Try
                            Dim pfc As New System.Drawing.Text.PrivateFontCollection
                            pfc.AddFontFile(fi)
                            Chapter.ReplaceFont(drawFont, New Font(pfc.Families(0), CSng(fontSize)))
                        Catch ex As Exception
                        End Try
                    Else
                        Chapter.ReplaceFont(drawFont, New Font(fontFace, CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel))
                    End If
                    Using br As New SolidBrush(fontColor)
                        g.DrawString(str, drawFont, br, New Rectangle(x, y, 30, 30), sf)
                    End Using
                    charSize = g.MeasureString(str, drawFont, 50, sf)
                    ' The per-character font is created and disposed on every character, so
                    ' nothing from it is kept between iterations.
                    drawFont.Dispose()
                ElseIf spanFlag Then
                    Dim drawFont As Font = New Font(fontFace, CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel)
                    If fontFace = "sjqy" Then
                        Dim fi = Application.StartupPath & "\sjqy.ttf"
                        Try
                            Dim pfc As New System.Drawing.Text.PrivateFontCollection
                            pfc.AddFontFile(fi)
                            Chapter.ReplaceFont(drawFont, New Font(pfc.Families(0), CSng(fontSize)))
                        Catch ex As Exception
                        End Try
                    ElseIf fontFace = "pinyin" Then
                        Dim fi = Application.StartupPath & "\pinyin.ttf"
                        Try
                            Dim pfc As New System.Drawing.Text.PrivateFontCollection
                            pfc.AddFontFile(fi)
                            Chapter.ReplaceFont(drawFont, New Font(pfc.Families(0), CSng(fontSize)))
                        Catch ex As Exception
                        End Try
                    Else
                        Chapter.ReplaceFont(drawFont, New Font(fontFace, CSng(fontSize), FontStyle.Regular, GraphicsUnit.Pixel))
                    End If
                    Using br As New SolidBrush(fontColor)
                        g.DrawString(str, drawFont, br, New Rectangle(x, y, 30, 30), sf)
                    End Using
                    charSize = g.MeasureString(str, drawFont, 50, sf)
                    drawFont.Dispose()
                Else
                    Using br As New SolidBrush(fontColor)
                        g.DrawString(str, f14, br, New Rectangle(x, y, 30, 30), sf)
                    End Using
                    charSize = g.MeasureString(str, f14, 50, sf)
                End If
                ' A full-width space (U+3000) advances a fixed 15 pixels and a normal space 10, so
                ' their measured widths are not used.
                If str = ChrW(&H3000) Then
                    x += 15
                ElseIf str = " " Then
                    x += 10
                Else
                    ' Other characters advance by their measured width less the padding, and CInt
                    ' rounds the result to the nearest whole pixel.
                    x = CInt(x + charSize.Width - GM.glyphPadding)
                End If

            Else
                ' subFlag makes the ellipsis appear only once, at the first character past the
                ' width limit.
                If Not subFlag Then
                    subFlag = True
                    Using br As New SolidBrush(strColor)
                        g.DrawString("...", f14, br, New Rectangle(x, y, 30, 30), sf)
                    End Using
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' A Nothing newSearch leaves every field and the display as they were.
    ''' </summary>
    Public Sub AddSears(ByRef newSearch As List(Of String), ByRef newList As IList(Of IDictionary(Of String, Object)), ByRef historyList As IList(Of IDictionary(Of String, Object)), ByRef tmpBool As Boolean, ByRef tmpText As String)
        If newSearch Is Nothing Then Exit Sub
        ' Current-page lines are appended rather than replaced, so they build up across calls
        ' until ClearAllNotes empties them.
        _searchs.AddRange(newSearch)
        ' The caller's list objects are kept by reference, not copied.
        _searchList = newList
        _historyList = historyList
        loadAndHistory = tmpBool
        searchText = tmpText
        Me.Invalidate()
    End Sub
    Public Sub ClearAllNotes()
        loadAndHistory = False
        _searchs.Clear()
        ' Since AddSears stored the caller's lists themselves, these Clear calls empty those same
        ' lists; searchText keeps its last value.
        _searchList.Clear()
        _historyList.Clear()
        Me.Invalidate()
    End Sub
    Private Sub MyNoetPanel_DoubleClick(sender As Object, e As MouseEventArgs) Handles Me.DoubleClick
        ' The hit box is the 330 by 20 text area of a row, so a click on the gap or separator
        ' between rows raises no event.
        Dim tmpRec As New Rectangle(20, 0, 330, 20)
        Dim startIndex As Integer = 20
        Dim sPx As Integer = 60
        If loadAndHistory Then
            If _historyList.Count > 0 Then
                For i As Integer = 0 To _historyList.Count - 1
                    tmpRec.Location = New Point(20, sPx + 20)
                    sPx += 60
                    ' tmpRec was placed before sPx advanced, so it still tests the current row.
                    If tmpRec.Contains(e.X, e.Y) Then
                        RaiseEvent HistorySearchOnClick(Me, _historyList(i))
                        Exit Sub
                    End If
                Next
            End If
            Return
        End If
        If _searchs.Count > 0 Then
            For i As Integer = 0 To _searchs.Count - 1
                ' Skipping lines without searchText without advancing sPx mirrors OnPaint, whose
                ' Catch drops those rows the same way.
                If _searchs(i).IndexOf(searchText) < 0 Then Continue For
                tmpRec.Location = New Point(20, sPx + 20)
                If tmpRec.Contains(e.X, e.Y) Then
                    RaiseEvent LoadSearchResultOnClick(Me, i)
                    Exit Sub
                End If
                sPx += 60
            Next
            '或者更多
            If sPx <> 60 Then sPx += 60
        End If
        ' By this point sPx has passed the heading row that OnPaint inserts only when current-page
        ' rows were drawn, so these boxes line up with the painted entries.
        If _searchList.Count > 0 Then
            For i As Integer = 0 To _searchList.Count - 1
                tmpRec.Location = New Point(20, sPx + 20)
                If tmpRec.Contains(e.X, e.Y) Then
                    RaiseEvent JumpSearchResultToNoteOnClick(Me, _searchList(i))
                    Exit Sub
                End If
                sPx += 60
            Next
        End If
    End Sub
End Class
