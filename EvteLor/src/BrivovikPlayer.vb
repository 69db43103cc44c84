''' <summary>
''' A borderless media player window built around AxPlayer1 that plays the file in path, draws its
''' own play, volume, seek, fullscreen, maximize, minimize and close buttons, and can be dragged and
''' resized by hand. Load opens and plays the file, OnOpenSucceeded fills in the duration and starts
''' Timer1, and Timer1 then moves the seek bar and time label every tick until the end of the media.
''' A global MouseHook, set in Load and released in FormClosed, shows the header and control panels
''' on any mouse move; Timer2 hides them again in fullscreen. Button images follow small state
''' values kept in control Tags and the ISBIGORSMALL and StartMoveForm fields. When isSaveOrNot is
''' True, vidioRecord gets the path on load and the position and duration on close, and is then sent
''' to MssvcClient.
''' </summary>
Public Class BrivovikPlayer
    ''' <summary>
    ''' The caller sets path, title, Audio, isSaveOrNot and vidioRecord before the form loads,
    ''' because Load and OnOpenSucceeded read them once; a non-empty Audio switches the window to
    ''' the compact audio layout.
    ''' </summary>
    Public path As String = ""
    Public title As String = ""
    Public Audio As String = ""
    Public isSaveOrNot As Boolean = False
    Public vidioRecord As VideoRecord = Nothing
    ''' <summary>
    ''' Created in Load and unhooked in FormClosed; if Load fails before the hook is set, the unhook
    ''' call in FormClosed throws and the Catch there absorbs it.
    ''' </summary>
    Private mh As MouseHook

    Public Sub New()
        InitializeComponent()
        ' Dragging starts from this handler, added by hand; the matching move and up handlers on
        ' Pan_Head are bound with Handles further down.
        AddHandler Pan_Head.MouseDown, AddressOf Panel1_MouseDown
    End Sub

    Private Sub BrivovikPlayer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Tag 1 keeps the play image until OnOpenSucceeded sets Tag 0, so the hover and press
        ' images stay right while the file is still opening.
        Pic_Play.Tag = 1
        Try
            ' With an audio file the video surface is hidden and the controls are packed into an
            ' 85 pixel tall, semi-transparent strip at fixed positions.
            If Not Audio = "" Then '传过来的是音频文件
                AxPlayer1.Visible = False
                Pan_Control.Dock = DockStyle.Top
                BrivovikPlayerSoundTrackBar1.Width = 158
                Pic_BigForm.Visible = False
                Pic_MaxOrNot.Visible = False
                Pic_Small.Location = New System.Drawing.Point(593, 0)
                Me.Height = 85
                Me.StartPosition = FormStartPosition.WindowsDefaultBounds
                Panel6.Location = New System.Drawing.Point(450, 0)
                Panel6.Dock = DockStyle.None
                Me.Opacity = 0.7
            End If
            ' Open is asynchronous as far as this form is concerned: duration, volume and seek
            ' range are only read later in PlaySuccee, after OnOpenSucceeded fires.
            AxPlayer1.Open(path)
            AxPlayer1.Play()
            mh = New MouseHook
            mh.SetHook()
            ' Every mouse move anywhere on the desktop reaches mh_MouseMoveEvent, not only moves
            ' over this form.
            AddHandler mh.MouseMoveEvent, AddressOf mh_MouseMoveEvent
            '记录阅读记录
            If isSaveOrNot = True Then
                vidioRecord.MediaFileUrl = path
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' With ISBIGORSMALL 1 (fullscreen) a move shows both panels and restarts Timer2, so they hide
    ''' again one Timer2 interval after the last move. With ISBIGORSMALL 0 the panels are shown and
    ''' Timer2 is stopped; while the resize grip is held, the cursor position is taken as the new
    ''' bottom-right corner.
    ''' </summary>
    Private Sub mh_MouseMoveEvent(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim x As Integer = e.Location.X
        Dim y As Integer = e.Location.Y
        Dim x1 As Integer
        Dim y1 As Integer
        x1 = Me.Location.X
        y1 = Me.Location.Y
        If ISBIGORSMALL = 1 Then
            Pan_Head.Visible = True
            Pan_Control.Visible = True
            Timer2.Stop()
            Timer2.Start()
        ElseIf ISBIGORSMALL = 0 Then
            Pan_Head.Visible = True
            Pan_Control.Visible = True
            If StartMoveForm Then
                ' The hook coordinates are compared with Me.Location as if both are screen
                ' coordinates. For example, form at X 100 and cursor at 900 gives width 800, but
                ' cursor at 700 gives 600, which is not over 650, so the width stays; 550 plays
                ' the same role for height.
                If x - Me.Location.X > 650 Then
                    Me.Width = x - Me.Location.X
                End If

                If y - Me.Location.Y > 550 Then
                    Me.Height = y - Me.Location.Y
                End If
            End If
            Timer2.Stop()
        End If
    End Sub
    ''' <summary>
    ''' Runs once the player reports a successful open; Tag 0 marks the form as playing so the
    ''' button shows the pause image.
    ''' </summary>
    Private Sub PlaySuccee() Handles AxPlayer1.OnOpenSucceeded
        Try
            Pic_Play.Tag = 0
            lableAllTime.Text = TimeTOstring(AxPlayer1.GetDuration)
            ' The volume is read before the bar range is set to 0 to 100, which is the range later
            ' passed back through SetVolume.
            BrivovikPlayerSoundTrackBar1.Value = AxPlayer1.GetVolume
            BrivovikPlayerSoundTrackBar1.Maximum = 100
            BrivovikPlayerSoundTrackBar1.Minimum = 0
            ' The seek bar is measured in the same units as GetDuration and GetPosition, so Timer1
            ' and the seek handler can pass values across with no scaling.
            BrivovikPlayerTrackBar1.Maximum = AxPlayer1.GetDuration
            If Not title = "" Then
                labelTitle.Text = title
                Chapter.AddRbTextForDiscuss(RichTextBoxMovieName, title, Color.White)
            End If

            ' Timer1 only starts here, not in Load, so the position is never polled before the
            ' duration is known.
            Timer1.Start()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Uses only the Minutes and Seconds parts of the TimeSpan and drops the leftover milliseconds,
    ''' e.g. 90500 becomes "01:30".
    ''' </summary>
    Public Function TimeTOstring(ByVal ms As Integer) As String
        Dim ts As TimeSpan = TimeSpan.FromMilliseconds(ms)
        Return ts.Minutes.ToString("00") & ":" & ts.Seconds.ToString("00")
    End Function
    ''' <summary>
    ''' Declared As Object, so each comparison with 0 or 1 is late bound.
    ''' </summary>
    Dim ISBIGORSMALL As Object = 0 ' 0:正常 1:最大化

    Private Sub Pic_Play_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Play.MouseEnter
        ' Tag 0 means the form believes it is playing (pause image), Tag 1 means paused or stopped
        ' (play image); the hover, leave and press handlers all follow this.
        If Pic_Play.Tag = 0 Then
            Pic_Play.Image = My.Resources.movie_pause_hover
        ElseIf Pic_Play.Tag = 1 Then
            Pic_Play.Image = My.Resources.movie_play_hover
        End If

    End Sub

    Private Sub Pic_Play_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Play.MouseLeave
        If Pic_Play.Tag = 0 Then
            Pic_Play.Image = My.Resources.movie_paues_link
        ElseIf Pic_Play.Tag = 1 Then
            Pic_Play.Image = My.Resources.movie_play_link
        End If

    End Sub

    Private Sub Pic_Play_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic_Play.MouseDown
        If Pic_Play.Tag = 0 Then
            Pic_Play.Image = My.Resources.movie_pause_active
        ElseIf Pic_Play.Tag = 1 Then
            Pic_Play.Image = My.Resources.movie_play_active
        End If
    End Sub

    Private Sub Pic_Play_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Play.Click
        ' State 5 pauses, state 3 resumes and restarts Timer1, and state 0 with a non-empty path
        ' reopens and plays the file; any other state leaves the click with no effect.
        If AxPlayer1.GetState = 5 Then '暂停
            AxPlayer1.Pause()
            Pic_Play.Image = My.Resources.movie_play_link
            Pic_Play.Tag = 1
            Timer1.Stop()
        ElseIf AxPlayer1.GetState = 3 Then

            AxPlayer1.Play()
            Pic_Play.Image = My.Resources.movie_paues_link
            Pic_Play.Tag = 0
            Timer1.Start()
        ElseIf AxPlayer1.GetState = 0 AndAlso Not (path) = vbNullString Then
            AxPlayer1.Open(path)
            Pic_Play.Image = My.Resources.movie_paues_link
            Pic_Play.Tag = 0
            AxPlayer1.Play()
        End If


    End Sub

    ''' <summary>
    ''' Keeps the seek bar and time label in step with playback. On reaching the duration it pauses,
    ''' rewinds to 0, shows the play image and stops itself, so the next click on state 3 plays
    ''' again from the start.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            lableNowTime.Text = TimeTOstring(AxPlayer1.GetPosition)
            BrivovikPlayerTrackBar1.Value = AxPlayer1.GetPosition
            If AxPlayer1.GetPosition() >= AxPlayer1.GetDuration Then
                AxPlayer1.Pause()
                Pic_Play.Image = My.Resources.movie_play_link
                AxPlayer1.SetPosition(0)
                lableNowTime.Text = TimeTOstring(0)
                BrivovikPlayerTrackBar1.Value = 0
                Pic_Play.Tag = 1
                Timer1.Stop()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Fires when the user moves the seek bar; its value is already a player position, so it is
    ''' passed straight to SetPosition and the label.
    ''' </summary>
    Private Sub BrivovikPlayerTrackBar1_TrackBarUpdateValue(ByVal sender As Object, ByVal Value As String) Handles BrivovikPlayerTrackBar1.TrackBarUpdateValue
        Try
            AxPlayer1.SetPosition(BrivovikPlayerTrackBar1.Value)
            lableNowTime.Text = TimeTOstring(BrivovikPlayerTrackBar1.Value)

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Only when the form thinks it is playing and the player reports state 0 does the button fall
    ''' back to the play image and Tag 1, so a pause made by the user is left alone.
    ''' </summary>
    Private Sub PlayEnd() Handles AxPlayer1.OnStateChanged
        If Pic_Play.Tag = 0 AndAlso AxPlayer1.GetState() = 0 Then '播放没有暂停

            Pic_Play.Image = My.Resources.movie_play_link
            Pic_Play.Tag = 1
        End If
    End Sub

    ''' <summary>
    ''' A volume of exactly 0 shows the muted icon; any other value shows the normal one.
    ''' </summary>
    Private Sub BrivovikPlayerSoundTrackBar1_TrackBarUpdateValue(ByVal sender As Object, ByVal Value As String) Handles BrivovikPlayerSoundTrackBar1.TrackBarUpdateValue

        AxPlayer1.SetVolume(BrivovikPlayerSoundTrackBar1.Value)
        If BrivovikPlayerSoundTrackBar1.Value = 0 Then
            Pic_Sound.Image = My.Resources.movie_sound_closed_link
        Else
            Pic_Sound.Image = My.Resources.movie_sound_link
        End If
    End Sub

    ''' <summary>
    ''' Entering fullscreen hides both panels, maximizes, starts Timer2 and sets Pic_BigForm to its
    ''' restored look, so both buttons agree; the panels come back only through mouse moves caught
    ''' by the hook. Leaving undoes each of these steps.
    ''' </summary>
    Private Sub Pic_MaxOrNot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_MaxOrNot.Click
        If ISBIGORSMALL = 0 Then '最大化
            Pan_Head.Visible = False
            Pan_Control.Visible = False
            Me.WindowState() = FormWindowState.Maximized
            Pic_MaxOrNot.Image = My.Resources.movie_exit_fullscreen_link
            ISBIGORSMALL = 1
            Timer2.Start()
            Pic_BigForm.Tag = 1
            Pic_BigForm.Image = My.Resources.movie_restored_link
        ElseIf ISBIGORSMALL = 1 Then
            Pan_Head.Visible = True
            Pan_Control.Visible = True
            Me.WindowState() = FormWindowState.Normal
            Pic_MaxOrNot.Image = My.Resources.movie_enter_fullscreen_link
            ISBIGORSMALL = 0
            Timer2.Stop()
            Pic_BigForm.Image = My.Resources.movie_maximized_link
            Pic_BigForm.Tag = 0
        End If
    End Sub

    Private Sub Pic_MaxOrNot_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_MaxOrNot.MouseLeave
        If ISBIGORSMALL = 0 Then
            Pic_MaxOrNot.Image = My.Resources.movie_enter_fullscreen_link
        ElseIf ISBIGORSMALL = 1 Then
            Pic_MaxOrNot.Image = My.Resources.movie_exit_fullscreen_link
        End If

    End Sub

    Private Sub Pic_MaxOrNot_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_MaxOrNot.MouseEnter
        If ISBIGORSMALL = 0 Then
            Pic_MaxOrNot.Image = My.Resources.movie_enter_fullscreen_hover
        ElseIf ISBIGORSMALL = 1 Then
            Pic_MaxOrNot.Image = My.Resources.movie_exit_fullscreen_hover
        End If
    End Sub

    Private Sub Pic_MaxOrNot_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic_MaxOrNot.MouseDown
        If ISBIGORSMALL = 0 Then
            Pic_MaxOrNot.Image = My.Resources.movie_enter_fullscreen_active
        ElseIf ISBIGORSMALL = 1 Then
            Pic_MaxOrNot.Image = My.Resources.movie_exit_fullscreen_active
        End If
    End Sub


    ''' <summary>
    ''' Drag state for the header panel: set on mouse down, used on move, cleared on mouse up.
    ''' </summary>
    Dim bFormDragging As Boolean = False        ' is it dragging?   
    Dim oPointClicked As Point                  ' holds point clicked

    Private Sub Panel1_MouseDown(sender As Object, e As MouseEventArgs)
        bFormDragging = True
        oPointClicked = New Point(e.X, e.Y)
    End Sub

    Private Sub Panel1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pan_Head.MouseMove
        If bFormDragging Then
            Dim oPointMovedTo As Point = Me.PointToScreen(New Point(e.X, e.Y))
            ' The new location is the cursor in screen coordinates minus the point clicked inside
            ' the panel, moved up by the caption height and border height as well.
            oPointMovedTo.Offset(oPointClicked.X * -1, _
              (oPointClicked.Y + SystemInformation.CaptionHeight + SystemInformation.BorderSize.Height) * -1)
            Me.Location = oPointMovedTo
        End If
    End Sub

    Private Sub Panel1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pan_Head.MouseUp
        bFormDragging = False
    End Sub

    ''' <summary>
    ''' The watch record is filled and saved before Close, while the player can still report
    ''' position and duration; a failed save is swallowed and the window closes anyway.
    ''' </summary>
    Private Sub Pic_Close_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Close.Click
        Try
            If isSaveOrNot = True Then
                vidioRecord.WatchTo = AxPlayer1.GetPosition
                vidioRecord.Duration = AxPlayer1.GetDuration
                MssvcClient.saveBookVideoRecord(vidioRecord)
            End If
        Catch ex As Exception

        End Try
        Me.Close()
    End Sub

    Private Sub Pic_Close_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Close.MouseLeave
        Pic_Close.Image = My.Resources.movie_close_link
    End Sub

    Private Sub Pic_Close_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Close.MouseEnter
        Pic_Close.Image = My.Resources.movie_close_hover
    End Sub

    Private Sub Pic_Close_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic_Close.MouseDown
        Pic_Close.Image = My.Resources.movie_close_active
    End Sub

    Private Sub Pic_Small_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Small.Click
        Me.WindowState() = FormWindowState.Minimized
    End Sub

    Private Sub Pic_Small_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_Small.MouseEnter
        Pic_Small.Image = My.Resources.movie_minimize_hover
    End Sub

    Private Sub Pic_Small_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic_Small.MouseDown
        Pic_Small.Image = My.Resources.movie_minimize_active
    End Sub

    Private Sub Pic_Small_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_Small.MouseLeave
        Pic_Small.Image = My.Resources.movie_minimize_link
    End Sub

    ''' <summary>
    ''' Hides both panels when Timer2 fires; mh_MouseMoveEvent restarts the timer in fullscreen, so
    ''' this runs only after the mouse has been still long enough.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Pan_Head.Visible = False
        Pan_Control.Visible = False
    End Sub

    ''' <summary>
    ''' Holding the resize grip turns on resizing in mh_MouseMoveEvent; it stays on until the cursor
    ''' leaves the grip, since no mouse-up handler clears it.
    ''' </summary>
    Private Sub Pic_ChangeForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic_ChangeForm.MouseDown
        StartMoveForm = True
        Me.Cursor = Cursors.SizeNWSE
    End Sub
    Dim StartMoveForm As Object = False
    Private Sub Pic_ChangeForm_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pic_ChangeForm.MouseLeave
        StartMoveForm = False
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub Pic_ChangeForm_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_ChangeForm.MouseEnter
        Me.Cursor = Cursors.SizeNWSE
    End Sub

    Private Sub BrivovikPlayer_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Clears ReadForm's open flag so another player can be opened, then removes the global
            ' mouse hook so it no longer calls into this form after closing.
            ReadForm.BrivovikPlayerIsopen = False
            mh.UnHook()
        Catch ex As Exception

        End Try


    End Sub

    Private Sub Pic_BigForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_BigForm.Click
        ' Tag 0 maximizes while keeping the panels and ISBIGORSMALL as they are, unlike
        ' fullscreen. Tag 1 restores, and also resets the fullscreen button, ISBIGORSMALL and
        ' Timer2, because this button can be used to leave fullscreen too.
        If Pic_BigForm.Tag = 0 Then '大化
            Me.WindowState() = FormWindowState.Maximized
            Pic_BigForm.Tag = 1
            Pic_BigForm.Image = My.Resources.movie_restored_link
        ElseIf Pic_BigForm.Tag = 1 Then '缩小
            Me.WindowState() = FormWindowState.Normal
            Pic_BigForm.Image = My.Resources.movie_maximized_link
            Pic_BigForm.Tag = 0
            Pic_MaxOrNot.Image = My.Resources.movie_enter_fullscreen_link
            ISBIGORSMALL = 0
            Timer2.Stop()


        End If

    End Sub


    Private Sub Pic_BigForm_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_BigForm.MouseEnter
        If Pic_BigForm.Tag = 0 Then '大化
            Pic_BigForm.Image = My.Resources.movie_maximized_hover
        ElseIf Pic_BigForm.Tag = 1 Then
            Pic_BigForm.Image = My.Resources.movie_restored_hover
        End If
    End Sub

    Private Sub Pic_BigForm_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Pic_BigForm.MouseDown
        If Pic_BigForm.Tag = 0 Then '大化
            Pic_BigForm.Image = My.Resources.movie_maximized_active
        ElseIf Pic_BigForm.Tag = 1 Then
            Pic_BigForm.Image = My.Resources.movie_restored_active
        End If
    End Sub

    Private Sub Pic_BigForm_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Pic_BigForm.MouseLeave
        If Pic_BigForm.Tag = 0 Then '大化
            Pic_BigForm.Image = My.Resources.movie_maximized_link
        ElseIf Pic_BigForm.Tag = 1 Then
            Pic_BigForm.Image = My.Resources.movie_restored_link
        End If
    End Sub

    ''' <summary>
    ''' Clicks and hovers on the title box move focus to labelTitle, so the rich text box does not
    ''' keep the focus.
    ''' </summary>
    Private Sub RichTextBoxMovieName_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBoxMovieName.Click
        labelTitle.Focus()
    End Sub

    Private Sub RichTextBoxMovieName_MouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBoxMovieName.MouseClick
        labelTitle.Focus()
    End Sub

    Private Sub RichTextBoxMovieName_MouseDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles RichTextBoxMovieName.MouseDoubleClick

        labelTitle.Focus()
    End Sub


    Private Sub RichTextBoxMovieName_MouseEnter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RichTextBoxMovieName.MouseEnter
        labelTitle.Focus()
    End Sub

    Private Sub Pan_Head_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Pan_Head.Resize
        ' Keeps 110 pixels of the header free beside the title box whenever the header is resized.
        RichTextBoxMovieName.Width = Pan_Head.Width - 110
    End Sub


End Class
