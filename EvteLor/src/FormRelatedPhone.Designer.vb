<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormRelatedPhone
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
        Me.Panel_Head = New System.Windows.Forms.Panel()
        Me.Lab_Head = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Lab_Key = New System.Windows.Forms.Label()
        Me.Panel_Key = New System.Windows.Forms.Panel()
        Me.TextPhoneNumber = New System.Windows.Forms.TextBox()
        Me.TextKey = New System.Windows.Forms.TextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.PicBox_Cancle = New System.Windows.Forms.PictureBox()
        Me.PictBox_Related = New System.Windows.Forms.PictureBox()
        Me.Pane_MsgOk = New System.Windows.Forms.Panel()
        Me.Lab_Text = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel_Close = New System.Windows.Forms.Panel()
        Me.Lab_Close = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.Panel_Head.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Key.SuspendLayout()
        CType(Me.PicBox_Cancle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictBox_Related, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pane_MsgOk.SuspendLayout()
        Me.Panel_Close.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Head
        '
        Me.Panel_Head.Controls.Add(Me.Panel8)
        Me.Panel_Head.Controls.Add(Me.Panel6)
        Me.Panel_Head.Controls.Add(Me.Panel3)
        Me.Panel_Head.Controls.Add(Me.Panel4)
        Me.Panel_Head.Controls.Add(Me.Lab_Head)
        Me.Panel_Head.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Head.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Head.Name = "Panel_Head"
        Me.Panel_Head.Size = New System.Drawing.Size(420, 50)
        Me.Panel_Head.TabIndex = 0
        '
        'Lab_Head
        '
        Me.Lab_Head.AutoSize = True
        Me.Lab_Head.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Head.Location = New System.Drawing.Point(14, 20)
        Me.Lab_Head.Name = "Lab_Head"
        Me.Lab_Head.Size = New System.Drawing.Size(279, 20)
        Me.Lab_Head.TabIndex = 0
        Me.Lab_Head.Text = "提示：关联手机后可获得讨论区更多权限"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label2.Location = New System.Drawing.Point(26, 69)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 20)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "手机号："
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label3.Location = New System.Drawing.Point(26, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(69, 20)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "验证码："
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.EvteLor.My.Resources.Resources.phoneNumber
        Me.PictureBox1.Location = New System.Drawing.Point(18, 59)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(384, 40)
        Me.PictureBox1.TabIndex = 8
        Me.PictureBox1.TabStop = False
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.EvteLor.My.Resources.Resources.key
        Me.PictureBox2.Location = New System.Drawing.Point(18, 113)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(384, 40)
        Me.PictureBox2.TabIndex = 9
        Me.PictureBox2.TabStop = False
        '
        'Lab_Key
        '
        Me.Lab_Key.AutoSize = True
        Me.Lab_Key.BackColor = System.Drawing.Color.Transparent
        Me.Lab_Key.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Key.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.Lab_Key.Location = New System.Drawing.Point(18, 9)
        Me.Lab_Key.Name = "Lab_Key"
        Me.Lab_Key.Size = New System.Drawing.Size(84, 20)
        Me.Lab_Key.TabIndex = 10
        Me.Lab_Key.Text = "获取验证码"
        '
        'Panel_Key
        '
        Me.Panel_Key.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(218, Byte), Integer), CType(CType(218, Byte), Integer))
        Me.Panel_Key.Controls.Add(Me.Lab_Key)
        Me.Panel_Key.Location = New System.Drawing.Point(281, 114)
        Me.Panel_Key.Name = "Panel_Key"
        Me.Panel_Key.Size = New System.Drawing.Size(120, 38)
        Me.Panel_Key.TabIndex = 11
        '
        'TextPhoneNumber
        '
        Me.TextPhoneNumber.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextPhoneNumber.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextPhoneNumber.ForeColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TextPhoneNumber.Location = New System.Drawing.Point(94, 69)
        Me.TextPhoneNumber.Name = "TextPhoneNumber"
        Me.TextPhoneNumber.Size = New System.Drawing.Size(197, 20)
        Me.TextPhoneNumber.TabIndex = 12
        Me.TextPhoneNumber.Text = "请输入手机号"
        '
        'TextKey
        '
        Me.TextKey.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextKey.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextKey.ForeColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(191, Byte), Integer))
        Me.TextKey.Location = New System.Drawing.Point(95, 123)
        Me.TextKey.Name = "TextKey"
        Me.TextKey.Size = New System.Drawing.Size(164, 20)
        Me.TextKey.TabIndex = 13
        Me.TextKey.Text = "请输入验证码"
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'PicBox_Cancle
        '
        Me.PicBox_Cancle.Image = Global.EvteLor.My.Resources.Resources.cancel
        Me.PicBox_Cancle.Location = New System.Drawing.Point(263, 168)
        Me.PicBox_Cancle.Name = "PicBox_Cancle"
        Me.PicBox_Cancle.Size = New System.Drawing.Size(64, 34)
        Me.PicBox_Cancle.TabIndex = 14
        Me.PicBox_Cancle.TabStop = False
        '
        'PictBox_Related
        '
        Me.PictBox_Related.Image = Global.EvteLor.My.Resources.Resources.confirm
        Me.PictBox_Related.Location = New System.Drawing.Point(337, 168)
        Me.PictBox_Related.Name = "PictBox_Related"
        Me.PictBox_Related.Size = New System.Drawing.Size(64, 34)
        Me.PictBox_Related.TabIndex = 15
        Me.PictBox_Related.TabStop = False
        '
        'Pane_MsgOk
        '
        Me.Pane_MsgOk.Controls.Add(Me.Lab_Text)
        Me.Pane_MsgOk.Controls.Add(Me.Panel1)
        Me.Pane_MsgOk.Controls.Add(Me.Panel_Close)
        Me.Pane_MsgOk.Location = New System.Drawing.Point(0, 235)
        Me.Pane_MsgOk.Name = "Pane_MsgOk"
        Me.Pane_MsgOk.Size = New System.Drawing.Size(420, 110)
        Me.Pane_MsgOk.TabIndex = 16
        '
        'Lab_Text
        '
        Me.Lab_Text.AutoSize = True
        Me.Lab_Text.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Text.Location = New System.Drawing.Point(42, 17)
        Me.Lab_Text.Name = "Lab_Text"
        Me.Lab_Text.Size = New System.Drawing.Size(335, 20)
        Me.Lab_Text.TabIndex = 2
        Me.Lab_Text.Text = "你也可以在【设置】>【账号安全】中更换手机号"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Black
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 54)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(420, 1)
        Me.Panel1.TabIndex = 1
        '
        'Panel_Close
        '
        Me.Panel_Close.Controls.Add(Me.Lab_Close)
        Me.Panel_Close.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Close.Location = New System.Drawing.Point(0, 55)
        Me.Panel_Close.Name = "Panel_Close"
        Me.Panel_Close.Size = New System.Drawing.Size(420, 55)
        Me.Panel_Close.TabIndex = 0
        '
        'Lab_Close
        '
        Me.Lab_Close.AutoSize = True
        Me.Lab_Close.Font = New System.Drawing.Font("微软雅黑", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Close.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.Lab_Close.Location = New System.Drawing.Point(183, 18)
        Me.Lab_Close.Name = "Lab_Close"
        Me.Lab_Close.Size = New System.Drawing.Size(54, 20)
        Me.Lab_Close.TabIndex = 0
        Me.Lab_Close.Text = "知道了"
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(420, 1)
        Me.Panel4.TabIndex = 15
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 219)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(420, 1)
        Me.Panel2.TabIndex = 17
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 1)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(420, 1)
        Me.Panel3.TabIndex = 18
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel5.Location = New System.Drawing.Point(419, 50)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1, 169)
        Me.Panel5.TabIndex = 18
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(419, 2)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1, 48)
        Me.Panel6.TabIndex = 19
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(0, 50)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1, 169)
        Me.Panel7.TabIndex = 19
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel8.Location = New System.Drawing.Point(0, 2)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1, 48)
        Me.Panel8.TabIndex = 20
        '
        'FormRelatedPhone
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(420, 220)
        Me.Controls.Add(Me.Panel7)
        Me.Controls.Add(Me.Panel5)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Pane_MsgOk)
        Me.Controls.Add(Me.PictBox_Related)
        Me.Controls.Add(Me.PicBox_Cancle)
        Me.Controls.Add(Me.TextKey)
        Me.Controls.Add(Me.TextPhoneNumber)
        Me.Controls.Add(Me.Panel_Key)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Panel_Head)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FormRelatedPhone"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormRelatedPhone"
        Me.Panel_Head.ResumeLayout(False)
        Me.Panel_Head.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Key.ResumeLayout(False)
        Me.Panel_Key.PerformLayout()
        CType(Me.PicBox_Cancle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictBox_Related, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pane_MsgOk.ResumeLayout(False)
        Me.Pane_MsgOk.PerformLayout()
        Me.Panel_Close.ResumeLayout(False)
        Me.Panel_Close.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Panel_Head As System.Windows.Forms.Panel
    Friend WithEvents Lab_Head As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Lab_Key As System.Windows.Forms.Label
    Friend WithEvents Panel_Key As System.Windows.Forms.Panel
    Friend WithEvents TextPhoneNumber As System.Windows.Forms.TextBox
    Friend WithEvents TextKey As System.Windows.Forms.TextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents PicBox_Cancle As System.Windows.Forms.PictureBox
    Friend WithEvents PictBox_Related As System.Windows.Forms.PictureBox
    Friend WithEvents Pane_MsgOk As System.Windows.Forms.Panel
    Friend WithEvents Panel_Close As System.Windows.Forms.Panel
    Friend WithEvents Lab_Close As System.Windows.Forms.Label
    Friend WithEvents Lab_Text As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
    Friend WithEvents Panel8 As System.Windows.Forms.Panel
    Friend WithEvents Panel7 As System.Windows.Forms.Panel
End Class
