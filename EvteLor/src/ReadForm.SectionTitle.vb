' Brings the reader form in line with the section currently shown in the embedded browser, and
' renders that section's title. NearSection reads the file, section and chapter ids from the
' page's script. It then looks up the neighbouring files in the local SQLite table T_FILE to set
' the previous and next buttons, and reloads notes and resources. AddRbText writes the title into
' a RichTextBox by parsing a small HTML-like markup one character at a time. JumpToNote either
' scrolls to a mark in the current page, or stores the note in NoteListBtn.Tag and loads the other
' section. NearSection picks that stored note up on its next run, jumps to it and clears it.
#Region " 命名空间和模块引用 "

Imports System
Imports System.IO
Imports System.IO.IsolatedStorage
Imports System.Data.SQLite
Imports Newtonsoft
Imports Newtonsoft.Json.Linq
Imports System.Threading.Thread
Imports System.Web
Imports System.Drawing.Text
Imports System.Runtime.InteropServices
Imports Awesomium.Core
Imports Awesomium.Windows
Imports System.Reflection.MethodBase
Imports OMCS.Passive

#End Region

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

#Region " 属性变量 "

    ' JS变量

#End Region

#Region " 私有方法 "

    ''' <summary>
    ''' 根据目前的CurrentSection，填充其前、后文件信息。
    ''' </summary>
    Private Sub NearSection()

        ' 标志已完成精确到节的流程
        Me.documentAndJSObjectReady = 2
        Dim jsResult As Awesomium.Core.JSValue


        ''################读到CurrentFileId#################
        jsResult = Me.ContentBrowser.ExecuteJavascriptWithResult("MIGlobals.getFileUuid()")
        ' currentFileId is set before any jump below, because JumpToNote compares the note's file
        ' uuid against it to decide between scrolling in place and loading another section.
        Me.currentFileId = jsResult.ToString()

        ''################读到Section#################
        jsResult = Me.ContentBrowser.ExecuteJavascriptWithResult("MIGlobals.getSectionUuid()")
        ' currentSection and readSection are each filled by their own GetById call on the same
        ' section uuid taken from the page.
        Me.currentSection = Section.GetById(jsResult.ToString())
        'readSection
        Me.readSection = Section.GetById(jsResult.ToString())

        ''################读到Chapter#################
        jsResult = Me.ContentBrowser.ExecuteJavascriptWithResult("MIGlobals.getChapterUuid()")
        Me.currentChapter = Chapter.GetById(jsResult.ToString())

        ' The read start time and the page body height are taken each time a section finishes
        ' loading, so they always refer to the section just set above.
        Me.startReadTime = Date.Now()
        Me.clientHeight = Me.ContentBrowser.ExecuteJavascriptWithResult("document.body.clientHeight;")

        ''################设置滚动条位置,如果是黑色的话#################
        If Me.isBlackScrollTop = True Then
            Me.ContentBrowser.ExecuteJavascriptWithResult(String.Format("window.scrollTo(0,'{0}');", Me.currentBlackInfo.ScrollTop))
            ' The flag is cleared right after use, so the saved scroll position is applied once
            ' and not again on later loads.
            Me.isBlackScrollTop = False
        End If

        '' 获得目前页面的前后章节信息
        Dim nextFile As Awesomium.Core.JSValue, preFile As Awesomium.Core.JSValue
        Dim preSectionTitle As String
        Dim nextSectionTitle As String
        Dim preSectionFile As String
        Dim nextSectionFile As String
        Dim preSectionId As String

        ' The page script supplies descriptions of the neighbouring files, and GetSectionCode
        ' pulls their "title" and "file" values out of them. An empty "file" value is what marks
        ' "no neighbour" in the checks below.
        preFile = Me.ContentBrowser.ExecuteJavascriptWithResult("MIGlobals.getPreFile()")
        nextFile = Me.ContentBrowser.ExecuteJavascriptWithResult("MIGlobals.getNextFile()")
        preSectionTitle = GetSectionCode(preFile.ToString(), "title")
        nextSectionTitle = GetSectionCode(nextFile.ToString(), "title")

        preSectionFile = ""
        nextSectionFile = ""
        preSectionFile = GetSectionCode(preFile.ToString(), "file")
        nextSectionFile = GetSectionCode(nextFile.ToString(), "file")

        ' 封装页面URL。
        Dim preUrl As String = String.Format("{0}/{1}{2}", theServerPrefix, currentBook.BookId, preSectionFile)
        ' The server prefix, book id and file path are joined directly, so the file path is
        ' expected to carry its own leading slash. For example, prefix "P", book "B1" and file
        ' "/c2.html" give "P/B1/c2.html".
        Dim nextUrl As String = String.Format("{0}/{1}{2}", theServerPrefix, currentBook.BookId, nextSectionFile)

        Dim ids As IList(Of IDictionary(Of String, Object))
        ' The two "?" placeholders are bound in order: the relative file path first, then the
        ' current book id. Only the first matching row is used later.
        Dim sql As String = "SELECT CHAPTER_ID, SECTION_ID,FILE_ID FROM T_FILE WHERE FILE_URL = ? AND BOOK_ID = ?"
        ids = New List(Of IDictionary(Of String, Object))
        Me.ResourcesBtn.Visible = True
        ' Both buttons are made visible here, but they are enabled only further down, when a
        ' neighbouring section exists and its chapter is Ready.
        Me.SearchBtn.Visible = True

        ' The zoom buttons are only switched on here and never switched off. For example, at zoom
        ' 100 the zoom-in button is enabled and the zoom-out button keeps whatever state it had.
        If Me.ContentBrowser.Zoom <= 173 Then
            Me.ZoomInBtn.Image = My.Resources.ReadZoomIn
            Me.ZoomInBtn.Enabled = True
        End If

        If Me.ContentBrowser.Zoom > 100 Then
            Me.ZoomOutBtn.Image = My.Resources.ReadZoomOut
            Me.ZoomOutBtn.Enabled = True
        End If
        ' 设置前一节
        If preSectionFile = "" Then
            ' With no previous file, the Tag is cleared so the button carries no target URL.
            Me.PrevBtn.Tag = Nothing
            Me.PrevBtn.Enabled = False
            Me.PrevBtn.Image = My.Resources.ReaderPreDisable
        Else
            ' The lookup uses the relative file path, not preUrl, so T_FILE.FILE_URL is matched
            ' against the same form of path the page returns. If no row comes back, the button
            ' keeps the state an earlier call left it in.
            ids = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, preSectionFile, GetCurrentBookId())
            If ids IsNot Nothing AndAlso ids.Count > 0 Then

                Dim chapterId As String = ids(0)("CHAPTER_ID")
                Dim sectionId As String = ids(0)("SECTION_ID")
                Dim fileId As String = ids(0)("FILE_ID")

                ' A neighbour whose chapter is not in the Ready state is treated like no
                ' neighbour, so the reader cannot step into content that has not been downloaded.
                If chaptersMap(chapterId).Status <> Chapter.ChapterStatus.Ready Then
                    Me.PrevBtn.Tag = Nothing
                    Me.PrevBtn.Enabled = False
                    Me.PrevBtn.Image = My.Resources.ReaderPreDisable
                Else
                    ' The section id is appended as a query parameter, using "&" when the file
                    ' path already carries one. For example, file "/c2.html?p=1" gives
                    ' ".../B1/c2.html?p=1&sectionId=S2".
                    If preUrl.Contains("?") Then
                        Me.PrevBtn.Tag = String.Format("{0}&sectionId={1}", preUrl, sectionId)
                    Else
                        Me.PrevBtn.Tag = String.Format("{0}?sectionId={1}", preUrl, sectionId)
                    End If

                    ' The target file id travels with the button in AccessibleDescription,
                    ' alongside the navigation URL in Tag.
                    Me.PrevBtn.AccessibleDescription = fileId
                    Me.PrevBtn.Visible = True
                    Me.PrevBtn.Enabled = True
                    Me.PrevBtn.Image = My.Resources.ReadPre

                    ' 任意节可查资源和搜索
                    Me.ResourcesBtn.Enabled = True
                    Me.SearchBtn.Enabled = True

                End If
            End If
        End If

        ' 设置后一节
        If nextSectionFile = "" Then
            ' Mirrors the previous-section logic above, using the next file, the same query and
            ' the same Ready check.
            Me.NextBtn.Tag = Nothing
            Me.NextBtn.Enabled = False
            Me.NextBtn.Image = My.Resources.ReaderNextDisable
        Else
            ' The same SQL text is reused, with the next file's path bound in place of the
            ' previous one.
            ids = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, nextSectionFile, GetCurrentBookId())
            If ids IsNot Nothing AndAlso ids.Count > 0 Then

                Dim chapterId As String = ids(0)("CHAPTER_ID")
                Dim sectionId As String = ids(0)("SECTION_ID")
                Dim fileId As String = ids(0)("FILE_ID")

                If chaptersMap(chapterId).Status <> Chapter.ChapterStatus.Ready Then
                    Me.NextBtn.Tag = Nothing
                    Me.NextBtn.Enabled = False
                    Me.NextBtn.Image = My.Resources.ReaderNextDisable
                Else
                    ' The same "?" versus "&" choice as for the previous button, so the section id
                    ' is always added as a valid query parameter.
                    If nextUrl.Contains("?") Then
                        Me.NextBtn.Tag = String.Format("{0}&sectionId={1}", nextUrl, sectionId)
                    Else
                        Me.NextBtn.Tag = String.Format("{0}?sectionId={1}", nextUrl, sectionId)
                    End If
                    Me.NextBtn.AccessibleDescription = fileId

                    Me.NextBtn.Visible = True
                    Me.NextBtn.Enabled = True

                    Me.NextBtn.Image = My.Resources.ReadNext

                    ' 任意节可查资源和搜索
                    Me.ResourcesBtn.Enabled = True
                    Me.SearchBtn.Enabled = True
                End If
            End If
        End If
        Dim tmpNote As Note

        ' Notes are reloaded for every new section. Resources are reloaded only while their panel
        ' is showing.
        LoadLocalNotes()

        If Me.ResourceFocusPanel.Visible = True Then

            LoadResources()

        End If

        ''设置RTF
        Me.RichTextBoxChapter.Font = New Drawing.Font("微软雅黑", 13)

        '标题的对齐方式在这里更改
        Me.RichTextBoxChapter.SelectionAlignment = HorizontalAlignment.Right

        ''加载完成后再加载章节标题
        AddRbText(Me.RichTextBoxChapter, Me.currentSection.Title)
        ' The chapter panel is recalculated with the section id just read from the page, keeping
        ' it in step with the title written above.
        Me._chapterPanel.RecalcSectionSection(Me.currentSection.SectionId)

        ' A note parked here by JumpToNote, when its target lay in another section, is replayed
        ' now that currentSection and currentFileId describe the new page. It is then cleared so
        ' it runs only once.
        If Me.NoteListBtn.Tag IsNot Nothing Then
            tmpNote = Me.NoteListBtn.Tag
            JumpToNote(tmpNote)
            Me.NoteListBtn.Tag = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Clears the box and writes straS one character at a time through SelectedText, so each
    ''' character takes the font, color and offset current at that moment. Tags change that state,
    ''' and HTML entities are decoded to single characters. The font name persists across tags,
    ''' while the size used is always pValue, whose only value in this code is "13".
    ''' </summary>
    Public Sub AddRbText(ByVal richText As System.Windows.Forms.RichTextBox, ByVal straS As String)
        '原料放到富文本框
        ' 对输入的富文本内容进行一系列的分析，走向，重新写到textrich
        Dim rValue, pValue As String, cValue As Color
        Dim rFont As Font
        '定义恢复默认文字的颜色
        Dim resetDefaultColor As Color = Color.Black
        Dim resetRtfDefaultFont As Font = New Font("微软雅黑", 13)
        Dim resetDefaultSize As String = "13"
        Dim isSub, isSup, isDefault As Boolean
        Dim isSpanSet As Boolean = False

        rFont = New Font("微软雅黑", 13)
        rValue = "微软雅黑"
        pValue = "13"
        cValue = resetDefaultColor
        isDefault = False
        '编码
        Dim str As String
        richText.Clear()
        ' The loop index is moved forward inside the loop to skip consumed text, and the For step
        ' then adds one more. For example, "<sub>" at index 3 sets i to 7, and the next character
        ' read is at index 8, just past ">".
        For i As Integer = 0 To straS.Length - 1
            str = straS.Substring(i, 1)
            ' A "<" with no later ">" falls through and is written as a literal character. A short
            ' tag near the end, such as "</b>", is consumed like any other tag.
            Try
                ' An opening sub or sup tag takes effect only when Chapter.TagsPaired accepts it
                ' for that tag name. Otherwise it falls into the generic branch below, which
                ' consumes it without turning on sub or sup.
                If str = "<" AndAlso straS.Substring(i).StartsWith("<sub>", StringComparison.Ordinal) AndAlso Chapter.TagsPaired(straS, "sub") Then
                    isSub = True
                    i = i + 4
                    Continue For
                ElseIf str = "<" AndAlso straS.Substring(i).StartsWith("</sub>", StringComparison.Ordinal) Then
                    isSub = False
                    i = i + 5
                    Continue For
                ElseIf str = "<" AndAlso straS.Substring(i).StartsWith("<sup>", StringComparison.Ordinal) AndAlso Chapter.TagsPaired(straS, "sup") Then
                    isSup = True
                    i = i + 4
                    Continue For
                ElseIf str = "<" AndAlso straS.Substring(i).StartsWith("</sup>", StringComparison.Ordinal) Then
                    isSup = False
                    i = i + 5
                    Continue For
                ElseIf str = "<" Then
                    '获取标签完整字符串
                    Dim endTagIndex As Integer = straS.IndexOf(">", i)
                    ' IndexOf returns -1 when no ">" follows, so this test fails and the "<" is
                    ' written as text.
                    If endTagIndex > i AndAlso endTagIndex - i > 0 Then
                        Dim tagstr As String
                        tagstr = straS.Substring(i, endTagIndex - i + 1)
                        tagstr = tagstr.ToLower
                        If tagstr.Length > 6 AndAlso tagstr.Substring(0, 7) = "</font>" Then
                            richText.SelectionFont = resetRtfDefaultFont
                            i = i + 6
                            Continue For
                        ElseIf tagstr.Length > 6 AndAlso tagstr.Substring(0, 7) = "</span>" Then
                            isSpanSet = False
                            cValue = resetDefaultColor
                            richText.SelectionColor = cValue
                            pValue = resetDefaultSize
                            i = i + 6
                            Continue For
                        End If

                        ' Only the text between the first pair of single quotes is read as style,
                        ' split on ";" and then ":", and only "color" is acted on. For example,
                        ' "<span style='color:#ff0000'>" yields the style "color:#ff0000" and sets
                        ' a red selection color. Entries that fail to parse are ignored.
                        If tagstr.Length > 5 AndAlso tagstr.Contains("span") Then
                            Dim start, setEnd As Integer
                            start = tagstr.IndexOf("'")
                            setEnd = tagstr.IndexOf("'", start + 1)

                            Dim styleSet As String = ""
                            If start > 0 AndAlso setEnd > start Then
                                styleSet = tagstr.Substring(start + 1, setEnd - start - 1)
                                Dim styles As String() = styleSet.Split(";")

                                If (styles.Length > 0) Then

                                    Dim p As String
                                    Dim v As String

                                    For i1 As Integer = 0 To styles.Length - 1

                                        Try
                                            p = styles(i1).Split(":")(0)
                                            v = styles(i1).Split(":")(1)

                                            Select Case p
                                                Case "color"
                                                    cValue = Drawing.ColorTranslator.FromHtml(v)
                                                    richText.SelectionColor = cValue
                                            End Select

                                        Catch ex As Exception

                                        End Try

                                    Next
                                End If
                                ' A span with a quoted style skips the font step below. A span
                                ' without quotes falls through to it and re-applies the current
                                ' font.
                                i = i + tagstr.Length - 1
                                Continue For
                            End If
                        End If

                        ' The face value starts six characters after "face=", just past the
                        ' opening quote, and ends at the next quote. For "<font face='pinyin'>",
                        ' "face=" is at index 6, reading starts at 12 and stops at 18, which gives
                        ' "pinyin". Because tagstr was lowercased, face names arrive in lower
                        ' case.
                        If tagstr.Length > 5 AndAlso tagstr.Contains("font") Then

                            Dim start, setEnd As Integer
                            start = tagstr.IndexOf("face=")
                            If start > 0 Then
                                setEnd = tagstr.IndexOf("'", start + 6)
                                If setEnd > start Then
                                    rValue = tagstr.Substring(start + 6, setEnd - start - 6)
                                End If
                            End If
                        End If

                        ' Any remaining tag re-applies the current font name, so "sjqy" and
                        ' "pinyin" are loaded from .ttf files in the startup folder each time. If
                        ' loading fails, the selection font is left unchanged.
                        If (rValue = "sjqy") Then
                            '如果是自定义字体
                            Dim sjqyFilePath As String = Application.StartupPath & "\sjqy.ttf"

                            Try
                                Dim fontCollection As PrivateFontCollection = New PrivateFontCollection()
                                fontCollection.AddFontFile(sjqyFilePath)
                                richText.SelectionFont = New Font(fontCollection.Families(0), CSng(pValue))
                            Catch ex As Exception

                            End Try

                        ElseIf rValue = "pinyin" Then
                            '如果是自定义字体
                            Dim pinyin As String = Application.StartupPath & "\pinyin.ttf"

                            Try
                                Dim fontCollection As PrivateFontCollection = New PrivateFontCollection()
                                fontCollection.AddFontFile(pinyin)
                                richText.SelectionFont = New Font(fontCollection.Families(0), CSng(pValue))
                            Catch ex As Exception

                            End Try
                        Else
                            ' Any other face name is passed straight to the Font constructor at
                            ' the current size.
                            richText.SelectionFont = New Font(rValue, CSng(pValue))
                        End If

                        i = i + tagstr.Length - 1
                        Continue For
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Entities are decoded one at a time, with the index moved onto the entity's last
            ' character; for example, "&amp;" advances by 4.
            If str = "&" Then
                ' Any other "&" sequence is written as a literal ampersand, and scanning resumes
                ' at the next character.
                If straS.Substring(i).StartsWith("&lt;", StringComparison.Ordinal) Then
                    str = "<"
                    i = i + 3
                ElseIf straS.Substring(i).StartsWith("&gt;", StringComparison.Ordinal) Then
                    str = ">"
                    i = i + 3
                ElseIf straS.Substring(i).StartsWith("&amp;", StringComparison.Ordinal) Then
                    str = "&"
                    i = i + 4
                ElseIf straS.Substring(i).StartsWith("&nbsp;", StringComparison.Ordinal) Then
                    str = " "
                    i = i + 5
                ElseIf straS.Substring(i).StartsWith("&quot;", StringComparison.Ordinal) Then
                    str = """"
                    i = i + 5
                End If
            End If

            ' Subscript lowers the character by 11, superscript raises it by 3, and plain text
            ' sits at -7, so sub and sup are placed relative to a plain line that is already
            ' lowered.
            If isSub Then
                richText.SelectionCharOffset = -11
                richText.SelectedText = str
            ElseIf isSup Then
                richText.SelectionCharOffset = 3
                richText.SelectedText = str
            Else
                richText.SelectionCharOffset = -7
                richText.SelectedText = str
            End If
        Next
        richText.SelectedText = ""
    End Sub

    ''' <summary>
    ''' 跳转到指定的笔记位置
    ''' </summary>
    ''' <param name="tmpNote"></param>
    ''' <remarks></remarks>
    Private Sub JumpToNote(ByVal tmpNote As Note)
        ' A note without a mark id has no position in the page, so nothing happens.
        If tmpNote.MarkId = "" Then
            Exit Sub
        End If

        Dim jsResult As Awesomium.Core.JSValue = Nothing
        Dim jobj As Newtonsoft.Json.Linq.JObject = Nothing
        Dim o As Newtonsoft.Json.Linq.JToken = Nothing

        ' Only a note in both the current section and the current file can be scrolled to
        ' directly. Anything else needs the other page loaded first.
        If tmpNote.SectionUuid = Me.currentSection.SectionId _
            AndAlso tmpNote.FileUuid = Me.currentFileId Then
            '如果在当前节内 ，直接跳转

            Try
                ' For a note with Id -1, other marks are hidden and this mark is re-created in the
                ' page from the script built by CheckBookForLoadMark, before its position is
                ' queried.
                If tmpNote.Id = -1 Then
                    '隐藏其他笔记
                    Dim urlHideOthers As String = "MIMarkManager.hideOthers();"
                    Me.ContentBrowser.ExecuteJavascriptWithResult(urlHideOthers)

                    '如果是自动笔记，则重新加载
                    Dim urlLoadMark As String = CheckBookForLoadMark(tmpNote.MarkId, tmpNote.StartPath,
                                                     tmpNote.EndPath, tmpNote.NoteType, tmpNote.UserUuid,
                                                     tmpNote.MarkColor)
                    Me.ContentBrowser.ExecuteJavascriptWithResult(urlLoadMark)
                End If


                ' 获得高亮的位置信息
                jsResult = Me.ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.getMarkInformation('{0}')", tmpNote.MarkId))

                ' The page returns the mark's details as JSON. A script or parse failure ends the
                ' jump silently.
                jobj = Newtonsoft.Json.Linq.JObject.Parse(jsResult.ToString)

            Catch ex As Exception
                Exit Sub
            End Try

            ' A returned markId of "-1" stops the jump without scrolling.
            If jobj.Item("markId").ToString() = "-1" Then
                Exit Sub
            End If

            o = jobj.Item("pageTop")

            ' pageTop may be fractional, so Fix truncates it toward zero. For example, "312.8"
            ' scrolls to 312.
            Me.ContentBrowser.ExecuteJavascript(String.Format("window.scrollTo(0,{0})", Convert.ToInt32(Fix(o.ToString))))

            If tmpNote.NoteType = "H" Then
                Me.ContentBrowser.Select()
            End If
        Else
            ' 保存待跳转
            Dim tmpChapter As New Chapter

            tmpChapter = Chapter.GetById(tmpNote.ChapterUuid)

            Me.NoteListBtn.Tag = tmpNote

            '加载新节的URL
            Dim pathUrl As String = tmpNote.GetPathFileUrl(tmpNote.FileUuid)

            '组成新的URL，方便跳转
            Dim tmpUrl As String = String.Format("{0}/{1}{2}", theServerPrefix, Me.currentBook.BookId, pathUrl)

            Dim tmpBook As New Book

            ' If the target chapter is not Ready, the parked note is cleared again and the user is
            ' told to download the chapter first.
            If tmpChapter.Status <> Chapter.ChapterStatus.Ready Then
                MessageBox.Show("该章节尚未下载，请下载后跳转！", "系统提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.NoteListBtn.Tag = Nothing
                Exit Sub
            End If

            ' The section URL is built the same way as the neighbour URLs, prefix plus book id
            ' plus file path. After loading it, the page number is recalculated for the note's
            ' file.
            LoadURL(tmpUrl)

            '将该节转到正确的页码。
            GetPageNo("", tmpNote.FileUuid)

            ' On this deferred path the note-type handling below is skipped. It runs when
            ' NearSection calls this method again on the loaded page.
            Exit Sub
        End If

        ' "N" notes open the note list filtered to this mark. "H" notes hide the note panels so
        ' the highlighted text stays in view.
        If tmpNote.NoteType = "N" Then
            '加载笔记列表中，会主动Show该tab
            LoadNoteList(New String() {tmpNote.MarkId}, tmpNote)

        ElseIf tmpNote.NoteType = "H" Then
            Me.NoteInfoListFocusPanel.Hide()
            Me.NoteListScroll.Hide()
            _noteCreatePanel.Hide()
            AudioNotePanel.Hide()
        End If

    End Sub
#End Region

End Class
