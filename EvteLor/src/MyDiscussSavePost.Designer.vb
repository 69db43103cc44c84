<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyDiscussSavePost
    Inherits System.Windows.Forms.UserControl

    'UserControl x 替代 Dispose 以清理组件列表。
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
        Me.PanelB = New System.Windows.Forms.Panel()
        Me.PanelNextPage = New System.Windows.Forms.Panel()
        Me.LabelNextPage = New System.Windows.Forms.Label()
        Me.PictBox_Cancel = New System.Windows.Forms.PictureBox()
        Me.PictBox_OK = New System.Windows.Forms.PictureBox()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PanelInvitees = New System.Windows.Forms.Panel()
        Me.MyDiscussInvitees1 = New EvteLor.MyDiscussInvitees()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.LabelINviteClassmate = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.LabelINviteTeacher = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lab_SelectedInvitees = New System.Windows.Forms.Label()
        Me.PanelA = New System.Windows.Forms.Panel()
        Me.PictBox_Close = New System.Windows.Forms.PictureBox()
        Me.PictBox_Save = New System.Windows.Forms.PictureBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.RichTextBoxBookName = New System.Windows.Forms.RichTextBox()
        Me.PicBoxBookCatalog = New System.Windows.Forms.PictureBox()
        Me.PicCancle1 = New System.Windows.Forms.PictureBox()
        Me.PicCancle2 = New System.Windows.Forms.PictureBox()
        Me.PicCancle0 = New System.Windows.Forms.PictureBox()
        Me.PictureBox0 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Lab_Reference = New System.Windows.Forms.Label()
        Me.Lab_BookCatalog = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.PictBox_Invite = New System.Windows.Forms.PictureBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Lab_PeopleNumber = New System.Windows.Forms.Label()
        Me.PanelBCatalog = New EvteLor.PanelNoScrollOnFocus()
        Me.PanelB.SuspendLayout()
        Me.PanelNextPage.SuspendLayout()
        CType(Me.PictBox_Cancel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictBox_OK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelInvitees.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.PanelA.SuspendLayout()
        CType(Me.PictBox_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictBox_Save, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.PicBoxBookCatalog, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCancle1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCancle2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicCancle0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel10.SuspendLayout()
        CType(Me.PictBox_Invite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelB
        '
        Me.PanelB.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PanelB.Controls.Add(Me.PanelNextPage)
        Me.PanelB.Controls.Add(Me.PictBox_Cancel)
        Me.PanelB.Controls.Add(Me.PictBox_OK)
        Me.PanelB.Controls.Add(Me.Button7)
        Me.PanelB.Controls.Add(Me.Button5)
        Me.PanelB.Controls.Add(Me.Button4)
        Me.PanelB.Controls.Add(Me.Label7)
        Me.PanelB.Controls.Add(Me.PanelInvitees)
        Me.PanelB.Controls.Add(Me.Panel4)
        Me.PanelB.Location = New System.Drawing.Point(0, 464)
        Me.PanelB.Name = "PanelB"
        Me.PanelB.Size = New System.Drawing.Size(661, 586)
        Me.PanelB.TabIndex = 8
        Me.PanelB.Visible = False
        '
        'PanelNextPage
        '
        Me.PanelNextPage.BackColor = System.Drawing.Color.White
        Me.PanelNextPage.Controls.Add(Me.LabelNextPage)
        Me.PanelNextPage.Location = New System.Drawing.Point(2, 483)
        Me.PanelNextPage.Name = "PanelNextPage"
        Me.PanelNextPage.Size = New System.Drawing.Size(661, 30)
        Me.PanelNextPage.TabIndex = 17
        Me.PanelNextPage.Visible = False
        '
        'LabelNextPage
        '
        Me.LabelNextPage.AutoSize = True
        Me.LabelNextPage.Font = New System.Drawing.Font("宋体", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelNextPage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LabelNextPage.Location = New System.Drawing.Point(299, 7)
        Me.LabelNextPage.Name = "LabelNextPage"
        Me.LabelNextPage.Size = New System.Drawing.Size(56, 16)
        Me.LabelNextPage.TabIndex = 0
        Me.LabelNextPage.Text = "换一批"
        '
        'PictBox_Cancel
        '
        Me.PictBox_Cancel.Image = My.Resources.Resources.cancel
        Me.PictBox_Cancel.Location = New System.Drawing.Point(503, 519)
        Me.PictBox_Cancel.Name = "PictBox_Cancel"
        Me.PictBox_Cancel.Size = New System.Drawing.Size(64, 34)
        Me.PictBox_Cancel.TabIndex = 16
        Me.PictBox_Cancel.TabStop = False
        '
        'PictBox_OK
        '
        Me.PictBox_OK.Image = My.Resources.Resources.confirm
        Me.PictBox_OK.Location = New System.Drawing.Point(577, 519)
        Me.PictBox_OK.Name = "PictBox_OK"
        Me.PictBox_OK.Size = New System.Drawing.Size(64, 34)
        Me.PictBox_OK.TabIndex = 15
        Me.PictBox_OK.TabStop = False
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(278, 530)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(75, 23)
        Me.Button7.TabIndex = 5
        Me.Button7.Text = "换一批"
        Me.Button7.UseVisualStyleBackColor = True
        Me.Button7.Visible = False
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(158, 530)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(75, 23)
        Me.Button5.TabIndex = 4
        Me.Button5.Text = "取消"
        Me.Button5.UseVisualStyleBackColor = True
        Me.Button5.Visible = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(364, 530)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(75, 23)
        Me.Button4.TabIndex = 3
        Me.Button4.Text = "确定"
        Me.Button4.UseVisualStyleBackColor = True
        Me.Button4.Visible = False
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(8, 519)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(107, 12)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "提示：最多可选9人"
        '
        'PanelInvitees
        '
        Me.PanelInvitees.AutoScroll = True
        Me.PanelInvitees.BackColor = System.Drawing.Color.White
        Me.PanelInvitees.Controls.Add(Me.MyDiscussInvitees1)
        Me.PanelInvitees.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelInvitees.Location = New System.Drawing.Point(0, 45)
        Me.PanelInvitees.Name = "PanelInvitees"
        Me.PanelInvitees.Size = New System.Drawing.Size(661, 437)
        Me.PanelInvitees.TabIndex = 1
        '
        'MyDiscussInvitees1
        '
        Me.MyDiscussInvitees1.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussInvitees1.Name = "MyDiscussInvitees1"
        Me.MyDiscussInvitees1.Size = New System.Drawing.Size(635, 364)
        Me.MyDiscussInvitees1.TabIndex = 0
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel4.Controls.Add(Me.Panel8)
        Me.Panel4.Controls.Add(Me.Panel7)
        Me.Panel4.Controls.Add(Me.Panel5)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(661, 45)
        Me.Panel4.TabIndex = 0
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label3)
        Me.Panel8.Controls.Add(Me.LabelINviteClassmate)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel8.Location = New System.Drawing.Point(440, 0)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(221, 45)
        Me.Panel8.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Font = New System.Drawing.Font("微软雅黑", 5.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(0, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(223, 9)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "                                                                                                             "
        Me.Label3.Visible = False
        '
        'LabelINviteClassmate
        '
        Me.LabelINviteClassmate.AutoSize = True
        Me.LabelINviteClassmate.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelINviteClassmate.Location = New System.Drawing.Point(60, 12)
        Me.LabelINviteClassmate.Name = "LabelINviteClassmate"
        Me.LabelINviteClassmate.Size = New System.Drawing.Size(106, 21)
        Me.LabelINviteClassmate.TabIndex = 1
        Me.LabelINviteClassmate.Text = "邀请班课同学"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.Label2)
        Me.Panel7.Controls.Add(Me.LabelINviteTeacher)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(220, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(220, 45)
        Me.Panel7.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 5.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(0, 36)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(223, 9)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "                                                                                                             "
        Me.Label2.Visible = False
        '
        'LabelINviteTeacher
        '
        Me.LabelINviteTeacher.AutoSize = True
        Me.LabelINviteTeacher.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabelINviteTeacher.Location = New System.Drawing.Point(54, 12)
        Me.LabelINviteTeacher.Name = "LabelINviteTeacher"
        Me.LabelINviteTeacher.Size = New System.Drawing.Size(106, 21)
        Me.LabelINviteTeacher.TabIndex = 1
        Me.LabelINviteTeacher.Text = "邀请班课教师"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label1)
        Me.Panel5.Controls.Add(Me.Lab_SelectedInvitees)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(220, 45)
        Me.Panel5.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 5.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(0, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(223, 9)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "                                                                                                             "
        Me.Label1.Visible = False
        '
        'Lab_SelectedInvitees
        '
        Me.Lab_SelectedInvitees.AutoSize = True
        Me.Lab_SelectedInvitees.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_SelectedInvitees.Location = New System.Drawing.Point(74, 12)
        Me.Lab_SelectedInvitees.Name = "Lab_SelectedInvitees"
        Me.Lab_SelectedInvitees.Size = New System.Drawing.Size(67, 21)
        Me.Lab_SelectedInvitees.TabIndex = 1
        Me.Lab_SelectedInvitees.Text = "已选0人"
        '
        'PanelA
        '
        Me.PanelA.Controls.Add(Me.PictBox_Close)
        Me.PanelA.Controls.Add(Me.PictBox_Save)
        Me.PanelA.Controls.Add(Me.Button2)
        Me.PanelA.Controls.Add(Me.Button3)
        Me.PanelA.Controls.Add(Me.Panel2)
        Me.PanelA.Controls.Add(Me.Panel10)
        Me.PanelA.Controls.Add(Me.PanelBCatalog)
        Me.PanelA.Location = New System.Drawing.Point(0, 0)
        Me.PanelA.Name = "PanelA"
        Me.PanelA.Size = New System.Drawing.Size(661, 442)
        Me.PanelA.TabIndex = 9
        Me.PanelA.Visible = False
        '
        'PictBox_Close
        '
        Me.PictBox_Close.Image = My.Resources.Resources.cancel1
        Me.PictBox_Close.Location = New System.Drawing.Point(503, 383)
        Me.PictBox_Close.Name = "PictBox_Close"
        Me.PictBox_Close.Size = New System.Drawing.Size(64, 34)
        Me.PictBox_Close.TabIndex = 15
        Me.PictBox_Close.TabStop = False
        '
        'PictBox_Save
        '
        Me.PictBox_Save.Image = My.Resources.Resources.Release
        Me.PictBox_Save.Location = New System.Drawing.Point(577, 383)
        Me.PictBox_Save.Name = "PictBox_Save"
        Me.PictBox_Save.Size = New System.Drawing.Size(64, 34)
        Me.PictBox_Save.TabIndex = 14
        Me.PictBox_Save.TabStop = False
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(99, 394)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 11
        Me.Button2.Text = "取消"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(195, 394)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(75, 23)
        Me.Button3.TabIndex = 10
        Me.Button3.Text = "发布"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.RichTextBoxBookName)
        Me.Panel2.Controls.Add(Me.PicBoxBookCatalog)
        Me.Panel2.Controls.Add(Me.PicCancle1)
        Me.Panel2.Controls.Add(Me.PicCancle2)
        Me.Panel2.Controls.Add(Me.PicCancle0)
        Me.Panel2.Controls.Add(Me.PictureBox0)
        Me.Panel2.Controls.Add(Me.PictureBox1)
        Me.Panel2.Controls.Add(Me.PictureBox2)
        Me.Panel2.Controls.Add(Me.Button1)
        Me.Panel2.Controls.Add(Me.Lab_Reference)
        Me.Panel2.Controls.Add(Me.Lab_BookCatalog)
        Me.Panel2.Controls.Add(Me.TextBox1)
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(661, 288)
        Me.Panel2.TabIndex = 8
        '
        'RichTextBoxBookName
        '
        Me.RichTextBoxBookName.BackColor = System.Drawing.Color.White
        Me.RichTextBoxBookName.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBoxBookName.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTextBoxBookName.Location = New System.Drawing.Point(56, 9)
        Me.RichTextBoxBookName.Name = "RichTextBoxBookName"
        Me.RichTextBoxBookName.ReadOnly = True
        Me.RichTextBoxBookName.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTextBoxBookName.Size = New System.Drawing.Size(399, 28)
        Me.RichTextBoxBookName.TabIndex = 22
        Me.RichTextBoxBookName.Text = ""
        Me.RichTextBoxBookName.WordWrap = False
        '
        'PicBoxBookCatalog
        '
        Me.PicBoxBookCatalog.Image = My.Resources.Resources.opened
        Me.PicBoxBookCatalog.Location = New System.Drawing.Point(620, 12)
        Me.PicBoxBookCatalog.Name = "PicBoxBookCatalog"
        Me.PicBoxBookCatalog.Size = New System.Drawing.Size(18, 10)
        Me.PicBoxBookCatalog.TabIndex = 12
        Me.PicBoxBookCatalog.TabStop = False
        Me.PicBoxBookCatalog.Tag = "0"
        '
        'PicCancle1
        '
        Me.PicCancle1.Image = My.Resources.Resources.x
        Me.PicCancle1.Location = New System.Drawing.Point(207, 167)
        Me.PicCancle1.Name = "PicCancle1"
        Me.PicCancle1.Size = New System.Drawing.Size(16, 16)
        Me.PicCancle1.TabIndex = 10
        Me.PicCancle1.TabStop = False
        Me.PicCancle1.Tag = "1"
        Me.PicCancle1.Visible = False
        '
        'PicCancle2
        '
        Me.PicCancle2.Image = My.Resources.Resources.x
        Me.PicCancle2.Location = New System.Drawing.Point(312, 167)
        Me.PicCancle2.Name = "PicCancle2"
        Me.PicCancle2.Size = New System.Drawing.Size(16, 16)
        Me.PicCancle2.TabIndex = 9
        Me.PicCancle2.TabStop = False
        Me.PicCancle2.Tag = "2"
        Me.PicCancle2.Visible = False
        '
        'PicCancle0
        '
        Me.PicCancle0.Image = My.Resources.Resources.x
        Me.PicCancle0.Location = New System.Drawing.Point(102, 167)
        Me.PicCancle0.Name = "PicCancle0"
        Me.PicCancle0.Size = New System.Drawing.Size(16, 16)
        Me.PicCancle0.TabIndex = 8
        Me.PicCancle0.TabStop = False
        Me.PicCancle0.Tag = "0"
        Me.PicCancle0.Visible = False
        '
        'PictureBox0
        '
        Me.PictureBox0.Image = My.Resources.Resources.AddImage
        Me.PictureBox0.Location = New System.Drawing.Point(20, 174)
        Me.PictureBox0.Name = "PictureBox0"
        Me.PictureBox0.Size = New System.Drawing.Size(90, 90)
        Me.PictureBox0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox0.TabIndex = 5
        Me.PictureBox0.TabStop = False
        Me.PictureBox0.Tag = "0"
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = My.Resources.Resources.AddImage
        Me.PictureBox1.Location = New System.Drawing.Point(125, 174)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(90, 90)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 6
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Tag = "1"
        Me.PictureBox1.Visible = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.AddImage
        Me.PictureBox2.Location = New System.Drawing.Point(230, 174)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(90, 90)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 7
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Tag = "2"
        Me.PictureBox2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(408, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "目录"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'Lab_Reference
        '
        Me.Lab_Reference.AutoSize = True
        Me.Lab_Reference.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Reference.Location = New System.Drawing.Point(15, 12)
        Me.Lab_Reference.Name = "Lab_Reference"
        Me.Lab_Reference.Size = New System.Drawing.Size(42, 21)
        Me.Lab_Reference.TabIndex = 0
        Me.Lab_Reference.Text = "引用"
        '
        'Lab_BookCatalog
        '
        Me.Lab_BookCatalog.AutoSize = True
        Me.Lab_BookCatalog.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_BookCatalog.ForeColor = System.Drawing.Color.FromArgb(CType(CType(115, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.Lab_BookCatalog.Location = New System.Drawing.Point(52, 12)
        Me.Lab_BookCatalog.Name = "Lab_BookCatalog"
        Me.Lab_BookCatalog.Size = New System.Drawing.Size(0, 21)
        Me.Lab_BookCatalog.TabIndex = 4
        Me.Lab_BookCatalog.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TextBox1.Location = New System.Drawing.Point(20, 48)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(615, 111)
        Me.TextBox1.TabIndex = 3
        Me.TextBox1.Text = "说出你的观点...（至少5个字）"
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.White
        Me.Panel10.Controls.Add(Me.Panel3)
        Me.Panel10.Controls.Add(Me.Panel1)
        Me.Panel10.Controls.Add(Me.PictBox_Invite)
        Me.Panel10.Controls.Add(Me.Button6)
        Me.Panel10.Controls.Add(Me.Lab_PeopleNumber)
        Me.Panel10.Location = New System.Drawing.Point(0, 300)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(661, 42)
        Me.Panel10.TabIndex = 9
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel3.Location = New System.Drawing.Point(0, 41)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(661, 1)
        Me.Panel3.TabIndex = 17
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(661, 1)
        Me.Panel1.TabIndex = 16
        '
        'PictBox_Invite
        '
        Me.PictBox_Invite.BackColor = System.Drawing.Color.Transparent
        Me.PictBox_Invite.Image = My.Resources.Resources.rinviteer
        Me.PictBox_Invite.Location = New System.Drawing.Point(628, 14)
        Me.PictBox_Invite.Name = "PictBox_Invite"
        Me.PictBox_Invite.Size = New System.Drawing.Size(10, 18)
        Me.PictBox_Invite.TabIndex = 15
        Me.PictBox_Invite.TabStop = False
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(398, 13)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(41, 19)
        Me.Button6.TabIndex = 9
        Me.Button6.Text = "约"
        Me.Button6.UseVisualStyleBackColor = True
        Me.Button6.Visible = False
        '
        'Lab_PeopleNumber
        '
        Me.Lab_PeopleNumber.AutoSize = True
        Me.Lab_PeopleNumber.BackColor = System.Drawing.Color.Transparent
        Me.Lab_PeopleNumber.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_PeopleNumber.Location = New System.Drawing.Point(15, 11)
        Me.Lab_PeopleNumber.Name = "Lab_PeopleNumber"
        Me.Lab_PeopleNumber.Size = New System.Drawing.Size(179, 21)
        Me.Lab_PeopleNumber.TabIndex = 8
        Me.Lab_PeopleNumber.Text = "邀请参与讨论的人（0）"
        '
        'PanelBCatalog
        '
        Me.PanelBCatalog.AutoScroll = True
        Me.PanelBCatalog.BackColor = System.Drawing.Color.White
        Me.PanelBCatalog.Location = New System.Drawing.Point(0, 39)
        Me.PanelBCatalog.Name = "PanelBCatalog"
        Me.PanelBCatalog.Size = New System.Drawing.Size(661, 330)
        Me.PanelBCatalog.TabIndex = 8
        Me.PanelBCatalog.Visible = False
        '
        'MyDiscussSavePost
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Controls.Add(Me.PanelA)
        Me.Controls.Add(Me.PanelB)
        Me.Name = "MyDiscussSavePost"
        Me.Size = New System.Drawing.Size(661, 2000)
        Me.PanelB.ResumeLayout(False)
        Me.PanelB.PerformLayout()
        Me.PanelNextPage.ResumeLayout(False)
        Me.PanelNextPage.PerformLayout()
        CType(Me.PictBox_Cancel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictBox_OK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelInvitees.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.PanelA.ResumeLayout(False)
        CType(Me.PictBox_Close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictBox_Save, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PicBoxBookCatalog, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicCancle1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicCancle2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicCancle0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        CType(Me.PictBox_Invite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelB As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents PanelInvitees As System.Windows.Forms.Panel
    Friend WithEvents LabelINviteClassmate As System.Windows.Forms.Label
    Friend WithEvents LabelINviteTeacher As System.Windows.Forms.Label
    Friend WithEvents Lab_SelectedInvitees As System.Windows.Forms.Label
    Friend WithEvents PanelA As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents PictureBox0 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Lab_Reference As System.Windows.Forms.Label
    Friend WithEvents Lab_BookCatalog As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Panel10 As System.Windows.Forms.Panel
    Friend WithEvents Lab_PeopleNumber As System.Windows.Forms.Label
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents PanelBCatalog As EvteLor.PanelNoScrollOnFocus
    Friend WithEvents MyDiscussInvitees1 As EvteLor.MyDiscussInvitees
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents PicCancle1 As System.Windows.Forms.PictureBox
    Friend WithEvents PicCancle2 As System.Windows.Forms.PictureBox
    Friend WithEvents PicCancle0 As System.Windows.Forms.PictureBox
    Friend WithEvents PictBox_Close As System.Windows.Forms.PictureBox
    Friend WithEvents PictBox_Save As System.Windows.Forms.PictureBox
    Friend WithEvents PicBoxBookCatalog As System.Windows.Forms.PictureBox
    Friend WithEvents PictBox_Invite As System.Windows.Forms.PictureBox
    Friend WithEvents PictBox_Cancel As System.Windows.Forms.PictureBox
    Friend WithEvents PictBox_OK As System.Windows.Forms.PictureBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents PanelNextPage As System.Windows.Forms.Panel
    Friend WithEvents LabelNextPage As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxBookName As System.Windows.Forms.RichTextBox
End Class
