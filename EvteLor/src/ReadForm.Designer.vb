Partial Class ReadForm
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReadForm))
        Me.DeleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BookmarkButton = New System.Windows.Forms.Label()
        Me.RecordPanel = New System.Windows.Forms.Panel()
        Me.LabRecordTime = New System.Windows.Forms.Label()
        Me.MediaCloseButton = New System.Windows.Forms.Button()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.RichTextBoxChapter = New System.Windows.Forms.RichTextBox()
        Me.BlackLabel = New System.Windows.Forms.Label()
        Me.BookNameLabel = New System.Windows.Forms.Label()
        Me.CopyToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RightLabel = New System.Windows.Forms.Label()
        Me.LeftLabel = New System.Windows.Forms.Label()
        Me.ListBlackLabel = New System.Windows.Forms.Label()
        Me.ListPicPanel = New System.Windows.Forms.Panel()
        Me.ImagePanel = New System.Windows.Forms.Panel()
        Me.BarValueLabel = New System.Windows.Forms.Label()
        Me.DictionaryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ZoomInButton = New System.Windows.Forms.Button()
        Me.ZoomOutButton = New System.Windows.Forms.Button()
        Me.LogoPicture = New System.Windows.Forms.PictureBox()
        Me.PrevBtn = New System.Windows.Forms.Label()
        Me.NextBtn = New System.Windows.Forms.Label()
        Me.ChapterBtn = New System.Windows.Forms.Label()
        Me.ZoomInBtn = New System.Windows.Forms.Label()
        Me.ZoomOutBtn = New System.Windows.Forms.Label()
        Me.NoteListBtn = New System.Windows.Forms.Label()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.ResourcesBtn = New System.Windows.Forms.Label()
        Me.NoteSyncTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SyncCloudrNoteWorker = New System.ComponentModel.BackgroundWorker()
        Me.ContentBrowserContextMenuStrip = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.HighlightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ExtendHighlightToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.NoteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.BaikeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.MergeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChangeColorToolStripMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReciteDToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopyChapterWorker = New System.ComponentModel.BackgroundWorker()
        Me.CloseButton = New System.Windows.Forms.Label()
        Me.ShadeDisplayPanel = New System.Windows.Forms.Panel()
        Me.SearchBtn = New System.Windows.Forms.Label()
        Me.ContentBrowser = New Awesomium.Windows.Forms.WebControl(Me.components)
        Me.SubContentBrowser = New Awesomium.Windows.Forms.WebControl(Me.components)
        Me.NoteBrowser = New Awesomium.Windows.Forms.WebControl(Me.components)
        Me.AudioNotePanel = New System.Windows.Forms.Panel()
        Me.AudioLongLabel = New System.Windows.Forms.Label()
        Me.AudioTimerLabel = New System.Windows.Forms.Label()
        Me.AudioNoteCloseLabel = New System.Windows.Forms.Label()
        Me.AudioLabel = New System.Windows.Forms.Label()
        Me.NoteAudioTimer = New System.Windows.Forms.Timer(Me.components)
        Me.MapSubContentBrowser = New Awesomium.Windows.Forms.WebControl(Me.components)
        Me.TimerRecord = New System.Windows.Forms.Timer(Me.components)
        Me.RecordWorker = New System.ComponentModel.BackgroundWorker()
        Me.Panel_Menu = New System.Windows.Forms.Panel()
        Me.Panel_OpenNote = New System.Windows.Forms.Panel()
        Me.Panel_Line6 = New System.Windows.Forms.Panel()
        Me.Panel_Line5 = New System.Windows.Forms.Panel()
        Me.Panel_Line4 = New System.Windows.Forms.Panel()
        Me.Panel_Line3 = New System.Windows.Forms.Panel()
        Me.Panel_Line2 = New System.Windows.Forms.Panel()
        Me.Panel_Line1 = New System.Windows.Forms.Panel()
        Me.Panel_Read = New System.Windows.Forms.Panel()
        Me.PictureBox_Read = New System.Windows.Forms.PictureBox()
        Me.Label_Read = New System.Windows.Forms.Label()
        Me.Panel_ChangeColor = New System.Windows.Forms.Panel()
        Me.PictureBox_ChangeColor = New System.Windows.Forms.PictureBox()
        Me.Label_ChangeColor = New System.Windows.Forms.Label()
        Me.Panel_MergeLight = New System.Windows.Forms.Panel()
        Me.PictureBox_MergeLight = New System.Windows.Forms.PictureBox()
        Me.Label_MergeLight = New System.Windows.Forms.Label()
        Me.Panel_Delect = New System.Windows.Forms.Panel()
        Me.PictureBox_Delete = New System.Windows.Forms.PictureBox()
        Me.Label_Delete = New System.Windows.Forms.Label()
        Me.Panel_Copy = New System.Windows.Forms.Panel()
        Me.PictureBox_Copy = New System.Windows.Forms.PictureBox()
        Me.Label_Copy = New System.Windows.Forms.Label()
        Me.Panel_Dictionary = New System.Windows.Forms.Panel()
        Me.PictureBox_DIctionary = New System.Windows.Forms.PictureBox()
        Me.Label_Dictionary = New System.Windows.Forms.Label()
        Me.Panel_BaiDu = New System.Windows.Forms.Panel()
        Me.PictureBox_BaiKe = New System.Windows.Forms.PictureBox()
        Me.Label_BaiDu = New System.Windows.Forms.Label()
        Me.Panel_MoreLight = New System.Windows.Forms.Panel()
        Me.PictureBox_MoreLight = New System.Windows.Forms.PictureBox()
        Me.Label_MoreLight = New System.Windows.Forms.Label()
        Me.Panel_Light = New System.Windows.Forms.Panel()
        Me.PictureBox_Light = New System.Windows.Forms.PictureBox()
        Me.Label_Height = New System.Windows.Forms.Label()
        Me.Panel_Note = New System.Windows.Forms.Panel()
        Me.PictureBox_Note = New System.Windows.Forms.PictureBox()
        Me.Label_Note = New System.Windows.Forms.Label()
        Me.Panel_MarkColor = New System.Windows.Forms.Panel()
        Me.Panel_MarkColorLine1 = New System.Windows.Forms.Panel()
        Me.Panel_MarkColorLine2 = New System.Windows.Forms.Panel()
        Me.Panel_MarkColorLine3 = New System.Windows.Forms.Panel()
        Me.Panel_MarkColorLine4 = New System.Windows.Forms.Panel()
        Me.Panel_Porple = New System.Windows.Forms.Panel()
        Me.PictureBox_Purple = New System.Windows.Forms.PictureBox()
        Me.Lab_MarkColorPurple = New System.Windows.Forms.Label()
        Me.Panel_Red = New System.Windows.Forms.Panel()
        Me.PictureBox_Red = New System.Windows.Forms.PictureBox()
        Me.Lab_MarkColorPink = New System.Windows.Forms.Label()
        Me.Panel_Bule = New System.Windows.Forms.Panel()
        Me.PictureBox_Blue = New System.Windows.Forms.PictureBox()
        Me.Lab_MarkColorBlue = New System.Windows.Forms.Label()
        Me.Panel_Green = New System.Windows.Forms.Panel()
        Me.PictureBox_Green = New System.Windows.Forms.PictureBox()
        Me.Lab_MarkColorGreen = New System.Windows.Forms.Label()
        Me.Panel_Yellow = New System.Windows.Forms.Panel()
        Me.PictureBox_Yellow = New System.Windows.Forms.PictureBox()
        Me.Lab_MarkColorYellow = New System.Windows.Forms.Label()
        Me.BackgroundWorker_LoadFormUrl = New System.ComponentModel.BackgroundWorker()
        Me.DiscussBtn = New System.Windows.Forms.Label()
        Me.NoteTrackBar = New EvteLor.CustomControls.NoteTrackBar()
        Me.SearchScroll = New EvteLor.CustomControls.CustomScrollbar()
        Me.ResourceFocusPanel = New EvteLor.PanelNoScrollOnFocus()
        Me.ResourcesContentBrowser = New Awesomium.Windows.Forms.WebControl(Me.components)
        Me.trackBar = New EvteLor.CustomControls.TrackBar()
        Me.NoteListScroll = New EvteLor.CustomControls.CustomScrollbar()
        Me.chapterScroll = New EvteLor.CustomControls.CustomScrollbar()
        Me.NoteScroll = New EvteLor.CustomControls.CustomScrollbar()
        Me.RecordPanel.SuspendLayout
        Me.HeaderPanel.SuspendLayout
        Me.ListPicPanel.SuspendLayout
        CType(Me.LogoPicture,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ContentBrowserContextMenuStrip.SuspendLayout
        Me.AudioNotePanel.SuspendLayout
        Me.Panel_Menu.SuspendLayout
        Me.Panel_Read.SuspendLayout
        CType(Me.PictureBox_Read,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_ChangeColor.SuspendLayout
        CType(Me.PictureBox_ChangeColor,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_MergeLight.SuspendLayout
        CType(Me.PictureBox_MergeLight,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Delect.SuspendLayout
        CType(Me.PictureBox_Delete,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Copy.SuspendLayout
        CType(Me.PictureBox_Copy,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Dictionary.SuspendLayout
        CType(Me.PictureBox_DIctionary,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_BaiDu.SuspendLayout
        CType(Me.PictureBox_BaiKe,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_MoreLight.SuspendLayout
        CType(Me.PictureBox_MoreLight,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Light.SuspendLayout
        CType(Me.PictureBox_Light,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Note.SuspendLayout
        CType(Me.PictureBox_Note,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_MarkColor.SuspendLayout
        Me.Panel_Porple.SuspendLayout
        CType(Me.PictureBox_Purple,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Red.SuspendLayout
        CType(Me.PictureBox_Red,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Bule.SuspendLayout
        CType(Me.PictureBox_Blue,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Green.SuspendLayout
        CType(Me.PictureBox_Green,System.ComponentModel.ISupportInitialize).BeginInit
        Me.Panel_Yellow.SuspendLayout
        CType(Me.PictureBox_Yellow,System.ComponentModel.ISupportInitialize).BeginInit
        Me.ResourceFocusPanel.SuspendLayout
        Me.SuspendLayout
        '
        'DeleteToolStripMenuItem
        '
        Me.DeleteToolStripMenuItem.AutoSize = false
        Me.DeleteToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.DeleteToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.DeleteToolStripMenuItem.Image = CType(resources.GetObject("DeleteToolStripMenuItem.Image"),System.Drawing.Image)
        Me.DeleteToolStripMenuItem.Name = "DeleteToolStripMenuItem"
        Me.DeleteToolStripMenuItem.Size = New System.Drawing.Size(127, 26)
        Me.DeleteToolStripMenuItem.Text = "删除"
        '
        'BookmarkButton
        '
        Me.BookmarkButton.BackColor = System.Drawing.Color.White
        Me.BookmarkButton.Image = CType(resources.GetObject("BookmarkButton.Image"),System.Drawing.Image)
        Me.BookmarkButton.Location = New System.Drawing.Point(174, 280)
        Me.BookmarkButton.Name = "BookmarkButton"
        Me.BookmarkButton.Size = New System.Drawing.Size(15, 32)
        Me.BookmarkButton.TabIndex = 47
        '
        'RecordPanel
        '
        Me.RecordPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(235,Byte),Integer), CType(CType(235,Byte),Integer), CType(CType(235,Byte),Integer))
        Me.RecordPanel.Controls.Add(Me.LabRecordTime)
        Me.RecordPanel.Location = New System.Drawing.Point(176, 429)
        Me.RecordPanel.Name = "RecordPanel"
        Me.RecordPanel.Size = New System.Drawing.Size(227, 109)
        Me.RecordPanel.TabIndex = 48
        Me.RecordPanel.Visible = false
        '
        'LabRecordTime
        '
        Me.LabRecordTime.AutoSize = true
        Me.LabRecordTime.BackColor = System.Drawing.Color.Transparent
        Me.LabRecordTime.Font = New System.Drawing.Font("宋体", 12!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.LabRecordTime.Location = New System.Drawing.Point(99, 19)
        Me.LabRecordTime.Name = "LabRecordTime"
        Me.LabRecordTime.Size = New System.Drawing.Size(48, 16)
        Me.LabRecordTime.TabIndex = 0
        Me.LabRecordTime.Text = "00:00"
        '
        'MediaCloseButton
        '
        Me.MediaCloseButton.BackColor = System.Drawing.Color.Transparent
        Me.MediaCloseButton.BackgroundImage = CType(resources.GetObject("MediaCloseButton.BackgroundImage"),System.Drawing.Image)
        Me.MediaCloseButton.FlatAppearance.BorderColor = System.Drawing.Color.Red
        Me.MediaCloseButton.FlatAppearance.BorderSize = 0
        Me.MediaCloseButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.MediaCloseButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.MediaCloseButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MediaCloseButton.Image = CType(resources.GetObject("MediaCloseButton.Image"),System.Drawing.Image)
        Me.MediaCloseButton.Location = New System.Drawing.Point(408, 367)
        Me.MediaCloseButton.Margin = New System.Windows.Forms.Padding(0)
        Me.MediaCloseButton.Name = "MediaCloseButton"
        Me.MediaCloseButton.Size = New System.Drawing.Size(15, 15)
        Me.MediaCloseButton.TabIndex = 49
        Me.MediaCloseButton.UseVisualStyleBackColor = false
        Me.MediaCloseButton.Visible = false
        '
        'HeaderPanel
        '
        Me.HeaderPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(225,Byte),Integer), CType(CType(225,Byte),Integer), CType(CType(225,Byte),Integer))
        Me.HeaderPanel.Controls.Add(Me.RichTextBoxChapter)
        Me.HeaderPanel.Controls.Add(Me.BlackLabel)
        Me.HeaderPanel.Controls.Add(Me.BookNameLabel)
        Me.HeaderPanel.Location = New System.Drawing.Point(232, 306)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(795, 40)
        Me.HeaderPanel.TabIndex = 50
        '
        'RichTextBoxChapter
        '
        Me.RichTextBoxChapter.BackColor = System.Drawing.Color.FromArgb(CType(CType(225,Byte),Integer), CType(CType(225,Byte),Integer), CType(CType(225,Byte),Integer))
        Me.RichTextBoxChapter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBoxChapter.Dock = System.Windows.Forms.DockStyle.Right
        Me.RichTextBoxChapter.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.RichTextBoxChapter.Location = New System.Drawing.Point(366, 0)
        Me.RichTextBoxChapter.Name = "RichTextBoxChapter"
        Me.RichTextBoxChapter.ReadOnly = true
        Me.RichTextBoxChapter.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTextBoxChapter.Size = New System.Drawing.Size(429, 40)
        Me.RichTextBoxChapter.TabIndex = 3
        Me.RichTextBoxChapter.Text = ""
        Me.RichTextBoxChapter.WordWrap = false
        '
        'BlackLabel
        '
        Me.BlackLabel.Image = CType(resources.GetObject("BlackLabel.Image"),System.Drawing.Image)
        Me.BlackLabel.Location = New System.Drawing.Point(22, 13)
        Me.BlackLabel.Name = "BlackLabel"
        Me.BlackLabel.Size = New System.Drawing.Size(24, 16)
        Me.BlackLabel.TabIndex = 2
        Me.BlackLabel.Visible = false
        '
        'BookNameLabel
        '
        Me.BookNameLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.BookNameLabel.Font = New System.Drawing.Font("微软雅黑", 18!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134,Byte))
        Me.BookNameLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer))
        Me.BookNameLabel.Location = New System.Drawing.Point(0, 0)
        Me.BookNameLabel.Name = "BookNameLabel"
        Me.BookNameLabel.Size = New System.Drawing.Size(360, 40)
        Me.BookNameLabel.TabIndex = 0
        Me.BookNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CopyToolStripMenuItem
        '
        Me.CopyToolStripMenuItem.AutoSize = false
        Me.CopyToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.CopyToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.CopyToolStripMenuItem.Image = CType(resources.GetObject("CopyToolStripMenuItem.Image"),System.Drawing.Image)
        Me.CopyToolStripMenuItem.Name = "CopyToolStripMenuItem"
        Me.CopyToolStripMenuItem.Size = New System.Drawing.Size(127, 26)
        Me.CopyToolStripMenuItem.Text = "复制"
        '
        'RightLabel
        '
        Me.RightLabel.Image = CType(resources.GetObject("RightLabel.Image"),System.Drawing.Image)
        Me.RightLabel.Location = New System.Drawing.Point(409, 93)
        Me.RightLabel.Name = "RightLabel"
        Me.RightLabel.Size = New System.Drawing.Size(16, 24)
        Me.RightLabel.TabIndex = 0
        '
        'LeftLabel
        '
        Me.LeftLabel.Image = CType(resources.GetObject("LeftLabel.Image"),System.Drawing.Image)
        Me.LeftLabel.Location = New System.Drawing.Point(16, 93)
        Me.LeftLabel.Name = "LeftLabel"
        Me.LeftLabel.Size = New System.Drawing.Size(16, 24)
        Me.LeftLabel.TabIndex = 0
        '
        'ListBlackLabel
        '
        Me.ListBlackLabel.Image = CType(resources.GetObject("ListBlackLabel.Image"),System.Drawing.Image)
        Me.ListBlackLabel.Location = New System.Drawing.Point(25, 12)
        Me.ListBlackLabel.Name = "ListBlackLabel"
        Me.ListBlackLabel.Size = New System.Drawing.Size(24, 16)
        Me.ListBlackLabel.TabIndex = 3
        '
        'ListPicPanel
        '
        Me.ListPicPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(225,Byte),Integer), CType(CType(225,Byte),Integer), CType(CType(225,Byte),Integer))
        Me.ListPicPanel.Controls.Add(Me.RightLabel)
        Me.ListPicPanel.Controls.Add(Me.ImagePanel)
        Me.ListPicPanel.Controls.Add(Me.LeftLabel)
        Me.ListPicPanel.Controls.Add(Me.ListBlackLabel)
        Me.ListPicPanel.Location = New System.Drawing.Point(458, 392)
        Me.ListPicPanel.Name = "ListPicPanel"
        Me.ListPicPanel.Size = New System.Drawing.Size(446, 180)
        Me.ListPicPanel.TabIndex = 54
        Me.ListPicPanel.Visible = false
        '
        'ImagePanel
        '
        Me.ImagePanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(225,Byte),Integer), CType(CType(225,Byte),Integer), CType(CType(225,Byte),Integer))
        Me.ImagePanel.Location = New System.Drawing.Point(38, 37)
        Me.ImagePanel.Name = "ImagePanel"
        Me.ImagePanel.Size = New System.Drawing.Size(365, 140)
        Me.ImagePanel.TabIndex = 4
        '
        'BarValueLabel
        '
        Me.BarValueLabel.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134,Byte))
        Me.BarValueLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150,Byte),Integer), CType(CType(150,Byte),Integer), CType(CType(150,Byte),Integer))
        Me.BarValueLabel.Location = New System.Drawing.Point(12, 609)
        Me.BarValueLabel.Name = "BarValueLabel"
        Me.BarValueLabel.Size = New System.Drawing.Size(100, 23)
        Me.BarValueLabel.TabIndex = 55
        Me.BarValueLabel.Text = "Label1"
        '
        'DictionaryToolStripMenuItem
        '
        Me.DictionaryToolStripMenuItem.AutoSize = false
        Me.DictionaryToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.DictionaryToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.DictionaryToolStripMenuItem.Image = CType(resources.GetObject("DictionaryToolStripMenuItem.Image"),System.Drawing.Image)
        Me.DictionaryToolStripMenuItem.Name = "DictionaryToolStripMenuItem"
        Me.DictionaryToolStripMenuItem.Size = New System.Drawing.Size(127, 26)
        Me.DictionaryToolStripMenuItem.Text = "词典"
        '
        'ZoomInButton
        '
        Me.ZoomInButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer))
        Me.ZoomInButton.FlatAppearance.BorderSize = 0
        Me.ZoomInButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ZoomInButton.Image = CType(resources.GetObject("ZoomInButton.Image"),System.Drawing.Image)
        Me.ZoomInButton.Location = New System.Drawing.Point(968, 4)
        Me.ZoomInButton.Name = "ZoomInButton"
        Me.ZoomInButton.Size = New System.Drawing.Size(30, 30)
        Me.ZoomInButton.TabIndex = 34
        Me.ZoomInButton.UseVisualStyleBackColor = false
        '
        'ZoomOutButton
        '
        Me.ZoomOutButton.FlatAppearance.BorderSize = 0
        Me.ZoomOutButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.ZoomOutButton.Image = CType(resources.GetObject("ZoomOutButton.Image"),System.Drawing.Image)
        Me.ZoomOutButton.Location = New System.Drawing.Point(938, 4)
        Me.ZoomOutButton.Name = "ZoomOutButton"
        Me.ZoomOutButton.Size = New System.Drawing.Size(30, 30)
        Me.ZoomOutButton.TabIndex = 33
        Me.ZoomOutButton.UseVisualStyleBackColor = true
        '
        'LogoPicture
        '
        Me.LogoPicture.Image = CType(resources.GetObject("LogoPicture.Image"),System.Drawing.Image)
        Me.LogoPicture.Location = New System.Drawing.Point(20, 24)
        Me.LogoPicture.Name = "LogoPicture"
        Me.LogoPicture.Size = New System.Drawing.Size(40, 40)
        Me.LogoPicture.TabIndex = 39
        Me.LogoPicture.TabStop = false
        '
        'PrevBtn
        '
        Me.PrevBtn.BackColor = System.Drawing.Color.Transparent
        Me.PrevBtn.Image = CType(resources.GetObject("PrevBtn.Image"),System.Drawing.Image)
        Me.PrevBtn.Location = New System.Drawing.Point(80, 125)
        Me.PrevBtn.Name = "PrevBtn"
        Me.PrevBtn.Size = New System.Drawing.Size(40, 40)
        Me.PrevBtn.TabIndex = 46
        '
        'NextBtn
        '
        Me.NextBtn.BackColor = System.Drawing.Color.Transparent
        Me.NextBtn.Image = CType(resources.GetObject("NextBtn.Image"),System.Drawing.Image)
        Me.NextBtn.Location = New System.Drawing.Point(80, 165)
        Me.NextBtn.Name = "NextBtn"
        Me.NextBtn.Size = New System.Drawing.Size(40, 40)
        Me.NextBtn.TabIndex = 45
        '
        'ChapterBtn
        '
        Me.ChapterBtn.BackColor = System.Drawing.Color.Transparent
        Me.ChapterBtn.Image = CType(resources.GetObject("ChapterBtn.Image"),System.Drawing.Image)
        Me.ChapterBtn.Location = New System.Drawing.Point(80, 44)
        Me.ChapterBtn.Name = "ChapterBtn"
        Me.ChapterBtn.Size = New System.Drawing.Size(40, 80)
        Me.ChapterBtn.TabIndex = 44
        '
        'ZoomInBtn
        '
        Me.ZoomInBtn.BackColor = System.Drawing.Color.Transparent
        Me.ZoomInBtn.Image = CType(resources.GetObject("ZoomInBtn.Image"),System.Drawing.Image)
        Me.ZoomInBtn.Location = New System.Drawing.Point(80, 206)
        Me.ZoomInBtn.Name = "ZoomInBtn"
        Me.ZoomInBtn.Size = New System.Drawing.Size(40, 40)
        Me.ZoomInBtn.TabIndex = 43
        '
        'ZoomOutBtn
        '
        Me.ZoomOutBtn.BackColor = System.Drawing.Color.Transparent
        Me.ZoomOutBtn.Enabled = false
        Me.ZoomOutBtn.Image = CType(resources.GetObject("ZoomOutBtn.Image"),System.Drawing.Image)
        Me.ZoomOutBtn.Location = New System.Drawing.Point(80, 246)
        Me.ZoomOutBtn.Name = "ZoomOutBtn"
        Me.ZoomOutBtn.Size = New System.Drawing.Size(40, 40)
        Me.ZoomOutBtn.TabIndex = 42
        '
        'NoteListBtn
        '
        Me.NoteListBtn.BackColor = System.Drawing.Color.Transparent
        Me.NoteListBtn.Image = CType(resources.GetObject("NoteListBtn.Image"),System.Drawing.Image)
        Me.NoteListBtn.Location = New System.Drawing.Point(892, 44)
        Me.NoteListBtn.Name = "NoteListBtn"
        Me.NoteListBtn.Size = New System.Drawing.Size(40, 40)
        Me.NoteListBtn.TabIndex = 41
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer))
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(152, 6)
        '
        'ResourcesBtn
        '
        Me.ResourcesBtn.BackColor = System.Drawing.Color.Transparent
        Me.ResourcesBtn.Image = CType(resources.GetObject("ResourcesBtn.Image"),System.Drawing.Image)
        Me.ResourcesBtn.Location = New System.Drawing.Point(892, 85)
        Me.ResourcesBtn.Name = "ResourcesBtn"
        Me.ResourcesBtn.Size = New System.Drawing.Size(40, 40)
        Me.ResourcesBtn.TabIndex = 40
        '
        'NoteSyncTimer
        '
        Me.NoteSyncTimer.Enabled = true
        Me.NoteSyncTimer.Interval = 300000
        '
        'ContentBrowserContextMenuStrip
        '
        Me.ContentBrowserContextMenuStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer))
        Me.ContentBrowserContextMenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.HighlightToolStripMenuItem, Me.ToolStripSeparator1, Me.ExtendHighlightToolStripMenuItem, Me.ToolStripSeparator2, Me.NoteToolStripMenuItem, Me.ToolStripSeparator3, Me.BaikeToolStripMenuItem, Me.ToolStripSeparator4, Me.DictionaryToolStripMenuItem, Me.ToolStripSeparator5, Me.CopyToolStripMenuItem, Me.DeleteToolStripMenuItem, Me.MergeToolStripMenuItem, Me.ChangeColorToolStripMenu, Me.ReciteDToolStripMenuItem})
        Me.ContentBrowserContextMenuStrip.Name = "ContextMenuStrip"
        Me.ContentBrowserContextMenuStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.ContentBrowserContextMenuStrip.Size = New System.Drawing.Size(156, 288)
        '
        'HighlightToolStripMenuItem
        '
        Me.HighlightToolStripMenuItem.AutoSize = false
        Me.HighlightToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.HighlightToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.HighlightToolStripMenuItem.Image = CType(resources.GetObject("HighlightToolStripMenuItem.Image"),System.Drawing.Image)
        Me.HighlightToolStripMenuItem.Name = "HighlightToolStripMenuItem"
        Me.HighlightToolStripMenuItem.Size = New System.Drawing.Size(127, 26)
        Me.HighlightToolStripMenuItem.Text = "高亮"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer))
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(152, 6)
        '
        'ExtendHighlightToolStripMenuItem
        '
        Me.ExtendHighlightToolStripMenuItem.AutoSize = false
        Me.ExtendHighlightToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ExtendHighlightToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.ExtendHighlightToolStripMenuItem.Image = CType(resources.GetObject("ExtendHighlightToolStripMenuItem.Image"),System.Drawing.Image)
        Me.ExtendHighlightToolStripMenuItem.Name = "ExtendHighlightToolStripMenuItem"
        Me.ExtendHighlightToolStripMenuItem.Size = New System.Drawing.Size(127, 26)
        Me.ExtendHighlightToolStripMenuItem.Text = "扩展高亮"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer))
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(152, 6)
        '
        'NoteToolStripMenuItem
        '
        Me.NoteToolStripMenuItem.AutoSize = false
        Me.NoteToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.NoteToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.NoteToolStripMenuItem.Image = CType(resources.GetObject("NoteToolStripMenuItem.Image"),System.Drawing.Image)
        Me.NoteToolStripMenuItem.Name = "NoteToolStripMenuItem"
        Me.NoteToolStripMenuItem.Size = New System.Drawing.Size(127, 26)
        Me.NoteToolStripMenuItem.Text = "笔记"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer), CType(CType(100,Byte),Integer))
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(152, 6)
        '
        'BaikeToolStripMenuItem
        '
        Me.BaikeToolStripMenuItem.AutoSize = false
        Me.BaikeToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.BaikeToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.BaikeToolStripMenuItem.Image = CType(resources.GetObject("BaikeToolStripMenuItem.Image"),System.Drawing.Image)
        Me.BaikeToolStripMenuItem.Name = "BaikeToolStripMenuItem"
        Me.BaikeToolStripMenuItem.Size = New System.Drawing.Size(127, 26)
        Me.BaikeToolStripMenuItem.Text = "百科"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(152, 6)
        '
        'MergeToolStripMenuItem
        '
        Me.MergeToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.MergeToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.MergeToolStripMenuItem.Image = CType(resources.GetObject("MergeToolStripMenuItem.Image"),System.Drawing.Image)
        Me.MergeToolStripMenuItem.Name = "MergeToolStripMenuItem"
        Me.MergeToolStripMenuItem.Size = New System.Drawing.Size(155, 24)
        Me.MergeToolStripMenuItem.Text = "合并高亮"
        '
        'ChangeColorToolStripMenu
        '
        Me.ChangeColorToolStripMenu.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ChangeColorToolStripMenu.ForeColor = System.Drawing.Color.White
        Me.ChangeColorToolStripMenu.Image = Global.EvteLor.My.Resources.Resources.ReadIconAloud
        Me.ChangeColorToolStripMenu.Name = "ChangeColorToolStripMenu"
        Me.ChangeColorToolStripMenu.Size = New System.Drawing.Size(155, 24)
        Me.ChangeColorToolStripMenu.Text = "选色         ▶"
        '
        'ReciteDToolStripMenuItem
        '
        Me.ReciteDToolStripMenuItem.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.ReciteDToolStripMenuItem.ForeColor = System.Drawing.Color.White
        Me.ReciteDToolStripMenuItem.Image = Global.EvteLor.My.Resources.Resources.ReadIconAloud
        Me.ReciteDToolStripMenuItem.Name = "ReciteDToolStripMenuItem"
        Me.ReciteDToolStripMenuItem.Size = New System.Drawing.Size(155, 24)
        Me.ReciteDToolStripMenuItem.Text = "朗读"
        '
        'CloseButton
        '
        Me.CloseButton.Image = CType(resources.GetObject("CloseButton.Image"),System.Drawing.Image)
        Me.CloseButton.Location = New System.Drawing.Point(997, 4)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(30, 30)
        Me.CloseButton.TabIndex = 57
        '
        'ShadeDisplayPanel
        '
        Me.ShadeDisplayPanel.BackColor = System.Drawing.Color.Transparent
        Me.ShadeDisplayPanel.Location = New System.Drawing.Point(232, 121)
        Me.ShadeDisplayPanel.Name = "ShadeDisplayPanel"
        Me.ShadeDisplayPanel.Size = New System.Drawing.Size(50, 31)
        Me.ShadeDisplayPanel.TabIndex = 59
        '
        'SearchBtn
        '
        Me.SearchBtn.BackColor = System.Drawing.Color.Transparent
        Me.SearchBtn.Image = CType(resources.GetObject("SearchBtn.Image"),System.Drawing.Image)
        Me.SearchBtn.Location = New System.Drawing.Point(892, 126)
        Me.SearchBtn.Name = "SearchBtn"
        Me.SearchBtn.Size = New System.Drawing.Size(40, 40)
        Me.SearchBtn.TabIndex = 60
        '
        'ContentBrowser
        '
        Me.ContentBrowser.Location = New System.Drawing.Point(236, 44)
        Me.ContentBrowser.Size = New System.Drawing.Size(160, 54)
        Me.ContentBrowser.TabIndex = 62
        Me.ContentBrowser.ViewType = Awesomium.Core.WebViewType.Offscreen
        '
        'SubContentBrowser
        '
        Me.SubContentBrowser.Location = New System.Drawing.Point(82, 181)
        Me.SubContentBrowser.Size = New System.Drawing.Size(185, 62)
        Me.SubContentBrowser.TabIndex = 63
        Me.SubContentBrowser.ViewType = Awesomium.Core.WebViewType.Offscreen
        Me.SubContentBrowser.Visible = false
        '
        'NoteBrowser
        '
        Me.NoteBrowser.Location = New System.Drawing.Point(647, 67)
        Me.NoteBrowser.Size = New System.Drawing.Size(209, 69)
        Me.NoteBrowser.TabIndex = 64
        Me.NoteBrowser.ViewType = Awesomium.Core.WebViewType.Offscreen
        '
        'AudioNotePanel
        '
        Me.AudioNotePanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(241,Byte),Integer), CType(CType(236,Byte),Integer))
        Me.AudioNotePanel.Controls.Add(Me.AudioLongLabel)
        Me.AudioNotePanel.Controls.Add(Me.AudioTimerLabel)
        Me.AudioNotePanel.Controls.Add(Me.AudioNoteCloseLabel)
        Me.AudioNotePanel.Controls.Add(Me.AudioLabel)
        Me.AudioNotePanel.Controls.Add(Me.NoteTrackBar)
        Me.AudioNotePanel.Location = New System.Drawing.Point(52, 367)
        Me.AudioNotePanel.Name = "AudioNotePanel"
        Me.AudioNotePanel.Size = New System.Drawing.Size(365, 20)
        Me.AudioNotePanel.TabIndex = 66
        '
        'AudioLongLabel
        '
        Me.AudioLongLabel.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134,Byte))
        Me.AudioLongLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51,Byte),Integer), CType(CType(51,Byte),Integer), CType(CType(51,Byte),Integer))
        Me.AudioLongLabel.Location = New System.Drawing.Point(282, 0)
        Me.AudioLongLabel.Name = "AudioLongLabel"
        Me.AudioLongLabel.Size = New System.Drawing.Size(54, 20)
        Me.AudioLongLabel.TabIndex = 67
        Me.AudioLongLabel.Text = "00:00"
        '
        'AudioTimerLabel
        '
        Me.AudioTimerLabel.Font = New System.Drawing.Font("微软雅黑", 14!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134,Byte))
        Me.AudioTimerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51,Byte),Integer), CType(CType(51,Byte),Integer), CType(CType(51,Byte),Integer))
        Me.AudioTimerLabel.Location = New System.Drawing.Point(41, 0)
        Me.AudioTimerLabel.Name = "AudioTimerLabel"
        Me.AudioTimerLabel.Size = New System.Drawing.Size(45, 20)
        Me.AudioTimerLabel.TabIndex = 67
        Me.AudioTimerLabel.Text = "00:00"
        '
        'AudioNoteCloseLabel
        '
        Me.AudioNoteCloseLabel.Image = CType(resources.GetObject("AudioNoteCloseLabel.Image"),System.Drawing.Image)
        Me.AudioNoteCloseLabel.Location = New System.Drawing.Point(350, 4)
        Me.AudioNoteCloseLabel.Name = "AudioNoteCloseLabel"
        Me.AudioNoteCloseLabel.Size = New System.Drawing.Size(12, 12)
        Me.AudioNoteCloseLabel.TabIndex = 66
        '
        'AudioLabel
        '
        Me.AudioLabel.Image = CType(resources.GetObject("AudioLabel.Image"),System.Drawing.Image)
        Me.AudioLabel.Location = New System.Drawing.Point(0, 0)
        Me.AudioLabel.Name = "AudioLabel"
        Me.AudioLabel.Size = New System.Drawing.Size(18, 20)
        Me.AudioLabel.TabIndex = 66
        '
        'NoteAudioTimer
        '
        Me.NoteAudioTimer.Interval = 500
        '
        'MapSubContentBrowser
        '
        Me.MapSubContentBrowser.Location = New System.Drawing.Point(291, 238)
        Me.MapSubContentBrowser.Size = New System.Drawing.Size(185, 62)
        Me.MapSubContentBrowser.TabIndex = 63
        Me.MapSubContentBrowser.ViewType = Awesomium.Core.WebViewType.Offscreen
        Me.MapSubContentBrowser.Visible = false
        '
        'TimerRecord
        '
        Me.TimerRecord.Interval = 1000
        '
        'Panel_Menu
        '
        Me.Panel_Menu.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_Menu.Controls.Add(Me.Panel_OpenNote)
        Me.Panel_Menu.Controls.Add(Me.Panel_Line6)
        Me.Panel_Menu.Controls.Add(Me.Panel_Line5)
        Me.Panel_Menu.Controls.Add(Me.Panel_Line4)
        Me.Panel_Menu.Controls.Add(Me.Panel_Line3)
        Me.Panel_Menu.Controls.Add(Me.Panel_Line2)
        Me.Panel_Menu.Controls.Add(Me.Panel_Line1)
        Me.Panel_Menu.Controls.Add(Me.Panel_Read)
        Me.Panel_Menu.Controls.Add(Me.Panel_ChangeColor)
        Me.Panel_Menu.Controls.Add(Me.Panel_MergeLight)
        Me.Panel_Menu.Controls.Add(Me.Panel_Delect)
        Me.Panel_Menu.Controls.Add(Me.Panel_Copy)
        Me.Panel_Menu.Controls.Add(Me.Panel_Dictionary)
        Me.Panel_Menu.Controls.Add(Me.Panel_BaiDu)
        Me.Panel_Menu.Controls.Add(Me.Panel_MoreLight)
        Me.Panel_Menu.Controls.Add(Me.Panel_Light)
        Me.Panel_Menu.Controls.Add(Me.Panel_Note)
        Me.Panel_Menu.Location = New System.Drawing.Point(204, 169)
        Me.Panel_Menu.Name = "Panel_Menu"
        Me.Panel_Menu.Size = New System.Drawing.Size(119, 422)
        Me.Panel_Menu.TabIndex = 68
        Me.Panel_Menu.Visible = false
        '
        'Panel_OpenNote
        '
        Me.Panel_OpenNote.Location = New System.Drawing.Point(0, 263)
        Me.Panel_OpenNote.Name = "Panel_OpenNote"
        Me.Panel_OpenNote.Size = New System.Drawing.Size(102, 30)
        Me.Panel_OpenNote.TabIndex = 12
        Me.Panel_OpenNote.Visible = false
        '
        'Panel_Line6
        '
        Me.Panel_Line6.BackgroundImage = CType(resources.GetObject("Panel_Line6.BackgroundImage"),System.Drawing.Image)
        Me.Panel_Line6.Location = New System.Drawing.Point(10, 197)
        Me.Panel_Line6.Name = "Panel_Line6"
        Me.Panel_Line6.Size = New System.Drawing.Size(98, 3)
        Me.Panel_Line6.TabIndex = 11
        '
        'Panel_Line5
        '
        Me.Panel_Line5.BackgroundImage = CType(resources.GetObject("Panel_Line5.BackgroundImage"),System.Drawing.Image)
        Me.Panel_Line5.Location = New System.Drawing.Point(10, 164)
        Me.Panel_Line5.Name = "Panel_Line5"
        Me.Panel_Line5.Size = New System.Drawing.Size(98, 3)
        Me.Panel_Line5.TabIndex = 10
        '
        'Panel_Line4
        '
        Me.Panel_Line4.BackgroundImage = CType(resources.GetObject("Panel_Line4.BackgroundImage"),System.Drawing.Image)
        Me.Panel_Line4.Location = New System.Drawing.Point(10, 131)
        Me.Panel_Line4.Name = "Panel_Line4"
        Me.Panel_Line4.Size = New System.Drawing.Size(98, 3)
        Me.Panel_Line4.TabIndex = 8
        '
        'Panel_Line3
        '
        Me.Panel_Line3.BackgroundImage = CType(resources.GetObject("Panel_Line3.BackgroundImage"),System.Drawing.Image)
        Me.Panel_Line3.Location = New System.Drawing.Point(10, 98)
        Me.Panel_Line3.Name = "Panel_Line3"
        Me.Panel_Line3.Size = New System.Drawing.Size(98, 3)
        Me.Panel_Line3.TabIndex = 9
        '
        'Panel_Line2
        '
        Me.Panel_Line2.BackgroundImage = CType(resources.GetObject("Panel_Line2.BackgroundImage"),System.Drawing.Image)
        Me.Panel_Line2.Location = New System.Drawing.Point(10, 65)
        Me.Panel_Line2.Name = "Panel_Line2"
        Me.Panel_Line2.Size = New System.Drawing.Size(98, 3)
        Me.Panel_Line2.TabIndex = 8
        '
        'Panel_Line1
        '
        Me.Panel_Line1.BackgroundImage = CType(resources.GetObject("Panel_Line1.BackgroundImage"),System.Drawing.Image)
        Me.Panel_Line1.Location = New System.Drawing.Point(10, 32)
        Me.Panel_Line1.Name = "Panel_Line1"
        Me.Panel_Line1.Size = New System.Drawing.Size(98, 3)
        Me.Panel_Line1.TabIndex = 7
        '
        'Panel_Read
        '
        Me.Panel_Read.Controls.Add(Me.PictureBox_Read)
        Me.Panel_Read.Controls.Add(Me.Label_Read)
        Me.Panel_Read.Location = New System.Drawing.Point(0, 389)
        Me.Panel_Read.Name = "Panel_Read"
        Me.Panel_Read.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Read.TabIndex = 6
        '
        'PictureBox_Read
        '
        Me.PictureBox_Read.Image = Global.EvteLor.My.Resources.Resources.ReadIconAloud
        Me.PictureBox_Read.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_Read.Name = "PictureBox_Read"
        Me.PictureBox_Read.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_Read.TabIndex = 70
        Me.PictureBox_Read.TabStop = false
        '
        'Label_Read
        '
        Me.Label_Read.AutoSize = true
        Me.Label_Read.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_Read.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_Read.Location = New System.Drawing.Point(41, 4)
        Me.Label_Read.Name = "Label_Read"
        Me.Label_Read.Size = New System.Drawing.Size(35, 19)
        Me.Label_Read.TabIndex = 0
        Me.Label_Read.Text = "朗读"
        '
        'Panel_ChangeColor
        '
        Me.Panel_ChangeColor.Controls.Add(Me.PictureBox_ChangeColor)
        Me.Panel_ChangeColor.Controls.Add(Me.Label_ChangeColor)
        Me.Panel_ChangeColor.Location = New System.Drawing.Point(0, 352)
        Me.Panel_ChangeColor.Name = "Panel_ChangeColor"
        Me.Panel_ChangeColor.Size = New System.Drawing.Size(119, 30)
        Me.Panel_ChangeColor.TabIndex = 6
        '
        'PictureBox_ChangeColor
        '
        Me.PictureBox_ChangeColor.Image = CType(resources.GetObject("PictureBox_ChangeColor.Image"),System.Drawing.Image)
        Me.PictureBox_ChangeColor.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_ChangeColor.Name = "PictureBox_ChangeColor"
        Me.PictureBox_ChangeColor.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_ChangeColor.TabIndex = 70
        Me.PictureBox_ChangeColor.TabStop = false
        '
        'Label_ChangeColor
        '
        Me.Label_ChangeColor.AutoSize = true
        Me.Label_ChangeColor.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_ChangeColor.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_ChangeColor.Location = New System.Drawing.Point(41, 4)
        Me.Label_ChangeColor.Name = "Label_ChangeColor"
        Me.Label_ChangeColor.Size = New System.Drawing.Size(66, 19)
        Me.Label_ChangeColor.TabIndex = 0
        Me.Label_ChangeColor.Text = "选色    ▶"
        '
        'Panel_MergeLight
        '
        Me.Panel_MergeLight.Controls.Add(Me.PictureBox_MergeLight)
        Me.Panel_MergeLight.Controls.Add(Me.Label_MergeLight)
        Me.Panel_MergeLight.Location = New System.Drawing.Point(0, 312)
        Me.Panel_MergeLight.Name = "Panel_MergeLight"
        Me.Panel_MergeLight.Size = New System.Drawing.Size(119, 30)
        Me.Panel_MergeLight.TabIndex = 6
        '
        'PictureBox_MergeLight
        '
        Me.PictureBox_MergeLight.Image = CType(resources.GetObject("PictureBox_MergeLight.Image"),System.Drawing.Image)
        Me.PictureBox_MergeLight.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_MergeLight.Name = "PictureBox_MergeLight"
        Me.PictureBox_MergeLight.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_MergeLight.TabIndex = 70
        Me.PictureBox_MergeLight.TabStop = false
        '
        'Label_MergeLight
        '
        Me.Label_MergeLight.AutoSize = true
        Me.Label_MergeLight.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_MergeLight.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_MergeLight.Location = New System.Drawing.Point(41, 4)
        Me.Label_MergeLight.Name = "Label_MergeLight"
        Me.Label_MergeLight.Size = New System.Drawing.Size(61, 19)
        Me.Label_MergeLight.TabIndex = 0
        Me.Label_MergeLight.Text = "合并高亮"
        '
        'Panel_Delect
        '
        Me.Panel_Delect.Controls.Add(Me.PictureBox_Delete)
        Me.Panel_Delect.Controls.Add(Me.Label_Delete)
        Me.Panel_Delect.Location = New System.Drawing.Point(0, 200)
        Me.Panel_Delect.Name = "Panel_Delect"
        Me.Panel_Delect.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Delect.TabIndex = 6
        '
        'PictureBox_Delete
        '
        Me.PictureBox_Delete.Image = CType(resources.GetObject("PictureBox_Delete.Image"),System.Drawing.Image)
        Me.PictureBox_Delete.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_Delete.Name = "PictureBox_Delete"
        Me.PictureBox_Delete.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_Delete.TabIndex = 70
        Me.PictureBox_Delete.TabStop = false
        '
        'Label_Delete
        '
        Me.Label_Delete.AutoSize = true
        Me.Label_Delete.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_Delete.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_Delete.Location = New System.Drawing.Point(41, 4)
        Me.Label_Delete.Name = "Label_Delete"
        Me.Label_Delete.Size = New System.Drawing.Size(35, 19)
        Me.Label_Delete.TabIndex = 0
        Me.Label_Delete.Text = "删除"
        '
        'Panel_Copy
        '
        Me.Panel_Copy.Controls.Add(Me.PictureBox_Copy)
        Me.Panel_Copy.Controls.Add(Me.Label_Copy)
        Me.Panel_Copy.Location = New System.Drawing.Point(0, 167)
        Me.Panel_Copy.Name = "Panel_Copy"
        Me.Panel_Copy.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Copy.TabIndex = 5
        '
        'PictureBox_Copy
        '
        Me.PictureBox_Copy.Image = CType(resources.GetObject("PictureBox_Copy.Image"),System.Drawing.Image)
        Me.PictureBox_Copy.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_Copy.Name = "PictureBox_Copy"
        Me.PictureBox_Copy.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_Copy.TabIndex = 70
        Me.PictureBox_Copy.TabStop = false
        '
        'Label_Copy
        '
        Me.Label_Copy.AutoSize = true
        Me.Label_Copy.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_Copy.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_Copy.Location = New System.Drawing.Point(41, 4)
        Me.Label_Copy.Name = "Label_Copy"
        Me.Label_Copy.Size = New System.Drawing.Size(35, 19)
        Me.Label_Copy.TabIndex = 0
        Me.Label_Copy.Text = "复制"
        '
        'Panel_Dictionary
        '
        Me.Panel_Dictionary.Controls.Add(Me.PictureBox_DIctionary)
        Me.Panel_Dictionary.Controls.Add(Me.Label_Dictionary)
        Me.Panel_Dictionary.Location = New System.Drawing.Point(0, 134)
        Me.Panel_Dictionary.Name = "Panel_Dictionary"
        Me.Panel_Dictionary.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Dictionary.TabIndex = 5
        '
        'PictureBox_DIctionary
        '
        Me.PictureBox_DIctionary.Image = CType(resources.GetObject("PictureBox_DIctionary.Image"),System.Drawing.Image)
        Me.PictureBox_DIctionary.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_DIctionary.Name = "PictureBox_DIctionary"
        Me.PictureBox_DIctionary.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_DIctionary.TabIndex = 70
        Me.PictureBox_DIctionary.TabStop = false
        '
        'Label_Dictionary
        '
        Me.Label_Dictionary.AutoSize = true
        Me.Label_Dictionary.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_Dictionary.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_Dictionary.Location = New System.Drawing.Point(41, 4)
        Me.Label_Dictionary.Name = "Label_Dictionary"
        Me.Label_Dictionary.Size = New System.Drawing.Size(35, 19)
        Me.Label_Dictionary.TabIndex = 0
        Me.Label_Dictionary.Text = "词典"
        '
        'Panel_BaiDu
        '
        Me.Panel_BaiDu.Controls.Add(Me.PictureBox_BaiKe)
        Me.Panel_BaiDu.Controls.Add(Me.Label_BaiDu)
        Me.Panel_BaiDu.Location = New System.Drawing.Point(0, 101)
        Me.Panel_BaiDu.Name = "Panel_BaiDu"
        Me.Panel_BaiDu.Size = New System.Drawing.Size(119, 30)
        Me.Panel_BaiDu.TabIndex = 4
        '
        'PictureBox_BaiKe
        '
        Me.PictureBox_BaiKe.Image = CType(resources.GetObject("PictureBox_BaiKe.Image"),System.Drawing.Image)
        Me.PictureBox_BaiKe.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_BaiKe.Name = "PictureBox_BaiKe"
        Me.PictureBox_BaiKe.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_BaiKe.TabIndex = 70
        Me.PictureBox_BaiKe.TabStop = false
        '
        'Label_BaiDu
        '
        Me.Label_BaiDu.AutoSize = true
        Me.Label_BaiDu.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_BaiDu.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_BaiDu.Location = New System.Drawing.Point(41, 4)
        Me.Label_BaiDu.Name = "Label_BaiDu"
        Me.Label_BaiDu.Size = New System.Drawing.Size(35, 19)
        Me.Label_BaiDu.TabIndex = 0
        Me.Label_BaiDu.Text = "百科"
        '
        'Panel_MoreLight
        '
        Me.Panel_MoreLight.Controls.Add(Me.PictureBox_MoreLight)
        Me.Panel_MoreLight.Controls.Add(Me.Label_MoreLight)
        Me.Panel_MoreLight.Location = New System.Drawing.Point(0, 68)
        Me.Panel_MoreLight.Name = "Panel_MoreLight"
        Me.Panel_MoreLight.Size = New System.Drawing.Size(119, 30)
        Me.Panel_MoreLight.TabIndex = 3
        '
        'PictureBox_MoreLight
        '
        Me.PictureBox_MoreLight.Image = CType(resources.GetObject("PictureBox_MoreLight.Image"),System.Drawing.Image)
        Me.PictureBox_MoreLight.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_MoreLight.Name = "PictureBox_MoreLight"
        Me.PictureBox_MoreLight.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_MoreLight.TabIndex = 1
        Me.PictureBox_MoreLight.TabStop = false
        '
        'Label_MoreLight
        '
        Me.Label_MoreLight.AutoSize = true
        Me.Label_MoreLight.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_MoreLight.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_MoreLight.Location = New System.Drawing.Point(41, 4)
        Me.Label_MoreLight.Name = "Label_MoreLight"
        Me.Label_MoreLight.Size = New System.Drawing.Size(61, 19)
        Me.Label_MoreLight.TabIndex = 0
        Me.Label_MoreLight.Text = "扩展高亮"
        '
        'Panel_Light
        '
        Me.Panel_Light.Controls.Add(Me.PictureBox_Light)
        Me.Panel_Light.Controls.Add(Me.Label_Height)
        Me.Panel_Light.Location = New System.Drawing.Point(0, 35)
        Me.Panel_Light.Name = "Panel_Light"
        Me.Panel_Light.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Light.TabIndex = 2
        '
        'PictureBox_Light
        '
        Me.PictureBox_Light.Image = CType(resources.GetObject("PictureBox_Light.Image"),System.Drawing.Image)
        Me.PictureBox_Light.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_Light.Name = "PictureBox_Light"
        Me.PictureBox_Light.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_Light.TabIndex = 70
        Me.PictureBox_Light.TabStop = false
        '
        'Label_Height
        '
        Me.Label_Height.AutoSize = true
        Me.Label_Height.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_Height.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_Height.Location = New System.Drawing.Point(41, 4)
        Me.Label_Height.Name = "Label_Height"
        Me.Label_Height.Size = New System.Drawing.Size(35, 19)
        Me.Label_Height.TabIndex = 0
        Me.Label_Height.Text = "高亮"
        '
        'Panel_Note
        '
        Me.Panel_Note.Controls.Add(Me.PictureBox_Note)
        Me.Panel_Note.Controls.Add(Me.Label_Note)
        Me.Panel_Note.Location = New System.Drawing.Point(0, 2)
        Me.Panel_Note.Name = "Panel_Note"
        Me.Panel_Note.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Note.TabIndex = 1
        '
        'PictureBox_Note
        '
        Me.PictureBox_Note.Image = CType(resources.GetObject("PictureBox_Note.Image"),System.Drawing.Image)
        Me.PictureBox_Note.Location = New System.Drawing.Point(10, 5)
        Me.PictureBox_Note.Name = "PictureBox_Note"
        Me.PictureBox_Note.Size = New System.Drawing.Size(21, 19)
        Me.PictureBox_Note.TabIndex = 12
        Me.PictureBox_Note.TabStop = false
        '
        'Label_Note
        '
        Me.Label_Note.AutoSize = true
        Me.Label_Note.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Label_Note.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.Label_Note.Location = New System.Drawing.Point(41, 4)
        Me.Label_Note.Name = "Label_Note"
        Me.Label_Note.Size = New System.Drawing.Size(35, 19)
        Me.Label_Note.TabIndex = 0
        Me.Label_Note.Text = "笔记"
        '
        'Panel_MarkColor
        '
        Me.Panel_MarkColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer))
        Me.Panel_MarkColor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel_MarkColor.Controls.Add(Me.Panel_MarkColorLine1)
        Me.Panel_MarkColor.Controls.Add(Me.Panel_MarkColorLine2)
        Me.Panel_MarkColor.Controls.Add(Me.Panel_MarkColorLine3)
        Me.Panel_MarkColor.Controls.Add(Me.Panel_MarkColorLine4)
        Me.Panel_MarkColor.Controls.Add(Me.Panel_Porple)
        Me.Panel_MarkColor.Controls.Add(Me.Panel_Red)
        Me.Panel_MarkColor.Controls.Add(Me.Panel_Bule)
        Me.Panel_MarkColor.Controls.Add(Me.Panel_Green)
        Me.Panel_MarkColor.Controls.Add(Me.Panel_Yellow)
        Me.Panel_MarkColor.Location = New System.Drawing.Point(20, 423)
        Me.Panel_MarkColor.Name = "Panel_MarkColor"
        Me.Panel_MarkColor.Size = New System.Drawing.Size(119, 168)
        Me.Panel_MarkColor.TabIndex = 69
        Me.Panel_MarkColor.Visible = false
        '
        'Panel_MarkColorLine1
        '
        Me.Panel_MarkColorLine1.BackgroundImage = CType(resources.GetObject("Panel_MarkColorLine1.BackgroundImage"),System.Drawing.Image)
        Me.Panel_MarkColorLine1.Location = New System.Drawing.Point(10, 129)
        Me.Panel_MarkColorLine1.Name = "Panel_MarkColorLine1"
        Me.Panel_MarkColorLine1.Size = New System.Drawing.Size(98, 3)
        Me.Panel_MarkColorLine1.TabIndex = 20
        '
        'Panel_MarkColorLine2
        '
        Me.Panel_MarkColorLine2.BackgroundImage = CType(resources.GetObject("Panel_MarkColorLine2.BackgroundImage"),System.Drawing.Image)
        Me.Panel_MarkColorLine2.Location = New System.Drawing.Point(10, 96)
        Me.Panel_MarkColorLine2.Name = "Panel_MarkColorLine2"
        Me.Panel_MarkColorLine2.Size = New System.Drawing.Size(98, 3)
        Me.Panel_MarkColorLine2.TabIndex = 19
        '
        'Panel_MarkColorLine3
        '
        Me.Panel_MarkColorLine3.BackgroundImage = CType(resources.GetObject("Panel_MarkColorLine3.BackgroundImage"),System.Drawing.Image)
        Me.Panel_MarkColorLine3.Location = New System.Drawing.Point(10, 63)
        Me.Panel_MarkColorLine3.Name = "Panel_MarkColorLine3"
        Me.Panel_MarkColorLine3.Size = New System.Drawing.Size(98, 3)
        Me.Panel_MarkColorLine3.TabIndex = 17
        '
        'Panel_MarkColorLine4
        '
        Me.Panel_MarkColorLine4.BackgroundImage = CType(resources.GetObject("Panel_MarkColorLine4.BackgroundImage"),System.Drawing.Image)
        Me.Panel_MarkColorLine4.Location = New System.Drawing.Point(10, 30)
        Me.Panel_MarkColorLine4.Name = "Panel_MarkColorLine4"
        Me.Panel_MarkColorLine4.Size = New System.Drawing.Size(98, 3)
        Me.Panel_MarkColorLine4.TabIndex = 18
        '
        'Panel_Porple
        '
        Me.Panel_Porple.Controls.Add(Me.PictureBox_Purple)
        Me.Panel_Porple.Controls.Add(Me.Lab_MarkColorPurple)
        Me.Panel_Porple.Location = New System.Drawing.Point(0, 132)
        Me.Panel_Porple.Name = "Panel_Porple"
        Me.Panel_Porple.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Porple.TabIndex = 16
        '
        'PictureBox_Purple
        '
        Me.PictureBox_Purple.Image = CType(resources.GetObject("PictureBox_Purple.Image"),System.Drawing.Image)
        Me.PictureBox_Purple.Location = New System.Drawing.Point(22, 8)
        Me.PictureBox_Purple.Name = "PictureBox_Purple"
        Me.PictureBox_Purple.Size = New System.Drawing.Size(21, 15)
        Me.PictureBox_Purple.TabIndex = 70
        Me.PictureBox_Purple.TabStop = false
        '
        'Lab_MarkColorPurple
        '
        Me.Lab_MarkColorPurple.AutoSize = true
        Me.Lab_MarkColorPurple.BackColor = System.Drawing.Color.Transparent
        Me.Lab_MarkColorPurple.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Lab_MarkColorPurple.ForeColor = System.Drawing.Color.White
        Me.Lab_MarkColorPurple.Location = New System.Drawing.Point(49, 4)
        Me.Lab_MarkColorPurple.Name = "Lab_MarkColorPurple"
        Me.Lab_MarkColorPurple.Size = New System.Drawing.Size(35, 19)
        Me.Lab_MarkColorPurple.TabIndex = 25
        Me.Lab_MarkColorPurple.Text = "紫色"
        '
        'Panel_Red
        '
        Me.Panel_Red.Controls.Add(Me.PictureBox_Red)
        Me.Panel_Red.Controls.Add(Me.Lab_MarkColorPink)
        Me.Panel_Red.Location = New System.Drawing.Point(0, 99)
        Me.Panel_Red.Name = "Panel_Red"
        Me.Panel_Red.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Red.TabIndex = 14
        '
        'PictureBox_Red
        '
        Me.PictureBox_Red.Image = CType(resources.GetObject("PictureBox_Red.Image"),System.Drawing.Image)
        Me.PictureBox_Red.Location = New System.Drawing.Point(22, 8)
        Me.PictureBox_Red.Name = "PictureBox_Red"
        Me.PictureBox_Red.Size = New System.Drawing.Size(21, 15)
        Me.PictureBox_Red.TabIndex = 70
        Me.PictureBox_Red.TabStop = false
        '
        'Lab_MarkColorPink
        '
        Me.Lab_MarkColorPink.AutoSize = true
        Me.Lab_MarkColorPink.BackColor = System.Drawing.Color.Transparent
        Me.Lab_MarkColorPink.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Lab_MarkColorPink.ForeColor = System.Drawing.Color.White
        Me.Lab_MarkColorPink.Location = New System.Drawing.Point(49, 5)
        Me.Lab_MarkColorPink.Name = "Lab_MarkColorPink"
        Me.Lab_MarkColorPink.Size = New System.Drawing.Size(35, 19)
        Me.Lab_MarkColorPink.TabIndex = 24
        Me.Lab_MarkColorPink.Text = "红色"
        '
        'Panel_Bule
        '
        Me.Panel_Bule.Controls.Add(Me.PictureBox_Blue)
        Me.Panel_Bule.Controls.Add(Me.Lab_MarkColorBlue)
        Me.Panel_Bule.Location = New System.Drawing.Point(0, 66)
        Me.Panel_Bule.Name = "Panel_Bule"
        Me.Panel_Bule.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Bule.TabIndex = 15
        '
        'PictureBox_Blue
        '
        Me.PictureBox_Blue.Image = CType(resources.GetObject("PictureBox_Blue.Image"),System.Drawing.Image)
        Me.PictureBox_Blue.Location = New System.Drawing.Point(22, 8)
        Me.PictureBox_Blue.Name = "PictureBox_Blue"
        Me.PictureBox_Blue.Size = New System.Drawing.Size(21, 15)
        Me.PictureBox_Blue.TabIndex = 70
        Me.PictureBox_Blue.TabStop = false
        '
        'Lab_MarkColorBlue
        '
        Me.Lab_MarkColorBlue.AutoSize = true
        Me.Lab_MarkColorBlue.BackColor = System.Drawing.Color.Transparent
        Me.Lab_MarkColorBlue.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Lab_MarkColorBlue.ForeColor = System.Drawing.Color.White
        Me.Lab_MarkColorBlue.Location = New System.Drawing.Point(49, 6)
        Me.Lab_MarkColorBlue.Name = "Lab_MarkColorBlue"
        Me.Lab_MarkColorBlue.Size = New System.Drawing.Size(35, 19)
        Me.Lab_MarkColorBlue.TabIndex = 23
        Me.Lab_MarkColorBlue.Text = "蓝色"
        '
        'Panel_Green
        '
        Me.Panel_Green.Controls.Add(Me.PictureBox_Green)
        Me.Panel_Green.Controls.Add(Me.Lab_MarkColorGreen)
        Me.Panel_Green.Location = New System.Drawing.Point(0, 33)
        Me.Panel_Green.Name = "Panel_Green"
        Me.Panel_Green.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Green.TabIndex = 13
        '
        'PictureBox_Green
        '
        Me.PictureBox_Green.Image = CType(resources.GetObject("PictureBox_Green.Image"),System.Drawing.Image)
        Me.PictureBox_Green.Location = New System.Drawing.Point(22, 8)
        Me.PictureBox_Green.Name = "PictureBox_Green"
        Me.PictureBox_Green.Size = New System.Drawing.Size(21, 15)
        Me.PictureBox_Green.TabIndex = 70
        Me.PictureBox_Green.TabStop = false
        '
        'Lab_MarkColorGreen
        '
        Me.Lab_MarkColorGreen.AutoSize = true
        Me.Lab_MarkColorGreen.BackColor = System.Drawing.Color.Transparent
        Me.Lab_MarkColorGreen.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Lab_MarkColorGreen.ForeColor = System.Drawing.Color.White
        Me.Lab_MarkColorGreen.Location = New System.Drawing.Point(49, 5)
        Me.Lab_MarkColorGreen.Name = "Lab_MarkColorGreen"
        Me.Lab_MarkColorGreen.Size = New System.Drawing.Size(35, 19)
        Me.Lab_MarkColorGreen.TabIndex = 22
        Me.Lab_MarkColorGreen.Text = "绿色"
        '
        'Panel_Yellow
        '
        Me.Panel_Yellow.Controls.Add(Me.PictureBox_Yellow)
        Me.Panel_Yellow.Controls.Add(Me.Lab_MarkColorYellow)
        Me.Panel_Yellow.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Yellow.Name = "Panel_Yellow"
        Me.Panel_Yellow.Size = New System.Drawing.Size(119, 30)
        Me.Panel_Yellow.TabIndex = 12
        '
        'PictureBox_Yellow
        '
        Me.PictureBox_Yellow.Image = CType(resources.GetObject("PictureBox_Yellow.Image"),System.Drawing.Image)
        Me.PictureBox_Yellow.Location = New System.Drawing.Point(22, 8)
        Me.PictureBox_Yellow.Name = "PictureBox_Yellow"
        Me.PictureBox_Yellow.Size = New System.Drawing.Size(21, 15)
        Me.PictureBox_Yellow.TabIndex = 70
        Me.PictureBox_Yellow.TabStop = false
        '
        'Lab_MarkColorYellow
        '
        Me.Lab_MarkColorYellow.AutoSize = true
        Me.Lab_MarkColorYellow.BackColor = System.Drawing.Color.Transparent
        Me.Lab_MarkColorYellow.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134,Byte))
        Me.Lab_MarkColorYellow.ForeColor = System.Drawing.Color.White
        Me.Lab_MarkColorYellow.Location = New System.Drawing.Point(49, 5)
        Me.Lab_MarkColorYellow.Name = "Lab_MarkColorYellow"
        Me.Lab_MarkColorYellow.Size = New System.Drawing.Size(35, 19)
        Me.Lab_MarkColorYellow.TabIndex = 21
        Me.Lab_MarkColorYellow.Text = "黄色"
        '
        'DiscussBtn
        '
        Me.DiscussBtn.BackColor = System.Drawing.Color.Transparent
        Me.DiscussBtn.Image = Global.EvteLor.My.Resources.Resources.ReadDissBtn
        Me.DiscussBtn.Location = New System.Drawing.Point(892, 167)
        Me.DiscussBtn.Name = "DiscussBtn"
        Me.DiscussBtn.Size = New System.Drawing.Size(40, 40)
        Me.DiscussBtn.TabIndex = 71
        '
        'NoteTrackBar
        '
        Me.NoteTrackBar.LargeChange = 0
        Me.NoteTrackBar.Location = New System.Drawing.Point(90, 5)
        Me.NoteTrackBar.Maximum = 100
        Me.NoteTrackBar.Minimum = 0
        Me.NoteTrackBar.MinimumSize = New System.Drawing.Size(30, 4)
        Me.NoteTrackBar.Name = "NoteTrackBar"
        Me.NoteTrackBar.Size = New System.Drawing.Size(186, 10)
        Me.NoteTrackBar.SmallChange = 1
        Me.NoteTrackBar.TabIndex = 65
        Me.NoteTrackBar.Value = 0
        '
        'SearchScroll
        '
        Me.SearchScroll.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(241,Byte),Integer), CType(CType(232,Byte),Integer))
        Me.SearchScroll.ChannelColor = System.Drawing.Color.FromArgb(CType(CType(51,Byte),Integer), CType(CType(166,Byte),Integer), CType(CType(3,Byte),Integer))
        Me.SearchScroll.DownArrowImage = Nothing
        Me.SearchScroll.LargeChange = 10
        Me.SearchScroll.Location = New System.Drawing.Point(536, 96)
        Me.SearchScroll.Maximum = 100
        Me.SearchScroll.Minimum = 0
        Me.SearchScroll.MinimumSize = New System.Drawing.Size(14, 56)
        Me.SearchScroll.Name = "SearchScroll"
        Me.SearchScroll.Size = New System.Drawing.Size(17, 150)
        Me.SearchScroll.SmallChange = 1
        Me.SearchScroll.TabIndex = 61
        Me.SearchScroll.ThumbBottomImage = CType(resources.GetObject("SearchScroll.ThumbBottomImage"),System.Drawing.Image)
        Me.SearchScroll.ThumbBottomSpanImage = CType(resources.GetObject("SearchScroll.ThumbBottomSpanImage"),System.Drawing.Image)
        Me.SearchScroll.ThumbMiddleImage = CType(resources.GetObject("SearchScroll.ThumbMiddleImage"),System.Drawing.Image)
        Me.SearchScroll.ThumbTopImage = CType(resources.GetObject("SearchScroll.ThumbTopImage"),System.Drawing.Image)
        Me.SearchScroll.ThumbTopSpanImage = CType(resources.GetObject("SearchScroll.ThumbTopSpanImage"),System.Drawing.Image)
        Me.SearchScroll.Value = 0
        '
        'ResourceFocusPanel
        '
        Me.ResourceFocusPanel.Controls.Add(Me.ResourcesContentBrowser)
        Me.ResourceFocusPanel.Location = New System.Drawing.Point(623, 157)
        Me.ResourceFocusPanel.Name = "ResourceFocusPanel"
        Me.ResourceFocusPanel.Size = New System.Drawing.Size(218, 100)
        Me.ResourceFocusPanel.TabIndex = 56
        '
        'ResourcesContentBrowser
        '
        Me.ResourcesContentBrowser.Location = New System.Drawing.Point(13, 26)
        Me.ResourcesContentBrowser.Size = New System.Drawing.Size(191, 40)
        Me.ResourcesContentBrowser.TabIndex = 64
        Me.ResourcesContentBrowser.ViewType = Awesomium.Core.WebViewType.Offscreen
        Me.ResourcesContentBrowser.Visible = false
        '
        'trackBar
        '
        Me.trackBar.LargeChange = 0
        Me.trackBar.Location = New System.Drawing.Point(476, 81)
        Me.trackBar.Maximum = 100
        Me.trackBar.Minimum = 0
        Me.trackBar.MinimumSize = New System.Drawing.Size(30, 10)
        Me.trackBar.Name = "trackBar"
        Me.trackBar.Size = New System.Drawing.Size(150, 10)
        Me.trackBar.SmallChange = 1
        Me.trackBar.TabIndex = 37
        Me.trackBar.Value = 0
        '
        'NoteListScroll
        '
        Me.NoteListScroll.BackColor = System.Drawing.Color.White
        Me.NoteListScroll.ChannelColor = System.Drawing.Color.FromArgb(CType(CType(51,Byte),Integer), CType(CType(166,Byte),Integer), CType(CType(3,Byte),Integer))
        Me.NoteListScroll.DownArrowImage = Nothing
        Me.NoteListScroll.LargeChange = 10
        Me.NoteListScroll.Location = New System.Drawing.Point(422, 96)
        Me.NoteListScroll.Maximum = 100
        Me.NoteListScroll.Minimum = 0
        Me.NoteListScroll.MinimumSize = New System.Drawing.Size(14, 56)
        Me.NoteListScroll.Name = "NoteListScroll"
        Me.NoteListScroll.Size = New System.Drawing.Size(17, 150)
        Me.NoteListScroll.SmallChange = 1
        Me.NoteListScroll.TabIndex = 36
        Me.NoteListScroll.ThumbBottomImage = CType(resources.GetObject("NoteListScroll.ThumbBottomImage"),System.Drawing.Image)
        Me.NoteListScroll.ThumbBottomSpanImage = CType(resources.GetObject("NoteListScroll.ThumbBottomSpanImage"),System.Drawing.Image)
        Me.NoteListScroll.ThumbMiddleImage = CType(resources.GetObject("NoteListScroll.ThumbMiddleImage"),System.Drawing.Image)
        Me.NoteListScroll.ThumbTopImage = CType(resources.GetObject("NoteListScroll.ThumbTopImage"),System.Drawing.Image)
        Me.NoteListScroll.ThumbTopSpanImage = CType(resources.GetObject("NoteListScroll.ThumbTopSpanImage"),System.Drawing.Image)
        Me.NoteListScroll.Value = 0
        '
        'chapterScroll
        '
        Me.chapterScroll.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(241,Byte),Integer), CType(CType(232,Byte),Integer))
        Me.chapterScroll.ChannelColor = System.Drawing.Color.FromArgb(CType(CType(51,Byte),Integer), CType(CType(166,Byte),Integer), CType(CType(3,Byte),Integer))
        Me.chapterScroll.DownArrowImage = Nothing
        Me.chapterScroll.LargeChange = 10
        Me.chapterScroll.Location = New System.Drawing.Point(469, 96)
        Me.chapterScroll.Maximum = 100
        Me.chapterScroll.Minimum = 0
        Me.chapterScroll.MinimumSize = New System.Drawing.Size(14, 56)
        Me.chapterScroll.Name = "chapterScroll"
        Me.chapterScroll.Size = New System.Drawing.Size(17, 150)
        Me.chapterScroll.SmallChange = 1
        Me.chapterScroll.TabIndex = 35
        Me.chapterScroll.ThumbBottomImage = CType(resources.GetObject("chapterScroll.ThumbBottomImage"),System.Drawing.Image)
        Me.chapterScroll.ThumbBottomSpanImage = CType(resources.GetObject("chapterScroll.ThumbBottomSpanImage"),System.Drawing.Image)
        Me.chapterScroll.ThumbMiddleImage = CType(resources.GetObject("chapterScroll.ThumbMiddleImage"),System.Drawing.Image)
        Me.chapterScroll.ThumbTopImage = CType(resources.GetObject("chapterScroll.ThumbTopImage"),System.Drawing.Image)
        Me.chapterScroll.ThumbTopSpanImage = CType(resources.GetObject("chapterScroll.ThumbTopSpanImage"),System.Drawing.Image)
        Me.chapterScroll.Value = 0
        '
        'NoteScroll
        '
        Me.NoteScroll.BackColor = System.Drawing.Color.FromArgb(CType(CType(244,Byte),Integer), CType(CType(241,Byte),Integer), CType(CType(232,Byte),Integer))
        Me.NoteScroll.ChannelColor = System.Drawing.Color.FromArgb(CType(CType(51,Byte),Integer), CType(CType(166,Byte),Integer), CType(CType(3,Byte),Integer))
        Me.NoteScroll.DownArrowImage = Nothing
        Me.NoteScroll.LargeChange = 10
        Me.NoteScroll.Location = New System.Drawing.Point(504, 95)
        Me.NoteScroll.Maximum = 100
        Me.NoteScroll.Minimum = 0
        Me.NoteScroll.MinimumSize = New System.Drawing.Size(14, 56)
        Me.NoteScroll.Name = "NoteScroll"
        Me.NoteScroll.Size = New System.Drawing.Size(17, 150)
        Me.NoteScroll.SmallChange = 1
        Me.NoteScroll.TabIndex = 35
        Me.NoteScroll.ThumbBottomImage = CType(resources.GetObject("NoteScroll.ThumbBottomImage"),System.Drawing.Image)
        Me.NoteScroll.ThumbBottomSpanImage = CType(resources.GetObject("NoteScroll.ThumbBottomSpanImage"),System.Drawing.Image)
        Me.NoteScroll.ThumbMiddleImage = CType(resources.GetObject("NoteScroll.ThumbMiddleImage"),System.Drawing.Image)
        Me.NoteScroll.ThumbTopImage = CType(resources.GetObject("NoteScroll.ThumbTopImage"),System.Drawing.Image)
        Me.NoteScroll.ThumbTopSpanImage = CType(resources.GetObject("NoteScroll.ThumbTopSpanImage"),System.Drawing.Image)
        Me.NoteScroll.Value = 0
        '
        'ReadForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 12!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer))
        Me.ClientSize = New System.Drawing.Size(1028, 637)
        Me.Controls.Add(Me.DiscussBtn)
        Me.Controls.Add(Me.Panel_MarkColor)
        Me.Controls.Add(Me.Panel_Menu)
        Me.Controls.Add(Me.AudioNotePanel)
        Me.Controls.Add(Me.SearchScroll)
        Me.Controls.Add(Me.SearchBtn)
        Me.Controls.Add(Me.PrevBtn)
        Me.Controls.Add(Me.NextBtn)
        Me.Controls.Add(Me.ZoomOutBtn)
        Me.Controls.Add(Me.ZoomInBtn)
        Me.Controls.Add(Me.ChapterBtn)
        Me.Controls.Add(Me.ShadeDisplayPanel)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ResourceFocusPanel)
        Me.Controls.Add(Me.BookmarkButton)
        Me.Controls.Add(Me.RecordPanel)
        Me.Controls.Add(Me.MediaCloseButton)
        Me.Controls.Add(Me.HeaderPanel)
        Me.Controls.Add(Me.ListPicPanel)
        Me.Controls.Add(Me.BarValueLabel)
        Me.Controls.Add(Me.trackBar)
        Me.Controls.Add(Me.NoteListScroll)
        Me.Controls.Add(Me.chapterScroll)
        Me.Controls.Add(Me.NoteScroll)
        Me.Controls.Add(Me.ZoomInButton)
        Me.Controls.Add(Me.ZoomOutButton)
        Me.Controls.Add(Me.LogoPicture)
        Me.Controls.Add(Me.NoteListBtn)
        Me.Controls.Add(Me.ResourcesBtn)
        Me.Controls.Add(Me.ContentBrowser)
        Me.Controls.Add(Me.SubContentBrowser)
        Me.Controls.Add(Me.MapSubContentBrowser)
        Me.Controls.Add(Me.NoteBrowser)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "ReadForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.RecordPanel.ResumeLayout(false)
        Me.RecordPanel.PerformLayout
        Me.HeaderPanel.ResumeLayout(false)
        Me.ListPicPanel.ResumeLayout(false)
        CType(Me.LogoPicture,System.ComponentModel.ISupportInitialize).EndInit
        Me.ContentBrowserContextMenuStrip.ResumeLayout(false)
        Me.AudioNotePanel.ResumeLayout(false)
        Me.Panel_Menu.ResumeLayout(false)
        Me.Panel_Read.ResumeLayout(false)
        Me.Panel_Read.PerformLayout
        CType(Me.PictureBox_Read,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_ChangeColor.ResumeLayout(false)
        Me.Panel_ChangeColor.PerformLayout
        CType(Me.PictureBox_ChangeColor,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_MergeLight.ResumeLayout(false)
        Me.Panel_MergeLight.PerformLayout
        CType(Me.PictureBox_MergeLight,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Delect.ResumeLayout(false)
        Me.Panel_Delect.PerformLayout
        CType(Me.PictureBox_Delete,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Copy.ResumeLayout(false)
        Me.Panel_Copy.PerformLayout
        CType(Me.PictureBox_Copy,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Dictionary.ResumeLayout(false)
        Me.Panel_Dictionary.PerformLayout
        CType(Me.PictureBox_DIctionary,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_BaiDu.ResumeLayout(false)
        Me.Panel_BaiDu.PerformLayout
        CType(Me.PictureBox_BaiKe,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_MoreLight.ResumeLayout(false)
        Me.Panel_MoreLight.PerformLayout
        CType(Me.PictureBox_MoreLight,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Light.ResumeLayout(false)
        Me.Panel_Light.PerformLayout
        CType(Me.PictureBox_Light,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Note.ResumeLayout(false)
        Me.Panel_Note.PerformLayout
        CType(Me.PictureBox_Note,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_MarkColor.ResumeLayout(false)
        Me.Panel_Porple.ResumeLayout(false)
        Me.Panel_Porple.PerformLayout
        CType(Me.PictureBox_Purple,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Red.ResumeLayout(false)
        Me.Panel_Red.PerformLayout
        CType(Me.PictureBox_Red,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Bule.ResumeLayout(false)
        Me.Panel_Bule.PerformLayout
        CType(Me.PictureBox_Blue,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Green.ResumeLayout(false)
        Me.Panel_Green.PerformLayout
        CType(Me.PictureBox_Green,System.ComponentModel.ISupportInitialize).EndInit
        Me.Panel_Yellow.ResumeLayout(false)
        Me.Panel_Yellow.PerformLayout
        CType(Me.PictureBox_Yellow,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResourceFocusPanel.ResumeLayout(false)
        Me.ResumeLayout(false)

End Sub
End Class
