<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyReadDiscuss
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel_DiscussList = New System.Windows.Forms.Panel()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LabBookName = New System.Windows.Forms.Label()
        Me.PicBoxBookCatalog = New System.Windows.Forms.PictureBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Lab_MyDiscussLine = New System.Windows.Forms.Label()
        Me.Lab_MinePost = New System.Windows.Forms.Label()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Lab_AllDiscussLine = New System.Windows.Forms.Label()
        Me.Lab_AllPost = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBoxSecond = New System.Windows.Forms.PictureBox()
        Me.RichTextBoxBookName = New System.Windows.Forms.RichTextBox()
        Me.MyDiscussBookCatalogPanel = New EvteLor.PanelNoScrollOnFocus()
        Me.MyDiscussList1 = New EvteLor.MyDiscussList()
        Me.Panel1.SuspendLayout()
        Me.Panel_DiscussList.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel4.SuspendLayout()
        CType(Me.PicBoxBookCatalog, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel3.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.PictureBoxSecond, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Panel_DiscussList)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Panel3)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(450, 600)
        Me.Panel1.TabIndex = 0
        '
        'Panel_DiscussList
        '
        Me.Panel_DiscussList.Controls.Add(Me.PictureBox2)
        Me.Panel_DiscussList.Controls.Add(Me.MyDiscussBookCatalogPanel)
        Me.Panel_DiscussList.Controls.Add(Me.MyDiscussList1)
        Me.Panel_DiscussList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_DiscussList.Location = New System.Drawing.Point(0, 120)
        Me.Panel_DiscussList.Name = "Panel_DiscussList"
        Me.Panel_DiscussList.Size = New System.Drawing.Size(450, 480)
        Me.Panel_DiscussList.TabIndex = 3
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Transparent
        Me.PictureBox2.Image = My.Resources.Resources.pencil
        Me.PictureBox2.InitialImage = Nothing
        Me.PictureBox2.Location = New System.Drawing.Point(345, 390)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(50, 50)
        Me.PictureBox2.TabIndex = 9
        Me.PictureBox2.TabStop = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.Controls.Add(Me.RichTextBoxBookName)
        Me.Panel4.Controls.Add(Me.Panel7)
        Me.Panel4.Controls.Add(Me.Panel8)
        Me.Panel4.Controls.Add(Me.Button2)
        Me.Panel4.Controls.Add(Me.Button1)
        Me.Panel4.Controls.Add(Me.LabBookName)
        Me.Panel4.Controls.Add(Me.PicBoxBookCatalog)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 80)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(450, 40)
        Me.Panel4.TabIndex = 2
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(450, 1)
        Me.Panel7.TabIndex = 20
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel8.Location = New System.Drawing.Point(0, 39)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(450, 1)
        Me.Panel8.TabIndex = 19
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(211, 6)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 10
        Me.Button2.Text = "新消息"
        Me.Button2.UseVisualStyleBackColor = True
        Me.Button2.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(292, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "发布讨论"
        Me.Button1.UseVisualStyleBackColor = True
        Me.Button1.Visible = False
        '
        'LabBookName
        '
        Me.LabBookName.AutoSize = True
        Me.LabBookName.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.LabBookName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(115, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.LabBookName.Location = New System.Drawing.Point(8, 12)
        Me.LabBookName.Name = "LabBookName"
        Me.LabBookName.Size = New System.Drawing.Size(0, 19)
        Me.LabBookName.TabIndex = 8
        Me.LabBookName.Visible = False
        '
        'PicBoxBookCatalog
        '
        Me.PicBoxBookCatalog.Image = My.Resources.Resources.opened
        Me.PicBoxBookCatalog.Location = New System.Drawing.Point(390, 15)
        Me.PicBoxBookCatalog.Name = "PicBoxBookCatalog"
        Me.PicBoxBookCatalog.Size = New System.Drawing.Size(18, 10)
        Me.PicBoxBookCatalog.TabIndex = 7
        Me.PicBoxBookCatalog.TabStop = False
        Me.PicBoxBookCatalog.Tag = "0"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Panel6)
        Me.Panel3.Controls.Add(Me.Panel5)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 40)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(450, 40)
        Me.Panel3.TabIndex = 1
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel6.Controls.Add(Me.Lab_MyDiscussLine)
        Me.Panel6.Controls.Add(Me.Lab_MinePost)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(225, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(225, 40)
        Me.Panel6.TabIndex = 1
        '
        'Lab_MyDiscussLine
        '
        Me.Lab_MyDiscussLine.AutoSize = True
        Me.Lab_MyDiscussLine.BackColor = System.Drawing.Color.Transparent
        Me.Lab_MyDiscussLine.Font = New System.Drawing.Font("微软雅黑", 5.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_MyDiscussLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Lab_MyDiscussLine.Location = New System.Drawing.Point(-1, 31)
        Me.Lab_MyDiscussLine.Name = "Lab_MyDiscussLine"
        Me.Lab_MyDiscussLine.Size = New System.Drawing.Size(227, 9)
        Me.Lab_MyDiscussLine.TabIndex = 6
        Me.Lab_MyDiscussLine.Text = "                                                                                                               "
        Me.Lab_MyDiscussLine.Visible = False
        '
        'Lab_MinePost
        '
        Me.Lab_MinePost.AutoSize = True
        Me.Lab_MinePost.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_MinePost.Location = New System.Drawing.Point(80, 9)
        Me.Lab_MinePost.Name = "Lab_MinePost"
        Me.Lab_MinePost.Size = New System.Drawing.Size(61, 19)
        Me.Lab_MinePost.TabIndex = 1
        Me.Lab_MinePost.Text = "我的讨论"
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel5.Controls.Add(Me.Lab_AllDiscussLine)
        Me.Panel5.Controls.Add(Me.Lab_AllPost)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(0, 0)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(225, 40)
        Me.Panel5.TabIndex = 0
        '
        'Lab_AllDiscussLine
        '
        Me.Lab_AllDiscussLine.AutoSize = True
        Me.Lab_AllDiscussLine.BackColor = System.Drawing.Color.Transparent
        Me.Lab_AllDiscussLine.Font = New System.Drawing.Font("微软雅黑", 5.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_AllDiscussLine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Lab_AllDiscussLine.Location = New System.Drawing.Point(-1, 31)
        Me.Lab_AllDiscussLine.Name = "Lab_AllDiscussLine"
        Me.Lab_AllDiscussLine.Size = New System.Drawing.Size(227, 9)
        Me.Lab_AllDiscussLine.TabIndex = 5
        Me.Lab_AllDiscussLine.Text = "                                                                                                               "
        Me.Lab_AllDiscussLine.Visible = False
        '
        'Lab_AllPost
        '
        Me.Lab_AllPost.AutoSize = True
        Me.Lab_AllPost.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_AllPost.Location = New System.Drawing.Point(79, 9)
        Me.Lab_AllPost.Name = "Lab_AllPost"
        Me.Lab_AllPost.Size = New System.Drawing.Size(61, 19)
        Me.Lab_AllPost.TabIndex = 0
        Me.Lab_AllPost.Text = "全部讨论"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.Panel2.Controls.Add(Me.Label2)
        Me.Panel2.Controls.Add(Me.PictureBoxSecond)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(450, 40)
        Me.Panel2.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(186, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(78, 21)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "讨  论  区"
        '
        'PictureBoxSecond
        '
        Me.PictureBoxSecond.Image = My.Resources.Resources.Triangle
        Me.PictureBoxSecond.Location = New System.Drawing.Point(213, 16)
        Me.PictureBoxSecond.Name = "PictureBoxSecond"
        Me.PictureBoxSecond.Size = New System.Drawing.Size(7, 10)
        Me.PictureBoxSecond.TabIndex = 9
        Me.PictureBoxSecond.TabStop = False
        Me.PictureBoxSecond.Visible = False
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
        Me.RichTextBoxBookName.Size = New System.Drawing.Size(328, 30)
        Me.RichTextBoxBookName.TabIndex = 22
        Me.RichTextBoxBookName.Text = ""
        Me.RichTextBoxBookName.WordWrap = False
        '
        'MyDiscussBookCatalogPanel
        '
        Me.MyDiscussBookCatalogPanel.AutoScroll = True
        Me.MyDiscussBookCatalogPanel.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussBookCatalogPanel.Name = "MyDiscussBookCatalogPanel"
        Me.MyDiscussBookCatalogPanel.Size = New System.Drawing.Size(450, 360)
        Me.MyDiscussBookCatalogPanel.TabIndex = 8
        Me.MyDiscussBookCatalogPanel.Visible = False
        '
        'MyDiscussList1
        '
        Me.MyDiscussList1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MyDiscussList1.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussList1.Name = "MyDiscussList1"
        Me.MyDiscussList1.Size = New System.Drawing.Size(450, 480)
        Me.MyDiscussList1.TabIndex = 0
        '
        'MyReadDiscuss
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Name = "MyReadDiscuss"
        Me.Size = New System.Drawing.Size(450, 600)
        Me.Panel1.ResumeLayout(False)
        Me.Panel_DiscussList.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        CType(Me.PicBoxBookCatalog, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel3.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.PictureBoxSecond, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel_DiscussList As System.Windows.Forms.Panel
    Friend WithEvents MyDiscussList1 As EvteLor.MyDiscussList
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Lab_MinePost As System.Windows.Forms.Label
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Lab_AllPost As System.Windows.Forms.Label
    Friend WithEvents PicBoxBookCatalog As System.Windows.Forms.PictureBox
    Friend WithEvents MyDiscussBookCatalogPanel As EvteLor.PanelNoScrollOnFocus
    Friend WithEvents LabBookName As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Lab_MyDiscussLine As System.Windows.Forms.Label
    Friend WithEvents Lab_AllDiscussLine As System.Windows.Forms.Label
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
    Friend WithEvents PictureBoxSecond As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxBookName As System.Windows.Forms.RichTextBox

End Class
