' Handles what happens after the reading page reports a click on a mark, and also covers page
' turning, text zoom and audio playback for the reader form. A mark callback URL carries the mark
' type and ids in its query; highlights and notes get a floating action menu whose items carry the
' clicked Note in their Tag, while notes may instead open the note editor through
' LoadNoteListSmallItems and LoadNoteList. LoadLocalNotes replays stored marks into the page
' through JavaScript and then scrolls to any pending anchor. The page buttons load the URL kept in
' their Tag and close open note panels, and the zoom buttons keep three browsers and their side
' panels scaled together. ShowAudioPlayer turns an audio link into a local file path under the
' user's data folder and reopens the player on it.
#Region "Imports"

Imports System.Data.SQLite
Imports System.IO
Imports System.IO.Packaging
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Web
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq
Imports System.Security.Cryptography
Imports Awesomium.Core
Imports Awesomium.Windows.Forms

#End Region

Partial Public Class ReadForm
    Inherits Form

    Private Sub OnMIBActionMarkCallback(urlstring As String)

        ContentBrowserContextMenuStrip.Tag = Nothing

        ' An empty query gives an empty collection, so the Count check below ends the call when
        ' the URL has no parameters.
        Dim callbackUri As New Uri(urlstring)
        Dim qs = HttpUtility.ParseQueryString(callbackUri.Query)
        If qs IsNot Nothing Then
            If qs.Count = 0 Then
                Return
            End If
            ' A missing key reads as Nothing, which never equals "content", so such clicks take
            ' the note-list path below.
            Dim clickFrom = ""
            Try
                clickFrom = qs("clickFrom")
            Catch ex As Exception
                clickFrom = ""
            End Try
            Dim markType = qs("type")
            Dim idstr = qs("ids")
            ' Several marks can overlap one spot, so "ids" may hold a comma-separated list; the
            ' whole string is still used as one id for the single-note lookups below.
            Dim idArray() As String = idstr.Split(","c)
            ''如果不是largemark 那么就判断当前tmpnote的note id是否-1 如果是-1 则删除
            If currentNote IsNot Nothing AndAlso currentNote.Id = -1 AndAlso idstr <> currentNote.MarkId Then
                ContentBrowser.ExecuteJavascript(String.Format("MIMarkManager.deleteMark('{0}')", currentNote.MarkId))
                currentNote = Nothing
            End If
            If markType = "HIGHLIGHT" Then
                Dim markNote As Note = Note.GetById(idstr)

                HidePanel()

                ' Below app version 24 the menu has five items and no colour changer; otherwise
                ' six. Items sit 33 px apart, each with a separator 30 px below its top, which is
                ' why the heights are 168 and 201.
                If GM.theMainFormBeautiful.OpenBook.AppMinVerPC < 24 Then
                    Panel_Note.Location = New Point(0, 2)
                    Panel_Note.Visible = True
                    Panel_Line2.Location = New Point(5, 32)
                    Panel_BaiDu.Location = New Point(0, 35)
                    Panel_BaiDu.Visible = True
                    Panel_Line3.Location = New Point(5, 65)
                    Panel_Delect.Location = New Point(0, 68)
                    Panel_Delect.Visible = True
                    Panel_Line4.Location = New Point(5, 98)
                    Panel_Dictionary.Location = New Point(0, 101)
                    Panel_Dictionary.Visible = True
                    Panel_Line5.Location = New Point(5, 131)
                    Panel_Copy.Location = New Point(0, 134)
                    Panel_Copy.Visible = True

                    Panel_Menu.Height = 168

                    ' The menu opens 50 px below the pointer, but when the pointer is low it is
                    ' pinned at working-area height minus 280; for example, with a 1040 px working
                    ' area and mouseY 800, the top becomes 760.
                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True

                    ' The clicked note is handed to each menu item through its Tag.
                    Panel_Note.Tag = markNote
                    Panel_BaiDu.Tag = markNote
                    Panel_Dictionary.Tag = markNote
                    Panel_Copy.Tag = markNote
                    Panel_Delect.Tag = markNote
                Else
                    Panel_ChangeColor.Location = New Point(0, 2)
                    Panel_ChangeColor.Visible = True
                    Panel_Line2.Location = New Point(5, 32)
                    Panel_Note.Location = New Point(0, 35)
                    Panel_Note.Visible = True
                    Panel_Line3.Location = New Point(5, 65)
                    Panel_BaiDu.Location = New Point(0, 68)
                    Panel_BaiDu.Visible = True
                    Panel_Line4.Location = New Point(5, 98)
                    Panel_Delect.Location = New Point(0, 101)
                    Panel_Delect.Visible = True
                    Panel_Line5.Location = New Point(5, 131)
                    Panel_Dictionary.Location = New Point(0, 134)
                    Panel_Dictionary.Visible = True
                    Panel_Line6.Location = New Point(5, 164)
                    Panel_Copy.Location = New Point(0, 167)
                    Panel_Copy.Visible = True

                    Panel_Menu.Height = 201

                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True

                    Panel_ChangeColor.Tag = markNote
                    Panel_Note.Tag = markNote
                    Panel_BaiDu.Tag = markNote
                    Panel_Dictionary.Tag = markNote
                    Panel_Copy.Tag = markNote
                    Panel_Delect.Tag = markNote
                End If
            End If

            If markType = "NOTE" Then
                If clickFrom = "content" Then
                    ' On newer app versions a note clicked in the content gets the same six-item
                    ' menu as a highlight; the open-note item receives the whole id array, while
                    ' the other items receive the single note.
                    Dim markNote As Note = Note.GetById(idstr)
                    HidePanel()
                    If GM.theMainFormBeautiful.OpenBook.AppMinVerPC < 24 Then
                        ' Older versions skip the menu and open the note editor directly, but only
                        ' when at least one of the ids resolves to a stored note.
                        Dim showCount As Integer = LoadNoteListSmallItems(idArray)
                        If showCount = 0 Then
                            Return
                        End If
                        LoadNoteList(idArray)
                    Else
                        Panel_ChangeColor.Location = New Point(0, 2)
                        Panel_ChangeColor.Visible = True
                        Panel_Line2.Location = New Point(5, 32)
                        Panel_Note.Location = New Point(0, 35)
                        Panel_Note.Visible = True
                        Panel_Line3.Location = New Point(5, 65)
                        Panel_BaiDu.Location = New Point(0, 68)
                        Panel_BaiDu.Visible = True
                        Panel_Line4.Location = New Point(5, 98)
                        Panel_Delect.Location = New Point(0, 101)
                        Panel_Delect.Visible = True
                        Panel_Line5.Location = New Point(5, 131)
                        Panel_Dictionary.Location = New Point(0, 134)
                        Panel_Dictionary.Visible = True
                        Panel_Line6.Location = New Point(5, 164)
                        Panel_Copy.Location = New Point(0, 167)
                        Panel_Copy.Visible = True

                        Panel_Menu.Height = 201

                        If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                            Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                        Else
                            Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                        End If

                        Panel_Menu.Visible = True

                        Panel_OpenNote.Tag = idArray
                        Panel_ChangeColor.Tag = markNote
                        Panel_BaiDu.Tag = markNote
                        Panel_Dictionary.Tag = markNote
                        Panel_Copy.Tag = markNote
                        Panel_Delect.Tag = markNote
                    End If
                Else
                    ' Clicks that do not come from the content always go straight to the note
                    ' list.
                    Dim showCount As Integer = LoadNoteListSmallItems(idArray)
                    If showCount = 0 Then
                        Return
                    End If
                    LoadNoteList(idArray)
                End If
            End If

            ' Type "B" marks get a one-item menu that can only delete, 30 px tall and placed at
            ' the pointer itself.
            If markType = "B" Then
                Dim markNote As Note = Note.GetById(idstr)

                HidePanel()

                Panel_Delect.Location = New Point(0, 0)
                Panel_Delect.Visible = True

                Panel_Menu.Height = 30
                Panel_Delect.Tag = markNote

                If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                    Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY)
                Else
                    Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY)
                End If

                Panel_Menu.Visible = True

            End If
        End If
    End Sub

    '主要针对划过笔记的情况
    Private Function LoadNoteListSmallItems(idArray() As String, Optional tmpNote As Note = Nothing) As Integer

        ' Counts the ids that resolve to a note, or every id when tmpNote is given; starting at -1
        ' and returning nCount + 1 yields that count, so ids "a,b,c" with only "a" and "c" stored
        ' give -1, 0, 1 and a result of 2.
        Dim nCount As Integer = -1
        If idArray IsNot Nothing Then
            For i As Integer = 0 To idArray.Count - 1
                Dim n As Note = Note.GetById(idArray(i))
                If n Is Nothing Then
                    If tmpNote Is Nothing Then
                        Continue For
                    End If
                    n = tmpNote
                End If
                nCount += 1
            Next
        End If

        Return nCount + 1
    End Function

    ''' <summary>
    ''' Expects at least one id to resolve to a note (or a tmpNote), because allNotes(0) is read
    ''' below; callers check LoadNoteListSmallItems first.
    ''' </summary>
    Private Sub LoadNoteList(idArray() As String, Optional tmpNote As Note = Nothing)

        Dim allNotes As New List(Of Note)
        If idArray IsNot Nothing Then
            '加载到list中
            For i As Integer = 0 To idArray.Count - 1
                Dim n As Note = Note.GetById(idArray(i))
                If n Is Nothing Then
                    If tmpNote Is Nothing Then
                        Continue For
                    End If
                    n = tmpNote
                End If
                allNotes.Add(n)
            Next

            '显示体现
            Dim _url As String = (String.Format("{0}/{1}/{2}", theServerPrefix, currentBook.BookId, "editor.html"))
            NoteBrowser.Source = New Uri(_url)


            ' The create panel spans the content browser minus the shade panel, the vertical
            ' scrollbar and an 18 px margin, starting 9 px right of the shade panel; the editor
            ' browser is 40 px narrower still.
            _noteCreatePanel.Left = ContentBrowser.Left + ShadeDisplayPanel.Width + 9
            _noteCreatePanel.Width = ContentBrowser.Width - ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18
            NoteBrowser.Width = _noteCreatePanel.Width - 40

            ' The first note becomes the current one and is opened in the editor, with the full
            ' list passed along.
            currentNote = allNotes(0)
            AudioNotePanel.Hide()
            _noteCreatePanel.Show()
            _noteCreatePanel.BringToFront()
            _noteCreatePanel.CreateNotes(ContentBrowser.Width - ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18, False, currentBook.BookId, 0, allNotes(0), allNotes)

            ' The side list appears only when the click covers more than one note.
            If allNotes.Count > 1 Then

                NoteInfoListFocusPanel.Left = ContentBrowser.Left + ShadeDisplayPanel.Width + (_noteCreatePanel.Width - NoteInfoListFocusPanel.Width)
                NoteInfoListFocusPanel.Top = (_noteCreatePanel.Top + 38)
                NoteInfoListFocusPanel.Show()
                NoteInfoListFocusPanel.BringToFront()

                ' Up to three notes fit without scrolling, so the scrollbar is shown only from
                ' four notes on.
                If allNotes.Count < 4 Then
                    NoteListScroll.Hide()
                Else
                    NoteListScroll.Left = NoteInfoListFocusPanel.Left + NoteInfoListFocusPanel.Width - 17
                    NoteListScroll.Top = (_noteCreatePanel.Top + 38)
                    NoteListScroll.Show()
                    NoteListScroll.BringToFront()
                End If

                '瓜分笔记列表的项
                Dim tmpHeight As Integer
                ' Each list entry is 154 px tall with a floor of three entries (462 px); five
                ' notes give 770 px, which is also the scrollbar's Maximum.
                If allNotes.Count < 4 Then
                    tmpHeight = 462
                Else
                    tmpHeight = allNotes.Count * 154
                End If
                NoteListScroll.Maximum = tmpHeight
                ' The division result is converted to Integer when assigned to LargeChange.
                NoteListScroll.LargeChange = (NoteListScroll.Maximum / NoteListScroll.Height) + NoteInfoListFocusPanel.Height
                _noteListPanel.Height = tmpHeight

                _noteListPanel.AddNotes(allNotes, 0)
            End If

            ' These are raised last so the page focus panel, its scrollbar and the track bar stay
            ' above the note panels just brought forward.
            NoteFocusPanel.BringToFront()
            NoteScroll.BringToFront()
            trackBar.BringToFront()
        End If

    End Sub

    Private Sub LoadLocalNotes()
        ' Without a current file id there is nothing to look up, so no marks are replayed and the
        ' anchor is left pending.
        If String.IsNullOrEmpty(currentFileId) Then
            Return
        End If
        Dim notes As IList(Of Note) = Note.ListByFileId(currentFileId)
        ' The page script learns the current user before any mark is replayed.
        ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.setCurrentUserId('{0}')", currentUser.UserId))

        If notes IsNot Nothing AndAlso notes.Count > 0 Then
            For i As Integer = 0 To notes.Count - 1 Step 1
                '根据MarkID去Lable tag中查找是否有对应的label，有就不加载了，没有就加载
                Dim JS As String = CheckBookForLoadMark(notes(i).MarkId, notes(i).StartPath, notes(i).EndPath, notes(i).NoteType, currentUser.UserId, notes(i).MarkColor)
                Dim jsv As JSValue = ContentBrowser.ExecuteJavascriptWithResult(JS)
            Next
        End If
        BookmarkButton.Show()
        ' The anchor is used once and then cleared, so a later reload of marks does not jump back
        ' to it.
        If Anchor IsNot Nothing Then
            ContentBrowser.ExecuteJavascript(String.Format("document.getElementById('{0}').scrollIntoView()", Anchor))
            Anchor = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Parses a JSON pre-check reply such as
    ''' {"startOffset":3,"endOffset":10,"result":"ok","markIdsInclude":["m1"]} into a dictionary
    ''' with the offsets as Integer, result as String and the ids as a list of tokens; any parse or
    ''' conversion error returns Nothing.
    ''' </summary>
    Private Function GetPreCheckInfo(JSONString As String) As Dictionary(Of String, Object)
        Dim preCheckDic As New Dictionary(Of String, Object)
        Try
            Dim jsonData As JObject = JObject.Parse(JSONString)
            Dim startOffset As JToken = jsonData("startOffset")
            Dim endOffset As JToken = jsonData("endOffset")
            Dim result As JToken = jsonData("result")
            Dim markIdsInclude As JToken = jsonData("markIdsInclude")
            preCheckDic.Add("startOffset", Convert.ToInt32(startOffset))
            preCheckDic.Add("endOffset", Convert.ToInt32(endOffset))
            preCheckDic.Add("result", result.ToString)
            preCheckDic.Add("markIdsInclude", markIdsInclude.ToList)
            Return preCheckDic
        Catch ex As Exception

        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' 下一页按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub NextBtn_Click(sender As Object, e As EventArgs) Handles NextBtn.Click
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False

        Dim sectionId As String
        Dim qs As System.Collections.Specialized.NameValueCollection
        Dim PageLoadAt As String

        ' The URL of the next page is kept in the button's Tag, and a button with no Tag does
        ' nothing.
        Dim url As String = NextBtn.Tag
        If url Is Nothing Then
            Return
        End If
        Dim pageUri As New Uri(url)
        qs = HttpUtility.ParseQueryString(pageUri.Query)
        sectionId = qs("sectionId")
        PageLoadAt = NextBtn.AccessibleDescription

        ' The current section is updated from the URL's sectionId before the page loads, so the
        ' load works against the new section.
        currentSection = Section.GetById(sectionId)

        LoadURL(url)
        ' The page number is looked up from the position saved in the button's
        ' AccessibleDescription.
        Call GetPageNo("", PageLoadAt)

        ' Turning the page swaps the black label back for the book name.
        If BlackLabel.Visible = True Then
            BlackLabel.Visible = False
            BlackLabel.Hide()
            BookNameLabel.Show()
        End If


        ' Note panels opened on the old page are closed so they do not stay over the new one.
        AutoNoteInfo()
    End Sub

    ''' <summary>
    ''' Hides the note editor panel, the side note list and its scrollbar together.
    ''' </summary>
    Private Sub AutoNoteInfo()

        NoteListScroll.Hide()


        NoteInfoListFocusPanel.Hide()
        _noteCreatePanel.Hide()
    End Sub

    ''' <summary>
    ''' 上一页按钮
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub PrevBtn_Click(sender As Object, e As EventArgs) Handles PrevBtn.Click
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False

        Dim sectionId As String
        Dim qs As System.Collections.Specialized.NameValueCollection
        Dim PageLoadAt As String

        ' Mirrors NextBtn_Click, using the URL and position stored on the previous-page button.
        Dim url As String = PrevBtn.Tag
        If url Is Nothing Then
            Return
        End If
        Dim pageUri As New Uri(url)
        qs = HttpUtility.ParseQueryString(pageUri.Query)
        sectionId = qs("sectionId")
        PageLoadAt = PrevBtn.AccessibleDescription

        currentSection = Section.GetById(sectionId)

        LoadURL(url)
        Call GetPageNo("", PageLoadAt)

        If BlackLabel.Visible = True Then
            BlackLabel.Visible = False
            BlackLabel.Hide()
            BookNameLabel.Show()
        End If

        AutoNoteInfo()

    End Sub

    ''' <summary>
    ''' 放大文字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ZoomInBtn_Click(sender As Object, e As EventArgs) Handles ZoomInBtn.Click
        Dim ShadePanelWidth As Integer
        Dim ContentBrowserWidth As Integer

        Dim screenWidth As Integer
        screenWidth = SystemInformation.WorkingArea.Width

        ' Zooming stops past zoomValue; at exactly zoomValue this last step still runs but the
        ' button is disabled for the next click.
        If ContentBrowser.Zoom > zoomValue Then
            Return
        ElseIf ContentBrowser.Zoom = zoomValue Then
            ZoomInBtn.Image = My.Resources.ReadZoomInUnused
            ZoomInBtn.Enabled = False
        End If
        If ZoomOutBtn.Enabled = False Then
            ZoomOutBtn.Enabled = True
            ZoomOutBtn.Image = My.Resources.ReadZoomOut

        End If
        ContentBrowser.ZoomIn()
        SubContentBrowser.ZoomIn()
        ResourcesContentBrowser.ZoomIn()

        ' Only the text area grows by 1.2, so the scrollbar width is taken out first and added
        ' back; for example, a 1017 px browser with a 17 px scrollbar becomes 1000 × 1.2 + 17 =
        ' 1217.
        ContentBrowserWidth = (ContentBrowser.Width - SystemInformation.VerticalScrollBarWidth) * 1.2 + SystemInformation.VerticalScrollBarWidth
        ResourcesContentBrowser.Width = (ResourcesContentBrowser.Width - SystemInformation.VerticalScrollBarWidth) * 1.2 + SystemInformation.VerticalScrollBarWidth
        _ResourcesHeadPanel.Width = ResourcesContentBrowser.Width
        ResourceFocusPanel.Width = ResourcesContentBrowser.Width + 1

        ShadePanelWidth = ShadeDisplayPanel.Width * 1.2

        ' The form is widened only when it is narrower than the new text area plus the 140 and 153
        ' px side margins, and then by exactly the extra width the text area gains.
        If Me.Width < ContentBrowserWidth - ShadePanelWidth + 140 + 153 Then
            Me.Width = Me.Width + (ContentBrowserWidth - ShadePanelWidth - ContentBrowser.Width + ShadeDisplayPanel.Width)
        End If

        ' ShadeWidth and the shade panel grow by the same factor as the text so their share of the
        ' page holds steady.
        ShadeWidth = ShadeWidth * 1.2
        ShadeDisplayPanel.Width = ShadePanelWidth
        ContentBrowser.Width = ContentBrowserWidth
        SubContentBrowser.Width = ContentBrowserWidth
        HeaderPanel.Width = ContentBrowserWidth - ShadePanelWidth
        ' The resize handler runs last so the rest of the layout follows the new widths.
        ReadForm_Resize(sender, e)

    End Sub

    ''' <summary>
    ''' 缩小文字
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ZoomOutBtn_Click(sender As Object, e As EventArgs) Handles ZoomOutBtn.Click
        Dim ContentBrowserWidth As Integer
        Dim ResourcesContentBrowserWidth As Integer

        ' 100 is the smallest zoom; at 120 this step is the last one, since it brings the zoom to
        ' 100, so the button is disabled now.
        If ContentBrowser.Zoom <= 100 Then
            Return
        ElseIf ZoomInBtn.Enabled = False Then
            ZoomInBtn.Enabled = True
            ZoomInBtn.Image = My.Resources.ReadZoomIn
        End If
        If ContentBrowser.Zoom = 120 Then
            ZoomOutBtn.Enabled = False
            ZoomOutBtn.Image = My.Resources.ReadZoomOutUnused
        End If
        ContentBrowser.ZoomOut()
        SubContentBrowser.ZoomOut()
        ResourcesContentBrowser.ZoomOut()

        ContentBrowserWidth = ContentBrowser.Width - SystemInformation.VerticalScrollBarWidth
        ResourcesContentBrowserWidth = ResourcesContentBrowser.Width - SystemInformation.VerticalScrollBarWidth

        ' Taking away one sixth reverses the 1.2 growth of a zoom-in: 1200 − 1200 / 6 = 1000.
        ShadeWidth = ShadeWidth - ShadeWidth / 6
        ShadeDisplayPanel.Width = ShadeDisplayPanel.Width - ShadeDisplayPanel.Width / 6
        ' The scrollbar width is added back.
        ContentBrowser.Width = (ContentBrowserWidth - ContentBrowserWidth / 6) + SystemInformation.VerticalScrollBarWidth

        ResourcesContentBrowser.Width = (ResourcesContentBrowserWidth - ResourcesContentBrowserWidth / 6) + SystemInformation.VerticalScrollBarWidth
        _ResourcesHeadPanel.Width = ResourcesContentBrowser.Width
        ResourceFocusPanel.Width = ResourcesContentBrowser.Width + 1

        SubContentBrowser.Width = ContentBrowser.Width
        HeaderPanel.Width = ContentBrowser.Width - ShadeDisplayPanel.Width
        ' Unlike zoom-in, the form width is always reset to the text area plus the 140 and 153 px
        ' side margins.
        Me.Width = ContentBrowser.Width + 140 + 153

        ReadForm_Resize(sender, e)

    End Sub

    Private Sub ShowAudioPlayer(urlstring As String)

        Try
            Dim ainfo As AudioInfo = AudioInfo.FromUrlString(urlstring)
            ' A URL that is not a plain audio link may still point to a recording made by the
            ' user; without an audioRecordContentId nothing is played.
            If ainfo Is Nothing Then
                '判断没有有没录制的音频文件   没有录制就不显示
                Dim uri1 As New Uri(urlstring)
                Dim qs1 = HttpUtility.ParseQueryString(uri1.Query)
                Dim AudioRecordContentId = ""
                Try
                    AudioRecordContentId = qs1("audioRecordContentId")
                Catch ex As Exception
                    AudioRecordContentId = ""
                End Try
                If AudioRecordContentId = "" Then
                    Return
                Else
                    ' Recordings are read from
                    ' "<dataPath>\<userId>\<bookId>\audiofile\AUDIO\<id>.mp4".
                    Dim audioPath As String = dataPath + "\" + currentUser.UserId + "\" + currentBook.BookId + "\audiofile\AUDIO\" + AudioRecordContentId + ".mp4"
                    ' An open player is closed before the new path is set and it is shown again,
                    ' so only one player instance plays at a time.
                    If BrivovikPlayerIsopen Then
                        BrivovikPlayer.Close()
                        BrivovikPlayerIsopen = False
                        BrivovikPlayer.path = audioPath
                        BrivovikPlayer.title = ""
                        BrivovikPlayer.Audio = "Y"
                        BrivovikPlayer.Show()
                        BrivovikPlayerIsopen = True
                    Else
                        BrivovikPlayer.path = audioPath
                        BrivovikPlayer.title = ""
                        BrivovikPlayer.Audio = "Y"
                        BrivovikPlayer.Show()
                        BrivovikPlayerIsopen = True
                    End If
                    Return
                End If
            End If
            Dim url As Uri = Nothing
            ' A FileUrl starting with "/" is taken from the book root on the server; anything else
            ' is resolved against the page now shown. An empty FileUrl throws here and ends the
            ' call through the outer Catch.
            If ainfo.FileUrl(0) = "/"c Then
                url = New Uri(theServerPrefix & "/" & currentBook.BookId & ainfo.FileUrl)
            Else
                url = New Uri(ContentBrowser.Source, ainfo.FileUrl)
            End If

            ' This reduces to ContentBrowser.Left + ContentBrowser.Width − 30, which puts the
            ' close button 30 px inside the browser's right edge.
            MediaCloseButton.Left = ContentBrowser.Left + ShadeDisplayPanel.Width + ContentBrowser.Width - ShadeDisplayPanel.Width - 30
            Dim urlme() As String = url.ToString.Split("/"c)
            Dim path1 As String = ""

            For i As Integer = 3 To urlme.Length - 1
                path1 = path1 + urlme(i).ToString + "\"
            Next


            path1 = dataPath + "\" + currentUser.UserId + "\" + path1

            ' The trailing backslash left by the join loop is removed, giving
            ' "<dataPath>\<userId>\b1\audio\a.mp3".
            path1 = path1.Substring(0, path1.Length - 1)
            ' As with recordings, an open player is closed before the new file and its title are
            ' set and it is shown again.
            If BrivovikPlayerIsopen Then
                BrivovikPlayer.Close()
                BrivovikPlayerIsopen = False
                BrivovikPlayer.path = path1
                BrivovikPlayer.title = ainfo.Title.ToString()
                BrivovikPlayer.Audio = "Y"
                BrivovikPlayer.Show()
                BrivovikPlayerIsopen = True
            Else
                BrivovikPlayer.path = path1
                BrivovikPlayer.title = ainfo.Title.ToString()
                BrivovikPlayer.Audio = "Y"
                BrivovikPlayer.Show()
                BrivovikPlayerIsopen = True
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
