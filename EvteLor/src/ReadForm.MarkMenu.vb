' Handles the reading form's floating mark menu and side panel. The menu can turn a selection or
' highlight into a note, merge overlapping highlights, look up the selected text on Baidu, copy
' it, delete a mark, or read it aloud. The side panel holds the note, resource, search and
' discussion views, and this code shows and hides it. The handlers share state through control Tag
' properties. ContentBrowser.Tag holds the selected text. Panel_Menu.Tag is read either as a
' dictionary with "startOffset"/"endOffset" or as a list of notes, depending on the handler.
' Panel_Note.Tag, Panel_Delect.Tag, Panel_BaiDu.Tag and Panel_Copy.Tag hold a Note. After most
' actions Panel_Menu is hidden.
Imports System.Windows
Imports System.ComponentModel
Imports System.Net.Mail
Imports System.Net
Imports System.Web
Imports Awesomium.Core
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports EvteLor.CustomControls
Imports EvteLor.Analytics
Imports System.IO

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

    '处理笔记栏的标记点击　开始
    Private Sub Panel_Note_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Note.Click, Label_Note.Click, PictureBox_Note.Click
        Dim Note_MarkId As String()
        Dim Note_ItemCount As Integer
        ' The click has two modes, chosen by Panel_OpenNote.Tag. When it is set, it holds mark ids
        ' and the click opens the full note list for them. When it is empty, the click opens the
        ' note editor for a new "N" note.
        If Panel_OpenNote.Tag IsNot Nothing Then
            '展开所有
            If currentNote IsNot Nothing AndAlso currentNote.Id = -1 Then
                '之前是针对没有存到数据库的mark操作，是进入可编辑状态，点详细（展开所有）只需要删除出两个标记点就行。
                ContentBrowser.ExecuteJavascript(String.Format("MIMarkManager.deleteMark('{0}')", currentNote.MarkId))
                ' Clearing currentNote keeps the unsaved mark, whose Id is -1, from being deleted
                ' again by a later click.
                currentNote = Nothing
            End If

            Panel_Menu.Visible = False
            Panel_MarkColor.Visible = False

            Note_MarkId = Panel_OpenNote.Tag
            ' LoadNoteListSmallItems returns how many items it loaded. With zero, the sub exits
            ' with Panel_OpenNote.Tag still set, so the next click takes this branch again.
            Note_ItemCount = LoadNoteListSmallItems(Note_MarkId, Nothing)
            If Note_ItemCount = 0 Then
                Exit Sub
            End If
            LoadNoteList(Note_MarkId, Nothing)

            ' Clearing the tag sends the next click to the editor branch.
            Panel_OpenNote.Tag = Nothing
        Else
            '处理用户选择的颜色标记
            Try
                ' Every branch below that goes on to the editor assigns newNote. Any exception in
                ' this branch shows a message and the editor doesn't open.
                Dim newNote As New Note
                ' A mark with Id -1 was only drawn on the page and never stored, so it is removed
                ' before a new note is built.
                If currentNote IsNot Nothing AndAlso currentNote.Id = -1 Then
                    ContentBrowser.ExecuteJavascript(String.Format("MIMarkManager.deleteMark('{0}')", currentNote.MarkId))
                    currentNote = Nothing
                End If
                ' With no selection dictionary, the note is rebuilt from the existing note in
                ' Panel_Note.Tag. If that is also empty, Exit Sub leaves inside the Try and skips
                ' the menu hiding at the end.
                If Panel_Menu.Tag Is Nothing Then
                    If Panel_Note.Tag Is Nothing Then
                        Exit Sub
                    End If
                    Dim existNote As Note = Panel_Note.Tag
                    ' The old mark is removed from the page first, so the new "N" note can be
                    ' drawn over the same StartPath/EndPath range. The script result is not used.
                    ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.deleteMark('{0}')", existNote.MarkId))
                    newNote = CreateNote(existNote.StartPath, existNote.EndPath, "N", False)

                ElseIf Panel_Note.Tag IsNot Nothing Then
                    Dim existNote As Note = Panel_Note.Tag
                    ' A highlight ("H") becomes a note. Its own range is kept when the whole
                    ' highlight was selected or Panel_MoreLight.Tag is empty. Otherwise the range
                    ' comes from Panel_MoreLight.Tag.
                    If existNote.NoteType = "H" Then
                        ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.deleteMark('{0}')", existNote.MarkId))
                        If existNote.IsSelectAllHighlight = True Then
                            newNote = CreateNote(existNote.StartPath, existNote.EndPath, "N", False)
                        ElseIf Panel_MoreLight.Tag IsNot Nothing Then
                            Dim MoreLight As Dictionary(Of String, Object) = Panel_MoreLight.Tag
                            newNote = CreateNote(MoreLight("startOffset"), MoreLight("endOffset"), "N", False)
                        Else
                            newNote = CreateNote(existNote.StartPath, existNote.EndPath, "N", False)
                        End If
                    Else
                        ' For an existing note that is not a highlight, the range comes from the
                        ' current selection and the existing mark is not deleted here.
                        Dim NoteTage As Dictionary(Of String, Object) = Panel_Menu.Tag
                        newNote = CreateNote(NoteTage("startOffset"), NoteTage("endOffset"), "N", False)
                    End If
                Else
                    ' No existing note: the new note covers the plain selection held in
                    ' Panel_Menu.Tag.
                    Dim NoteTage As Dictionary(Of String, Object) = Panel_Menu.Tag
                    newNote = CreateNote(NoteTage("startOffset"), NoteTage("endOffset"), "N", False)
                End If
                ' The editor sits 9px right of ShadeDisplayPanel and fills the browser width minus
                ' the shade, the scrollbar and 9px on each side. Example: browser 1000, shade 200,
                ' scrollbar 17 gives width 765, and NoteBrowser gets 725.
                _noteCreatePanel.Left = ContentBrowser.Left + ShadeDisplayPanel.Width + 9
                _noteCreatePanel.Width = ContentBrowser.Width - ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18
                NoteBrowser.Width = _noteCreatePanel.Width - 40
                ' The panel is anchored 3px above the form bottom, or above the trackBar when the
                ' trackBar is shown.
                If trackBar.Visible = False Then
                    _noteCreatePanel.Top = Me.Height - _noteCreatePanel.Height - 3
                Else
                    _noteCreatePanel.Top = Me.Height - _noteCreatePanel.Height - trackBar.Height - 3
                End If


                ' The editor page is loaded per book from the server prefix, as
                ' {prefix}/{BookId}/editor.html.
                Dim strMarkUrl As String = String.Format("{0}/{1}/{2}", GM.theServerPrefix, currentBook.BookId, "editor.html")
                NoteBrowser.Source = New Uri(strMarkUrl)
                AudioNotePanel.Hide()
                _noteCreatePanel.Show()
                _noteCreatePanel.BringToFront()
                ' The width passed here is the same value assigned to _noteCreatePanel.Width
                ' above. The 0 and Nothing arguments go to CreateNotes as given.
                _noteCreatePanel.CreateNotes(ContentBrowser.Width - ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18,
                                             True, currentBook.BookId, 0, newNote, Nothing)
            Catch ex As Exception
                ' Hides a panel that may already have been shown before the failure.
                _noteCreatePanel.Hide()
                MessageBox.Show("打开笔记编辑失败", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End If

        ' Both branches end here, so the menus close after a list load or editor open, unless an
        ' Exit Sub was taken earlier.
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_MoreLight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_MoreLight.Click, Label_MoreLight.Click, PictureBox_MoreLight.Click
        ' Panel_Menu.Tag is read here as the notes overlapping the selection, and
        ' Panel_MoreLight.Tag as the selection range. Either being empty makes the click do
        ' nothing.
        Dim noteList As IList(Of Note) = Panel_Menu.Tag
        If noteList Is Nothing Then Exit Sub
        Dim nshow As IDictionary(Of String, Object) = Panel_MoreLight.Tag
        If nshow Is Nothing Then Exit Sub
        Dim start As Integer = Convert.ToInt32(nshow("startOffset"))
        Dim endd As Integer = Convert.ToInt32(nshow("endOffset"))

        ' Widens the selection to the union of all overlapping notes. Example: selection 40–60 and
        ' notes 30–45 and 55–80 give 30–80. Each note is removed from the page and from the
        ' server.
        For i As Integer = 0 To noteList.Count - 1
            start = Math.Min(start, noteList(i).StartPath)
            endd = Math.Max(endd, noteList(i).EndPath)
            DeleteNote(noteList(i).MarkId, True)
            MssvcClient.DeleteNote(noteList(i).MarkId)
        Next
        ' One "H" highlight replaces everything that was merged.
        CreateNote(start, endd, "H", True)
        Panel_Menu.Visible = False
    End Sub
    Private Sub Panel_BaiDu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_BaiDu.Click, Label_BaiDu.Click, PictureBox_BaiKe.Click
        ' The selected text comes first. Only when it is empty does the note stored in
        ' Panel_BaiDu.Tag supply its SelectionContent, and that tag is cleared so it is used once.
        Dim strKey As String = DirectCast(ContentBrowser.Tag, String)
        If String.IsNullOrEmpty(strKey) AndAlso Panel_BaiDu.Tag IsNot Nothing Then
            Dim NoteTage As Note = Panel_BaiDu.Tag
            strKey = NoteTage.SelectionContent
            Panel_BaiDu.Tag = Nothing
        End If
        ' The key is UTF-8 URL-encoded and the page opens in the main form's browser.
        Dim url = "http://baike.baidu.com/search/word?word=" + HttpUtility.UrlEncode(strKey, System.Text.Encoding.UTF8) + "&pic=1&sug=1&enc=utf-8"
        GM.theMainFormBeautiful.OpenBrowserUrl(url)

        Panel_Menu.Visible = False
    End Sub
    Private Sub Panel_Dictionary_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Dictionary.Click, Label_Dictionary.Click, PictureBox_DIctionary.Click
        Dim strKey As String = DirectCast(ContentBrowser.Tag, String)
        ' The dictionary lookup reads the same Panel_BaiDu.Tag fallback, so whichever lookup runs
        ' first consumes it.
        If String.IsNullOrEmpty(strKey) AndAlso Panel_BaiDu.Tag IsNot Nothing Then
            Dim NoteTage As Note = Panel_BaiDu.Tag
            strKey = NoteTage.SelectionContent
            Panel_BaiDu.Tag = Nothing
        End If

        Dim url As String = "http://dict.baidu.com/s?wd=" + HttpUtility.UrlEncode(strKey, System.Text.Encoding.UTF8)
        GM.theMainFormBeautiful.OpenBrowserUrl(url)
        Panel_Menu.Visible = False
    End Sub
    Private Sub Panel_Copy_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Copy.Click, Label_Copy.Click, PictureBox_Copy.Click
        Try
            Dim temSelectionContent As String = DirectCast(ContentBrowser.Tag, String)
            ' Panel_Copy.Tag works as the same one-time fallback for the copy action.
            If String.IsNullOrEmpty(temSelectionContent) AndAlso Panel_Copy.Tag IsNot Nothing Then
                Dim noteTage As Note = Panel_Copy.Tag
                temSelectionContent = noteTage.SelectionContent
                Panel_Copy.Tag = Nothing
            End If

            ' Any exception from the clipboard, for example with no text to set, is swallowed so
            ' the menu still closes.
            My.Computer.Clipboard.SetText(temSelectionContent)
        Catch ex As Exception

        End Try
        Panel_Menu.Visible = False
    End Sub
    Private Sub Panel_Delect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Delect.Click, Label_Delete.Click, PictureBox_Delete.Click
        ' Notes ("N") need confirmation before deletion; other mark types are deleted at once.
        ' Both paths remove the mark locally and through MssvcClient, and reload the note list if
        ' it is visible.
        If Panel_Delect.Tag IsNot Nothing Then
            Dim note As Note = Panel_Delect.Tag
            If note.NoteType = "N" Then
                If MessageBox.Show("确定删除这条笔记？", "提示", MessageBoxButtons.OKCancel) = Windows.Forms.DialogResult.OK Then
                    DeleteNote(note.MarkId, True) '顺便删除相应的笔记，并将界面的高亮清除
                    MssvcClient.DeleteNote(note.MarkId)
                    If NoteListFocusPanel.Visible = True Then
                        LoadNotes()
                    End If


                    ' The tags are cleared only after a confirmed delete, so a later click cannot
                    ' act on the removed note. On Cancel they are kept.
                    Panel_Note.Tag = Nothing
                    Panel_Delect.Tag = Nothing
                End If
            Else
                DeleteNote(note.MarkId, True)
                MssvcClient.DeleteNote(note.MarkId)
                If NoteListFocusPanel.Visible = True Then
                    LoadNotes()
                End If

                Panel_Note.Tag = Nothing
                Panel_Delect.Tag = Nothing
            End If
        End If

        Panel_Menu.Visible = False
    End Sub

    ''' <summary>
    ''' Same merge as Panel_MoreLight_Click: the union range of the selection and the listed notes
    ''' becomes one "H" highlight, and the old notes are deleted.
    ''' </summary>
    Private Sub Panel_MergeLight_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_MergeLight.Click, Label_MergeLight.Click, PictureBox_MergeLight.Click
        Dim noteList As IList(Of Note) = Panel_Menu.Tag
        If noteList Is Nothing Then Exit Sub
        Dim nshow As IDictionary(Of String, Object) = Panel_MoreLight.Tag
        If nshow Is Nothing Then Exit Sub
        Dim start As Integer = Convert.ToInt32(nshow("startOffset"))
        Dim endd As Integer = Convert.ToInt32(nshow("endOffset"))

        For i As Integer = 0 To noteList.Count - 1
            start = Math.Min(start, noteList(i).StartPath)
            endd = Math.Max(endd, noteList(i).EndPath)
            DeleteNote(noteList(i).MarkId, True)
            MssvcClient.DeleteNote(noteList(i).MarkId)
        Next
        CreateNote(start, endd, "H", True)
        Panel_Menu.Visible = False
    End Sub

    Private Sub Panel_Read_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Read.Click, Label_Read.Click, PictureBox_Read.Click
        Try
            ' SpFlags = 0 means the voice has not been created yet. It is made once, with the
            ' async flag so Speak returns at once, and with rate -2.
            If SpFlags = 0 Then
                SpFlags = DotNetSpeech.SpeechVoiceSpeakFlags.SVSFlagsAsync
                voice = New DotNetSpeech.SpVoice
                voice.Rate = -2
            End If

            Dim str As String = DirectCast(ContentBrowser.Tag, String)
            ' Picks the voice at index 1 of the installed voices. With fewer voices, or no TTS
            ' support, the exception shows the message below.
            voice.Voice = voice.GetVoices(String.Empty, String.Empty).Item(1)
            voice.Speak(str, SpFlags)
        Catch ex As Exception
            MessageBox.Show("朗读失败，缺少系统自带组件 TTS 语言包，请手动修复或检查本地系统是否完整", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Panel_Menu.Visible = False
    End Sub
    Function CheckBookForLoadMark(ByVal markID As String, ByVal starPath As String, ByVal endPath As String, ByVal noteType As String, ByVal userId As String, ByVal markColor As String)
        Dim strMark As String = ""
        ' An empty color falls back to a default yellow hex value.
        If markColor = "" Then
            markColor = "#feeb6b"
        End If
        ' When OpenBook.AppMinVerPC is below 24, loadMark is called without the color argument.
        ' The two paths are inserted unquoted as numeric literals, while the id, type, user and
        ' color are quoted strings.
        If GM.theMainFormBeautiful.OpenBook.AppMinVerPC < 24 Then
            strMark = String.Format("MIMarkManager.loadMark('{0}',{1},{2},'{3}','{4}')", markID, starPath, endPath, noteType, userId)
        Else
            strMark = String.Format("MIMarkManager.loadMark('{0}',{1},{2},'{3}','{4}','{5}')", markID, starPath, endPath, noteType, userId, markColor)
        End If

        Return strMark
    End Function
    Private Sub Panel_Yellow_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Yellow.MouseEnter, Lab_MarkColorYellow.MouseEnter, PictureBox_Yellow.MouseEnter
        ' Each color option lights its panel DodgerBlue while the pointer is over the panel, label
        ' or picture. The matching MouseLeave handlers restore the dark gray 50,50,50.
        Panel_Yellow.BackColor = Color.DodgerBlue
    End Sub

    Private Sub Panel_Green_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Green.MouseEnter, Lab_MarkColorGreen.MouseEnter, PictureBox_Green.MouseEnter
        Panel_Green.BackColor = Color.DodgerBlue
    End Sub

    Private Sub Panel_Bule_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Bule.MouseEnter, Lab_MarkColorBlue.MouseEnter, PictureBox_Blue.MouseEnter
        Panel_Bule.BackColor = Color.DodgerBlue
    End Sub

    Private Sub Panel_Red_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Red.MouseEnter, Lab_MarkColorPink.MouseEnter, PictureBox_Red.MouseEnter
        Panel_Red.BackColor = Color.DodgerBlue
    End Sub

    Private Sub Panel_Porple_MouseEnter(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Porple.MouseEnter, Lab_MarkColorPurple.MouseEnter, PictureBox_Purple.MouseEnter
        Panel_Porple.BackColor = Color.DodgerBlue
    End Sub

    Private Sub Panel_Yellow_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Yellow.MouseLeave, Lab_MarkColorYellow.MouseLeave, PictureBox_Yellow.MouseLeave
        Panel_Yellow.BackColor = Color.FromArgb(50, 50, 50)
    End Sub

    Private Sub Panel_Green_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Green.MouseLeave, Lab_MarkColorGreen.MouseLeave, PictureBox_Green.MouseLeave
        Panel_Green.BackColor = Color.FromArgb(50, 50, 50)
    End Sub

    Private Sub Panel_Bule_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Bule.MouseLeave, Lab_MarkColorBlue.MouseLeave, PictureBox_Blue.MouseLeave
        Panel_Bule.BackColor = Color.FromArgb(50, 50, 50)
    End Sub

    Private Sub Panel_Red_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Red.MouseLeave, Lab_MarkColorPink.MouseLeave, PictureBox_Red.MouseLeave
        Panel_Red.BackColor = Color.FromArgb(50, 50, 50)
    End Sub

    Private Sub Panel_Porple_MouseLeave(ByVal sender As Object, ByVal e As EventArgs) Handles Panel_Porple.MouseLeave, Lab_MarkColorPurple.MouseLeave, PictureBox_Purple.MouseLeave
        Panel_Porple.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '处理选择后工具栏等关闭后弹起的问题，先按照现在的情况处理
    Private Sub ReadForm_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Click

        ' Clicking the form itself closes both the menu and the color picker.
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
    End Sub
    '处理笔记栏的标记点击结束
    Private Sub BackgroundWorker_LoadFormUrl_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker_LoadFormUrl.DoWork

        Try
            ' e.Argument is indexed as 0 = source URL, 1 = download path, 2 = copy destination. An
            ' existing destination is deleted first because File.Copy without overwrite throws
            ' when the target exists. Any failure is silently ignored.
            Dim myDowload As New WebClient
            myDowload.DownloadFile(New Uri(e.Argument(0).ToString), e.Argument(1).ToString)

            If IO.File.Exists(e.Argument(2).ToString) Then
                IO.File.Delete(e.Argument(2).ToString)
            End If
            IO.File.Copy(e.Argument(1).ToString, e.Argument(2).ToString)
        Catch ex As Exception

        End Try

    End Sub
    '笔记，资源，搜索面板的显示/隐藏
    Public Sub AutoPanelDis()
        ' Toggles panelDis. Closing moves the four tab buttons back to the browser's right edge,
        ' shows the bookmark button again, and re-enables Prev/Next only when a file is open and
        ' the button's Tag is set.
        If panelDis.Visible = True Then
            If currentFileId <> "" Then
                If PrevBtn.Tag IsNot Nothing Then
                    PrevBtn.Enabled = True
                    PrevBtn.Image = My.Resources.ReadPre
                End If
                If NextBtn.Tag IsNot Nothing Then
                    NextBtn.Enabled = True
                    NextBtn.Image = My.Resources.ReadNext
                End If
            End If
            panelDis.Visible = False
            NoteListBtn.Left = ContentBrowser.Right
            ResourcesBtn.Left = ContentBrowser.Right
            SearchBtn.Left = ContentBrowser.Right
            DiscussBtn.Left = ContentBrowser.Right
            BookmarkButton.Visible = True
            NoteListBtn.BringToFront()
            ResourcesBtn.BringToFront()
            SearchBtn.BringToFront()
            DiscussBtn.BringToFront()
        Else
            ' With more than 455px to the right of the buttons, the panel opens beside the browser
            ' and the buttons shift left by their width plus 17. Example: form width 1400 and
            ' button left 900 give 500, which is beside. Otherwise the panel overlaps the browser
            ' 450px from its right edge and the chapter panel is hidden.
            If Me.Width - NoteListBtn.Left > 455 Then
                panelDis.Left = ContentBrowser.Right
                BookmarkButton.Visible = False
                NoteListBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                ResourcesBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                SearchBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                DiscussBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
            Else
                '解决书签大于430时，拖动窗口变大的问题，在拖动引起的其他执行之前就已经隐藏资源栏，造成bug
                ChapterFocusPanel.Hide()
                chapterScroll.Hide()
                panelDis.Left = ContentBrowser.Right - 450
            End If

            panelDis.Visible = True
            panelDis.Show()
            panelDis.BringToFront()
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        SearchFocusPanel.Visible = False
        NoteFocusPanel.Visible = False
        ResourceFocusPanel.Visible = False
        AutoPanelDis()
        _discusslist.AddDate(currentBook.BookId, currentBook.Title)
    End Sub


    Private Sub DiscussBtn_Click(sender As Object, e As EventArgs) Handles DiscussBtn.Click
        ' Initial runs before and after the toggle. The second call sets the discussion button's
        ' active image and flag from whether panelDis is now visible.
        Initial("discuss")
        SearchFocusPanel.Visible = False
        NoteFocusPanel.Visible = False
        ResourceFocusPanel.Visible = False

        SearchScroll.Hide()
        NoteScroll.Hide()

        ' picSaveBox is kept 160px above the bottom of panelDis.
        picSaveBox.Location = New Point(350, panelDis.Height - 160)
        AutoPanelDis()
        _discusslist.AddDate(currentBook.BookId, currentBook.Title)
        Initial("discuss")

    End Sub

    Private Sub DiscussBtn_MouseMove(sender As Object, e As MouseEventArgs) Handles DiscussBtn.MouseMove
        DiscussBtn.Image = My.Resources.ReadDisBtnEnder
    End Sub

    Private Sub DiscussBtn_MouseLeave(sender As Object, e As EventArgs) Handles DiscussBtn.MouseLeave
        ' While the discussion tab is active, leaving the button keeps its highlighted image.
        If discussClick = True Then

        Else
            DiscussBtn.Image = My.Resources.ReadDissBtn
        End If
    End Sub

    ''' <summary>
    ''' Resets all four tab images and click flags, then marks only the named tab active, and only
    ''' if its panel is visible. Any other type string leaves every tab reset.
    ''' </summary>
    Sub Initial(ByVal type As String)
        NoteListBtn.Image = My.Resources.ReadNote
        ResourcesBtn.Image = My.Resources.ReadResource
        SearchBtn.Image = My.Resources.ReadSearch
        DiscussBtn.Image = My.Resources.ReadDissBtn
        noteClick = False
        resClick = False
        searchClick = False
        discussClick = False

        If type = "note" Then
            If NoteFocusPanel.Visible = True Then
                NoteListBtn.Image = My.Resources.ReadNoteHover
                noteClick = True
            End If
        ElseIf type = "res" Then
            If ResourceFocusPanel.Visible = True Then
                ResourcesBtn.Image = My.Resources.ReadResourceHover
                resClick = True
            End If
        ElseIf type = "search" Then
            If SearchFocusPanel.Visible = True Then
                SearchBtn.Image = My.Resources.ReadSearchHover
                searchClick = True
            End If
        ElseIf type = "discuss" Then
            If panelDis.Visible = True Then
                DiscussBtn.Image = My.Resources.ReadDisBtnEnder
                discussClick = True
            End If
        End If

    End Sub


End Class
