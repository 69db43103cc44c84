' A rounded note editor panel that draws its own header, text box frame and footer buttons, finds
' what was clicked by testing fixed rectangles, and reports every user action to the host through
' events. CreateNotes fills the fields that painting and click handling read, namely the drawing
' width, create or edit mode, book id, the current note and the note list. Audio recording runs
' through MCI commands on the alias "movie". A second press of the record button stops the
' recording and saves it as WAV. The BackgroundWorker then converts the WAV with ffmpeg, and its
' completion handler raises NoteInsertOnClick with the finished attachment.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports ICSharpCode.SharpZipLib.Zip
Imports OMCS.Tools


<ToolboxBitmap(GetType(System.Windows.Forms.Panel))>
Public Class MyRoundPanel
    Inherits UserControl
    ''' <summary>
    ''' Width used for all drawing and hit testing. It comes from CreateNotes or ResizePanel rather
    ''' than Me.Width, so the buttons follow this value even when the control's real width differs.
    ''' </summary>
    Dim roundWidth As Integer
    Private PrivateCheckBox As New CheckBox
    Private backgroundWorker As New System.ComponentModel.BackgroundWorker
    Private timer As New Timer
    Dim timeLabel As New Label
    ''' <summary>
    ''' minuteStart and secondStart hold the clock minute and second at which recording began. i2
    ''' and i3 are the elapsed minutes and seconds that timer_Tick recomputes and SoundRecording
    ''' checks.
    ''' </summary>
    Dim minuteStart, secondStart, i2, i3 As Integer
    '书的id
    Dim book_id As String = ""
    Dim _note As Note
    Dim _notes As New List(Of Note)
    ''' <summary>
    ''' Index into _notes of the note being shown. It is only read after _notes.Count &gt; 0 has
    ''' been checked.
    ''' </summary>
    Dim currentItem As Integer
    Dim isCreateEdit As Boolean = True
    Dim _hoverIndex As Integer = -1
    ''' <summary>
    ''' Recording state: 0 while recording or while the recording is being converted, and -1 when
    ''' idle. Painting, click handling and SoundRecording all branch on this value.
    ''' </summary>
    Dim _VoiceIndex As Integer = -1

    ''' <summary>
    ''' The events are raised synchronously from paint and click handling, so any field a handler
    ''' sets (such as ReadForm.MessageForNoteColse) can be read right after RaiseEvent returns.
    ''' </summary>
    Public Event NoteCreateCloseOnClick(sender As Object, tmpNote As Note)
    Public Event NoteCreateFinishOnClick(sender As Object, tmpNote As Note)
    Public Event NoteBoardListOnClick(sender As Object, tmpNotes As List(Of Note))
    Public Event NoteBoardDeleteOnClick(sender As Object, markId As String)
    Public Event NoteBoardListChangeLocation(sender As Object, tmpNotes As List(Of Note))
    Public Event NoteChackUpDateOrCreate(sender As Object, tmpNote As List(Of Note))
    Public Event NoteListChange(sender As Object)
    Public Event NoteInsertOnClick(sender As Object, tmpImage As Attachment)

    'notice:用mci指令发生文本给指定的设备
    Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

    ''' <summary>
    ''' Builds the two child controls that sit on the painted footer row and wires the recording
    ''' handlers exactly once, so later recordings reuse the same worker and timer.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.Padding = New System.Windows.Forms.Padding(0, 0, 0, 0)
        Me.Margin = New System.Windows.Forms.Padding(0, 0, 0, 0)
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ImeMode = System.Windows.Forms.ImeMode.NoControl

        '保守Check
        PrivateCheckBox.Text = "公有"
        PrivateCheckBox.Font = New System.Drawing.Font("微软雅黑", 14, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        PrivateCheckBox.ForeColor = Color.FromArgb(117, 91, 43)
        ' y = 468 puts the checkbox on the footer row, level with the image and record buttons
        ' that OnPaint draws at y 467 to 473.
        PrivateCheckBox.Location = New System.Drawing.Point(10, 468)
        PrivateCheckBox.Width = 60
        Me.Controls.Add(PrivateCheckBox)

        '录音用
        AddHandler backgroundWorker.DoWork, AddressOf backgroundWorker_DoWork
        AddHandler backgroundWorker.RunWorkerCompleted, AddressOf backgroundWorker_RunWorkerCompleted
        AddHandler timer.Tick, AddressOf timer_Tick

        timeLabel.Text = "00:00"
        timeLabel.ForeColor = Color.FromArgb(51, 51, 51)
        timeLabel.Font = New System.Drawing.Font("微软雅黑", 16, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        ' The label sits just right of the record button (153 to 205) and stays hidden until
        ' SoundRecording starts a recording.
        timeLabel.Location = New System.Drawing.Point(210, 470)
        timeLabel.Size = New System.Drawing.Size(60, 20)
        timeLabel.Enabled = False
        timeLabel.Hide()
        Me.Controls.Add(timeLabel)
    End Sub
    Private _radius As Integer
    ''' <summary>
    ''' 设置/获取控件圆角的弧度
    ''' </summary>
    <Description("圆角弧度(0为不要圆角)"), Browsable(True)>
    Public Property Radius() As Integer
        Get
            Return _radius
        End Get
        Set(ByVal value As Integer)
            ' A negative radius is clamped to 0, which makes Round fall back to a plain
            ' rectangular region.
            If value < 0 Then
                _radius = 0
            Else
                _radius = value
            End If
            ' Refresh repaints at once, and OnPaint calls Round, so the new radius reshapes the
            ' window region immediately.
            Refresh()
        End Set
    End Property

    ''' <summary>
    ''' 将控件原型圆角化
    ''' </summary>
    ''' <param name="_region">需要被圆角化的区域</param>
    Public Sub Round(ByVal _region As Region)

        '被圆角处理的圆形
        Dim gp As GraphicsPath = New GraphicsPath()
        Dim _x As Integer
        Dim _y As Integer
        Dim _width As Integer
        Dim _height As Integer
        Dim curRadius As Integer

        _x = 0
        _y = 0
        _width = Me.Width
        _height = Me.Height
        curRadius = Me.Radius
        Dim oldRegion As Region = Me.Region

        If curRadius > 0 Then
            Dim g As Graphics = Me.CreateGraphics()
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.Dispose()

            ' AddArc takes the bounding square, so each corner curve has a radius of half of
            ' Radius. For example, Radius 20 on a 400x500 panel gives corner squares at (0,0),
            ' (380,0), (380,480) and (0,480), each 20 by 20.
            gp.AddArc(_x, _y, curRadius, curRadius, 180, 90)
            gp.AddArc(_width - curRadius, _y, curRadius, curRadius, 270, 90)
            gp.AddArc(_width - curRadius, _height - curRadius, curRadius, curRadius, 0, 90)
            gp.AddArc(_x, _height - curRadius, curRadius, curRadius, 90, 90)

            gp.CloseAllFigures()

            Me.Region = New Region(gp)
        Else
            ' In this branch curRadius is 0, so the four lines trace the full control rectangle.
            gp.AddLine(_x + curRadius, _y, _width - curRadius, _y) ''上边线
            gp.AddLine(_width, _y + curRadius, _width, _height - curRadius) '右边线
            gp.AddLine(_width - curRadius, _height, _x + curRadius, _height) '下边线
            gp.AddLine(_x, _y + curRadius, _x, _height - curRadius) '左边线

            gp.CloseAllFigures()

            Me.Region = New Region(gp)
        End If
        ' The old region is disposed only after the new one has been assigned, so the control
        ' never refers to a disposed region.
        If oldRegion IsNot Nothing Then
            oldRegion.Dispose()
        End If
        gp.Dispose()

    End Sub

    ''' <summary>
    ''' Paints the entire panel from the current fields. Round runs on every paint, so the region
    ''' always matches the current size. NoteBoardListChangeLocation is also raised on every
    ''' repaint, before anything is drawn.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics
        RaiseEvent NoteBoardListChangeLocation(Me, _notes)
        MyBase.OnPaint(e)
        e.Graphics.SmoothingMode = SmoothingMode.AntiAlias

        '圆角处理
        Round(Me.Region)
        Dim sFormat As New StringFormat()
        sFormat.Trimming = StringTrimming.EllipsisCharacter
        Dim font16 As New System.Drawing.Font("微软雅黑", 16, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Dim font14 As New System.Drawing.Font("微软雅黑", 14, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Dim brush51 As New SolidBrush(Color.FromArgb(51, 51, 51))
        Dim brush200 As New SolidBrush(Color.FromArgb(200, 200, 200))
        Dim brush117 As New SolidBrush(Color.FromArgb(117, 91, 43))
        Dim brush244 As New SolidBrush(Color.FromArgb(244, 241, 236))
        Dim pen178 As New Pen(Color.FromArgb(178, 178, 178))

        g = e.Graphics
        g.Clear(Me.BackColor)
        ' The border is drawn at roundWidth - 1 and Height - 1 so that its right and bottom lines
        ' stay inside the client area.
        DrawRoundRectange(g, 0, 0, roundWidth - 1, Me.Height - 1)

        If isCreateEdit = True Then
            g.DrawString("添加笔记", font16, brush51, New Rectangle(10, 10, 80, 20))
            PrivateCheckBox.Show()
        Else
            ' A non-empty CreatorId that differs from the current user marks another user's note.
            ' It gets the creator's nickname, and the checkbox is hidden because such a note is
            ' read-only here.
            If _note.CreatorId <> "" AndAlso _note.CreatorId <> GM.currentUser.UserId Then
                g.DrawString(_note.CreatorNickName & "的笔记", font16, brush51, New Rectangle(10, 10, 130, 20), sFormat)
                g.DrawString(Date.Parse(_note.SaveDate).ToString("yyyy-MM-dd"), font14, brush200, New Rectangle(140, 12, 100, 20))
                PrivateCheckBox.Hide()
            Else
                ' Only when the user's own note is shown does ReadForm.nowOpengNote get reset to
                ' hold exactly this note.
                ReadForm.nowOpengNote.Clear()
                ReadForm.nowOpengNote.Add(_note)
                g.DrawString("我的笔记", font16, brush51, New Rectangle(10, 10, 80, 20))
                g.DrawString(Date.Parse(_note.SaveDate).ToString("yyyy-MM-dd"), font14, brush200, New Rectangle(93, 12, 100, 20))
                PrivateCheckBox.Show()
            End If

            ' The list icon is drawn only in edit mode. For roundWidth 400 it sits at x 333, left
            ' of the close icon at x 373, which matches the beijing0 and shouqi rectangles in the
            ' click handler.
            g.DrawImage(My.Resources.ReadNoteListMenu, New Rectangle(roundWidth - 27 - 40, 16, 20, 12))
        End If
        g.DrawImage(My.Resources.ReadCreateNoteClose, New Rectangle(roundWidth - 27, 16, 12, 12))  '绘制创建、修改关闭按钮

        ' The white text area spans y 40 to 460 and leaves 10 pixels on each side. The footer row
        ' starts below it, at y 467.
        g.FillRectangle(Brushes.White, New Rectangle(10, 40, roundWidth - 20, 420))
        g.DrawRectangle(pen178, New Rectangle(10, 40, roundWidth - 20, 420))

        ' The footer appears for a saved note (Id other than -1) or in create mode. Because Or
        ' does not short-circuit, _note.Id is read even when isCreateEdit is True.
        If _note.Id <> -1 Or isCreateEdit Then
            g.DrawString("图片", font14, brush117, New Rectangle(104, 470, 40, 20))
            ' While recording, the image button is drawn disabled, the record label is replaced by
            ' a recording icon, and a cancel box appears at x 305 to 355.
            If _VoiceIndex = 0 Then
                g.DrawImage(My.Resources.ReadNoteCreateImageDisable, New Rectangle(77, 473, 24, 15))
                g.DrawImage(My.Resources.ReadNoteRecording, New Rectangle(153, 468, 24, 24))
                g.DrawRectangle(pen178, New Rectangle(305, 467, 50, 24))
                g.DrawString("取消", font14, brush51, New Rectangle(315, 468, 40, 20))
            Else
                g.DrawImage(My.Resources.ReadNoteCreateImage, New Rectangle(77, 473, 24, 15))
                g.DrawImage(My.Resources.ReadNoteCreateVoice, New Rectangle(153, 470, 12, 20))
                g.DrawString("录音", font14, brush117, New Rectangle(171, 470, 40, 20))
            End If

            If _hoverIndex = 1 Then
                g.FillRectangle(Brushes.White, New Rectangle(roundWidth - 59, 467, 50, 24))
            Else
                g.FillRectangle(brush244, New Rectangle(roundWidth - 59, 467, 50, 24))
            End If
            ' The delete box is drawn only when the current list entry is saved. For roundWidth
            ' 400 it spans x 281 to 331, next to the done box at x 341 to 391.
            If _notes.Count > 0 AndAlso _notes(currentItem).Id <> -1 Then
                g.DrawRectangle(pen178, New Rectangle(roundWidth - 59 - 60, 467, 50, 24))
                g.DrawString("删除", font14, brush51, New Rectangle(roundWidth - 49 - 60, 468, 40, 20))
            End If
            If _hoverIndex = 1 Then
                g.FillRectangle(Brushes.White, New Rectangle(roundWidth - 58, 468, 48, 22))
            End If

            g.DrawRectangle(pen178, New Rectangle(roundWidth - 59, 467, 50, 24))
            g.DrawString("完成", font14, brush51, New Rectangle(roundWidth - 49, 468, 40, 20))
        End If
        font16.Dispose()
        font14.Dispose()
        brush51.Dispose()
        brush200.Dispose()
        brush117.Dispose()
        brush244.Dispose()
        pen178.Dispose()
        sFormat.Dispose()
    End Sub

    ''' <summary>
    ''' 方法重写，重新绘制画布
    ''' </summary>
    Protected Overrides Sub OnResize(eventargs As EventArgs)
        MyBase.OnResize(eventargs)
        Refresh() '重绘控件
    End Sub

    ''' <summary>
    ''' 绘制圆角矩形
    ''' </summary>
    ''' <param name="g">画布</param>
    ''' <param name="x">X坐标</param>
    ''' <param name="y">Y坐标</param>
    ''' <param name="width">宽度</param>
    ''' <param name="height">高度</param>
    Private Sub DrawRoundRectange(g As Graphics, x As Integer, y As Integer, width As Integer, height As Integer)
        ''图像图像质量更好
        g.SmoothingMode = SmoothingMode.AntiAlias  '图像平滑度
        ' The corners use a fixed 12-pixel box, a 6-pixel radius, independent of Radius. Each edge
        ' line therefore stops 6 pixels short of the corner, where the arc takes over.
        Dim mPen As New Pen(Color.FromArgb(178, 178, 178)) '绘制轮廓
        g.DrawLine(mPen, (x + 6), y, (width + x - 6), y) '绘制四边
        g.DrawLine(mPen, (x + 6), (y + height), (width + x - 6), (y + height))
        g.DrawLine(mPen, x, (y + 6), x, (y + height - 6))
        g.DrawLine(mPen, (x + width), (y + 6), (x + width), (y + height - 6))
        g.DrawArc(mPen, x, y, 12, 12, 180, 90)   '绘制四角
        g.DrawArc(mPen, (x + width - 12), (y + height - 12), 12, 12, 360, 90)
        g.DrawArc(mPen, (x + width - 12), y, 12, 12, 270, 90)
        g.DrawArc(mPen, x, (y + height - 12), 12, 12, 90, 90)
        mPen.Dispose()
    End Sub

    ''' <summary>
    ''' 创建编辑笔记控件被单击时,弹出是否弹出对话框
    ''' </summary>
    Private Sub MyNoteCreatePanel_Click(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.Click

        Dim luyinQuxiao As Rectangle
        ' Each rectangle below repeats a position that OnPaint draws, so moving a button in one
        ' place means moving it in the other as well.
        Dim shouqi As New Rectangle(roundWidth - 27, 16, 12, 12)

        '背景图片
        Dim quxiao, wanchen As Rectangle
        Dim addimg As New Rectangle(77, 473, 64, 15)
        Dim beijing0 As Rectangle
        Dim luyin As New Rectangle(153, 473, 52, 15)

        luyinQuxiao = New Rectangle(315, 468, 40, 20)
        quxiao = New Rectangle(roundWidth - 59 - 60, 467, 50, 24)
        beijing0 = New Rectangle(roundWidth - 27 - 40, 16, 20, 12)
        ' While recording, only the 24x24 recording icon is clickable. When idle, the rectangle
        ' widens to 52 pixels to cover the microphone icon and its label.
        If _VoiceIndex = 0 Then
            luyin = New Rectangle(153, 468, 24, 24)
        Else
            luyin = New Rectangle(153, 473, 52, 15)
        End If
        wanchen = New Rectangle(roundWidth - 59, 467, 50, 24)
        ' The tests run in order and the first match wins. Close and list work for every note,
        ' while the remaining buttons are skipped for another user's note.
        If shouqi.Contains(e.X, e.Y) Then
            If _note.CreatorId <> "" AndAlso _note.CreatorId <> GM.currentUser.UserId Then
                mciSendString("stop movie", "", 0, 0)           '停止录音   
                mciSendString("close movie", "", 0, 0)  '关闭movie   
                timeLabel.Hide()
                _VoiceIndex = -1
                timer.Enabled = False

                RaiseEvent NoteCreateCloseOnClick(Me, _note)
            Else

                ' Handlers of NoteChackUpDateOrCreate set ReadForm.MessageForNoteColse before it
                ' is read. A value of 0 closes without asking, 1 and 2 ask for confirmation first,
                ' and any other value leaves the panel open.
                RaiseEvent NoteChackUpDateOrCreate(Me, _notes)
                If ReadForm.MessageForNoteColse = 0 Then
                    mciSendString("stop movie", "", 0, 0)           '停止录音   
                    mciSendString("close movie", "", 0, 0)  '关闭movie   
                    timeLabel.Hide()
                    _VoiceIndex = -1
                    timer.Enabled = False
                    RaiseEvent NoteCreateCloseOnClick(Me, _note)

                ElseIf ReadForm.MessageForNoteColse = 1 Then
                    If MessageBox.Show("放弃当前创建的笔记？", "提示", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                        mciSendString("stop movie", "", 0, 0)           '停止录音   
                        mciSendString("close movie", "", 0, 0)  '关闭movie   
                        timeLabel.Hide()
                        _VoiceIndex = -1
                        timer.Enabled = False
                        RaiseEvent NoteCreateCloseOnClick(Me, _note)
                    End If
                ElseIf ReadForm.MessageForNoteColse = 2 Then
                    If MessageBox.Show("放弃当前修改的笔记？", "提示", MessageBoxButtons.OKCancel) = DialogResult.OK Then
                        mciSendString("stop movie", "", 0, 0)           '停止录音   
                        mciSendString("close movie", "", 0, 0)  '关闭movie   
                        timeLabel.Hide()
                        _VoiceIndex = -1
                        timer.Enabled = False
                        RaiseEvent NoteCreateCloseOnClick(Me, _note)
                    End If
                End If
            End If


        ElseIf beijing0.Contains(e.X, e.Y) Then
            RaiseEvent NoteBoardListOnClick(Me, _notes)
        Else
            ' The empty branch makes done, delete, record and image clicks do nothing on another
            ' user's note.
            If _note.CreatorId <> "" AndAlso _note.CreatorId <> GM.currentUser.UserId Then
            ElseIf wanchen.Contains(e.X, e.Y) Then        '保存笔记信息到数据库
                ' Saving is refused while _VoiceIndex is 0, and that also covers the time the
                ' ffmpeg conversion is still running.
                If _VoiceIndex = 0 Then
                    MessageBox.Show("请结束录音，再保存笔记", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' The checkbox reads "public", so Checked maps to IsPublicFlag.Yes before the host
                ' receives the note.
                If PrivateCheckBox.Checked = True Then
                    _note.IsPublic = Note.IsPublicFlag.Yes
                Else
                    _note.IsPublic = Note.IsPublicFlag.No
                End If
                RaiseEvent NoteCreateFinishOnClick(Me, _note)
            ElseIf quxiao.Contains(e.X, e.Y) Then         '如果需要删除！！！
                ' Any running recording is discarded before the delete is considered, even when
                ' nothing is deleted afterwards.
                mciSendString("stop movie", "", 0, 0)           '停止录音   
                mciSendString("close movie", "", 0, 0)  '关闭movie   
                _VoiceIndex = -1
                timer.Enabled = False
                timeLabel.Hide()
                Me.Invalidate()
                ' An empty list or an unsaved current entry (Id -1) has nothing stored to delete,
                ' so no event is raised.
                If _notes.Count = 0 OrElse _notes(currentItem).Id = -1 Then
                    Exit Sub
                Else
                    RaiseEvent NoteBoardDeleteOnClick(Me, _note.MarkId) ''执行删除笔记
                End If

            ElseIf luyinQuxiao.Contains(e.X, e.Y) Then
                ' This rectangle is tested whether or not a recording is running. When idle it
                ' only resets the recording state and repaints.
                mciSendString("stop movie", "", 0, 0)           '停止录音   
                mciSendString("close movie", "", 0, 0)  '关闭movie   
                _VoiceIndex = -1
                timer.Enabled = False
                timeLabel.Hide()
                Me.Invalidate()
            ElseIf addimg.Contains(e.X, e.Y) Then
                ' The image button is inert while recording, matching the disabled icon that
                ' OnPaint draws.
                If _VoiceIndex = 0 Then
                    '在录音，则不执行添加照片的功能
                    Exit Sub
                End If
                Dim PictureFileDialog As New OpenFileDialog()
                PictureFileDialog.Filter = "图片(*.jpg,*.jpeg,*.bmp,*.png)|*.JPG;*.JPEG;*.BMP;*.PNG" '设定文件类型显示，每个可选类型必须用“|”分开
                PictureFileDialog.FilterIndex = 0 'FilterIndex 属性用于选择对话框的“文件类型”显示的筛选器的索引 
                PictureFileDialog.RestoreDirectory = True '对话框在关闭前恢复当前目录
                PictureFileDialog.Multiselect = True
                If PictureFileDialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Try
                        Dim filelist() As String
                        filelist = PictureFileDialog.FileNames
                        For filenumber As Integer = 0 To filelist.Count - 1
                            Dim fileName As String = Path.Combine(GM.userDataPath, book_id, "imagefile", "IMAGE")
                            Using originalFileImage As Bitmap = New Bitmap(filelist(filenumber))
                                '对长宽不超过，最大值的照片进行压缩,图片长宽不超过1024*768 
                                Dim sWidth As Integer = 0
                                Dim sHeight As Integer = 0
                                ' Width and height are clamped separately, so the aspect ratio is
                                ' not kept. For example, 2000x1000 becomes 1024x768, 1200x500
                                ' becomes 1024x500, and 800x600 is left as it is.
                                If originalFileImage.Width > 1024 Then
                                    sWidth = 1024
                                Else
                                    sWidth = originalFileImage.Width
                                End If
                                If originalFileImage.Height > 768 Then
                                    sHeight = 768
                                Else
                                    sHeight = originalFileImage.Height
                                End If

                                Using newFileImage As New Bitmap(originalFileImage, sWidth, sHeight)
                                    If Not Directory.Exists(fileName) Then
                                        Directory.CreateDirectory(fileName)
                                    End If
                                    ' A GUID name keeps several images chosen in one dialog from
                                    ' overwriting each other. Each file gets its own attachment
                                    ' and its own NoteInsertOnClick event.
                                    Dim newFileName As String = "IMAGE_" & System.Guid.NewGuid().ToString().ToUpper()
                                    Dim att As New Attachment
                                    att.AttachmentId = newFileName
                                    att.AttachmentType = "image"
                                    ' The URL carries the file name and the current user id.
                                    ' AttachmentPath holds the local JPEG that is written on the
                                    ' next line.
                                    att.AttachmentUrl = "/" & att.AttachmentId & ".jpg?userId=" & GM.currentUser.UserId
                                    att.AttachmentPath = Path.Combine(GM.userDataPath, book_id, "imagefile", "IMAGE", att.AttachmentId & ".jpg")
                                    newFileImage.Save(att.AttachmentPath, ImageFormat.Jpeg)
                                    '更新笔记图片到数据库
                                    RaiseEvent NoteInsertOnClick(Me, att)
                                End Using
                            End Using
                        Next
                    Catch ex As Exception

                    End Try
                End If
            ElseIf luyin.Contains(e.X, e.Y) Then
                SoundRecording()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Acts as a toggle driven by _VoiceIndex. When it is 0 the recording is stopped, saved and
    ''' handed to the worker. Otherwise a new recording starts.
    ''' </summary>
    Private Sub SoundRecording()
        If _VoiceIndex = 0 Then
            ' A busy worker means the last recording is still being converted, so a repeated click
            ' is ignored and no second stop or save is issued.
            If backgroundWorker.IsBusy Then
                Exit Sub
            End If
            ' Stopping is refused at 3 seconds or less and above 300 seconds. In both cases the
            ' recording keeps running. For example, i2 = 0 and i3 = 3 gives 3, which is too short.
            If i2 * 60 + i3 <= 3 Then
                MessageBox.Show("录音时间太短，请你多录一会", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            If i2 * 60 + i3 > 60 * 5 Then
                MessageBox.Show("录音时间不能超过5分钟", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim fileName As String = Path.Combine(GM.userDataPath, book_id, "imagefile", "AUDIO")

            If Not Directory.Exists(fileName) Then
                Directory.CreateDirectory(fileName)
            End If

            Dim attchmentOk As New Attachment
            Dim newFileName As String
            newFileName = "AUDIO_" & System.Guid.NewGuid().ToString().ToUpper()
            ' The attachment is linked to the current note through MarkId. Its duration is in
            ' seconds (for example, 1:25 gives 85), and its final path is the .mp4 that ffmpeg
            ' will write.
            attchmentOk.MarkId = _note.MarkId
            attchmentOk.AttachmentId = newFileName
            attchmentOk.AttachmentTitle = DateTime.Parse(DateTime.Now).ToString("yyyyMMdd-HHmmss")
            attchmentOk.AttachmentType = "audio"
            attchmentOk.AttachmentAudioDuration = i2 * 60 + i3
            attchmentOk.AttachmentPath = Path.Combine(GM.userDataPath, book_id, "imagefile", "AUDIO", attchmentOk.AttachmentId & ".mp4")
            mciSendString("stop movie", "", 0, 0)           '停止录音   
            ' MCI saves into GM.tempPath first. The WAV is then copied, overwriting any existing
            ' file, into the book's AUDIO folder, where the worker expects its input, and the
            ' temporary file is deleted.
            Dim saveFileName As String = Path.Combine(GM.tempPath, attchmentOk.AttachmentId & ".wav")
            mciSendString(String.Format("save movie ""{0}""", saveFileName), "", 0, 0)  '保存音频到临时目录，然后再拷贝到指定目录   
            mciSendString("close movie", "", 0, 0)  '关闭movie   
            timer.Enabled = False

            '拷贝wav文件到指定目录
            File.Copy(saveFileName, Path.Combine(GM.userDataPath, book_id, "imagefile", "AUDIO", attchmentOk.AttachmentId & ".wav"), True)
            '并删除原始wav文件
            File.Delete(saveFileName)

            ' _VoiceIndex stays 0 until RunWorkerCompleted runs, so the UI keeps its recording
            ' state during the conversion.
            backgroundWorker.RunWorkerAsync(attchmentOk)
        Else
            ' Recording starts only if a sound card and at least one microphone are reported.
            ' Otherwise a message is shown and the state stays idle.
            If Not SoundDevice.IsSoundCardInstalled() Then
                MessageBox.Show("当前电脑没有安装声卡", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            Dim mics As IList(Of OMCS.Tools.MicrophoneInformation) = SoundDevice.GetMicrophones()
            If mics.Count() = 0 Then
                MessageBox.Show("请插入麦克风", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
            timeLabel.Show()
            ' Only the minute and second are stored, which is enough for timer_Tick to measure the
            ' at most five-minute span across an hour boundary.
            minuteStart = DateTime.Now().Minute
            secondStart = DateTime.Now().Second
            timer.Enabled = True

            ' The format (8-bit samples, 20000 Hz, two channels, PCM) is set before the device is
            ' opened. The alias "movie" names the device in every later stop, save and close
            ' command.
            mciSendString("set wave bitpersample 8", "", 0, 0)
            mciSendString("set wave samplespersec 20000", "", 0, 0)
            mciSendString("set wave channels 2", "", 0, 0)
            mciSendString("set wave format tag pcm", "", 0, 0)

            mciSendString("open new type WAVEAudio alias movie", "", 0, 0)  '开始录音   
            mciSendString("record movie", "", 0, 0)  '开始录音   
            ' Setting 0 and invalidating switches the footer to its recording layout.
            _VoiceIndex = 0
            Me.Invalidate()
        End If
    End Sub

    ''' <summary>
    ''' Runs on a worker thread. Cmd blocks until ffmpeg exits, and the attachment is passed through
    ''' e.Result to the completion handler.
    ''' </summary>
    Private Sub backgroundWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs)
        Dim attachment As Attachment = e.Argument
        Dim exe As String = System.IO.Path.GetDirectoryName(Application.ExecutablePath) & "\ffmpeg.exe"
        ' ffmpeg overwrites its output (-y) and resamples the WAV to 8000 Hz mono at a 12.2k
        ' bitrate, writing to the .mp4 AttachmentPath.
        Dim arg As String = " -y -i """ & Path.Combine(GM.userDataPath, book_id, "imagefile", "AUDIO", attachment.AttachmentId & ".wav") & """ -ar 8000 -ab 12.2k -ac 1 """ & attachment.AttachmentPath & """" ''执行的命令  
        Cmd(exe, arg)
        e.Result = attachment
    End Sub

    ''' <summary>
    ''' Runs after the conversion, which is why the recording state is cleared here and not in
    ''' SoundRecording.
    ''' </summary>
    Private Sub backgroundWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs)
        Dim attachment As Attachment = CType(e.Result, Attachment)

        _VoiceIndex = -1
        timeLabel.Hide()
        Me.Invalidate()

        ' The intermediate WAV in the AUDIO folder is removed, leaving only the converted file
        ' there.
        If File.Exists(Path.Combine(GM.userDataPath, book_id, "imagefile", "AUDIO", attachment.AttachmentId & ".wav")) Then
            File.Delete(Path.Combine(GM.userDataPath, book_id, "imagefile", "AUDIO", attachment.AttachmentId & ".wav"))
        End If
        ' Renders a 240x50 preview card with a play icon, the timestamp title and the duration in
        ' seconds, then stores it as JPEG bytes in SoundImageByte.
        Using bmpAudu As Bitmap = New Bitmap(240, 50)
            Dim bmpAu As Graphics = Graphics.FromImage(bmpAudu)
            Dim auFont As New System.Drawing.Font("微软雅黑", 14, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
            Dim auBrush51 As New SolidBrush(Color.FromArgb(51, 51, 51))
            Dim auBrush100 As New SolidBrush(Color.FromArgb(100, 100, 100))
            Dim auPen As New Pen(Color.FromArgb(178, 178, 178))
            bmpAu.FillRectangle(Brushes.White, New Rectangle(0, 0, 240, 50))
            bmpAu.DrawRectangle(auPen, New Rectangle(0, 0, 239, 49))
            bmpAu.DrawImage(My.Resources.ReadNoteCreatePlay, New Rectangle(15, 9, 30, 30))
            bmpAu.DrawString(attachment.AttachmentTitle, auFont, auBrush51, New Rectangle(60, 9, 170, 20))
            bmpAu.DrawString(attachment.AttachmentAudioDuration, auFont, auBrush100, New Rectangle(60, 25, 170, 20))
            auFont.Dispose()
            auBrush51.Dispose()
            auBrush100.Dispose()
            auPen.Dispose()
            bmpAu.Dispose()
            Using stream As New MemoryStream()
                bmpAudu.Save(stream, ImageFormat.Jpeg)
                attachment.SoundImageByte = stream.ToArray()
            End Using
        End Using

        ' The title and duration travel in the URL query, so a reader of the URL can rebuild the
        ' preview without the audio file.
        attachment.AttachmentUrl = "/" & attachment.AttachmentId & ".jpg?title=" & attachment.AttachmentTitle & "&duration=" & attachment.AttachmentAudioDuration
        RaiseEvent NoteInsertOnClick(Me, attachment)
    End Sub
    ''' <summary>
    ''' Changes only the width used for drawing and hit testing. The control's size is left
    ''' unchanged.
    ''' </summary>
    Public Sub ResizePanel(ByRef newWidth As Integer)
        roundWidth = newWidth
        Me.Invalidate()
    End Sub
    Private Sub timer_Tick(sender As Object, e As EventArgs)
        ' Elapsed time is computed from clock fields, with borrowing. For example, a start at
        ' 58:50 and a now of 00:10 give i3 = -40, which becomes 20 with i2 = -59, which becomes 1,
        ' so the result is 01:20.
        i2 = DateTime.Now().Minute() - minuteStart
        i3 = DateTime.Now().Second() - secondStart
        If i3 < 0 Then
            i3 = i3 + 60
            i2 = i2 - 1
        End If
        If i2 < 0 Then
            i2 = i2 + 60
        End If
        ' The minutes always get a leading "0", which fits the 0 to 5 range. Seconds below 10 are
        ' padded too, as in 02:07.
        If i3 < 10 Then
            timeLabel.Text = "0" + i2.ToString & ":0" & i3.ToString
        Else
            timeLabel.Text = "0" + i2.ToString & ":" & i3.ToString
        End If
        ' From 300 seconds on the timer stops and SoundRecording runs while _VoiceIndex is still 0,
        ' with the time held at 300, so a late tick still saves the recording rather than dropping it.
        If i2 * 60 + i3 >= 60 * 5 Then
            i2 = 5 : i3 = 0
            timer.Enabled = False
            SoundRecording()
        End If
    End Sub
    ''' <summary>
    ''' Starts the program without a shell or window and waits for it to exit, so the caller resumes
    ''' only once the output file is complete.
    ''' </summary>
    Private Sub Cmd(exe As String, arg As String)
        Using p = New System.Diagnostics.Process()
            p.StartInfo.FileName = exe       '执行的程序  
            p.StartInfo.Arguments = arg       '执行的参数  
            p.StartInfo.UseShellExecute = False      '是否使用操作系统shell启动  
            p.StartInfo.CreateNoWindow = True      '不显示程序窗口  
            p.StartInfo.RedirectStandardError = True '把外部程序错误输出写到StandardError流中  
            p.StartInfo.RedirectStandardOutput = True '把外部程序输出写到Standard流中  
            p.Start()
            ' Both redirected streams are read asynchronously so that a full pipe cannot stall the
            ' child while WaitForExit is waiting. With no handlers attached, the text is
            ' discarded.
            p.BeginOutputReadLine()
            p.BeginErrorReadLine()
            p.WaitForExit()
        End Using
    End Sub

    ''' <summary>
    ''' Sets up the panel for a new create or edit session and repaints it. Every field that OnPaint
    ''' and the click handler read is assigned here.
    ''' </summary>
    Public Sub CreateNotes(ByRef newWidth As Integer, ByRef tmpCreateEdit As Boolean, ByRef bookId As String, ByRef tmpCurrentItem As Integer, Optional tmpNote As Note = Nothing, Optional tmpNotes As List(Of Note) = Nothing)
        PrivateCheckBox.Enabled = True
        roundWidth = newWidth
        isCreateEdit = tmpCreateEdit
        book_id = bookId
        ' The checkbox mirrors the passed note's visibility. Any value other than IsPublicFlag.No
        ' counts as public.
        If tmpNote.IsPublic = Note.IsPublicFlag.No Then
            PrivateCheckBox.Checked = False
        Else
            PrivateCheckBox.Checked = True
        End If
        _note = tmpNote

        ' The passed list is copied into the panel's own list, so later adds or removes in the
        ' caller's list do not change _notes. Nothing leaves it empty.
        _notes.Clear()
        If tmpNotes IsNot Nothing Then
            _notes.AddRange(tmpNotes)
        End If
        currentItem = tmpCurrentItem
        Me.Invalidate()


    End Sub
End Class
