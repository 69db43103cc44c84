' Drives the reader's mouse interaction and its teardown. A right press asks the page script
' MIMarkManager.preCheck for a context code and builds a floating Panel_Menu from option panels
' and separator lines stacked at fixed offsets. The parsed pre-check data or Note lists are left
' in Tag properties. A left mouse-up stores the selected text in ContentBrowser.Tag, and the next
' right press reads it to decide whether Panel_Read is offered. Closing the form commits reading
' time and progress, stops any MCI recording and hides the form instead of closing it. BlackLabel
' leaves the sub-browser overlays and restores the toolbar, and ScreenShot saves browser snapshots
' into currentBlacks.
Imports Awesomium
Imports Newtonsoft
Imports Awesomium.Windows.Forms
Imports Awesomium.Core
Imports System.Text.RegularExpressions
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports System.Management
Imports System.Drawing.Imaging

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

    '右键菜单跳转
    Private Sub Awesomium_Windows_Forms_WebControl_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ContentBrowser.MouseDown
        ' Every press first hides the custom menu and the colour picker, so a menu left from an
        ' earlier click never stays up.
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False

        '确定是哪个鼠标按钮按着了
        '根据不同的按钮做不同的操作
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' The form's Tag records the last button pressed; case 0 below sets it to Right.
            Me.Tag = System.Windows.Forms.MouseButtons.Left
        End If

        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            ' The strip is assigned and then emptied, so it has no entries of its own and
            ' Panel_Menu serves as the visible menu.
            ContentBrowser.ContextMenuStrip = ContentBrowserContextMenuStrip

            ContentBrowserContextMenuStrip.Items.Clear()

            ' The page script returns a string that GetPreCheckInfo parses into a JSON object; its
            ' "result" field selects the layout and, for some cases, "markIdsInclude" lists mark
            ' ids.
            Dim result = ContentBrowser.ExecuteJavascriptWithResult("MIMarkManager.preCheck()")

            ' On undefined no panel is shown, but the strip has already been cleared and the menu
            ' hidden.
            If result.ToString() = "undefined" Then
                Exit Sub
            End If

            Dim type As Integer = Convert.ToInt32(GetPreCheckInfo(result.ToString()).Item("result"))

            Dim lookUp As Boolean = False

            ' ContentBrowser.Tag holds the text selected at the last left mouse-up. lookUp is True
            ' only when that text is non-empty and has no character in U+4E00–U+9FA5: "hello"
            ' gives True, while "你好 hello" and "" give False.
            If CStr(ContentBrowser.Tag) <> "" Then
                If Regex.IsMatch(ContentBrowser.Tag, "[\u4e00-\u9fa5]") = False Then
                    lookUp = True
                End If
            End If

            ' Each layout stacks 30-pixel rows 33 pixels apart, with options at y = 2, 35, 68,
            ' 101, 134 and a separator indented 5 pixels at 3 pixels above the next row. The menu
            ' height is the last row's y plus 34. For example, Copy at 134 gives 168, and an added
            ' Read row at 167 gives 201.
            Select Case type
                Case 0 : '右键，取消
                    ' Case 0 shows no menu and clears the menu's Tag.
                    Me.Tag = System.Windows.Forms.MouseButtons.Right
                    Panel_Menu.Tag = Nothing
                    Panel_Menu.Visible = False

                Case 1 : '右键，没有选择，中文加词典

                    ' Each case starts from HidePanel and then places and shows only its own rows,
                    ' so panels from the previous layout do not linger.
                    HidePanel()

                    Panel_Light.Location = New Point(0, 2)
                    Panel_Light.Visible = True

                    Panel_Line2.Location = New Point(5, 32)

                    Panel_Note.Location = New Point(0, 35)
                    Panel_Note.Visible = True

                    Panel_Line3.Location = New Point(5, 65)

                    Panel_BaiDu.Location = New Point(0, 68)
                    Panel_BaiDu.Visible = True

                    Panel_Line4.Location = New Point(5, 98)

                    Panel_Dictionary.Location = New Point(0, 101)
                    Panel_Dictionary.Visible = True

                    Panel_Line5.Location = New Point(5, 131)

                    Panel_Copy.Location = New Point(0, 134)
                    Panel_Copy.Visible = True

                    ' mouseX and mouseY are form fields, not the event's coordinates. With a
                    ' working area 1040 high, mouseY 900 exceeds 760, so the menu is pinned at y
                    ' 760; mouseY 300 puts it at 350. X is shifted by the browser's left edge.
                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True
                    ' Copy sits at 134, so the height is 134 + 34 = 168; the Read row below raises
                    ' it to 201.
                    Panel_Menu.Height = 168

                    If lookUp = True Then
                        Panel_Line6.Location = New Point(5, 164)

                        Panel_Read.Location = New Point(0, 167)
                        Panel_Read.Visible = True

                        Panel_Menu.Height = 201
                    End If

                    Dim result1 = GetPreCheckInfo(result.ToString())

                    If result1 Is Nothing Then
                        Exit Sub
                    End If

                    ' In case 1 the menu's Tag holds the parsed pre-check object.
                    Panel_Menu.Tag = result1

                Case 2 : '右键，选择一篇笔记，中文加词典

                    HidePanel()

                    Panel_Note.Location = New Point(0, 2)

                    Panel_Line3.Location = New Point(5, 32)

                    Panel_Note.Visible = True

                    Panel_MoreLight.Location = New Point(0, 35)
                    Panel_MoreLight.Visible = True

                    Panel_Line1.Location = New Point(5, 65)

                    Panel_BaiDu.Location = New Point(0, 68)
                    Panel_BaiDu.Visible = True

                    Panel_Line4.Location = New Point(5, 98)

                    Panel_Dictionary.Location = New Point(0, 101)
                    Panel_Dictionary.Visible = True

                    Panel_Line5.Location = New Point(5, 131)

                    Panel_Copy.Location = New Point(0, 134)
                    Panel_Copy.Visible = True

                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True
                    Panel_Menu.Height = 168

                    If lookUp = True Then
                        Panel_Line6.Location = New Point(5, 164)

                        Panel_Read.Location = New Point(0, 167)
                        Panel_Read.Visible = True

                        Panel_Menu.Height = 201
                    End If

                    '获取选中的便签的相同片段
                    Dim notes As IList(Of Newtonsoft.Json.Linq.JToken) = GetPreCheckInfo(CStr(result)).Item("markIdsInclude")


                    Dim listnote As New List(Of Note)

                    Dim i As Integer
                    For i = 0 To notes.Count - 1
                        Dim front_note = Note.GetById(notes(i).ToString)
                        listnote.Add(front_note)
                    Next


                    ' Here the menu's Tag holds a List(Of Note), not the parsed object used in
                    ' case 1, so code reading Panel_Menu.Tag meets different types per case.
                    Panel_Menu.Tag = listnote
                    ' Indexing the first element requires markIdsInclude to be non-empty. The
                    ' first note has IsSelectAllHighlight reset to False and becomes Panel_Note's
                    ' Tag.
                    listnote(0).IsSelectAllHighlight = False
                    Panel_Note.Tag = listnote(0)

                    Dim result1 = GetPreCheckInfo(result.ToString())

                    If result1 Is Nothing Then
                        Exit Sub
                    End If

                    ' The parsed pre-check object is kept separately on Panel_MoreLight.Tag,
                    ' alongside the Note list on the menu.
                    Panel_MoreLight.Tag = result1

                Case 3 '右键，选择一段笔记，中文加词典

                    HidePanel()

                    ' Case 3 has no Note row, so it begins with MergeLight. The base height is 101
                    ' + 34 = 135, or 168 when Read is added at 134.
                    Panel_MergeLight.Location = New Point(0, 2)
                    Panel_MergeLight.Visible = True

                    Panel_Line2.Location = New Point(5, 32)

                    Panel_BaiDu.Location = New Point(0, 35)
                    Panel_BaiDu.Visible = True

                    Panel_Line3.Location = New Point(5, 65)

                    Panel_Dictionary.Location = New Point(0, 68)
                    Panel_Dictionary.Visible = True

                    Panel_Line1.Location = New Point(5, 98)

                    Panel_Copy.Location = New Point(0, 101)
                    Panel_Copy.Visible = True

                    Panel_Menu.Height = 135
                    If lookUp = True Then
                        Panel_Line4.Location = New Point(5, 131)

                        Panel_Read.Location = New Point(0, 134)
                        Panel_Read.Visible = True

                        Panel_Menu.Height = 168
                    End If

                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True


                    Dim Subnotes As IList(Of Newtonsoft.Json.Linq.JToken) = GetPreCheckInfo(CStr(result)).Item("markIdsInclude")


                    Dim Sublistnote As New List(Of Note)

                    Dim k As Integer
                    For k = 0 To Subnotes.Count - 1
                        Dim sub_note = Note.GetById(Subnotes(k).ToString)
                        Sublistnote.Add(sub_note)
                    Next

                    ' As in case 2, the menu's Tag gets the Note list and Panel_MoreLight.Tag gets
                    ' the parsed object.
                    Panel_Menu.Tag = Sublistnote

                    Dim result1 = GetPreCheckInfo(result.ToString())

                    If result1 Is Nothing Then
                        Exit Sub
                    End If

                    Panel_MoreLight.Tag = result1

                Case 4 : '右键，没有选择，没有中文加词典
                    '#11 百度
                    '#12 词典
                    '#10 拷贝
                    HidePanel()

                    ' Cases 4, 5, 6 and 8 share this three-row layout of BaiDu, Dictionary and
                    ' Copy, with height 68 + 34 = 102, or 135 with Read at 101. They store nothing
                    ' in any Tag.
                    Panel_BaiDu.Location = New Point(0, 2)
                    Panel_BaiDu.Visible = True

                    Panel_Line1.Location = New Point(5, 32)

                    Panel_Dictionary.Location = New Point(0, 35)
                    Panel_Dictionary.Visible = True

                    Panel_Line2.Location = New Point(5, 65)

                    Panel_Copy.Location = New Point(0, 68)
                    Panel_Copy.Visible = True

                    Panel_Menu.Height = 102
                    Panel_Menu.Location = New Point(mouseX + 100, mouseY + 50)

                    If lookUp = True Then
                        Panel_Line3.Location = New Point(5, 98)

                        Panel_Read.Location = New Point(0, 101)
                        Panel_Read.Visible = True

                        Panel_Menu.Height = 135
                    End If

                    ' The clamp below sets the final position and replaces the location assigned a
                    ' few lines above.
                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True

                Case 5 : '右键，没有选择，没有中文加词典
                    '#11 百度
                    '#12 词典
                    '#10 拷贝
                    HidePanel()

                    Panel_BaiDu.Location = New Point(0, 2)
                    Panel_BaiDu.Visible = True

                    Panel_Line1.Location = New Point(5, 32)

                    Panel_Dictionary.Location = New Point(0, 35)
                    Panel_Dictionary.Visible = True

                    Panel_Line2.Location = New Point(5, 65)

                    Panel_Copy.Location = New Point(0, 68)
                    Panel_Copy.Visible = True

                    Panel_Menu.Height = 102
                    Panel_Menu.Location = New Point(mouseX + 100, mouseY + 50)

                    If lookUp = True Then
                        Panel_Line3.Location = New Point(5, 98)

                        Panel_Read.Location = New Point(0, 101)
                        Panel_Read.Visible = True

                        Panel_Menu.Height = 135
                    End If

                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True

                Case 6 : '右键，没有选择，没有中文加词典
                    '#11 百度
                    '#12 词典
                    '#10 拷贝
                    HidePanel()

                    Panel_BaiDu.Location = New Point(0, 2)
                    Panel_BaiDu.Visible = True

                    Panel_Line1.Location = New Point(5, 32)

                    Panel_Dictionary.Location = New Point(0, 35)
                    Panel_Dictionary.Visible = True

                    Panel_Line2.Location = New Point(5, 65)

                    Panel_Copy.Location = New Point(0, 68)
                    Panel_Copy.Visible = True

                    Panel_Menu.Height = 102
                    Panel_Menu.Location = New Point(mouseX + 100, mouseY + 50)


                    If lookUp = True Then
                        Panel_Line3.Location = New Point(5, 98)

                        Panel_Read.Location = New Point(0, 101)
                        Panel_Read.Visible = True

                        Panel_Menu.Height = 135
                    End If

                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True

                Case 7 : '右键清除Menu。。。
                    ' Case 7 only empties the strip; the menu stays hidden from the start of this
                    ' handler.
                    ContentBrowserContextMenuStrip.Items.Clear()


                Case 8 :
                    HidePanel()

                    Panel_BaiDu.Location = New Point(0, 2)
                    Panel_BaiDu.Visible = True

                    Panel_Line1.Location = New Point(5, 32)

                    Panel_Dictionary.Location = New Point(0, 35)
                    Panel_Dictionary.Visible = True

                    Panel_Line2.Location = New Point(5, 65)

                    Panel_Copy.Location = New Point(0, 68)
                    Panel_Copy.Visible = True

                    Panel_Menu.Height = 102
                    Panel_Menu.Location = New Point(mouseX + 100, mouseY + 50)

                    If lookUp = True Then
                        Panel_Line3.Location = New Point(5, 98)

                        Panel_Read.Location = New Point(0, 101)
                        Panel_Read.Visible = True

                        Panel_Menu.Height = 135
                    End If

                    If mouseY > SystemInformation.WorkingArea.Height - 280 Then
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, SystemInformation.WorkingArea.Height - 280)
                    Else
                        Panel_Menu.Location = New Point(mouseX + ContentBrowser.Location.X, mouseY + 50)
                    End If

                    Panel_Menu.Visible = True
                    Exit Sub
            End Select
        End If

    End Sub

    '双击时隐藏菜单条
    Private Sub Awesomium_Windows_Forms_WebControl_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContentBrowser.DoubleClick
        ' The script's return value is ignored; the call is made only for its effect in the page.
        ContentBrowser.ExecuteJavascriptWithResult("MIMarkManager.hideOthers();")

    End Sub

    '笔记
    Private Sub Awesomium_Windows_Forms_WebControl_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles ContentBrowser.MouseUp

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Only left releases update the stored selection. A right click therefore sees the
            ' text selected before it, and this feeds lookUp on the next right press.
            ContentBrowser.Tag = ContentBrowser.Selection.Text
        End If
    End Sub


    Private Sub BookmarkButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BookmarkButton.Click

        ' Any mark of the current note is removed from the page by its MarkId before CreateNote is
        ' called with these fixed arguments.
        _noteCreatePanel.Hide()
        If currentNote IsNot Nothing Then
            ContentBrowser.ExecuteJavascript($"MIMarkManager.deleteMark('{currentNote.MarkId}')")
        End If
        CreateNote(-1, -1, "B", True)
    End Sub


    ''' <summary>
    ''' Each commit runs once: the field is cleared after its commit, so a second call finds nothing
    ''' pending and does nothing.
    ''' </summary>
    Public Sub commitReadInfo(tmpReadForm As ReadForm)
        If tmpReadForm.startReadTime IsNot Nothing Then
            tmpReadForm.getReadTime(True)
            tmpReadForm.startReadTime = Nothing
        End If

        If tmpReadForm.clientHeight <> Nothing Then
            tmpReadForm.getReadProgress(True)
            tmpReadForm.clientHeight = Nothing
        End If
    End Sub

    Private Sub ReadForm_FormClosing(sender As System.Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' Reading info is committed before anything is hidden, while the timing and progress
        ' fields are still set.
        commitReadInfo(Me)

        ' Cancelling the close keeps this form instance alive; it is only hidden at the end and
        ' can be shown again.
        e.Cancel = True
        If BrivovikPlayerIsopen = True Then
            BrivovikPlayer.Close()
            BrivovikPlayerIsopen = False
        End If
        Me.RecordPanel.Hide()
        ' _VoiceIndex 0 marks a recording in progress. The MCI alias "movie" is stopped before it
        ' is closed, then the label, index (-1) and timer are reset so the form reads as idle.
        If Me._VoiceIndex = 0 Then
            Dim mcicommand As String = "stop movie"
            Dim returntxt As String = ""
            mciSendString(mcicommand, returntxt, 0, 0)
            mcicommand = "close movie"
            returntxt = ""
            mciSendString(mcicommand, returntxt, 0, 0)
            Me.RecordPanel.Visible = False
            Me.LabRecordTime.Text = "00:00"
            Me._VoiceIndex = -1
            Me.TimerRecord.Enabled = False
        End If
        SubContentBrowser.Visible = False
        SubContentBrowser.Hide()
        MapSubContentBrowser.Visible = False
        MapSubContentBrowser.Hide()
        Me.BookmarkButton.Hide()
        Me.Hide()
    End Sub

    Private Sub MediaCloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MediaCloseButton.Click
        ' This is the same recording teardown as on closing, followed by hiding this close button.
        Me.RecordPanel.Visible = False
        If Me._VoiceIndex = 0 Then
            Dim mcicommand As String = "stop movie"
            Dim returntxt As String = ""
            mciSendString(mcicommand, returntxt, 0, 0)
            mcicommand = "close movie"
            returntxt = ""
            mciSendString(mcicommand, returntxt, 0, 0)
            Me.RecordPanel.Visible = False
            Me.LabRecordTime.Text = "00:00"
            Me._VoiceIndex = -1
            Me.TimerRecord.Enabled = False
        End If
        Me.MediaCloseButton.Visible = False


    End Sub

    Private Sub ScreenShot(ByVal width As Integer, ByVal height As Integer, ByVal url As String)
        Dim webInfo As New BlackInfo
        ' The bitmap is 17 pixels narrower than width, so width must exceed 17 or the Bitmap
        ' constructor throws.
        Dim tmpImage As Bitmap = New System.Drawing.Bitmap(width - 17, height)
        Dim imageRec As New Rectangle(0, 0, width - 17, height)

        ContentBrowser.DrawToBitmap(tmpImage, imageRec)
        ' A clone is kept in the list, so disposing tmpImage afterwards leaves the stored image
        ' usable. The current scrollTop and url are saved with it.
        webInfo.BlackImage = tmpImage.Clone()
        webInfo.Url = url
        webInfo.ScrollTop = scrollTop
        currentBlacks.Add(webInfo)
        tmpImage.Dispose()
    End Sub

    Private Sub BlackLabel_Click(sender As Object, e As System.EventArgs) Handles BlackLabel.Click
        Dim tag As String
        tag = sender.tag
        ' A Tag of "_self" makes the click do nothing; any other Tag runs the full exit logic.
        If tag <> "_self" Then
            BlackLabelControl()
        End If


    End Sub

    Private Sub BlackLabelControl()
        ' When activity is pending on the sub-browser it is saved, and the upload worker is
        ' started only if it is idle and a user is set. Any exception from starting it is
        ' swallowed. The flag is cleared so the same activity is not saved twice.
        If SubContentBrowser.Visible = True AndAlso isActivity = "YES" Then
            SaveUserActivity()
            Try
                If Not GM.theMainFormBeautiful.UploadUserActivityWorker.IsBusy AndAlso Not GM.currentUser Is Nothing Then
                    GM.theMainFormBeautiful.UploadUserActivityWorker.RunWorkerAsync()
                End If
            Catch ex As Exception

            End Try
            isActivity = ""
        End If
        ' There are three exits. The map overlay is simply hidden. A sub-browser with the record
        ' panel open only goes through SaveVideoRecord, which refuses while recording. Otherwise
        ' the sub-browser is closed and the toolbar restored.
        If MapSubContentBrowser.Visible = True Then
            MapSubContentBrowser.Visible = False
            MapSubContentBrowser.Hide()
            BookmarkButton.Visible = True
        ElseIf SubContentBrowser.Visible = True AndAlso RecordPanel.Visible = True Then
            SaveVideoRecord()
            BookmarkButton.Visible = True
        Else
            SubContentBrowser.Visible = False
            SubContentBrowser.Hide()
            BookmarkButton.Visible = True
            ContentBrowser.Select()
            ' Prev and Next are enabled only when their Tag holds a target, with a matching
            ' enabled or disabled image.
            If PrevBtn.Tag IsNot Nothing Then
                PrevBtn.Enabled = True
                PrevBtn.Image = My.Resources.ReadPre
            Else
                PrevBtn.Enabled = False
                PrevBtn.Image = My.Resources.ReaderPreDisable
            End If
            If NextBtn.Tag IsNot Nothing Then
                NextBtn.Enabled = True
                NextBtn.Image = My.Resources.ReadNext
            Else
                NextBtn.Enabled = False
                NextBtn.Image = My.Resources.ReaderNextDisable
            End If
            ' Zoom 207 disables zoom-in and zoom 100 disables zoom-out, so the buttons mark those
            ' two values as the limits.
            If ContentBrowser.Zoom = 207 Then
                ZoomInBtn.Enabled = False
                ZoomInBtn.Image = My.Resources.ReadZoomInUnused
            Else
                ZoomInBtn.Enabled = True
                ZoomInBtn.Image = My.Resources.ReadZoomIn
            End If
            If ContentBrowser.Zoom = 100 Then
                ZoomOutBtn.Enabled = False
                ZoomOutBtn.Image = My.Resources.ReadZoomOutUnused
            Else
                ZoomOutBtn.Enabled = True
                ZoomOutBtn.Image = My.Resources.ReadZoomOut
            End If
            _ResourcesHeadPanel.checkEnabled(True)
            NoteListBtn.Enabled = True
            ResourcesBtn.Enabled = True
            ChapterBtn.Enabled = True
            ChapterBtn.Image = My.Resources.ReadIndex
            ' Sub-browser media is paused only when no recording panel is open. A script failure
            ' here is ignored.
            If Not RecordPanel.Visible Then
                Try
                    SubContentBrowser.ExecuteJavascript("MIGlobals.pauseAll();")
                Catch ex As Exception

                End Try
            End If

            ' The record panel is dismissed before the label hides and the chapter controls are
            ' brought back to the front.
            SaveVideoRecord()
            BlackLabel.Visible = False
            BlackLabel.Hide()
            BookNameLabel.Show()
            ChapterFocusPanel.BringToFront()
            chapterScroll.BringToFront()
            trackBar.BringToFront()
        End If
    End Sub

    Private Sub SaveVideoRecord()
        ' During a recording this warns the user and leaves the panel open. Otherwise it only
        ' hides the record panel; nothing is written here.
        If Me._VoiceIndex = 0 Then
            MessageBox.Show("请先结束录音！")
            Exit Sub
        End If

        Me.RecordPanel.Visible = False

    End Sub
End Class
