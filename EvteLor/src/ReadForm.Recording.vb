' Records voice notes for the current content item through the Windows MCI string interface,
' converts them with an ffmpeg process on a background worker, and writes a row to the SQLite
' user-data table; it also restores the reader toolbar, saves reading-activity JSON, and drives
' the pop-up mark menu and its color choices. The field _VoiceIndex ties the recording pieces
' together: 0 means the MCI device aliased movie is recording, and -1 is set once a recording is
' cancelled or its conversion completes. RecordPanel_Paint draws its buttons from that state, and
' RecordPanel_Click hit-tests the same rectangles, so a layout change must be made in both.
' Finishing a recording saves the wave file, starts RecordWorker and writes the database row while
' the conversion is still running, and the completion handler later deletes the wave file.
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports System.Windows.Forms.Control
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports Awesomium.Core
Imports Awesomium.Windows.Forms
Imports EvteLor.Tate
Imports Newtonsoft.Json
Imports OMCS.Passport
Imports OMCS.Tools
Imports SmartCardCOS.Business
Imports SmartCardCOS.util

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' 录音
    ''' </summary>
    Private Sub SoundRecording()
        '获取视频的id
        If contentid = "" Then
            ' With no content id there is nothing to attach a recording to, so both finishing and
            ' starting are ignored.
            Return
        End If
        ' _VoiceIndex 0 means a recording is in progress, so this call finishes it; any other
        ' value sends control to the Else branch, which starts a new one.
        If _VoiceIndex = 0 Then '这个表示录制状态
            ' Elapsed seconds come from minTime and sedTime. For example, 1:30 gives 90 and
            ' passes, 0:03 gives 3 and is refused, 5:00 gives 300 and is accepted, and 5:01 gives
            ' 301 and is refused.
            Dim k As Integer = minTime * 60 + sedTime
            If k <= 3 Then
                MessageBox.Show("录音时间太短，请你多录一会", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Neither refusal stops the MCI device or changes _VoiceIndex, so recording
                ' continues and the user can press Finish again.
                Return
            ElseIf k > 300 Then
                MessageBox.Show("录音时间不能超过5分钟", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            Else
                Dim foldername As String = ""
                ' This per-book folder receives the wave file and, later, the converted file; it
                ' is created on demand.
                foldername = Path.Combine(GM.userDataPath, currentBook.BookId, "audiofile", "AUDIO")
                If Not Directory.Exists(foldername) Then '没有这个文件夹
                    Directory.CreateDirectory(foldername)
                End If
                Dim ff As New Attachment
                Dim sfname As String = "AUDIO_"
                Dim recordGuid As System.Guid = System.Guid.NewGuid()
                Dim guidString As String = sfname + recordGuid.ToString().ToUpper()
                ff.MarkId = "222222"
                ' The attachment id is the content id, so every file name below is keyed on the
                ' content item, and a new recording for the same item overwrites the old files
                ' (File.Copy with overwrite, ffmpeg with -y).
                ff.AttachmentId = contentid
                ff.AttachmentTitle = DateTime.Parse(Date.Now).ToString("yyyyMMdd-HHmmss")
                ff.AttachmentType = "audio"
                ' Duration is stored in whole seconds, the same value validated above.
                ff.AttachmentAudioDuration = minTime * 60 + sedTime
                ' This is the target of the ffmpeg conversion; its input is the .wav copy in the
                ' same folder.
                ff.AttachmentPath = Path.Combine(GM.userDataPath, currentBook.BookId, "audiofile", "AUDIO", ff.AttachmentId & ".mp4")
                Dim str As String

                ' These MCI commands must run in this order: stop ends capture, save writes the
                ' buffered audio of alias movie to a file, and close releases the device, after
                ' which there is nothing left to save.
                str = "stop movie"
                mciSendString(str, "", 0, 0)

                ' foldername is reused here to hold the temporary wave file path.
                foldername = Path.Combine(GM.tempPath, ff.AttachmentId & ".wav")
                str = String.Format("save movie {0}", foldername)
                mciSendString(str, "", 0, 0)

                str = "close movie"
                mciSendString(str, "", 0, 0)
                ' Stops the timer that drives the elapsed-time display.
                TimerRecord.Enabled = False

                ' The wave file is moved from the temp folder into the book folder by a copy
                ' followed by a delete, overwriting any earlier recording for the same id.
                File.Copy(foldername, Path.Combine(GM.userDataPath, currentBook.BookId, "audiofile", "AUDIO", ff.AttachmentId & ".wav"), True)
                File.Delete(foldername)

                ' Both the main and the secondary browser are told to reload the recorder widget
                ' for this content id.
                ContentBrowser.ExecuteJavascript(String.Format("MIAudioRecorder.load('{0}')", contentid))
                SubContentBrowser.ExecuteJavascript(String.Format("MIAudioRecorder.load('{0}')", contentid))
                '使用backgroundworker来完成转换工作并保存
                RecordWorker.RunWorkerAsync(ff)

                '存数据库
                RecordPanel.Visible = False
                ' The panel is hidden and the clock reset before the database write, so the UI
                ' returns to normal even if that write fails.
                LabRecordTime.Text = "00:00"
                ' The database row is written only when a file id (recodefiledid) is known as well
                ' as the content id.
                If recodefiledid <> "" And contentid <> "" Then
                    '更新records表
                    Try
                        ' Any exception from the lookup or the write is caught and discarded, so
                        ' the recording files stay in place without a row.
                        Dim msComm As String = ""
                        Dim contentData As IList(Of IDictionary(Of String, Object))
                        Dim isInsert As Boolean
                        ' An existing row for this content id turns the write into an UPDATE; no
                        ' rows, or a null result, makes it an INSERT.
                        contentData = MyResourceInterceptor.GetByDataId(contentid)
                        If contentData Is Nothing OrElse contentData.Count = 0 Then 'insert
                            isInsert = True
                            msComm = "INSERT INTO T_USER_GEN_DATA(CONTENT_UUID,USER_UUID,BOOK_UUID,CHAPTER_UUID,SECTION_UUID,FILE_UUID,FILE_URL,USER_GEN_DATA,IS_SYNC,SYNC_FLAG,DATA_TYPE,CREATE_TIME,LAST_UPDATE_TIME) VALUES(@ContentId,@UserId,@BookId,@ChapterId,@SectionId,@FileId,@FileUrl,@UserGenData,@IsSync,@SyncFlag,@DataType,@CreateTime,@LastUpdateTime)"
                        Else
                            isInsert = False
                            ' The UPDATE leaves IS_SYNC, SYNC_FLAG, DATA_TYPE and CREATE_TIME as
                            ' they were, so a re-recorded item keeps its original creation time
                            ' and sync state.
                            msComm = "UPDATE T_USER_GEN_DATA SET CONTENT_UUID=@ContentId,USER_UUID=@UserId,BOOK_UUID=@BookId,CHAPTER_UUID=@ChapterId,SECTION_UUID=@SectionId,FILE_UUID=@FileId,FILE_URL=@FileUrl,USER_GEN_DATA=@UserGenData,LAST_UPDATE_TIME=@LastUpdateTime WHERE CONTENT_UUID =@ContentId"
                        End If
                        Dim conn As SQLite.SQLiteConnection = GetConnection("DS_MBP")
                        Using cmd As New SQLite.SQLiteCommand(msComm, conn)
                            cmd.Parameters.AddWithValue("@ContentId", Convert.ToString(contentid))
                            cmd.Parameters.AddWithValue("@UserId", Convert.ToString(GM.currentUser.UserId))
                            cmd.Parameters.AddWithValue("@BookId", Convert.ToString(currentBook.BookId))
                            cmd.Parameters.AddWithValue("@ChapterId", Convert.ToString(currentChapter.ChapterId))
                            cmd.Parameters.AddWithValue("@SectionId", Convert.ToString(currentSection.SectionId))
                            cmd.Parameters.AddWithValue("@FileId", Convert.ToString(recodefiledid))
                            cmd.Parameters.AddWithValue("@FileUrl", "")
                            cmd.Parameters.AddWithValue("@UserGenData", "")
                            ' These four parameters are added only for INSERT, because only that
                            ' statement names them.
                            If isInsert Then
                                cmd.Parameters.AddWithValue("@IsSync", "N")
                                cmd.Parameters.AddWithValue("@SyncFlag", "N")
                                cmd.Parameters.AddWithValue("@DataType", "record")
                                ' Timestamps are stored as text in the yyyy-MM-dd HH:mm:ss form.
                                cmd.Parameters.AddWithValue("@CreateTime", DateTime.Parse(Date.Now).ToString("yyyy-MM-dd HH:mm:ss"))
                            End If
                            cmd.Parameters.AddWithValue("@LastUpdateTime", DateTime.Parse(Date.Now).ToString("yyyy-MM-dd HH:mm:ss"))
                            ' The connection from GetConnection may already be open. It is opened,
                            ' and later closed, here only if it was not, so a shared open
                            ' connection is left as found.
                            Dim openedHere As Boolean = conn.State <> System.Data.ConnectionState.Open
                            If openedHere Then
                                conn.Open()
                            End If
                            Try
                                cmd.ExecuteNonQuery()
                            Finally
                                If openedHere Then
                                    conn.Close()
                                End If
                            End Try
                        End Using

                    Catch ex As Exception

                    End Try
                End If
            End If
        Else
            ' Starting a recording needs a sound card and at least one microphone reported by
            ' OMCS.Tools.SoundDevice; otherwise a message is shown and the state stays unchanged.
            If Not OMCS.Tools.SoundDevice.IsSoundCardInstalled() Then
                MessageBox.Show("当前电脑没有安装声卡", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Dim microphones As IList(Of MicrophoneInformation)
            microphones = OMCS.Tools.SoundDevice.GetMicrophones
            If microphones.Count = 0 Then
                MessageBox.Show("请插入麦克风", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            '录音时定义时间
            LabRecordTime.Show()
            ' The start minute and second are stored alongside the enabled TimerRecord for timing
            ' this recording.
            minuteStart = DateTime.Now.Minute
            secondStart = DateTime.Now.Second
            TimerRecord.Enabled = True
            Dim str As String
            ' The wave settings are 8 bits per sample, 20000 samples per second, two channels and
            ' PCM; they are sent before the device is opened.
            str = "set wave bitpersample 8"
            mciSendString(str, "", 0, 0)
            str = "set wave samplespersec 20000"
            mciSendString(str, "", 0, 0)
            str = "set wave channels 2"
            mciSendString(str, "", 0, 0)
            str = "set wave format tag pcm"
            mciSendString(str, "", 0, 0)
            ' Opens a new wave-audio device under the alias movie, the name that every later stop,
            ' save and close command uses.
            str = "open new type WAVEAudio alias movie"
            mciSendString(str, "", 0, 0)
            str = "record movie"
            mciSendString(str, "", 0, 0)
            ' Marks the recording state, so the next Finish click reaches the finishing branch and
            ' Paint draws the recording layout.
            _VoiceIndex = 0

            ' Forces the panel to repaint in the recording layout.
            RecordPanel.Refresh()
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' 转换视频音频格式
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles RecordWorker.DoWork
        ' Runs on the worker thread; the attachment built by SoundRecording arrives as the
        ' argument.
        Dim wmv As Attachment = CType(e.Argument, Attachment)
        Dim cmdExe As String
        ' ffmpeg.exe is expected next to the application executable.
        cmdExe = Path.GetDirectoryName(Application.ExecutablePath) & "\ffmpeg.exe"

        Dim cmdStr As String
        ' -y overwrites the output. -ar 8000, -ab 12.2k and -ac 1 resample the wave copy to 8 kHz
        ' mono at a 12.2k bitrate. Both paths are quoted so that spaces in folder names survive.
        cmdStr = " -y -i """ & Path.Combine(GM.userDataPath, currentBook.BookId, "audiofile", "AUDIO", wmv.AttachmentId & ".wav") & """ -ar 8000 -ab 12.2k -ac 1 """ & wmv.AttachmentPath & """"

        ' Blocks this worker thread until ffmpeg exits; the attachment is then passed on as the
        ' result whatever the exit code.
        Cmd(cmdExe, cmdStr)
        '把结果传递出去
        e.Result = wmv
    End Sub

    ''' <summary>
    ''' Cmd
    ''' </summary>
    Private Sub Cmd(ByVal exe As String, ByVal arg As String)
        ' Starts a hidden child process and waits for it to end.
        Using p As New Process
            p.StartInfo.FileName = exe
            p.StartInfo.Arguments = arg
            p.StartInfo.UseShellExecute = False
            p.StartInfo.CreateNoWindow = True
            ' Both output streams are redirected and read asynchronously so the child never stalls
            ' on a full pipe; no handlers are attached, so the text is discarded.
            p.StartInfo.RedirectStandardError = True
            p.StartInfo.RedirectStandardOutput = True
            p.Start()

            p.BeginOutputReadLine()
            p.BeginErrorReadLine()

            ' WaitForExit blocks the caller; from DoWork that is the worker thread, not the UI.
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' 处理完成
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles RecordWorker.RunWorkerCompleted

        '4.删除wav文件
        Dim sss As Attachment = CType(e.Result, Attachment)

        ' Runs back on the UI thread; -1 returns RecordPanel_Paint and RecordPanel_Click to the
        ' idle layout.
        _VoiceIndex = -1

        Me.Invalidate()
        ' The intermediate wave file is deleted only now, after ffmpeg has finished reading it.
        If File.Exists(Path.Combine(GM.userDataPath, currentBook.BookId, "audiofile", "AUDIO", sss.AttachmentId & ".wav")) Then
            File.Delete(Path.Combine(GM.userDataPath, currentBook.BookId, "audiofile", "AUDIO", sss.AttachmentId & ".wav"))
        End If

        ' Builds a relative URL carrying the title and duration, for example duration=90 for a
        ' 1:30 recording; it is set on the local attachment object only.
        sss.AttachmentUrl = "/" & sss.AttachmentId & ".jpg?title=" & sss.AttachmentTitle & "&duration=" & sss.AttachmentAudioDuration
    End Sub

    ''' <summary>
    ''' 录音的Panel初始化
    ''' </summary>
    Private Sub RecordPanel_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles RecordPanel.Paint
        ' The time label is positioned and colored on every paint, between the status text and the
        ' buttons.
        LabRecordTime.Location = New Point(145, 12)
        LabRecordTime.ForeColor = Color.FromArgb(117, 91, 43)
        Dim g As Graphics
        g = e.Graphics
        g.Clear(Color.FromArgb(225, 225, 225))
        Using f14 As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel), br As New SolidBrush(Color.FromArgb(117, 91, 43)), pn As New Pen(Color.FromArgb(117, 91, 43))
            ' In the recording layout, the status icon and text sit at the left, Cancel at
            ' Width-175 and Finish at Width-115. These rectangles must match rect2 and rect3 in
            ' RecordPanel_Click.
            If _VoiceIndex = 0 Then
                g.DrawImage(My.Resources.ReadNoteRecording, New Rectangle(44, 8, 24, 24))
                g.DrawString("正在录音", f14, br, New Rectangle(75, 10, 80, 20))

                g.DrawRectangle(pn, New Rectangle(RecordPanel.Width - 175, 9, 50, 24))
                g.DrawString("取消", f14, br, New Rectangle(RecordPanel.Width - 165, 10, 40, 20))

                g.DrawRectangle(pn, New Rectangle(RecordPanel.Width - 115, 9, 50, 24))
                g.DrawString("完成", f14, br, New Rectangle(RecordPanel.Width - 105, 10, 40, 20))
            Else
                ' The idle layout has only Cancel at Width-115, plus the record icon and label at
                ' the left.
                g.DrawRectangle(pn, New Rectangle(RecordPanel.Width - 115, 9, 50, 24))
                g.DrawString("取消", f14, br, New Rectangle(RecordPanel.Width - 105, 10, 40, 20))

                g.DrawImage(My.Resources.ReadNoteCreateVoice, New Rectangle(50, 10, 12, 20))
                g.DrawString("录音", f14, br, New Rectangle(75, 10, 40, 20))
            End If
        End Using
    End Sub

    ''' <summary>
    ''' 取消和完成按钮
    ''' </summary>
    Private Sub RecordPanel_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles RecordPanel.MouseClick

        ' rect1 covers the icon and label at the left in both layouts, so a click there starts a
        ' recording when idle and finishes it when recording.
        Dim rect1 As New Rectangle(45, 8, 75, 35)

        ' rect2 is the Cancel box that exists only in the recording layout; for a panel 400 wide
        ' it spans x 225 to 275.
        Dim rect2 As New Rectangle(RecordPanel.Width - 175, 9, 50, 24)
        ' Matches the box drawn at Width - 115 in both states; for a panel 400 wide the box and
        ' the hit area both span x 285 to 335.
        Dim rect3 As New Rectangle(RecordPanel.Width - 115, 9, 50, 24)
        If rect1.Contains(e.X, e.Y) Then
            SoundRecording()
        ElseIf _VoiceIndex = 0 AndAlso rect3.Contains(e.X, e.Y) Then
            ' In the recording layout, the Width-115 box is Finish.
            SoundRecording()
        Else
            ' In the idle layout the same box is Cancel: the device is stopped and closed in case
            ' it is open, and the panel is hidden.
            If _VoiceIndex = -1 AndAlso rect3.Contains(e.X, e.Y) Then 'close
                Dim str As String

                str = "stop movie"
                mciSendString(str, "", 0, 0)

                str = "close movie"
                mciSendString(str, "", 0, 0)

                LabRecordTime.Text = "00:00"
                RecordPanel.Visible = False
                _VoiceIndex = -1
                TimerRecord.Enabled = False
            ElseIf _VoiceIndex = 0 AndAlso rect2.Contains(e.X, e.Y) Then 'close
                Dim str As String
                ' Cancelling a recording stops and closes the device without a save, so the
                ' captured audio is discarded and no file or row is written.
                str = "stop movie"
                mciSendString(str, "", 0, 0)

                str = "close movie"
                mciSendString(str, "", 0, 0)
                RecordPanel.Visible = False
                LabRecordTime.Text = "00:00"
                _VoiceIndex = -1
                TimerRecord.Enabled = False
            End If

        End If
    End Sub
    ''' <summary>
    ''' 记录用户行为
    ''' </summary>
    ''' <returns></returns>
    Public Function SaveUserActivity() As Object
        JSObjectReady = True
        DocumentReady = False
        documentAndJSObjectReady = 1
        ' The exit time is the current time as text in the current culture's format; CDate below
        ' parses it back with the same culture.
        userActivity.LastUpdateTime = Date.Now.ToString
        Try
            ' saveActivityData() in the secondary browser returns the activity JSON. Any script or
            ' conversion exception is caught, and the method still returns an empty string.
            Dim jsResult As Awesomium.Core.JSValue = SubContentBrowser.ExecuteJavascriptWithResult("saveActivityData()")
            If jsResult IsNot Nothing Then
                Dim oldjson As String = ""
                oldjson = jsResult.ToString
                ' Results of 10 characters or fewer, such as {} or undefined, are treated as
                ' empty, and nothing is saved.
                If oldjson.Length > 10 Then
                    Dim newJson As String = ""
                    If oldjson.Contains("enter_time") Then
                        ' The lookbehind matches the existing value after "enter_time":" up to the
                        ' next quote or comma and replaces it with the begin time, keeping the key
                        ' and quotes.
                        newJson = Regex.Replace(oldjson, "(?<=""enter_time"":"")[^"",]*", userActivity.BeginTime)
                    Else
                        ' Without the key, the pair is inserted right after the first character,
                        ' which assumes the JSON starts with {.
                        newJson = oldjson.Insert(1, """enter_time"":""" + userActivity.BeginTime + """,")
                    End If

                    If newJson.Contains("exit_time") Then
                        newJson = Regex.Replace(newJson, "(?<=""exit_time"":"")[^"",]*", userActivity.LastUpdateTime)
                    Else
                        ' Both insertions go to position 1, so {"a":1} becomes
                        ' {"exit_time":"L","enter_time":"B","a":1}.
                        newJson = newJson.Insert(1, """exit_time"":""" + userActivity.LastUpdateTime + """,")
                    End If

                    Try
                        ' If the begin time is later than the exit time, nothing is saved. If
                        ' either time fails to parse, the check is skipped and the save goes
                        ' ahead.
                        If CDate(userActivity.BeginTime) > CDate(userActivity.LastUpdateTime) Then
                            Return ""
                        End If
                    Catch ex As Exception

                    End Try

                    userActivity.JsonContent = newJson
                    ' SyncFlag N marks the activity as not yet synchronised, matching the N values
                    ' used for recording rows.
                    userActivity.SyncFlag = "N"
                    userActivity.SaveUserActivity()
                End If
            End If
        Catch ex As Exception
        End Try
        Return ""
    End Function


    Public Sub ViewChange()

        ' While the secondary browser and the recording panel are both shown, only the video
        ' record is saved, and the secondary view stays open.
        If SubContentBrowser.Visible = True AndAlso RecordPanel.Visible = True Then
            SaveVideoRecord()
        Else
            ' Otherwise the secondary view is closed and the main reader's toolbar is restored.
            SubContentBrowser.Visible = False
            SubContentBrowser.Hide()
            ContentBrowser.Select()

            ' Previous and Next are enabled exactly when their Tag holds a value.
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

            ' Zoom values 207 and 100 act as the upper and lower limits: at 207 zoom-in is
            ' disabled, at 100 zoom-out is disabled, and in between both are enabled.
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


            ' Media in the secondary browser is paused only when the recording panel is hidden.
            If RecordPanel.Visible = False Then
                SubContentBrowser.ExecuteJavascript("MIGlobals.pauseAll();")
            End If
            ' SaveVideoRecord runs in both branches of this method.
            SaveVideoRecord()

            BlackLabel.Visible = False
            BlackLabel.Hide()
            BookNameLabel.Show()
            ' The chapter overlays are raised so they draw above the main browser again.
            ChapterFocusPanel.BringToFront()
            chapterScroll.BringToFront()
            trackBar.BringToFront()
        End If
    End Sub

    ''' <summary>
    ''' 把鼠标坐标点保存起来，用于弹出菜单时候的位置
    ''' </summary>
    Private Sub Awesomium_Windows_Forms_WebControl_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ContentBrowser.MouseMove
        ' These coordinates are relative to ContentBrowser and are used later to place the color
        ' panel.
        mouseX = e.X
        mouseY = e.Y
    End Sub

#Region "修改颜色"
    '黄色
    Private Sub Lab_MarkColorYellow_Click(sender As Object, e As EventArgs) Handles PictureBox_Yellow.Click, Panel_Yellow.Click, Lab_MarkColorYellow.Click
        ' markColor takes the value mapped to the color name in MainFormBeautiful.MARKCOLOR; each
        ' of the five handlers does the same for its own color and then applies it.
        markColor = MainFormBeautiful.MARKCOLOR("Yellow").ToString
        ChangeMarkColor()
    End Sub
    '绿色
    Private Sub Lab_MarkColorGreen_Click(sender As Object, e As EventArgs) Handles PictureBox_Green.Click, Panel_Green.Click, Lab_MarkColorGreen.Click
        markColor = MainFormBeautiful.MARKCOLOR("Green").ToString
        ChangeMarkColor()
    End Sub
    '紫色
    Private Sub Lab_MarkColorPurple_Click(sender As Object, e As EventArgs) Handles PictureBox_Purple.Click, Panel_Porple.Click, Lab_MarkColorPurple.Click
        markColor = MainFormBeautiful.MARKCOLOR("Purple").ToString
        ChangeMarkColor()
    End Sub
    '红色
    Private Sub Lab_MarkColorPink_Click(sender As Object, e As EventArgs) Handles PictureBox_Red.Click, Panel_Red.Click, Lab_MarkColorPink.Click
        ' The Pink value is bound to the red controls.
        markColor = MainFormBeautiful.MARKCOLOR("Pink").ToString
        ChangeMarkColor()
    End Sub
    '蓝色
    Private Sub Lab_MarkColorBlue_Click(sender As Object, e As EventArgs) Handles PictureBox_Blue.Click, Panel_Bule.Click, Lab_MarkColorBlue.Click
        markColor = MainFormBeautiful.MARKCOLOR("Blue").ToString
        ChangeMarkColor()
    End Sub
#End Region

#Region " create mark "
    Sub CreateMark()
    End Sub
#End Region

    ''' <summary>
    ''' 更换高亮颜色
    ''' </summary>
    Sub ChangeMarkColor()
        ' Panel_ChangeColor.Tag holds the Note being recolored; with no Tag, only the menus are
        ' hidden.
        If Panel_ChangeColor.Tag IsNot Nothing Then
            Dim note1 As Note = CType(Panel_ChangeColor.Tag, Note)
            ' The same color is skipped. Otherwise the page mark is recolored through script
            ' first, and then the stored note is updated.
            If note1.MarkColor <> markColor Then
                ContentBrowser.ExecuteJavascriptWithResult(String.Format("MIMarkManager.changeMarkColor('{0}','{1}')", note1.MarkId, markColor))
                Note.UpdatMarkColor(note1.MarkId, markColor)
            End If
        End If

        ' Both menus close after any color pick.
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
    End Sub

    ''' <summary>
    ''' 设置颜色按钮
    ''' </summary>
    Private Sub ChangeColorToolStripMenu_MouseEnter(sender As Object, e As EventArgs) Handles ChangeColorToolStripMenu.MouseEnter
        ' The panel is positioned only when it opens, so hovering over the menu item again does
        ' not move it.
        If Not Panel_MarkColor.Visible Then
            Panel_MarkColor.Visible = True
            ' Vertical placement follows the mouse 50 pixels lower but is capped: mouseY 700 gives
            ' 750, while any mouseY above 780 gives 830.
            If mouseY > 780 Then
                ' The horizontal position adds the browser's left edge plus 155 pixels to the
                ' stored mouse X.
                Panel_MarkColor.Location = New Point(mouseX + 108 + ContentBrowser.Location.X + 47, 830)
            Else
                Panel_MarkColor.Location = New Point(mouseX + 108 + ContentBrowser.Location.X + 47, mouseY + 50)
            End If
            Panel_MarkColor.Select()
            Panel_MarkColor.Focus()
            Panel_MarkColor.BringToFront()
        End If
    End Sub

    '笔记
    Private Sub Panel_Note_MouseEnter(sender As Object, e As EventArgs) Handles Panel_Note.MouseEnter, Label_Note.MouseEnter, PictureBox_Note.MouseEnter
        ' Each menu item highlights on enter and returns to dark gray on leave. Entering any item
        ' other than the change-color one hides the color panel, so it shows only beside that
        ' item.
        Panel_Note.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_Note_MouseLeave(sender As Object, e As EventArgs) Handles Panel_Note.MouseLeave, Label_Note.MouseLeave, PictureBox_Note.MouseLeave
        Panel_Note.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '高亮
    Private Sub Panel_Light_MouseEnter(sender As Object, e As EventArgs) Handles Panel_Light.MouseEnter, Label_Height.MouseEnter, PictureBox_Light.MouseEnter
        Panel_Light.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_Light_MouseLeave(sender As Object, e As EventArgs) Handles Panel_Light.MouseLeave, Label_Height.MouseLeave, PictureBox_Light.MouseLeave
        Panel_Light.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '添加笔记
    Private Sub Panel_MoreLight_MouseEnter(sender As Object, e As EventArgs) Handles Panel_MoreLight.MouseEnter, Label_MoreLight.MouseEnter, PictureBox_MoreLight.MouseEnter
        Panel_MoreLight.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_MoreLight_MouseLeave(sender As Object, e As EventArgs) Handles Panel_MoreLight.MouseLeave, Label_MoreLight.MouseLeave, PictureBox_MoreLight.MouseLeave
        Panel_MoreLight.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '百度百科
    Private Sub Panel_BaiDu_MouseEnter(sender As Object, e As EventArgs) Handles Panel_BaiDu.MouseEnter, Label_BaiDu.MouseEnter, PictureBox_BaiKe.MouseEnter
        Panel_BaiDu.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_BaiDu_MouseLeave(sender As Object, e As EventArgs) Handles Panel_BaiDu.MouseLeave, Label_BaiDu.MouseLeave, PictureBox_BaiKe.MouseLeave
        Panel_BaiDu.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '词典
    Private Sub Panel_Dictionary_MouseEnter(sender As Object, e As EventArgs) Handles Panel_Dictionary.MouseEnter, Label_Dictionary.MouseEnter, PictureBox_DIctionary.MouseEnter
        Panel_Dictionary.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_Dictionary_MouseLeave(sender As Object, e As EventArgs) Handles Panel_Dictionary.MouseLeave, Label_Dictionary.MouseLeave, PictureBox_DIctionary.MouseLeave
        Panel_Dictionary.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '复制
    Private Sub Panel_Copy_MouseEnter(sender As Object, e As EventArgs) Handles Panel_Copy.MouseEnter, Label_Copy.MouseEnter, PictureBox_Copy.MouseEnter
        Panel_Copy.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_Copy_MouseLeave(sender As Object, e As EventArgs) Handles Panel_Copy.MouseLeave, Label_Copy.MouseLeave, PictureBox_Copy.MouseLeave
        Panel_Copy.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '删除
    Private Sub Panel_Delect_MouseEnter(sender As Object, e As EventArgs) Handles Panel_Delect.MouseEnter, Label_Delete.MouseEnter, PictureBox_Delete.MouseEnter
        Panel_Delect.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub

    Private Sub Panel_Delect_MouseLeave(sender As Object, e As EventArgs) Handles Panel_Delect.MouseLeave, Label_Delete.MouseLeave, PictureBox_Delete.MouseLeave
        Panel_Delect.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '合并高亮
    Private Sub Panel_MergeLight_MouseEnter(sender As Object, e As EventArgs) Handles Panel_MergeLight.MouseEnter, Label_MergeLight.MouseEnter, PictureBox_MergeLight.MouseEnter
        Panel_MergeLight.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_MergeLight_MouseLeave(sender As Object, e As EventArgs) Handles Panel_MergeLight.MouseLeave, Label_MergeLight.MouseLeave, PictureBox_MergeLight.MouseLeave
        Panel_MergeLight.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '修改颜色
    Private Sub Panel_ChangeColor_MouseEnter(sender As Object, e As EventArgs) Handles Panel_ChangeColor.MouseEnter, Label_ChangeColor.MouseEnter, PictureBox_ChangeColor.MouseEnter
        Panel_ChangeColor.BackColor = Color.DodgerBlue
        ' The color panel opens 109 pixels to the right of the menu, at the same top.
        Panel_MarkColor.Location = New Point(Panel_Menu.Location.X + 109, Panel_Menu.Location.Y)
        Panel_MarkColor.Visible = True
        Panel_MarkColor.BringToFront()
    End Sub
    Private Sub Panel_ChangeColor_MouseLeave(sender As Object, e As EventArgs) Handles Panel_ChangeColor.MouseLeave, Label_ChangeColor.MouseLeave, PictureBox_ChangeColor.MouseLeave
        Panel_ChangeColor.BackColor = Color.FromArgb(50, 50, 50)
    End Sub
    '朗读
    Private Sub Panel_Read_MouseEnter(sender As Object, e As EventArgs) Handles Panel_Read.MouseEnter, Label_Read.MouseEnter, PictureBox_Read.MouseEnter
        Panel_Read.BackColor = Color.DodgerBlue
        Panel_MarkColor.Visible = False
    End Sub
    Private Sub Panel_Read_MouseLeave(sender As Object, e As EventArgs) Handles Panel_Read.MouseLeave, Label_Read.MouseLeave, PictureBox_Read.MouseLeave
        Panel_Read.BackColor = Color.FromArgb(50, 50, 50)
    End Sub

    ''' <summary>
    ''' 点击高亮
    ''' </summary>
    Private Sub Panel_Light_Click(sender As Object, e As EventArgs) Handles Panel_Light.Click, Label_Height.Click, PictureBox_Light.Click
        Dim newNote As New Note
        _noteCreatePanel.Hide()
        ' A current note with Id -1 has a mark on the page, which is removed before the highlight
        ' is created.
        If currentNote IsNot Nothing Then
            If currentNote.Id = -1 Then
                ContentBrowser.ExecuteJavascript(String.Format("MIMarkManager.deleteMark('{0}')", currentNote.MarkId))
            End If
        End If

        ' Panel_Menu.Tag carries the selection as a dictionary with startOffset and endOffset
        ' keys; CreateNote receives them with type H and True.
        Dim dic As Dictionary(Of String, Object) = CType(Panel_Menu.Tag, Dictionary(Of String, Object))
        CreateNote(CInt(dic("startOffset")), CInt(dic("endOffset")), "H", True)
        Panel_Menu.Visible = False
    End Sub
End Class
