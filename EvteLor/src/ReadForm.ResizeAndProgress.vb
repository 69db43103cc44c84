' Drives the reading window's page track bar, saves reading progress and reading time, swaps
' toolbar hover images, lets the window be dragged by its body, and lays out every control on
' resize. GetFilePage sets the track bar's range from the book's page table, or hides the bar when
' there is no page data. ReadForm_Resize then reads trackBar.Visible to decide whether the
' browsers leave a bottom strip for it. TrackBarOnClick maps a page number to a file row and loads
' it only if the file exists locally and its chapter is Ready, keeping pageValues and
' BarValueLabel in step. getReadProgress and getReadTime build records from shared form state
' (currentBook, currentChapter, readSection, currentFileId, startReadTime), save them locally, and
' optionally send them through MssvcClient.
Imports System.Data.SQLite
Imports System.Collections.Generic

Imports Griffin.WebServer
Imports Griffin.WebServer.Modules
Imports System.Net.Sockets
Imports System.Net.Mime
Imports System.Drawing
Imports Awesomium.Windows.Forms
Imports Awesomium.Core
Imports System.Runtime.InteropServices
Imports Newtonsoft.Json

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

    Public Sub GetFilePage()
        Dim pageSql As String = "SELECT MAX(PAGE_NO) FROM T_PAGE"
        Dim dbList As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
        DBM.DSMap.Clear()
        dbList = DBM.DBQueryV(DBM.GetConnection(currentBook.BookId), pageSql)
        ' When a row comes back with at least one column, the bar is bounded from 1 to the highest
        ' page number. For example, a MAX of 250 gives the range 1-250 and the label "0 / 250".
        If dbList IsNot Nothing AndAlso dbList(0).Count > 0 Then
            trackBar.Minimum = 1
            trackBar.Maximum = CInt(dbList(0)("MAX(PAGE_NO)"))
            BarValueLabel.Text = 0 & " / " & dbList(0)("MAX(PAGE_NO)").ToString
        Else
            ' Without page data the bar and its label are hidden, and the browsers take the space
            ' back: form height minus 40 and minus 160, with no trackBar.Height subtracted. This
            ' matches the trackBar.Visible = False branch of ReadForm_Resize.
            ContentBrowser.Height = Me.Height - 40
            ResourcesContentBrowser.Height = Me.Height - 160
            BarValueLabel.Visible = False
            trackBar.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' moValue is the clicked page number as text. It is resolved in two lookups on the book's
    ''' connection: T_PAGE gives FILE_ID, then T_FILE gives FILE_URL and CHAPTER_ID for that file.
    ''' </summary>
    Private Sub TrackBarOnClick(ByVal sender As Object, ByVal moValue As String) Handles trackBar.TrackBarOnClick
        Dim pageSql As String = "SELECT FILE_ID FROM T_PAGE WHERE PAGE_NO=?"
        Dim dbList As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
        dbList = DBM.DBQueryV(DBM.GetConnection(currentBook.BookId), pageSql, moValue)
        If dbList IsNot Nothing AndAlso dbList.Count > 0 Then
            pageSql = "SELECT * FROM T_FILE WHERE FILE_ID=?"
            dbList = DBM.DBQueryV(DBM.GetConnection(currentBook.BookId), pageSql, dbList(0)("FILE_ID"))
            If dbList IsNot Nothing AndAlso dbList.Count > 0 Then
                ' The load URL is the server prefix, "/", the book id and FILE_URL concatenated.
                ' For example, book "B1" with FILE_URL "/c1.html" gives prefix + "/B1/c1.html".
                ' CheckFilePath gets the same string without the prefix.
                Dim theFileUrl As String = String.Format("{0}/{1}{2}", GM.theServerPrefix, currentBook.BookId, dbList(0)("FILE_URL"))
                Dim pathBook As Book = New Book
                Dim bookPath As String = pathBook.CheckFilePath(String.Format("{0}{1}", currentBook.BookId, dbList(0)("FILE_URL")))
                Dim theChapter As Chapter = chaptersMap.Item(CStr(dbList(0)("CHAPTER_ID")))
                ' VB's Or evaluates both sides, so the chapter status is read even when bookPath
                ' is Nothing. If either test fails, the jump is refused: the bar snaps back to
                ' pageValues (the last page loaded here) and an information box is shown.
                If bookPath Is Nothing Or theChapter.Status <> Chapter.ChapterStatus.Ready Then
                    trackBar.Value = pageValues
                    ' The label is split on "/" so that only the total is kept. For example, "12 /
                    ' 250" gives s(1) = " 250", and with pageValues 7 the new text is "7 / 250".
                    Dim s As String() = BarValueLabel.Text.Split("/"c)
                    BarValueLabel.Text = CStr(pageValues) & " /" & s(1)
                    MessageBox.Show("该章节尚未下载，请下载后跳转！", "系统提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If
                ' pageValues is updated before the load, so a later refused jump returns the bar
                ' to this page. The Anchor value becomes "p_" plus the page, e.g. "p_12".
                pageValues = CInt(moValue)
                Me.Anchor = "p_" & moValue
                LoadURL(theFileUrl)
                Dim ss As String() = BarValueLabel.Text.Split("/"c)
                BarValueLabel.Text = moValue & " /" & ss(1)
            End If
        End If
    End Sub
    '阅读记录保存
    Public Sub getReadProgress(ByVal RTSync As Boolean)
        ' The scroll offset is read from the page through JavaScript before the currentBook check.
        ' An "undefined" result ends the call without saving anything.
        Dim lastExitPercent As String
        Dim readProgressClass As New ReadProgress
        Dim resultPosition As JSValue = ContentBrowser.ExecuteJavascriptWithResult("document.body.scrollTop;")
        If currentBook Is Nothing Then
            Exit Sub
        End If
        If resultPosition.ToString = "undefined" Then
            Exit Sub
        End If
        ' The percent is the bottom of the visible area over the document height, rounded to two
        ' decimals, then times 100. For example, scrollTop 1200, ClientSize.Height 600 and
        ' clientHeight 3600 give 1800/3600 = 0.50, so 50. When the visible bottom passes
        ' clientHeight, the percent is 100 outright.
        If CDbl(clientHeight.ToString) < CDbl(resultPosition.ToString) + ClientSize.Height Then
            lastExitPercent = CStr(100)
        Else
            lastExitPercent = CStr(CDbl(String.Format("{0:f2}", (CDbl(resultPosition.ToString) + ClientSize.Height) / CDbl(clientHeight.ToString))) * 100)
        End If
        ' Id and FileId both take currentFileId. Chapter, section and URL come from currentChapter
        ' and readSection, so those must be set whenever currentBook is.
        readProgressClass.Id = currentFileId
        readProgressClass.BookId = currentBook.BookId
        readProgressClass.ChapterId = currentChapter.ChapterId
        readProgressClass.SectionId = readSection.SectionId
        readProgressClass.FileId = currentFileId
        readProgressClass.FileUrl = readSection.FileUrl
        ' The stored percent is capped at 100.
        If CDbl(lastExitPercent) > 100 Then
            readProgressClass.LastExitPercent = CStr(100)
        Else
            readProgressClass.LastExitPercent = lastExitPercent
        End If
        ' SyncFlag is always "0" at the local Save. The remote call happens only when RTSync is
        ' True, and only after the local Save has run.
        readProgressClass.SyncFlag = CStr(0)
        readProgressClass.Save()
        If RTSync = True Then
            MssvcClient.saveReadProgress(readProgressClass, GM.currentUser)
        End If
    End Sub
    '阅读时间保存
    Public Sub getReadTime(ByVal RTSync As Boolean)
        ' Unlike the progress record, each call gets a fresh upper-case GUID as Id, so every call
        ' saves a distinct record.
        Dim readTimeClass As New ReadTime
        Dim exitTime As String = DateTime.Now.ToString
        If currentBook Is Nothing Then
            Exit Sub
        End If
        readTimeClass.Id = System.Guid.NewGuid.ToString.ToUpper
        readTimeClass.BookId = currentBook.BookId
        readTimeClass.ChapterId = currentChapter.ChapterId
        readTimeClass.SectionId = readSection.SectionId
        readTimeClass.FileId = currentFileId
        readTimeClass.FileUrl = readSection.FileUrl
        ' Both times are re-parsed with DateTime.Parse under the current culture and written as
        ' "yyyy-MM-dd HH:mm:ss". startReadTime must hold a string that DateTime.Parse accepts, or
        ' Parse throws before anything is saved. Because exitTime goes through ToString, fractions
        ' of a second are dropped.
        readTimeClass.EnterTime = DateTime.Parse(startReadTime).ToString("yyyy-MM-dd HH:mm:ss")
        readTimeClass.ExitTime = DateTime.Parse(exitTime).ToString("yyyy-MM-dd HH:mm:ss")
        readTimeClass.SyncFlag = CStr(0)
        readTimeClass.Save()
        If RTSync = True Then
            MssvcClient.saveReadTime(readTimeClass, GM.currentUser)
        End If
    End Sub
    ''' <summary>
    ''' Each window button swaps to its hover image on MouseMove and back on MouseLeave.
    ''' ZoomInButton uses the ReadMaximize images and ZoomOutButton the ReadMinimize images.
    ''' </summary>
    Private Sub CloseButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles CloseButton.MouseMove
        CloseButton.Image = My.Resources.ReadCloseHover
    End Sub

    Private Sub CloseButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.MouseLeave
        CloseButton.Image = My.Resources.ReadClose
    End Sub

    Private Sub ZoomInButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZoomInButton.MouseMove
        ZoomInButton.Image = My.Resources.ReadMaximizeHover
    End Sub

    Private Sub ZoomInButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomInButton.MouseLeave
        ZoomInButton.Image = My.Resources.ReadMaximize
    End Sub

    Private Sub ZoomOutButton_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZoomOutButton.MouseMove
        ZoomOutButton.Image = My.Resources.ReadMinimizeHover
    End Sub

    Private Sub ZoomOutButton_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZoomOutButton.MouseLeave
        ZoomOutButton.Image = My.Resources.ReadMinimize
    End Sub

    ''' <summary>
    ''' Any click on the form body closes the menu and mark-colour panels. When the window is not
    ''' maximized, mouse capture is released and WM_SYSCOMMAND is sent to the form's own handle.
    ''' </summary>
    Private Sub ReadForm_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
        If Me.WindowState <> FormWindowState.Maximized Then
            ReleaseCapture()
            SendMessage(Me.Handle, WM_SYSCOMMAND, &HF012, 0)
        End If
    End Sub

    ''' <summary>
    ''' Layout is skipped while the form is minimized, so none of the arithmetic below runs on a
    ''' minimized client area.
    ''' </summary>
    Private Sub ReadForm_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Resize
        If Me.WindowState = FormWindowState.Minimized Then
            Exit Sub
        End If
        Dim lastPosition As Integer
        ' The client width is kept at least ContentBrowser.Width - ShadeDisplayPanel.Width + 293.
        ' For example, 800 - 20 + 293 = 1073. Widening the form raises Resize again. When
        ' checkFormWidth is True, one narrower size is let through and the flag is cleared. When
        ' IsMaxMin is True, the whole check is skipped once and IsMaxMin is cleared.
        If IsMaxMin = False Then
            If Me.ClientSize.Width < (ContentBrowser.Width - ShadeDisplayPanel.Width + 293) Then
                If checkFormWidth = False Then
                    Me.ClientSize = New Size(ContentBrowser.Width - ShadeDisplayPanel.Width + 293, Me.ClientSize.Height)
                Else
                    checkFormWidth = False
                End If
            End If
        Else
            IsMaxMin = False
        End If
        If Me.WindowState = FormWindowState.Normal Then
            _discusslist.InviteDate()
        End If
        ' The three window buttons are pinned to the top-right corner in 30-pixel steps: Close at
        ' width-30, ZoomIn at width-60, ZoomOut at width-90.
        CloseButton.Top = 0
        CloseButton.Left = Me.ClientSize.Width - 30
        ZoomInButton.Top = 0
        ZoomInButton.Left = Me.ClientSize.Width - 60
        ZoomOutButton.Top = 0
        ZoomOutButton.Left = Me.ClientSize.Width - 90
        LogoPicture.Location = New Point(20, 20)
        ' lastPosition is the left margin that centres the reading column. With W 1400, content
        ' width 820, shade width 20 and a 17-pixel scrollbar, 820 > 785, so the margin is
        ' (1400-293-820+20)/2 = 153.5. Assigning that to an Integer rounds half to even, giving
        ' 154. Narrower content uses the fixed (W-1028)/2.
        If ContentBrowser.Width > 768 + SystemInformation.VerticalScrollBarWidth Then
            lastPosition = (Me.ClientSize.Width - 293 - ContentBrowser.Width + ShadeDisplayPanel.Width) / 2
        Else
            lastPosition = (Me.ClientSize.Width - 1028) / 2
        End If
        ' The image panel is centred over the visible part of the content: the column start plus
        ' half of the content width left after removing the shade and the image. The two labels
        ' flank it, 40 pixels to the left and 24 pixels to the right.
        ImagePanel.Left = lastPosition + 80 + 60 + (ContentBrowser.Width - ShadeDisplayPanel.Width - ImagePanel.Width) / 2
        LeftLabel.Left = ImagePanel.Left - 16 - 24
        RightLabel.Left = ImagePanel.Left + ImagePanel.Width + 24
        ' Nav buttons sit at lastPosition+80. The content and its overlays start 60 pixels further
        ' right, moved left by the shade width so the shade panel lines up under them.
        ChapterBtn.Left = lastPosition + 80
        PrevBtn.Left = lastPosition + 80
        NextBtn.Left = lastPosition + 80
        ZoomInBtn.Left = lastPosition + 80
        ZoomOutBtn.Left = lastPosition + 80
        ContentBrowser.Left = lastPosition + 80 + 60 - ShadeDisplayPanel.Width
        SubContentBrowser.Left = lastPosition + 80 + 60 - ShadeDisplayPanel.Width
        MapSubContentBrowser.Left = lastPosition + 80 + 60 - ShadeDisplayPanel.Width
        ShadeDisplayPanel.Left = lastPosition + 80 + 60 - ShadeDisplayPanel.Width

        ' The bookmark button sits at the content's visible right edge, inside the scrollbar, 50
        ' pixels from the top. The two shade-width terms cancel out.
        BookmarkButton.Location = New Point((ContentBrowser.Left + ShadeDisplayPanel.Width + ContentBrowser.Width - 17 - SystemInformation.VerticalScrollBarWidth - ShadeDisplayPanel.Width), 50)


        ' The note-create panel is inset 9 pixels on each side of the visible content, which is
        ' why 18 is subtracted. ResizePanel gets the new width before Width itself is set.
        _noteCreatePanel.Left = ContentBrowser.Left + ShadeDisplayPanel.Width + 9
        _noteCreatePanel.ResizePanel(ContentBrowser.Width - ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18)
        _noteCreatePanel.Width = ContentBrowser.Width - ShadeDisplayPanel.Width - SystemInformation.VerticalScrollBarWidth - 18
        NoteBrowser.Width = _noteCreatePanel.Width - 40
        If currentFileId <> "" AndAlso currentFileId IsNot Nothing Then
            GetPageNo("", currentFileId)
        End If
        NoteInfoListFocusPanel.Left = ContentBrowser.Left + (_noteCreatePanel.Width - NoteInfoListFocusPanel.Width)
        NoteListScroll.Left = NoteInfoListFocusPanel.Left + NoteInfoListFocusPanel.Width - 17
        ' Vertically, the content, shade, resource browser and note panels either use the full
        ' height or are all raised by trackBar.Height. For example, with Height 900 and a 30-pixel
        ' bar, ContentBrowser is 860 without the bar and 830 with it.
        If (trackBar.Visible = False) Then
            _noteCreatePanel.Top = Me.Height - _noteCreatePanel.Height - 3
            NoteInfoListFocusPanel.Top = Me.Height - _noteCreatePanel.Height
            NoteListScroll.Top = Me.Height - NoteInfoListFocusPanel.Height
            ContentBrowser.Height = Me.Height - 40
            ShadeDisplayPanel.Height = Me.Height - 40
            ResourcesContentBrowser.Height = Me.Height - 160
        Else
            _noteCreatePanel.Top = Me.Height - _noteCreatePanel.Height - trackBar.Height - 3
            NoteInfoListFocusPanel.Top = Me.Height - _noteCreatePanel.Height - trackBar.Height
            NoteListScroll.Top = Me.Height - NoteInfoListFocusPanel.Height - trackBar.Height
            ContentBrowser.Height = Me.Height - 40 - trackBar.Height
            ShadeDisplayPanel.Height = Me.Height - 40 - trackBar.Height
            ResourcesContentBrowser.Height = Me.Height - 160 - trackBar.Height
        End If
        SubContentBrowser.Height = Me.Height - 40 - 10
        MapSubContentBrowser.Height = Me.Height - 40
        ResourceFocusPanel.Height = Me.Height
        panelDis.Height = Me.Height - 10
        _discusslist.Height = panelDis.Height

        ChapterFocusPanel.Height = Me.Height
        ChapterListFocusPanel.Height = Me.Height - 160
        chapterScroll.Height = Me.Height - 160
        ' LargeChange is Maximum/Height as a Double plus the list panel height, rounded on
        ' assignment. For example, Maximum 2000 and Height 740 give 2.70 + 740, which rounds to
        ' 743. The same formula is used for the note and search scrollbars.
        chapterScroll.LargeChange = (chapterScroll.Maximum / chapterScroll.Height) + ChapterListFocusPanel.Height
        NoteFocusPanel.Height = Me.Height
        NoteListFocusPanel.Height = Me.Height - 220
        NoteScroll.Height = Me.Height - 220
        NoteScroll.LargeChange = (NoteScroll.Maximum / NoteScroll.Height) + NoteListFocusPanel.Height

        SearchFocusPanel.Height = Me.Height
        SearchListFocusPanel.Height = Me.Height - 220 - 10
        SearchScroll.Height = Me.Height - 220 - 10
        SearchScroll.LargeChange = (SearchScroll.Maximum / SearchScroll.Height) + SearchListFocusPanel.Height

        BarValueLabel.Top = Me.Height - 37
        HeaderPanel.Left = lastPosition + 80 + 60
        _discusslist.ReInvite()
        ' The side button column starts at the content's visible right edge, or at a fixed 718
        ' plus scrollbar width for narrow content. Each panel section below may move it again and
        ' reads the position left by the section before it, so their order matters.
        If ContentBrowser.Width > 768 + SystemInformation.VerticalScrollBarWidth Then
            NoteListBtn.Left = lastPosition + 80 + 60 + ContentBrowser.Width - ShadeDisplayPanel.Width
            ResourcesBtn.Left = lastPosition + 80 + 60 + ContentBrowser.Width - ShadeDisplayPanel.Width
            SearchBtn.Left = lastPosition + 80 + 60 + ContentBrowser.Width - ShadeDisplayPanel.Width
            DiscussBtn.Left = lastPosition + 80 + 60 + ContentBrowser.Width - ShadeDisplayPanel.Width
        Else
            NoteListBtn.Left = lastPosition + 80 + 60 + 718 + SystemInformation.VerticalScrollBarWidth
            ResourcesBtn.Left = lastPosition + 80 + 60 + 718 + SystemInformation.VerticalScrollBarWidth
            SearchBtn.Left = lastPosition + 80 + 60 + 718 + SystemInformation.VerticalScrollBarWidth
            DiscussBtn.Left = lastPosition + 80 + 60 + 718 + SystemInformation.VerticalScrollBarWidth
        End If

        ' The chapter panel opens leftward when there is room. For example, lastPosition 400 puts
        ' ChapterBtn at 480, and 520 > 440, so the panel goes to 160 in right mode. lastPosition
        ' 154 gives 274 ≤ 440, so the panel stays at the button in left mode.
        If ChapterBtn.Left + 40 > 440 Then
            _headChapterPanel.leftRight(MyChapterHeadPanel.LeftAndRignt.right)
            ChapterFocusPanel.Left = lastPosition + 80 - 320
        Else
            _headChapterPanel.leftRight(MyChapterHeadPanel.LeftAndRignt.left)
            ChapterFocusPanel.Left = lastPosition + 80
        End If
        chapterScroll.Left = ChapterFocusPanel.Left + ChapterFocusPanel.Width - 17
        ' With more than 455 pixels right of the button column, the note panel docks outside the
        ' content, and a visible panel pulls the buttons inside the content edge. Otherwise it
        ' overlays the content's right side with the buttons just outside, and it is hidden while
        ' the chapter panel is open.
        If (Me.ClientSize.Width - NoteListBtn.Right) > 455 Then
            NoteFocusPanel.Left = ContentBrowser.Right
            _headNotePanel.leftRight(MyNoteHeadPanel.LeftAndRignt.left, MyNoteHeadPanel.NoteAndResource.notes, currentUrl)
            If NoteFocusPanel.Visible = True Then
                NoteListBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                ResourcesBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                SearchBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                DiscussBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
            End If
        Else
            NoteFocusPanel.Left = ContentBrowser.Right - NoteFocusPanel.Width
            _headNotePanel.leftRight(MyNoteHeadPanel.LeftAndRignt.right, MyNoteHeadPanel.NoteAndResource.notes, currentUrl)
            If NoteFocusPanel.Visible = True Then
                NoteListBtn.Left = ContentBrowser.Right
                ResourcesBtn.Left = ContentBrowser.Right
                SearchBtn.Left = ContentBrowser.Right
                DiscussBtn.Left = ContentBrowser.Right
            End If
            If ChapterFocusPanel.Visible = True Then
                NoteFocusPanel.Visible = False
                NoteFocusPanel.Hide()
                NoteScroll.Hide()
            End If

        End If
        NoteScroll.Left = NoteFocusPanel.Left + NoteFocusPanel.Width - 17
        ' Resources use the same docking scheme, with a threshold of the resource browser width
        ' plus 96. They measure from NoteListBtn.Left as the note section left it.
        If (Me.ClientSize.Width - NoteListBtn.Left > ResourcesContentBrowser.Width + 96) Then
            ResourceFocusPanel.Left = ContentBrowser.Right
            _ResourcesHeadPanel.leftRight(MyResourcesHeadPanel.LeftAndRignt.left, MyResourcesHeadPanel.NoteAndResource.Resource)

            If ResourceFocusPanel.Visible = True Then
                NoteListBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                ResourcesBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                SearchBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                DiscussBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
            End If

        Else
            ResourceFocusPanel.Left = ContentBrowser.Right - ResourcesContentBrowser.Width
            _ResourcesHeadPanel.leftRight(MyResourcesHeadPanel.LeftAndRignt.right, MyResourcesHeadPanel.NoteAndResource.Resource)

            If ResourceFocusPanel.Visible = True Then
                NoteListBtn.Left = ContentBrowser.Right
                ResourcesBtn.Left = ContentBrowser.Right
                SearchBtn.Left = ContentBrowser.Right
                DiscussBtn.Left = ContentBrowser.Right
            End If

            If ChapterFocusPanel.Visible = True Then
                ResourceFocusPanel.Visible = False
                ResourceFocusPanel.Hide()
            End If
        End If

        ' Search docks by the space right of SearchBtn.Right, with the same 455 threshold as
        ' notes. In overlay mode its scrollbar is hidden along with it when the chapter panel is
        ' open.
        If (Me.ClientSize.Width - SearchBtn.Right) > 455 Then
            SearchFocusPanel.Left = ContentBrowser.Right
            _headSearchPanel.leftRight(MySearchHeadPanel.LeftAndRignt.left, MySearchHeadPanel.NoteAndResource.search, currentUrl)
            If SearchFocusPanel.Visible = True Then
                NoteListBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                ResourcesBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                SearchBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                DiscussBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
            End If
        Else
            SearchFocusPanel.Left = ContentBrowser.Right - SearchFocusPanel.Width
            _headSearchPanel.leftRight(MySearchHeadPanel.LeftAndRignt.right, MySearchHeadPanel.NoteAndResource.search, currentUrl)

            If SearchFocusPanel.Visible = True Then
                NoteListBtn.Left = ContentBrowser.Right
                ResourcesBtn.Left = ContentBrowser.Right
                SearchBtn.Left = ContentBrowser.Right
                DiscussBtn.Left = ContentBrowser.Right
            End If

            If ChapterFocusPanel.Visible = True Then
                SearchFocusPanel.Visible = False
                SearchFocusPanel.Hide()
                SearchScroll.Hide()
            End If
        End If
        SearchScroll.Left = SearchFocusPanel.Left + SearchFocusPanel.Width - 17

        ' The discussion panel docks outside when more than 546 pixels remain. Otherwise it
        ' overlays, starting 450 pixels left of the content's right edge. Unlike the other
        ' sections, it is not hidden when the chapter panel is open.
        If Me.ClientSize.Width - NoteListBtn.Left > 546 Then
            panelDis.Left = ContentBrowser.Right
            If panelDis.Visible = True Then

                NoteListBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                ResourcesBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                SearchBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17
                DiscussBtn.Left = ContentBrowser.Right - NoteListBtn.Width - 17

            End If
        Else
            panelDis.Left = ContentBrowser.Right - 450
            If panelDis.Visible = True Then

                NoteListBtn.Left = ContentBrowser.Right
                ResourcesBtn.Left = ContentBrowser.Right
                SearchBtn.Left = ContentBrowser.Right
                DiscussBtn.Left = ContentBrowser.Right

            End If
        End If
        ' Any one-shot pass set through checkFormWidth ends with this layout.
        checkFormWidth = False
    End Sub
    Private Sub ChapterBtn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ChapterBtn.MouseMove
        ChapterBtn.Image = My.Resources.ReadIndexHover
    End Sub
    Private Sub ChapterBtn_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChapterBtn.MouseLeave
        ChapterBtn.Image = My.Resources.ReadIndex
    End Sub
    Private Sub PrevBtn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PrevBtn.MouseMove
        PrevBtn.Image = My.Resources.ReadPreHover
    End Sub
    Private Sub PrevBtn_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PrevBtn.MouseLeave
        PrevBtn.Image = My.Resources.ReadPre
    End Sub
    Private Sub NextBtn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NextBtn.MouseMove
        NextBtn.Image = My.Resources.ReadNextHover
    End Sub
    Private Sub NextBtn_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NextBtn.MouseLeave
        NextBtn.Image = My.Resources.ReadNext
    End Sub
    ''' <summary>
    ''' Zoom buttons swap images only while enabled, so a disabled button keeps whatever image it
    ''' was given.
    ''' </summary>
    Private Sub ZoomInBtn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZoomInBtn.MouseMove
        If ZoomInBtn.Enabled = True Then
            ZoomInBtn.Image = My.Resources.ReadZoomInHover
        End If

    End Sub
    Private Sub ZoomInBtn_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomInBtn.MouseLeave
        If ZoomInBtn.Enabled = True Then
            ZoomInBtn.Image = My.Resources.ReadZoomIn
        End If

    End Sub
    Private Sub ZoomOutBtn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ZoomOutBtn.MouseMove
        If ZoomOutBtn.Enabled = True Then
            ZoomOutBtn.Image = My.Resources.ReadZoomOutHover
        End If
    End Sub
    Private Sub ZoomOutBtn_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOutBtn.MouseLeave
        If ZoomOutBtn.Enabled = True Then
            ZoomOutBtn.Image = My.Resources.ReadZoomOut
        End If
    End Sub
    ''' <summary>
    ''' Clicking Chapters clears every side-button selection: icons go back to normal and the four
    ''' click flags are reset, so their MouseLeave handlers restore images again. The menus are
    ''' closed before the panel is toggled.
    ''' </summary>
    Private Sub ChapterBtn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChapterBtn.Click
        '恢复显示的图标
        NoteListBtn.Image = My.Resources.ReadNote
        ResourcesBtn.Image = My.Resources.ReadResource
        SearchBtn.Image = My.Resources.ReadSearch
        DiscussBtn.Image = My.Resources.ReadDissBtn
        noteClick = False
        resClick = False
        searchClick = False
        discussClick = False

        '隐藏菜单栏
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
        AutoChapterPanel()
    End Sub
    ''' <summary>
    ''' A click from the chapter panel's header toggles the panel directly, without resetting the
    ''' side buttons.
    ''' </summary>
    Private Sub ChapterBtn_Click(ByVal sender As System.Object) Handles _headChapterPanel.ChapterOnClick
        AutoChapterPanel()
    End Sub
    ''' <summary>
    ''' Toggles the chapter panel. When showing it, the scrollbar appears only if the list is taller
    ''' than Height-160, the list height set in Resize. The track bar is brought forward afterwards
    ''' so it stays on top.
    ''' </summary>
    Private Sub AutoChapterPanel()
        If ChapterFocusPanel.Visible = False Then
            ChapterFocusPanel.Visible = True
            ChapterFocusPanel.Show()
            ChapterFocusPanel.BringToFront()
            If _chapterPanel.Height > Me.Height - 160 Then
                chapterScroll.Show()
                chapterScroll.BringToFront()
            End If
            trackBar.BringToFront()
            ' Right mode places the panel 320 pixels left of the button and leaves the other
            ' panels open. Left mode first hides the note, discussion, resource and search panels,
            ' since the chapter panel opens over the content.
            If ChapterBtn.Left + 40 > 440 Then
                _headChapterPanel.leftRight(MyChapterHeadPanel.LeftAndRignt.right)
                ChapterFocusPanel.Left = ChapterBtn.Left - 320
                chapterScroll.Left = ChapterFocusPanel.Left + ChapterFocusPanel.Width - 17
            Else
                NoteFocusPanel.Hide()
                NoteScroll.Hide()
                panelDis.Visible = False
                ResourceFocusPanel.Hide()
                SearchFocusPanel.Hide()
                SearchScroll.Hide()
                _headChapterPanel.leftRight(MyChapterHeadPanel.LeftAndRignt.left)
                ChapterFocusPanel.Left = ChapterBtn.Left
            End If
        Else
            ChapterFocusPanel.Visible = False
            ChapterFocusPanel.Hide()
            chapterScroll.Hide()
        End If
    End Sub

    Private Sub NoteListBtn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NoteListBtn.MouseMove
        NoteListBtn.Image = My.Resources.ReadNoteHover
    End Sub
    ''' <summary>
    ''' While noteClick is True, leaving the button keeps the hover image as a selected look.
    ''' ChapterBtn_Click clears the flag.
    ''' </summary>
    Private Sub NoteListBtn_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NoteListBtn.MouseLeave
        If noteClick = True Then
        Else
            NoteListBtn.Image = My.Resources.ReadNote
        End If

    End Sub
    ''' <summary>
    ''' The resources button follows the same hover pattern as the note button.
    ''' </summary>
    Private Sub ResourcesBtn_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ResourcesBtn.MouseMove
        ResourcesBtn.Image = My.Resources.ReadResourceHover
    End Sub
End Class
