<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormPicture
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
        Me.MaxPicBox = New System.Windows.Forms.PictureBox()
        Me.PictureBox0 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictBox_Left = New System.Windows.Forms.PictureBox()
        Me.PictBox_Right = New System.Windows.Forms.PictureBox()
        Me.PicBox_Close = New System.Windows.Forms.PictureBox()
        Me.Panel_left = New System.Windows.Forms.Panel()
        Me.Panel_right = New System.Windows.Forms.Panel()
        Me.Panel0 = New System.Windows.Forms.Panel()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel_Head = New System.Windows.Forms.Panel()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        CType(Me.MaxPicBox, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictBox_Left, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictBox_Right, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBox_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MaxPicBox
        '
        Me.MaxPicBox.Location = New System.Drawing.Point(85, 50)
        Me.MaxPicBox.Name = "MaxPicBox"
        Me.MaxPicBox.Size = New System.Drawing.Size(790, 600)
        Me.MaxPicBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.MaxPicBox.TabIndex = 0
        Me.MaxPicBox.TabStop = False
        '
        'PictureBox0
        '
        Me.PictureBox0.BackColor = System.Drawing.Color.Black
        Me.PictureBox0.Location = New System.Drawing.Point(382, 674)
        Me.PictureBox0.Name = "PictureBox0"
        Me.PictureBox0.Size = New System.Drawing.Size(56, 56)
        Me.PictureBox0.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox0.TabIndex = 1
        Me.PictureBox0.TabStop = False
        Me.PictureBox0.Tag = "0"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.Location = New System.Drawing.Point(452, 674)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(56, 56)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Tag = "1"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.Black
        Me.PictureBox2.Location = New System.Drawing.Point(522, 674)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(56, 56)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Tag = "2"
        '
        'PictBox_Left
        '
        Me.PictBox_Left.Image = My.Resources.Resources.leftH
        Me.PictBox_Left.Location = New System.Drawing.Point(32, 321)
        Me.PictBox_Left.Name = "PictBox_Left"
        Me.PictBox_Left.Size = New System.Drawing.Size(22, 40)
        Me.PictBox_Left.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictBox_Left.TabIndex = 5
        Me.PictBox_Left.TabStop = False
        '
        'PictBox_Right
        '
        Me.PictBox_Right.Image = My.Resources.Resources.rightH
        Me.PictBox_Right.Location = New System.Drawing.Point(906, 321)
        Me.PictBox_Right.Name = "PictBox_Right"
        Me.PictBox_Right.Size = New System.Drawing.Size(22, 40)
        Me.PictBox_Right.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictBox_Right.TabIndex = 6
        Me.PictBox_Right.TabStop = False
        '
        'PicBox_Close
        '
        Me.PicBox_Close.Image = My.Resources.Resources.closeImg
        Me.PicBox_Close.Location = New System.Drawing.Point(915, 14)
        Me.PicBox_Close.Name = "PicBox_Close"
        Me.PicBox_Close.Size = New System.Drawing.Size(30, 30)
        Me.PicBox_Close.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PicBox_Close.TabIndex = 7
        Me.PicBox_Close.TabStop = False
        '
        'Panel_left
        '
        Me.Panel_left.Location = New System.Drawing.Point(0, 50)
        Me.Panel_left.Name = "Panel_left"
        Me.Panel_left.Size = New System.Drawing.Size(85, 600)
        Me.Panel_left.TabIndex = 8
        '
        'Panel_right
        '
        Me.Panel_right.Location = New System.Drawing.Point(875, 50)
        Me.Panel_right.Name = "Panel_right"
        Me.Panel_right.Size = New System.Drawing.Size(84, 600)
        Me.Panel_right.TabIndex = 9
        '
        'Panel0
        '
        Me.Panel0.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Panel0.Location = New System.Drawing.Point(382, 674)
        Me.Panel0.Name = "Panel0"
        Me.Panel0.Size = New System.Drawing.Size(56, 56)
        Me.Panel0.TabIndex = 10
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Panel1.Location = New System.Drawing.Point(452, 674)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(56, 56)
        Me.Panel1.TabIndex = 11
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Panel2.Location = New System.Drawing.Point(522, 674)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(56, 56)
        Me.Panel2.TabIndex = 11
        '
        'Panel_Head
        '
        Me.Panel_Head.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Head.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Head.Name = "Panel_Head"
        Me.Panel_Head.Size = New System.Drawing.Size(960, 48)
        Me.Panel_Head.TabIndex = 12
        '
        'BackgroundWorker1
        '
        '
        'FormPicture
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ClientSize = New System.Drawing.Size(960, 750)
        Me.Controls.Add(Me.PictureBox0)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PicBox_Close)
        Me.Controls.Add(Me.PictBox_Right)
        Me.Controls.Add(Me.PictBox_Left)
        Me.Controls.Add(Me.MaxPicBox)
        Me.Controls.Add(Me.Panel_left)
        Me.Controls.Add(Me.Panel_right)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel0)
        Me.Controls.Add(Me.Panel_Head)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FormPicture"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Form1"
        CType(Me.MaxPicBox, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictBox_Left, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictBox_Right, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBox_Close, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MaxPicBox As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox0 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictBox_Left As System.Windows.Forms.PictureBox
    Friend WithEvents PictBox_Right As System.Windows.Forms.PictureBox
    Friend WithEvents PicBox_Close As System.Windows.Forms.PictureBox
    Friend WithEvents Panel_left As System.Windows.Forms.Panel
    Friend WithEvents Panel_right As System.Windows.Forms.Panel
    Friend WithEvents Panel0 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel_Head As System.Windows.Forms.Panel
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
End Class
