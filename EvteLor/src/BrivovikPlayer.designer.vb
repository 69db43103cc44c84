<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BrivovikPlayer
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BrivovikPlayer))
        Me.Pan_Head = New System.Windows.Forms.Panel()
        Me.RichTextBoxMovieName = New System.Windows.Forms.RichTextBox()
        Me.Pic_BigForm = New System.Windows.Forms.PictureBox()
        Me.Pic_Small = New System.Windows.Forms.PictureBox()
        Me.Pic_Close = New System.Windows.Forms.PictureBox()
        Me.labelTitle = New System.Windows.Forms.Label()
        Me.Pan_scrollbar = New System.Windows.Forms.Panel()
        Me.BrivovikPlayerTrackBar1 = New EvteLor.CustomControls.BrivovikPlayerTrackBar()
        Me.lableAllTime = New System.Windows.Forms.Label()
        Me.lableNowTime = New System.Windows.Forms.Label()
        Me.Pane_Body = New System.Windows.Forms.Panel()
        Me.AxPlayer1 = New AxAPlayer3Lib.AxPlayer()
        Me.Pan_Control = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Pic_ChangeForm = New System.Windows.Forms.PictureBox()
        Me.BrivovikPlayerSoundTrackBar1 = New EvteLor.CustomControls.BrivovikPlayerSoundTrackBar()
        Me.Pic_MaxOrNot = New System.Windows.Forms.PictureBox()
        Me.Pic_Sound = New System.Windows.Forms.PictureBox()
        Me.Pan_stop = New System.Windows.Forms.Panel()
        Me.Pic_Play = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Pan_Head.SuspendLayout()
        CType(Me.Pic_BigForm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Small, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_scrollbar.SuspendLayout()
        Me.Pane_Body.SuspendLayout()
        CType(Me.AxPlayer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_Control.SuspendLayout()
        Me.Panel6.SuspendLayout()
        CType(Me.Pic_ChangeForm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_MaxOrNot, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Sound, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_stop.SuspendLayout()
        CType(Me.Pic_Play, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pan_Head
        '
        Me.Pan_Head.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(26, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.Pan_Head.Controls.Add(Me.RichTextBoxMovieName)
        Me.Pan_Head.Controls.Add(Me.Pic_BigForm)
        Me.Pan_Head.Controls.Add(Me.Pic_Small)
        Me.Pan_Head.Controls.Add(Me.Pic_Close)
        Me.Pan_Head.Controls.Add(Me.labelTitle)
        Me.Pan_Head.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pan_Head.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.Pan_Head.Location = New System.Drawing.Point(0, 0)
        Me.Pan_Head.Name = "Pan_Head"
        Me.Pan_Head.Size = New System.Drawing.Size(650, 38)
        Me.Pan_Head.TabIndex = 0
        '
        'RichTextBoxMovieName
        '
        Me.RichTextBoxMovieName.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(26, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.RichTextBoxMovieName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBoxMovieName.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBoxMovieName.ForeColor = System.Drawing.SystemColors.Window
        Me.RichTextBoxMovieName.Location = New System.Drawing.Point(12, 5)
        Me.RichTextBoxMovieName.Name = "RichTextBoxMovieName"
        Me.RichTextBoxMovieName.ReadOnly = True
        Me.RichTextBoxMovieName.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTextBoxMovieName.Size = New System.Drawing.Size(537, 28)
        Me.RichTextBoxMovieName.TabIndex = 24
        Me.RichTextBoxMovieName.Text = ""
        Me.RichTextBoxMovieName.WordWrap = False
        '
        'Pic_BigForm
        '
        Me.Pic_BigForm.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Pic_BigForm.Image = My.Resources.movie_maximized_link
        Me.Pic_BigForm.Location = New System.Drawing.Point(593, 0)
        Me.Pic_BigForm.Name = "Pic_BigForm"
        Me.Pic_BigForm.Size = New System.Drawing.Size(12, 38)
        Me.Pic_BigForm.TabIndex = 3
        Me.Pic_BigForm.TabStop = False
        Me.Pic_BigForm.Tag = "0"
        '
        'Pic_Small
        '
        Me.Pic_Small.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Pic_Small.Image = My.Resources.movie_minimize_link
        Me.Pic_Small.Location = New System.Drawing.Point(568, 0)
        Me.Pic_Small.Name = "Pic_Small"
        Me.Pic_Small.Size = New System.Drawing.Size(12, 38)
        Me.Pic_Small.TabIndex = 2
        Me.Pic_Small.TabStop = False
        '
        'Pic_Close
        '
        Me.Pic_Close.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.Pic_Close.Image = My.Resources.movie_close_link
        Me.Pic_Close.Location = New System.Drawing.Point(618, 0)
        Me.Pic_Close.Name = "Pic_Close"
        Me.Pic_Close.Size = New System.Drawing.Size(12, 38)
        Me.Pic_Close.TabIndex = 1
        Me.Pic_Close.TabStop = False
        '
        'labelTitle
        '
        Me.labelTitle.AutoSize = True
        Me.labelTitle.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.labelTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.labelTitle.Location = New System.Drawing.Point(17, 11)
        Me.labelTitle.Name = "labelTitle"
        Me.labelTitle.Size = New System.Drawing.Size(0, 16)
        Me.labelTitle.TabIndex = 0
        Me.labelTitle.Visible = False
        '
        'Pan_scrollbar
        '
        Me.Pan_scrollbar.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pan_scrollbar.Controls.Add(Me.BrivovikPlayerTrackBar1)
        Me.Pan_scrollbar.Font = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Pan_scrollbar.Location = New System.Drawing.Point(102, 17)
        Me.Pan_scrollbar.Name = "Pan_scrollbar"
        Me.Pan_scrollbar.Size = New System.Drawing.Size(279, 27)
        Me.Pan_scrollbar.TabIndex = 1
        '
        'BrivovikPlayerTrackBar1
        '
        Me.BrivovikPlayerTrackBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BrivovikPlayerTrackBar1.LargeChange = 0
        Me.BrivovikPlayerTrackBar1.Location = New System.Drawing.Point(0, 0)
        Me.BrivovikPlayerTrackBar1.Maximum = 100
        Me.BrivovikPlayerTrackBar1.Minimum = 0
        Me.BrivovikPlayerTrackBar1.MinimumSize = New System.Drawing.Size(30, 10)
        Me.BrivovikPlayerTrackBar1.Name = "BrivovikPlayerTrackBar1"
        Me.BrivovikPlayerTrackBar1.Size = New System.Drawing.Size(279, 27)
        Me.BrivovikPlayerTrackBar1.SmallChange = 1
        Me.BrivovikPlayerTrackBar1.TabIndex = 3
        Me.BrivovikPlayerTrackBar1.Value = 0
        '
        'lableAllTime
        '
        Me.lableAllTime.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.lableAllTime.AutoSize = True
        Me.lableAllTime.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lableAllTime.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lableAllTime.Location = New System.Drawing.Point(373, 18)
        Me.lableAllTime.Name = "lableAllTime"
        Me.lableAllTime.Size = New System.Drawing.Size(47, 13)
        Me.lableAllTime.TabIndex = 2
        Me.lableAllTime.Text = "00:00"
        '
        'lableNowTime
        '
        Me.lableNowTime.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lableNowTime.AutoSize = True
        Me.lableNowTime.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lableNowTime.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.lableNowTime.Location = New System.Drawing.Point(52, 18)
        Me.lableNowTime.Name = "lableNowTime"
        Me.lableNowTime.Size = New System.Drawing.Size(47, 13)
        Me.lableNowTime.TabIndex = 1
        Me.lableNowTime.Text = "00:00"
        '
        'Pane_Body
        '
        Me.Pane_Body.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Pane_Body.Controls.Add(Me.AxPlayer1)
        Me.Pane_Body.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pane_Body.Location = New System.Drawing.Point(0, 38)
        Me.Pane_Body.Name = "Pane_Body"
        Me.Pane_Body.Size = New System.Drawing.Size(650, 512)
        Me.Pane_Body.TabIndex = 1
        '
        'AxPlayer1
        '
        Me.AxPlayer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.AxPlayer1.Enabled = True
        Me.AxPlayer1.Location = New System.Drawing.Point(0, 0)
        Me.AxPlayer1.Name = "AxPlayer1"
        Me.AxPlayer1.OcxState = CType(resources.GetObject("AxPlayer1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxPlayer1.Size = New System.Drawing.Size(650, 512)
        Me.AxPlayer1.TabIndex = 0
        '
        'Pan_Control
        '
        Me.Pan_Control.BackColor = System.Drawing.Color.FromArgb(CType(CType(26, Byte), Integer), CType(CType(26, Byte), Integer), CType(CType(26, Byte), Integer))
        Me.Pan_Control.Controls.Add(Me.Panel6)
        Me.Pan_Control.Controls.Add(Me.lableAllTime)
        Me.Pan_Control.Controls.Add(Me.Pan_scrollbar)
        Me.Pan_Control.Controls.Add(Me.Pan_stop)
        Me.Pan_Control.Controls.Add(Me.lableNowTime)
        Me.Pan_Control.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Pan_Control.Location = New System.Drawing.Point(0, 503)
        Me.Pan_Control.Name = "Pan_Control"
        Me.Pan_Control.Size = New System.Drawing.Size(650, 47)
        Me.Pan_Control.TabIndex = 2
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.Pic_ChangeForm)
        Me.Panel6.Controls.Add(Me.BrivovikPlayerSoundTrackBar1)
        Me.Panel6.Controls.Add(Me.Pic_MaxOrNot)
        Me.Panel6.Controls.Add(Me.Pic_Sound)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(437, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(213, 47)
        Me.Panel6.TabIndex = 2
        '
        'Pic_ChangeForm
        '
        Me.Pic_ChangeForm.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Pic_ChangeForm.Location = New System.Drawing.Point(203, 35)
        Me.Pic_ChangeForm.Name = "Pic_ChangeForm"
        Me.Pic_ChangeForm.Size = New System.Drawing.Size(10, 12)
        Me.Pic_ChangeForm.TabIndex = 1
        Me.Pic_ChangeForm.TabStop = False
        '
        'BrivovikPlayerSoundTrackBar1
        '
        Me.BrivovikPlayerSoundTrackBar1.LargeChange = 0
        Me.BrivovikPlayerSoundTrackBar1.Location = New System.Drawing.Point(39, 18)
        Me.BrivovikPlayerSoundTrackBar1.Maximum = 100
        Me.BrivovikPlayerSoundTrackBar1.Minimum = 0
        Me.BrivovikPlayerSoundTrackBar1.MinimumSize = New System.Drawing.Size(30, 10)
        Me.BrivovikPlayerSoundTrackBar1.Name = "BrivovikPlayerSoundTrackBar1"
        Me.BrivovikPlayerSoundTrackBar1.Size = New System.Drawing.Size(136, 16)
        Me.BrivovikPlayerSoundTrackBar1.SmallChange = 1
        Me.BrivovikPlayerSoundTrackBar1.TabIndex = 4
        Me.BrivovikPlayerSoundTrackBar1.Value = 0
        '
        'Pic_MaxOrNot
        '
        Me.Pic_MaxOrNot.Image = My.Resources.movie_enter_fullscreen_link
        Me.Pic_MaxOrNot.Location = New System.Drawing.Point(176, -1)
        Me.Pic_MaxOrNot.Name = "Pic_MaxOrNot"
        Me.Pic_MaxOrNot.Size = New System.Drawing.Size(18, 46)
        Me.Pic_MaxOrNot.TabIndex = 3
        Me.Pic_MaxOrNot.TabStop = False
        '
        'Pic_Sound
        '
        Me.Pic_Sound.Image = My.Resources.movie_sound_link
        Me.Pic_Sound.Location = New System.Drawing.Point(9, -1)
        Me.Pic_Sound.Name = "Pic_Sound"
        Me.Pic_Sound.Size = New System.Drawing.Size(24, 46)
        Me.Pic_Sound.TabIndex = 2
        Me.Pic_Sound.TabStop = False
        '
        'Pan_stop
        '
        Me.Pan_stop.Controls.Add(Me.Pic_Play)
        Me.Pan_stop.Dock = System.Windows.Forms.DockStyle.Left
        Me.Pan_stop.Location = New System.Drawing.Point(0, 0)
        Me.Pan_stop.Name = "Pan_stop"
        Me.Pan_stop.Size = New System.Drawing.Size(49, 47)
        Me.Pan_stop.TabIndex = 0
        '
        'Pic_Play
        '
        Me.Pic_Play.Image = My.Resources.movie_paues_link
        Me.Pic_Play.Location = New System.Drawing.Point(17, 0)
        Me.Pic_Play.Name = "Pic_Play"
        Me.Pic_Play.Size = New System.Drawing.Size(28, 46)
        Me.Pic_Play.TabIndex = 1
        Me.Pic_Play.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Timer2
        '
        Me.Timer2.Interval = 5000
        '
        'BrivovikPlayer
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(650, 550)
        Me.Controls.Add(Me.Pan_Control)
        Me.Controls.Add(Me.Pane_Body)
        Me.Controls.Add(Me.Pan_Head)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "BrivovikPlayer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Pan_Head.ResumeLayout(False)
        Me.Pan_Head.PerformLayout()
        CType(Me.Pic_BigForm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Small, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Close, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_scrollbar.ResumeLayout(False)
        Me.Pane_Body.ResumeLayout(False)
        CType(Me.AxPlayer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_Control.ResumeLayout(False)
        Me.Pan_Control.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        CType(Me.Pic_ChangeForm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_MaxOrNot, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Sound, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_stop.ResumeLayout(False)
        CType(Me.Pic_Play, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pan_Head As System.Windows.Forms.Panel
    Friend WithEvents Pane_Body As System.Windows.Forms.Panel
    Friend WithEvents labelTitle As System.Windows.Forms.Label
    Friend WithEvents Pan_Control As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Pan_scrollbar As System.Windows.Forms.Panel
    Friend WithEvents Pan_stop As System.Windows.Forms.Panel
    Friend WithEvents lableNowTime As System.Windows.Forms.Label
    Friend WithEvents lableAllTime As System.Windows.Forms.Label
    Friend WithEvents BrivovikPlayerTrackBar1 As CustomControls.BrivovikPlayerTrackBar
    Friend WithEvents Pic_Play As System.Windows.Forms.PictureBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Pic_MaxOrNot As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_Sound As System.Windows.Forms.PictureBox
    Friend WithEvents BrivovikPlayerSoundTrackBar1 As CustomControls.BrivovikPlayerSoundTrackBar
    Friend WithEvents Pic_Close As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_Small As System.Windows.Forms.PictureBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents Pic_ChangeForm As System.Windows.Forms.PictureBox
    Friend WithEvents Pic_BigForm As System.Windows.Forms.PictureBox
    Friend WithEvents AxPlayer1 As AxAPlayer3Lib.AxPlayer
    Friend WithEvents RichTextBoxMovieName As System.Windows.Forms.RichTextBox
End Class
