<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyDiscussNewMsg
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
        Me.Panel_Detial = New System.Windows.Forms.Panel()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.MyDetialList = New EvteLor.MyDiscussList()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Panel_MainFormReply = New System.Windows.Forms.Panel()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PanelNoScrollOnFocus1 = New EvteLor.PanelNoScrollOnFocus()
        Me.MyDiscussNewPostList1 = New EvteLor.MyDiscussNewPostList()
        Me.Panel_Detial.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_MainFormReply.SuspendLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelNoScrollOnFocus1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Detial
        '
        Me.Panel_Detial.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_Detial.Controls.Add(Me.PictureBox1)
        Me.Panel_Detial.Controls.Add(Me.MyDetialList)
        Me.Panel_Detial.Location = New System.Drawing.Point(0, 577)
        Me.Panel_Detial.Name = "Panel_Detial"
        Me.Panel_Detial.Size = New System.Drawing.Size(660, 731)
        Me.Panel_Detial.TabIndex = 4
        Me.Panel_Detial.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.EvteLor.My.Resources.Resources.Returnbtn
        Me.PictureBox1.Location = New System.Drawing.Point(569, 578)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(69, 37)
        Me.PictureBox1.TabIndex = 5
        Me.PictureBox1.TabStop = False
        '
        'MyDetialList
        '
        Me.MyDetialList.Location = New System.Drawing.Point(0, 2)
        Me.MyDetialList.Name = "MyDetialList"
        Me.MyDetialList.Size = New System.Drawing.Size(660, 551)
        Me.MyDetialList.TabIndex = 3
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.EvteLor.My.Resources.Resources.Returnbtn
        Me.PictureBox2.Location = New System.Drawing.Point(570, 532)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(68, 37)
        Me.PictureBox2.TabIndex = 6
        Me.PictureBox2.TabStop = False
        '
        'Panel_MainFormReply
        '
        Me.Panel_MainFormReply.BackColor = System.Drawing.Color.White
        Me.Panel_MainFormReply.Controls.Add(Me.PictureBox4)
        Me.Panel_MainFormReply.Controls.Add(Me.TextBox1)
        Me.Panel_MainFormReply.Controls.Add(Me.PictureBox3)
        Me.Panel_MainFormReply.Controls.Add(Me.PictureBox5)
        Me.Panel_MainFormReply.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_MainFormReply.Location = New System.Drawing.Point(0, 1866)
        Me.Panel_MainFormReply.Name = "Panel_MainFormReply"
        Me.Panel_MainFormReply.Size = New System.Drawing.Size(661, 134)
        Me.Panel_MainFormReply.TabIndex = 64
        Me.Panel_MainFormReply.Visible = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = Global.EvteLor.My.Resources.Resources.cancel
        Me.PictureBox4.Location = New System.Drawing.Point(507, 89)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(64, 34)
        Me.PictureBox4.TabIndex = 3
        Me.PictureBox4.TabStop = False
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.White
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TextBox1.Location = New System.Drawing.Point(29, 22)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(601, 50)
        Me.TextBox1.TabIndex = 2
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = Global.EvteLor.My.Resources.Resources.send_unable
        Me.PictureBox3.Location = New System.Drawing.Point(577, 89)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(64, 34)
        Me.PictureBox3.TabIndex = 1
        Me.PictureBox3.TabStop = False
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = Global.EvteLor.My.Resources.Resources.Rec
        Me.PictureBox5.Location = New System.Drawing.Point(17, 12)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(624, 68)
        Me.PictureBox5.TabIndex = 0
        Me.PictureBox5.TabStop = False
        '
        'PanelNoScrollOnFocus1
        '
        Me.PanelNoScrollOnFocus1.BackColor = System.Drawing.Color.WhiteSmoke
        Me.PanelNoScrollOnFocus1.Controls.Add(Me.MyDiscussNewPostList1)
        Me.PanelNoScrollOnFocus1.Location = New System.Drawing.Point(0, 0)
        Me.PanelNoScrollOnFocus1.Name = "PanelNoScrollOnFocus1"
        Me.PanelNoScrollOnFocus1.Size = New System.Drawing.Size(661, 499)
        Me.PanelNoScrollOnFocus1.TabIndex = 0
        '
        'MyDiscussNewPostList1
        '
        Me.MyDiscussNewPostList1.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussNewPostList1.Name = "MyDiscussNewPostList1"
        Me.MyDiscussNewPostList1.Size = New System.Drawing.Size(659, 496)
        Me.MyDiscussNewPostList1.TabIndex = 0
        '
        'MyDiscussNewMsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Controls.Add(Me.Panel_MainFormReply)
        Me.Controls.Add(Me.Panel_Detial)
        Me.Controls.Add(Me.PanelNoScrollOnFocus1)
        Me.Controls.Add(Me.PictureBox2)
        Me.Name = "MyDiscussNewMsg"
        Me.Size = New System.Drawing.Size(661, 2000)
        Me.Panel_Detial.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_MainFormReply.ResumeLayout(False)
        Me.Panel_MainFormReply.PerformLayout()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelNoScrollOnFocus1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelNoScrollOnFocus1 As EvteLor.PanelNoScrollOnFocus
    Friend WithEvents MyDetialList As EvteLor.MyDiscussList
    Friend WithEvents Panel_Detial As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel_MainFormReply As System.Windows.Forms.Panel
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents MyDiscussNewPostList1 As EvteLor.MyDiscussNewPostList

End Class
