Partial Class MainFormBeautiful
    Inherits System.Windows.Forms.Form

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainFormBeautiful))
        Me.DeleteBookWorker = New System.ComponentModel.BackgroundWorker()
        Me.ListNotesWorker = New System.ComponentModel.BackgroundWorker()
        Me.MainToolStrip = New System.Windows.Forms.ToolStrip()
        Me.MyLocalButton = New System.Windows.Forms.ToolStripButton()
        Me.MyForumButton = New System.Windows.Forms.ToolStripButton()
        Me.MyClassButton = New System.Windows.Forms.ToolStripButton()
        Me.MySettingButton = New System.Windows.Forms.ToolStripButton()
        Me.MyShopButton = New System.Windows.Forms.ToolStripButton()
        Me.MyLogoutButton = New System.Windows.Forms.ToolStripButton()
        Me.Pan_Search = New System.Windows.Forms.Panel()
        Me.Pic_Search = New System.Windows.Forms.PictureBox()
        Me.RText_Search = New System.Windows.Forms.RichTextBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Pan_Setting = New System.Windows.Forms.Panel()
        Me.DiscussPanel = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.PicBoxBookCatalog = New System.Windows.Forms.PictureBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.LabBookName = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Lab_MyDiscussLine = New System.Windows.Forms.Label()
        Me.Lab_MyDiscuss = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Lab_AllDiscussLine = New System.Windows.Forms.Label()
        Me.Lab_AllDiscuss = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.LabelThird = New System.Windows.Forms.Label()
        Me.LabelSecond = New System.Windows.Forms.Label()
        Me.PictureBoxSecond = New System.Windows.Forms.PictureBox()
        Me.LabelFirst = New System.Windows.Forms.Label()
        Me.PictureBoxFirst = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lab_Balance = New System.Windows.Forms.Label()
        Me.Lab_Balances = New System.Windows.Forms.Label()
        Me.Lab_UserMoney = New System.Windows.Forms.Label()
        Me.Pict_change_password = New System.Windows.Forms.PictureBox()
        Me.Pict_account_set = New System.Windows.Forms.PictureBox()
        Me.Pict_account_relating = New System.Windows.Forms.PictureBox()
        Me.Pic_Detail = New System.Windows.Forms.PictureBox()
        Me.Pic_recharge = New System.Windows.Forms.PictureBox()
        Me.timmerUploadUserActivity = New System.Windows.Forms.Timer(Me.components)
        Me.UploadUserActivityWorker = New System.ComponentModel.BackgroundWorker()
        Me.BackgroundWorker_LoadBooks = New System.ComponentModel.BackgroundWorker()
        Me.RichTextBoxBookName = New System.Windows.Forms.RichTextBox()
        Me.MyDiscussBookCatalogPanel = New EvteLor.PanelNoScrollOnFocus()
        Me.MyDiscussLists = New EvteLor.MyDiscussList()
        Me.MyDiscussBookListPanel = New EvteLor.PanelNoScrollOnFocus()
        Me.MyDiscussBookLists = New EvteLor.MyDiscussBookList()
        Me.MainToolStrip.SuspendLayout()
        Me.Pan_Search.SuspendLayout()
        CType(Me.Pic_Search, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_Setting.SuspendLayout()
        Me.DiscussPanel.SuspendLayout()
        Me.Panel4.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        CType(Me.PicBoxBookCatalog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBoxSecond, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBoxFirst, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pict_change_password, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pict_account_set, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pict_account_relating, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_Detail, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic_recharge, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MyDiscussBookListPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainToolStrip
        '
        Me.MainToolStrip.AutoSize = False
        Me.MainToolStrip.BackgroundImage = CType(resources.GetObject("MainToolStrip.BackgroundImage"), System.Drawing.Image)
        Me.MainToolStrip.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.MainToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MyLocalButton, Me.MyForumButton, Me.MyClassButton, Me.MySettingButton, Me.MyShopButton, Me.MyLogoutButton})
        Me.MainToolStrip.Location = New System.Drawing.Point(0, 0)
        Me.MainToolStrip.Name = "MainToolStrip"
        Me.MainToolStrip.Size = New System.Drawing.Size(800, 100)
        Me.MainToolStrip.TabIndex = 19
        Me.MainToolStrip.Text = "ToolStrip1"
        '
        'MyLocalButton
        '
        Me.MyLocalButton.AutoSize = False
        Me.MyLocalButton.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.MyLocalButton.Image = My.Resources.Resources.mac_48
        Me.MyLocalButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MyLocalButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MyLocalButton.Name = "MyLocalButton"
        Me.MyLocalButton.Size = New System.Drawing.Size(100, 99)
        Me.MyLocalButton.Text = "书架"
        Me.MyLocalButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'MyForumButton
        '
        Me.MyForumButton.AutoSize = False
        Me.MyForumButton.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.MyForumButton.Image = My.Resources.Resources.Discussicon
        Me.MyForumButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MyForumButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MyForumButton.Name = "MyForumButton"
        Me.MyForumButton.Size = New System.Drawing.Size(100, 99)
        Me.MyForumButton.Text = "讨论区"
        Me.MyForumButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.MyForumButton.ToolTipText = "讨论区"
        '
        'MyClassButton
        '
        Me.MyClassButton.AutoSize = False
        Me.MyClassButton.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MyClassButton.Image = My.Resources.Resources.teach_class48
        Me.MyClassButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MyClassButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MyClassButton.Name = "MyClassButton"
        Me.MyClassButton.Size = New System.Drawing.Size(100, 99)
        Me.MyClassButton.Text = "云班课"
        Me.MyClassButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'MySettingButton
        '
        Me.MySettingButton.AutoSize = False
        Me.MySettingButton.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MySettingButton.Image = My.Resources.Resources.setting
        Me.MySettingButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MySettingButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MySettingButton.Name = "MySettingButton"
        Me.MySettingButton.Size = New System.Drawing.Size(100, 99)
        Me.MySettingButton.Text = "设置"
        Me.MySettingButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'MyShopButton
        '
        Me.MyShopButton.AutoSize = False
        Me.MyShopButton.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MyShopButton.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(113, Byte), Integer), CType(CType(109, Byte), Integer))
        Me.MyShopButton.Image = My.Resources.Resources.web_48
        Me.MyShopButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MyShopButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MyShopButton.Margin = New System.Windows.Forms.Padding(182, 1, 0, 2)
        Me.MyShopButton.Name = "MyShopButton"
        Me.MyShopButton.Size = New System.Drawing.Size(100, 99)
        Me.MyShopButton.Text = "在线书城"
        Me.MyShopButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        '
        'MyLogoutButton
        '
        Me.MyLogoutButton.AutoSize = False
        Me.MyLogoutButton.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Bold)
        Me.MyLogoutButton.ForeColor = System.Drawing.Color.Maroon
        Me.MyLogoutButton.Image = My.Resources.Resources.power_48
        Me.MyLogoutButton.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.MyLogoutButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.MyLogoutButton.Name = "MyLogoutButton"
        Me.MyLogoutButton.Size = New System.Drawing.Size(100, 99)
        Me.MyLogoutButton.Text = "退出登录"
        Me.MyLogoutButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.MyLogoutButton.ToolTipText = "退出登录"
        '
        'Pan_Search
        '
        Me.Pan_Search.BackgroundImage = My.Resources.Resources.pc_strip
        Me.Pan_Search.Controls.Add(Me.Pic_Search)
        Me.Pan_Search.Controls.Add(Me.RText_Search)
        Me.Pan_Search.Controls.Add(Me.PictureBox1)
        Me.Pan_Search.Location = New System.Drawing.Point(0, 99)
        Me.Pan_Search.Name = "Pan_Search"
        Me.Pan_Search.Size = New System.Drawing.Size(800, 50)
        Me.Pan_Search.TabIndex = 20
        '
        'Pic_Search
        '
        Me.Pic_Search.BackColor = System.Drawing.Color.Transparent
        Me.Pic_Search.Image = My.Resources.Resources.mainselect
        Me.Pic_Search.Location = New System.Drawing.Point(734, 13)
        Me.Pic_Search.Name = "Pic_Search"
        Me.Pic_Search.Size = New System.Drawing.Size(24, 24)
        Me.Pic_Search.TabIndex = 2
        Me.Pic_Search.TabStop = False
        '
        'RText_Search
        '
        Me.RText_Search.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(211, Byte), Integer))
        Me.RText_Search.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RText_Search.Font = New System.Drawing.Font("宋体", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RText_Search.ForeColor = System.Drawing.SystemColors.WindowFrame
        Me.RText_Search.Location = New System.Drawing.Point(522, 17)
        Me.RText_Search.Name = "RText_Search"
        Me.RText_Search.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RText_Search.Size = New System.Drawing.Size(204, 20)
        Me.RText_Search.TabIndex = 1
        Me.RText_Search.Text = ""
        Me.RText_Search.WordWrap = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(505, 11)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(271, 32)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'Pan_Setting
        '
        Me.Pan_Setting.Controls.Add(Me.DiscussPanel)
        Me.Pan_Setting.Controls.Add(Me.Lab_Balance)
        Me.Pan_Setting.Controls.Add(Me.Lab_Balances)
        Me.Pan_Setting.Controls.Add(Me.Lab_UserMoney)
        Me.Pan_Setting.Controls.Add(Me.Pict_change_password)
        Me.Pan_Setting.Controls.Add(Me.Pict_account_set)
        Me.Pan_Setting.Controls.Add(Me.Pict_account_relating)
        Me.Pan_Setting.Controls.Add(Me.Pic_Detail)
        Me.Pan_Setting.Controls.Add(Me.Pic_recharge)
        Me.Pan_Setting.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_Setting.Location = New System.Drawing.Point(0, 100)
        Me.Pan_Setting.Name = "Pan_Setting"
        Me.Pan_Setting.Size = New System.Drawing.Size(800, 715)
        Me.Pan_Setting.TabIndex = 21
        Me.Pan_Setting.Visible = False
        '
        'DiscussPanel
        '
        Me.DiscussPanel.Controls.Add(Me.Panel4)
        Me.DiscussPanel.Controls.Add(Me.Panel3)
        Me.DiscussPanel.Controls.Add(Me.Panel2)
        Me.DiscussPanel.Controls.Add(Me.Panel1)
        Me.DiscussPanel.Controls.Add(Me.MyDiscussBookListPanel)
        Me.DiscussPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiscussPanel.Location = New System.Drawing.Point(0, 0)
        Me.DiscussPanel.Name = "DiscussPanel"
        Me.DiscussPanel.Size = New System.Drawing.Size(800, 715)
        Me.DiscussPanel.TabIndex = 8
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Silver
        Me.Panel4.Controls.Add(Me.PictureBox2)
        Me.Panel4.Controls.Add(Me.MyDiscussBookCatalogPanel)
        Me.Panel4.Controls.Add(Me.MyDiscussLists)
        Me.Panel4.Location = New System.Drawing.Point(139, 116)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(661, 596)
        Me.Panel4.TabIndex = 5
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Image = My.Resources.Resources.pencil
        Me.PictureBox2.InitialImage = Nothing
        Me.PictureBox2.Location = New System.Drawing.Point(557, 469)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.Controls.Add(Me.RichTextBoxBookName)
        Me.Panel3.Controls.Add(Me.Panel8)
        Me.Panel3.Controls.Add(Me.Panel7)
        Me.Panel3.Controls.Add(Me.PicBoxBookCatalog)
        Me.Panel3.Controls.Add(Me.Button2)
        Me.Panel3.Controls.Add(Me.LabBookName)
        Me.Panel3.Location = New System.Drawing.Point(139, 76)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(661, 40)
        Me.Panel3.TabIndex = 4
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel8.Location = New System.Drawing.Point(0, 39)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(661, 1)
        Me.Panel8.TabIndex = 20
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(661, 1)
        Me.Panel7.TabIndex = 17
        '
        'PicBoxBookCatalog
        '
        Me.PicBoxBookCatalog.Image = My.Resources.Resources.opened
        Me.PicBoxBookCatalog.Location = New System.Drawing.Point(633, 15)
        Me.PicBoxBookCatalog.Name = "PicBoxBookCatalog"
        Me.PicBoxBookCatalog.Size = New System.Drawing.Size(18, 10)
        Me.PicBoxBookCatalog.TabIndex = 6
        Me.PicBoxBookCatalog.TabStop = False
        Me.PicBoxBookCatalog.Tag = "0"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(502, 6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 4
        Me.Button2.Text = "发布讨论"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'LabBookName
        '
        Me.LabBookName.AutoSize = True
        Me.LabBookName.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabBookName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(115, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.LabBookName.Location = New System.Drawing.Point(8, 10)
        Me.LabBookName.Name = "LabBookName"
        Me.LabBookName.Size = New System.Drawing.Size(0, 19)
        Me.LabBookName.TabIndex = 3
        Me.LabBookName.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.Panel6)
        Me.Panel2.Controls.Add(Me.Panel5)
        Me.Panel2.Location = New System.Drawing.Point(139, 36)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(661, 40)
        Me.Panel2.TabIndex = 3
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel6.Controls.Add(Me.Lab_MyDiscussLine)
        Me.Panel6.Controls.Add(Me.Lab_MyDiscuss)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(330, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(331, 40)
        Me.Panel6.TabIndex = 1
        '
        'Lab_MyDiscussLine
        '
        Me.Lab_MyDiscussLine.AutoSize = True
        Me.Lab_MyDiscussLine.BackColor = System.Drawing.Color.Transparent
        Me.Lab_MyDiscussLine.Font = New System.Drawing.Font("微软雅黑", 5.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_MyDiscussLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Lab_MyDiscussLine.Location = New System.Drawing.Point(0, 31)
        Me.Lab_MyDiscussLine.Name = "Lab_MyDiscussLine"
        Me.Lab_MyDiscussLine.Size = New System.Drawing.Size(333, 9)
        Me.Lab_MyDiscussLine.TabIndex = 5
        Me.Lab_MyDiscussLine.Text = "                                                                                                                                                                    "
        Me.Lab_MyDiscussLine.Visible = False
        '
        'Lab_MyDiscuss
        '
        Me.Lab_MyDiscuss.AutoSize = True
        Me.Lab_MyDiscuss.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_MyDiscuss.Location = New System.Drawing.Point(128, 9)
        Me.Lab_MyDiscuss.Name = "Lab_MyDiscuss"
        Me.Lab_MyDiscuss.Size = New System.Drawing.Size(74, 21)
        Me.Lab_MyDiscuss.TabIndex = 1
        Me.Lab_MyDiscuss.Text = "我的讨论"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel5.Controls.Add(Me.Lab_AllDiscussLine)
        Me.Panel5.Controls.Add(Me.Lab_AllDiscuss)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(330, 40)
        Me.Panel5.TabIndex = 0
        '
        'Lab_AllDiscussLine
        '
        Me.Lab_AllDiscussLine.AutoSize = True
        Me.Lab_AllDiscussLine.BackColor = System.Drawing.Color.Transparent
        Me.Lab_AllDiscussLine.Font = New System.Drawing.Font("微软雅黑", 5.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_AllDiscussLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Lab_AllDiscussLine.Location = New System.Drawing.Point(-2, 31)
        Me.Lab_AllDiscussLine.Name = "Lab_AllDiscussLine"
        Me.Lab_AllDiscussLine.Size = New System.Drawing.Size(333, 9)
        Me.Lab_AllDiscussLine.TabIndex = 4
        Me.Lab_AllDiscussLine.Text = "                                                                                                                                                                    "
        Me.Lab_AllDiscussLine.Visible = False
        '
        'Lab_AllDiscuss
        '
        Me.Lab_AllDiscuss.AutoSize = True
        Me.Lab_AllDiscuss.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_AllDiscuss.Location = New System.Drawing.Point(119, 8)
        Me.Lab_AllDiscuss.Name = "Lab_AllDiscuss"
        Me.Lab_AllDiscuss.Size = New System.Drawing.Size(74, 21)
        Me.Lab_AllDiscuss.TabIndex = 0
        Me.Lab_AllDiscuss.Text = "全部讨论"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Panel1.Controls.Add(Me.LabelThird)
        Me.Panel1.Controls.Add(Me.LabelSecond)
        Me.Panel1.Controls.Add(Me.PictureBoxSecond)
        Me.Panel1.Controls.Add(Me.LabelFirst)
        Me.Panel1.Controls.Add(Me.PictureBoxFirst)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(139, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(661, 36)
        Me.Panel1.TabIndex = 2
        '
        'LabelThird
        '
        Me.LabelThird.AutoSize = True
        Me.LabelThird.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelThird.Location = New System.Drawing.Point(231, 9)
        Me.LabelThird.Name = "LabelThird"
        Me.LabelThird.Size = New System.Drawing.Size(61, 19)
        Me.LabelThird.TabIndex = 5
        Me.LabelThird.Text = "发布讨论"
        '
        'LabelSecond
        '
        Me.LabelSecond.AutoSize = True
        Me.LabelSecond.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelSecond.Location = New System.Drawing.Point(151, 9)
        Me.LabelSecond.Name = "LabelSecond"
        Me.LabelSecond.Size = New System.Drawing.Size(61, 19)
        Me.LabelSecond.TabIndex = 4
        Me.LabelSecond.Text = "发布讨论"
        '
        'PictureBoxSecond
        '
        Me.PictureBoxSecond.Image = My.Resources.Resources.Triangle
        Me.PictureBoxSecond.Location = New System.Drawing.Point(218, 14)
        Me.PictureBoxSecond.Name = "PictureBoxSecond"
        Me.PictureBoxSecond.Size = New System.Drawing.Size(7, 10)
        Me.PictureBoxSecond.TabIndex = 3
        Me.PictureBoxSecond.TabStop = False
        '
        'LabelFirst
        '
        Me.LabelFirst.AutoSize = True
        Me.LabelFirst.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelFirst.Location = New System.Drawing.Point(74, 9)
        Me.LabelFirst.Name = "LabelFirst"
        Me.LabelFirst.Size = New System.Drawing.Size(61, 19)
        Me.LabelFirst.TabIndex = 2
        Me.LabelFirst.Text = "讨论列表"
        '
        'PictureBoxFirst
        '
        Me.PictureBoxFirst.Image = My.Resources.Resources.Triangle
        Me.PictureBoxFirst.Location = New System.Drawing.Point(138, 14)
        Me.PictureBoxFirst.Name = "PictureBoxFirst"
        Me.PictureBoxFirst.Size = New System.Drawing.Size(7, 10)
        Me.PictureBoxFirst.TabIndex = 1
        Me.PictureBoxFirst.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(8, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(74, 19)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "当前位置："
        '
        'Lab_Balance
        '
        Me.Lab_Balance.AutoSize = True
        Me.Lab_Balance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(172, Byte), Integer))
        Me.Lab_Balance.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Balance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.Lab_Balance.Location = New System.Drawing.Point(258, 222)
        Me.Lab_Balance.Name = "Lab_Balance"
        Me.Lab_Balance.Size = New System.Drawing.Size(33, 13)
        Me.Lab_Balance.TabIndex = 7
        Me.Lab_Balance.Text = "蓝豆"
        '
        'Lab_Balances
        '
        Me.Lab_Balances.AutoSize = True
        Me.Lab_Balances.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(172, Byte), Integer))
        Me.Lab_Balances.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Balances.ForeColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.Lab_Balances.Location = New System.Drawing.Point(214, 208)
        Me.Lab_Balances.Name = "Lab_Balances"
        Me.Lab_Balances.Size = New System.Drawing.Size(46, 13)
        Me.Lab_Balances.TabIndex = 6
        Me.Lab_Balances.Text = "余额："
        '
        'Lab_UserMoney
        '
        Me.Lab_UserMoney.AutoSize = True
        Me.Lab_UserMoney.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(172, Byte), Integer))
        Me.Lab_UserMoney.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_UserMoney.ForeColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.Lab_UserMoney.Location = New System.Drawing.Point(257, 208)
        Me.Lab_UserMoney.Name = "Lab_UserMoney"
        Me.Lab_UserMoney.Size = New System.Drawing.Size(0, 13)
        Me.Lab_UserMoney.TabIndex = 5
        '
        'Pict_change_password
        '
        Me.Pict_change_password.Image = My.Resources.Resources.change_password_active
        Me.Pict_change_password.Location = New System.Drawing.Point(467, 386)
        Me.Pict_change_password.Name = "Pict_change_password"
        Me.Pict_change_password.Size = New System.Drawing.Size(201, 122)
        Me.Pict_change_password.TabIndex = 4
        Me.Pict_change_password.TabStop = False
        '
        'Pict_account_set
        '
        Me.Pict_account_set.Image = My.Resources.Resources.account_set_active
        Me.Pict_account_set.Location = New System.Drawing.Point(132, 386)
        Me.Pict_account_set.Name = "Pict_account_set"
        Me.Pict_account_set.Size = New System.Drawing.Size(201, 122)
        Me.Pict_account_set.TabIndex = 3
        Me.Pict_account_set.TabStop = False
        '
        'Pict_account_relating
        '
        Me.Pict_account_relating.Image = My.Resources.Resources.account_relating_active
        Me.Pict_account_relating.Location = New System.Drawing.Point(299, 265)
        Me.Pict_account_relating.Name = "Pict_account_relating"
        Me.Pict_account_relating.Size = New System.Drawing.Size(201, 122)
        Me.Pict_account_relating.TabIndex = 2
        Me.Pict_account_relating.TabStop = False
        Me.Pict_account_relating.Visible = False
        '
        'Pic_Detail
        '
        Me.Pic_Detail.Image = My.Resources.Resources.detail_active
        Me.Pic_Detail.Location = New System.Drawing.Point(467, 142)
        Me.Pic_Detail.Name = "Pic_Detail"
        Me.Pic_Detail.Size = New System.Drawing.Size(201, 122)
        Me.Pic_Detail.TabIndex = 1
        Me.Pic_Detail.TabStop = False
        '
        'Pic_recharge
        '
        Me.Pic_recharge.Image = CType(resources.GetObject("Pic_recharge.Image"), System.Drawing.Image)
        Me.Pic_recharge.Location = New System.Drawing.Point(132, 142)
        Me.Pic_recharge.Name = "Pic_recharge"
        Me.Pic_recharge.Size = New System.Drawing.Size(201, 122)
        Me.Pic_recharge.TabIndex = 0
        Me.Pic_recharge.TabStop = False
        '
        'timmerUploadUserActivity
        '
        Me.timmerUploadUserActivity.Interval = 300000
        '
        'RichTextBoxBookName
        '
        Me.RichTextBoxBookName.BackColor = System.Drawing.Color.White
        Me.RichTextBoxBookName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBoxBookName.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBoxBookName.Location = New System.Drawing.Point(14, 5)
        Me.RichTextBoxBookName.Name = "RichTextBoxBookName"
        Me.RichTextBoxBookName.ReadOnly = True
        Me.RichTextBoxBookName.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTextBoxBookName.Size = New System.Drawing.Size(399, 30)
        Me.RichTextBoxBookName.TabIndex = 21
        Me.RichTextBoxBookName.Text = ""
        Me.RichTextBoxBookName.WordWrap = False
        '
        'MyDiscussBookCatalogPanel
        '
        Me.MyDiscussBookCatalogPanel.AutoScroll = True
        Me.MyDiscussBookCatalogPanel.BackColor = System.Drawing.Color.White
        Me.MyDiscussBookCatalogPanel.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussBookCatalogPanel.Name = "MyDiscussBookCatalogPanel"
        Me.MyDiscussBookCatalogPanel.Size = New System.Drawing.Size(661, 361)
        Me.MyDiscussBookCatalogPanel.TabIndex = 1
        Me.MyDiscussBookCatalogPanel.Visible = False
        '
        'MyDiscussLists
        '
        Me.MyDiscussLists.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyDiscussLists.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussLists.Name = "MyDiscussLists"
        Me.MyDiscussLists.Size = New System.Drawing.Size(661, 596)
        Me.MyDiscussLists.TabIndex = 0
        '
        'MyDiscussBookListPanel
        '
        Me.MyDiscussBookListPanel.AutoScroll = True
        Me.MyDiscussBookListPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.MyDiscussBookListPanel.Controls.Add(Me.MyDiscussBookLists)
        Me.MyDiscussBookListPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.MyDiscussBookListPanel.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussBookListPanel.Name = "MyDiscussBookListPanel"
        Me.MyDiscussBookListPanel.Size = New System.Drawing.Size(139, 715)
        Me.MyDiscussBookListPanel.TabIndex = 1
        '
        'MyDiscussBookLists
        '
        Me.MyDiscussBookLists.AutoScroll = True
        Me.MyDiscussBookLists.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussBookLists.Name = "MyDiscussBookLists"
        Me.MyDiscussBookLists.Size = New System.Drawing.Size(122, 712)
        Me.MyDiscussBookLists.TabIndex = 0
        '
        'MainFormBeautiful
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(800, 815)
        Me.Controls.Add(Me.Pan_Setting)
        Me.Controls.Add(Me.Pan_Search)
        Me.Controls.Add(Me.MainToolStrip)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(816, 853)
        Me.MinimumSize = New System.Drawing.Size(816, 653)
        Me.Name = "MainFormBeautiful"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "MainFormBeautiful"
        Me.MainToolStrip.ResumeLayout(False)
        Me.MainToolStrip.PerformLayout()
        Me.Pan_Search.ResumeLayout(False)
        CType(Me.Pic_Search, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_Setting.ResumeLayout(False)
        Me.Pan_Setting.PerformLayout()
        Me.DiscussPanel.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.PicBoxBookCatalog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBoxSecond, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBoxFirst, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pict_change_password, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pict_account_set, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pict_account_relating, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_Detail, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic_recharge, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MyDiscussBookListPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
