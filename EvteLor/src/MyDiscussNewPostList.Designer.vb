<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyDiscussNewPostList
    Inherits System.Windows.Forms.UserControl

    'UserControl 重写 Dispose，以清理组件列表。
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
        Me.Panel_PostList = New System.Windows.Forms.Panel()
        Me.LinkLabel40 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel39 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel38 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel37 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel36 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel35 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel34 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel33 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel32 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel31 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel30 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel29 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel28 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel27 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel26 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel25 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel24 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel23 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel22 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel21 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel20 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel19 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel18 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel17 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel16 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel15 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel14 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel13 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel12 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel11 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel10 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel9 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel8 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel7 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel6 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel5 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel4 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel3 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel()
        Me.LinkLabel1 = New System.Windows.Forms.LinkLabel()
        Me.VSBar = New System.Windows.Forms.VScrollBar()
        Me.Panel_PostList.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_PostList
        '
        Me.Panel_PostList.Controls.Add(Me.LinkLabel40)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel39)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel38)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel37)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel36)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel35)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel34)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel33)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel32)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel31)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel30)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel29)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel28)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel27)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel26)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel25)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel24)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel23)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel22)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel21)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel20)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel19)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel18)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel17)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel16)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel15)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel14)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel13)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel12)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel11)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel10)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel9)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel8)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel7)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel6)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel5)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel4)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel3)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel2)
        Me.Panel_PostList.Controls.Add(Me.LinkLabel1)
        Me.Panel_PostList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_PostList.Location = New System.Drawing.Point(0, 0)
        Me.Panel_PostList.Name = "Panel_PostList"
        Me.Panel_PostList.Size = New System.Drawing.Size(644, 487)
        Me.Panel_PostList.TabIndex = 0
        '
        'LinkLabel40
        '
        Me.LinkLabel40.BackColor = System.Drawing.Color.White
        Me.LinkLabel40.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel40.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel40.Location = New System.Drawing.Point(220, 248)
        Me.LinkLabel40.Name = "LinkLabel40"
        Me.LinkLabel40.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel40.TabIndex = 114
        Me.LinkLabel40.TabStop = True
        Me.LinkLabel40.Text = "LinkLabel40"
        Me.LinkLabel40.Visible = False
        '
        'LinkLabel39
        '
        Me.LinkLabel39.BackColor = System.Drawing.Color.White
        Me.LinkLabel39.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel39.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel39.Location = New System.Drawing.Point(212, 240)
        Me.LinkLabel39.Name = "LinkLabel39"
        Me.LinkLabel39.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel39.TabIndex = 113
        Me.LinkLabel39.TabStop = True
        Me.LinkLabel39.Text = "LinkLabel39"
        Me.LinkLabel39.Visible = False
        '
        'LinkLabel38
        '
        Me.LinkLabel38.BackColor = System.Drawing.Color.White
        Me.LinkLabel38.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel38.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel38.Location = New System.Drawing.Point(204, 232)
        Me.LinkLabel38.Name = "LinkLabel38"
        Me.LinkLabel38.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel38.TabIndex = 112
        Me.LinkLabel38.TabStop = True
        Me.LinkLabel38.Text = "LinkLabel38"
        Me.LinkLabel38.Visible = False
        '
        'LinkLabel37
        '
        Me.LinkLabel37.BackColor = System.Drawing.Color.White
        Me.LinkLabel37.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel37.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel37.Location = New System.Drawing.Point(196, 224)
        Me.LinkLabel37.Name = "LinkLabel37"
        Me.LinkLabel37.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel37.TabIndex = 111
        Me.LinkLabel37.TabStop = True
        Me.LinkLabel37.Text = "LinkLabel37"
        Me.LinkLabel37.Visible = False
        '
        'LinkLabel36
        '
        Me.LinkLabel36.BackColor = System.Drawing.Color.White
        Me.LinkLabel36.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel36.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel36.Location = New System.Drawing.Point(188, 216)
        Me.LinkLabel36.Name = "LinkLabel36"
        Me.LinkLabel36.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel36.TabIndex = 110
        Me.LinkLabel36.TabStop = True
        Me.LinkLabel36.Text = "LinkLabel36"
        Me.LinkLabel36.Visible = False
        '
        'LinkLabel35
        '
        Me.LinkLabel35.BackColor = System.Drawing.Color.White
        Me.LinkLabel35.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel35.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel35.Location = New System.Drawing.Point(300, 279)
        Me.LinkLabel35.Name = "LinkLabel35"
        Me.LinkLabel35.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel35.TabIndex = 109
        Me.LinkLabel35.TabStop = True
        Me.LinkLabel35.Text = "LinkLabel35"
        Me.LinkLabel35.Visible = False
        '
        'LinkLabel34
        '
        Me.LinkLabel34.BackColor = System.Drawing.Color.White
        Me.LinkLabel34.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel34.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel34.Location = New System.Drawing.Point(358, 267)
        Me.LinkLabel34.Name = "LinkLabel34"
        Me.LinkLabel34.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel34.TabIndex = 108
        Me.LinkLabel34.TabStop = True
        Me.LinkLabel34.Text = "LinkLabel34"
        Me.LinkLabel34.Visible = False
        '
        'LinkLabel33
        '
        Me.LinkLabel33.BackColor = System.Drawing.Color.White
        Me.LinkLabel33.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel33.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel33.Location = New System.Drawing.Point(362, 388)
        Me.LinkLabel33.Name = "LinkLabel33"
        Me.LinkLabel33.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel33.TabIndex = 107
        Me.LinkLabel33.TabStop = True
        Me.LinkLabel33.Text = "LinkLabel33"
        Me.LinkLabel33.Visible = False
        '
        'LinkLabel32
        '
        Me.LinkLabel32.BackColor = System.Drawing.Color.White
        Me.LinkLabel32.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel32.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel32.Location = New System.Drawing.Point(354, 380)
        Me.LinkLabel32.Name = "LinkLabel32"
        Me.LinkLabel32.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel32.TabIndex = 106
        Me.LinkLabel32.TabStop = True
        Me.LinkLabel32.Text = "LinkLabel32"
        Me.LinkLabel32.Visible = False
        '
        'LinkLabel31
        '
        Me.LinkLabel31.BackColor = System.Drawing.Color.White
        Me.LinkLabel31.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel31.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel31.Location = New System.Drawing.Point(426, 194)
        Me.LinkLabel31.Name = "LinkLabel31"
        Me.LinkLabel31.Size = New System.Drawing.Size(81, 12)
        Me.LinkLabel31.TabIndex = 105
        Me.LinkLabel31.TabStop = True
        Me.LinkLabel31.Text = "LinkLabel31"
        Me.LinkLabel31.Visible = False
        '
        'LinkLabel30
        '
        Me.LinkLabel30.BackColor = System.Drawing.Color.White
        Me.LinkLabel30.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel30.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel30.Location = New System.Drawing.Point(346, 372)
        Me.LinkLabel30.Name = "LinkLabel30"
        Me.LinkLabel30.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel30.TabIndex = 104
        Me.LinkLabel30.TabStop = True
        Me.LinkLabel30.Text = "LinkLabel30"
        Me.LinkLabel30.Visible = False
        '
        'LinkLabel29
        '
        Me.LinkLabel29.BackColor = System.Drawing.Color.White
        Me.LinkLabel29.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel29.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel29.Location = New System.Drawing.Point(338, 364)
        Me.LinkLabel29.Name = "LinkLabel29"
        Me.LinkLabel29.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel29.TabIndex = 103
        Me.LinkLabel29.TabStop = True
        Me.LinkLabel29.Text = "LinkLabel29"
        Me.LinkLabel29.Visible = False
        '
        'LinkLabel28
        '
        Me.LinkLabel28.BackColor = System.Drawing.Color.White
        Me.LinkLabel28.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel28.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel28.Location = New System.Drawing.Point(330, 356)
        Me.LinkLabel28.Name = "LinkLabel28"
        Me.LinkLabel28.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel28.TabIndex = 102
        Me.LinkLabel28.TabStop = True
        Me.LinkLabel28.Text = "LinkLabel28"
        Me.LinkLabel28.Visible = False
        '
        'LinkLabel27
        '
        Me.LinkLabel27.BackColor = System.Drawing.Color.White
        Me.LinkLabel27.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel27.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel27.Location = New System.Drawing.Point(322, 348)
        Me.LinkLabel27.Name = "LinkLabel27"
        Me.LinkLabel27.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel27.TabIndex = 101
        Me.LinkLabel27.TabStop = True
        Me.LinkLabel27.Text = "LinkLabel27"
        Me.LinkLabel27.Visible = False
        '
        'LinkLabel26
        '
        Me.LinkLabel26.BackColor = System.Drawing.Color.White
        Me.LinkLabel26.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel26.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel26.Location = New System.Drawing.Point(314, 340)
        Me.LinkLabel26.Name = "LinkLabel26"
        Me.LinkLabel26.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel26.TabIndex = 100
        Me.LinkLabel26.TabStop = True
        Me.LinkLabel26.Text = "LinkLabel26"
        Me.LinkLabel26.Visible = False
        '
        'LinkLabel25
        '
        Me.LinkLabel25.BackColor = System.Drawing.Color.White
        Me.LinkLabel25.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel25.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel25.Location = New System.Drawing.Point(306, 332)
        Me.LinkLabel25.Name = "LinkLabel25"
        Me.LinkLabel25.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel25.TabIndex = 99
        Me.LinkLabel25.TabStop = True
        Me.LinkLabel25.Text = "LinkLabel25"
        Me.LinkLabel25.Visible = False
        '
        'LinkLabel24
        '
        Me.LinkLabel24.BackColor = System.Drawing.Color.White
        Me.LinkLabel24.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel24.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel24.Location = New System.Drawing.Point(298, 324)
        Me.LinkLabel24.Name = "LinkLabel24"
        Me.LinkLabel24.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel24.TabIndex = 98
        Me.LinkLabel24.TabStop = True
        Me.LinkLabel24.Text = "LinkLabel24"
        Me.LinkLabel24.Visible = False
        '
        'LinkLabel23
        '
        Me.LinkLabel23.BackColor = System.Drawing.Color.White
        Me.LinkLabel23.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel23.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel23.Location = New System.Drawing.Point(290, 316)
        Me.LinkLabel23.Name = "LinkLabel23"
        Me.LinkLabel23.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel23.TabIndex = 97
        Me.LinkLabel23.TabStop = True
        Me.LinkLabel23.Text = "LinkLabel23"
        Me.LinkLabel23.Visible = False
        '
        'LinkLabel22
        '
        Me.LinkLabel22.BackColor = System.Drawing.Color.White
        Me.LinkLabel22.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel22.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel22.Location = New System.Drawing.Point(282, 308)
        Me.LinkLabel22.Name = "LinkLabel22"
        Me.LinkLabel22.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel22.TabIndex = 96
        Me.LinkLabel22.TabStop = True
        Me.LinkLabel22.Text = "LinkLabel22"
        Me.LinkLabel22.Visible = False
        '
        'LinkLabel21
        '
        Me.LinkLabel21.BackColor = System.Drawing.Color.White
        Me.LinkLabel21.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel21.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel21.Location = New System.Drawing.Point(274, 300)
        Me.LinkLabel21.Name = "LinkLabel21"
        Me.LinkLabel21.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel21.TabIndex = 95
        Me.LinkLabel21.TabStop = True
        Me.LinkLabel21.Text = "LinkLabel21"
        Me.LinkLabel21.Visible = False
        '
        'LinkLabel20
        '
        Me.LinkLabel20.BackColor = System.Drawing.Color.White
        Me.LinkLabel20.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel20.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel20.Location = New System.Drawing.Point(266, 292)
        Me.LinkLabel20.Name = "LinkLabel20"
        Me.LinkLabel20.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel20.TabIndex = 94
        Me.LinkLabel20.TabStop = True
        Me.LinkLabel20.Text = "LinkLabel20"
        Me.LinkLabel20.Visible = False
        '
        'LinkLabel19
        '
        Me.LinkLabel19.BackColor = System.Drawing.Color.White
        Me.LinkLabel19.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel19.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel19.Location = New System.Drawing.Point(258, 284)
        Me.LinkLabel19.Name = "LinkLabel19"
        Me.LinkLabel19.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel19.TabIndex = 93
        Me.LinkLabel19.TabStop = True
        Me.LinkLabel19.Text = "LinkLabel19"
        Me.LinkLabel19.Visible = False
        '
        'LinkLabel18
        '
        Me.LinkLabel18.BackColor = System.Drawing.Color.White
        Me.LinkLabel18.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel18.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel18.Location = New System.Drawing.Point(250, 276)
        Me.LinkLabel18.Name = "LinkLabel18"
        Me.LinkLabel18.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel18.TabIndex = 92
        Me.LinkLabel18.TabStop = True
        Me.LinkLabel18.Text = "LinkLabel18"
        Me.LinkLabel18.Visible = False
        '
        'LinkLabel17
        '
        Me.LinkLabel17.BackColor = System.Drawing.Color.White
        Me.LinkLabel17.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel17.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel17.Location = New System.Drawing.Point(242, 268)
        Me.LinkLabel17.Name = "LinkLabel17"
        Me.LinkLabel17.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel17.TabIndex = 91
        Me.LinkLabel17.TabStop = True
        Me.LinkLabel17.Text = "LinkLabel17"
        Me.LinkLabel17.Visible = False
        '
        'LinkLabel16
        '
        Me.LinkLabel16.BackColor = System.Drawing.Color.White
        Me.LinkLabel16.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel16.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel16.Location = New System.Drawing.Point(234, 260)
        Me.LinkLabel16.Name = "LinkLabel16"
        Me.LinkLabel16.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel16.TabIndex = 90
        Me.LinkLabel16.TabStop = True
        Me.LinkLabel16.Text = "LinkLabel16"
        Me.LinkLabel16.Visible = False
        '
        'LinkLabel15
        '
        Me.LinkLabel15.BackColor = System.Drawing.Color.White
        Me.LinkLabel15.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel15.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel15.Location = New System.Drawing.Point(226, 252)
        Me.LinkLabel15.Name = "LinkLabel15"
        Me.LinkLabel15.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel15.TabIndex = 89
        Me.LinkLabel15.TabStop = True
        Me.LinkLabel15.Text = "LinkLabel15"
        Me.LinkLabel15.Visible = False
        '
        'LinkLabel14
        '
        Me.LinkLabel14.BackColor = System.Drawing.Color.White
        Me.LinkLabel14.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel14.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel14.Location = New System.Drawing.Point(218, 244)
        Me.LinkLabel14.Name = "LinkLabel14"
        Me.LinkLabel14.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel14.TabIndex = 88
        Me.LinkLabel14.TabStop = True
        Me.LinkLabel14.Text = "LinkLabel14"
        Me.LinkLabel14.Visible = False
        '
        'LinkLabel13
        '
        Me.LinkLabel13.BackColor = System.Drawing.Color.White
        Me.LinkLabel13.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel13.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel13.Location = New System.Drawing.Point(378, 325)
        Me.LinkLabel13.Name = "LinkLabel13"
        Me.LinkLabel13.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel13.TabIndex = 87
        Me.LinkLabel13.TabStop = True
        Me.LinkLabel13.Text = "LinkLabel13"
        Me.LinkLabel13.Visible = False
        '
        'LinkLabel12
        '
        Me.LinkLabel12.BackColor = System.Drawing.Color.White
        Me.LinkLabel12.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel12.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel12.Location = New System.Drawing.Point(370, 317)
        Me.LinkLabel12.Name = "LinkLabel12"
        Me.LinkLabel12.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel12.TabIndex = 86
        Me.LinkLabel12.TabStop = True
        Me.LinkLabel12.Text = "LinkLabel12"
        Me.LinkLabel12.Visible = False
        '
        'LinkLabel11
        '
        Me.LinkLabel11.BackColor = System.Drawing.Color.White
        Me.LinkLabel11.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel11.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel11.Location = New System.Drawing.Point(362, 309)
        Me.LinkLabel11.Name = "LinkLabel11"
        Me.LinkLabel11.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel11.TabIndex = 85
        Me.LinkLabel11.TabStop = True
        Me.LinkLabel11.Text = "LinkLabel11"
        Me.LinkLabel11.Visible = False
        '
        'LinkLabel10
        '
        Me.LinkLabel10.BackColor = System.Drawing.Color.White
        Me.LinkLabel10.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel10.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel10.Location = New System.Drawing.Point(354, 301)
        Me.LinkLabel10.Name = "LinkLabel10"
        Me.LinkLabel10.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel10.TabIndex = 84
        Me.LinkLabel10.TabStop = True
        Me.LinkLabel10.Text = "LinkLabel10"
        Me.LinkLabel10.Visible = False
        '
        'LinkLabel9
        '
        Me.LinkLabel9.BackColor = System.Drawing.Color.White
        Me.LinkLabel9.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel9.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel9.Location = New System.Drawing.Point(346, 293)
        Me.LinkLabel9.Name = "LinkLabel9"
        Me.LinkLabel9.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel9.TabIndex = 83
        Me.LinkLabel9.TabStop = True
        Me.LinkLabel9.Text = "LinkLabel9"
        Me.LinkLabel9.Visible = False
        '
        'LinkLabel8
        '
        Me.LinkLabel8.BackColor = System.Drawing.Color.White
        Me.LinkLabel8.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel8.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel8.Location = New System.Drawing.Point(338, 285)
        Me.LinkLabel8.Name = "LinkLabel8"
        Me.LinkLabel8.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel8.TabIndex = 82
        Me.LinkLabel8.TabStop = True
        Me.LinkLabel8.Text = "LinkLabel8"
        Me.LinkLabel8.Visible = False
        '
        'LinkLabel7
        '
        Me.LinkLabel7.BackColor = System.Drawing.Color.White
        Me.LinkLabel7.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel7.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel7.Location = New System.Drawing.Point(330, 277)
        Me.LinkLabel7.Name = "LinkLabel7"
        Me.LinkLabel7.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel7.TabIndex = 81
        Me.LinkLabel7.TabStop = True
        Me.LinkLabel7.Text = "LinkLabel7"
        Me.LinkLabel7.Visible = False
        '
        'LinkLabel6
        '
        Me.LinkLabel6.BackColor = System.Drawing.Color.White
        Me.LinkLabel6.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel6.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel6.Location = New System.Drawing.Point(322, 269)
        Me.LinkLabel6.Name = "LinkLabel6"
        Me.LinkLabel6.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel6.TabIndex = 80
        Me.LinkLabel6.TabStop = True
        Me.LinkLabel6.Text = "LinkLabel6"
        Me.LinkLabel6.Visible = False
        '
        'LinkLabel5
        '
        Me.LinkLabel5.BackColor = System.Drawing.Color.White
        Me.LinkLabel5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel5.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel5.Location = New System.Drawing.Point(314, 261)
        Me.LinkLabel5.Name = "LinkLabel5"
        Me.LinkLabel5.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel5.TabIndex = 79
        Me.LinkLabel5.TabStop = True
        Me.LinkLabel5.Text = "LinkLabel5"
        Me.LinkLabel5.Visible = False
        '
        'LinkLabel4
        '
        Me.LinkLabel4.BackColor = System.Drawing.Color.White
        Me.LinkLabel4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel4.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel4.Location = New System.Drawing.Point(306, 253)
        Me.LinkLabel4.Name = "LinkLabel4"
        Me.LinkLabel4.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel4.TabIndex = 78
        Me.LinkLabel4.TabStop = True
        Me.LinkLabel4.Text = "LinkLabel4"
        Me.LinkLabel4.Visible = False
        '
        'LinkLabel3
        '
        Me.LinkLabel3.BackColor = System.Drawing.Color.White
        Me.LinkLabel3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel3.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel3.Location = New System.Drawing.Point(298, 245)
        Me.LinkLabel3.Name = "LinkLabel3"
        Me.LinkLabel3.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel3.TabIndex = 77
        Me.LinkLabel3.TabStop = True
        Me.LinkLabel3.Text = "LinkLabel3"
        Me.LinkLabel3.Visible = False
        '
        'LinkLabel2
        '
        Me.LinkLabel2.BackColor = System.Drawing.Color.White
        Me.LinkLabel2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel2.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel2.Location = New System.Drawing.Point(290, 237)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel2.TabIndex = 76
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "LinkLabel2"
        Me.LinkLabel2.Visible = False
        '
        'LinkLabel1
        '
        Me.LinkLabel1.BackColor = System.Drawing.Color.White
        Me.LinkLabel1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel1.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.LinkLabel1.Location = New System.Drawing.Point(314, 356)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(65, 12)
        Me.LinkLabel1.TabIndex = 75
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "LinkLabel1"
        Me.LinkLabel1.Visible = False
        '
        'VSBar
        '
        Me.VSBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.VSBar.Location = New System.Drawing.Point(644, 0)
        Me.VSBar.Name = "VSBar"
        Me.VSBar.Size = New System.Drawing.Size(17, 487)
        Me.VSBar.TabIndex = 0
        '
        'MyDiscussNewPostList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel_PostList)
        Me.Controls.Add(Me.VSBar)
        Me.Name = "MyDiscussNewPostList"
        Me.Size = New System.Drawing.Size(661, 487)
        Me.Panel_PostList.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel_PostList As System.Windows.Forms.Panel
    Friend WithEvents VSBar As System.Windows.Forms.VScrollBar
    Friend WithEvents LinkLabel1 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel40 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel39 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel38 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel37 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel36 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel35 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel34 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel33 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel32 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel31 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel30 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel29 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel28 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel27 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel26 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel25 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel24 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel23 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel22 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel21 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel20 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel19 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel18 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel17 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel16 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel15 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel14 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel13 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel12 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel11 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel10 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel9 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel8 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel7 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel6 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel5 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel4 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel3 As System.Windows.Forms.LinkLabel
    Friend WithEvents LinkLabel2 As System.Windows.Forms.LinkLabel


End Class
