<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyReadDiscussNewMsg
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
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel_Detail = New System.Windows.Forms.Panel()
        Me.MyDiscussList1 = New EvteLor.MyDiscussList()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel_ReadFormReply = New System.Windows.Forms.Panel()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox6 = New System.Windows.Forms.PictureBox()
        Me.PanelNoScrollOnFocus2 = New EvteLor.PanelNoScrollOnFocus()
        Me.MyDiscussNewPostList1 = New EvteLor.MyReadDiscussNewPostList()
        Me.PanelNoScrollOnFocus1 = New EvteLor.PanelNoScrollOnFocus()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel_Detail.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel_ReadFormReply.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelNoScrollOnFocus2.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.EvteLor.My.Resources.Resources.Returnbtn
        Me.PictureBox1.Location = New System.Drawing.Point(349, 472)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(69, 37)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Panel_Detail
        '
        Me.Panel_Detail.Controls.Add(Me.MyDiscussList1)
        Me.Panel_Detail.Controls.Add(Me.PictureBox2)
        Me.Panel_Detail.Location = New System.Drawing.Point(0, 550)
        Me.Panel_Detail.Name = "Panel_Detail"
        Me.Panel_Detail.Size = New System.Drawing.Size(450, 510)
        Me.Panel_Detail.TabIndex = 2
        Me.Panel_Detail.Visible = False
        '
        'MyDiscussList1
        '
        Me.MyDiscussList1.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussList1.Name = "MyDiscussList1"
        Me.MyDiscussList1.Size = New System.Drawing.Size(450, 435)
        Me.MyDiscussList1.TabIndex = 3
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = Global.EvteLor.My.Resources.Resources.Returnbtn
        Me.PictureBox2.Location = New System.Drawing.Point(338, 456)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(68, 37)
        Me.PictureBox2.TabIndex = 2
        Me.PictureBox2.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(450, 45)
        Me.Panel1.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(184, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "新消息"
        '
        'Panel_ReadFormReply
        '
        Me.Panel_ReadFormReply.BackColor = System.Drawing.Color.White
        Me.Panel_ReadFormReply.Controls.Add(Me.PictureBox3)
        Me.Panel_ReadFormReply.Controls.Add(Me.TextBox2)
        Me.Panel_ReadFormReply.Controls.Add(Me.PictureBox5)
        Me.Panel_ReadFormReply.Controls.Add(Me.PictureBox6)
        Me.Panel_ReadFormReply.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_ReadFormReply.Location = New System.Drawing.Point(0, 1866)
        Me.Panel_ReadFormReply.Name = "Panel_ReadFormReply"
        Me.Panel_ReadFormReply.Size = New System.Drawing.Size(450, 134)
        Me.Panel_ReadFormReply.TabIndex = 64
        Me.Panel_ReadFormReply.Visible = False
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = Global.EvteLor.My.Resources.Resources.cancel
        Me.PictureBox3.Location = New System.Drawing.Point(290, 88)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(64, 34)
        Me.PictureBox3.TabIndex = 3
        Me.PictureBox3.TabStop = False
        '
        'TextBox2
        '
        Me.TextBox2.BackColor = System.Drawing.Color.White
        Me.TextBox2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox2.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TextBox2.Location = New System.Drawing.Point(30, 22)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(390, 50)
        Me.TextBox2.TabIndex = 2
        '
        'PictureBox5
        '
        Me.PictureBox5.Image = Global.EvteLor.My.Resources.Resources.send_unable
        Me.PictureBox5.Location = New System.Drawing.Point(364, 88)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(64, 34)
        Me.PictureBox5.TabIndex = 1
        Me.PictureBox5.TabStop = False
        '
        'PictureBox6
        '
        Me.PictureBox6.Image = Global.EvteLor.My.Resources.Resources.Rec430
        Me.PictureBox6.Location = New System.Drawing.Point(18, 12)
        Me.PictureBox6.Name = "PictureBox6"
        Me.PictureBox6.Size = New System.Drawing.Size(410, 68)
        Me.PictureBox6.TabIndex = 0
        Me.PictureBox6.TabStop = False
        '
        'PanelNoScrollOnFocus2
        '
        Me.PanelNoScrollOnFocus2.Controls.Add(Me.MyDiscussNewPostList1)
        Me.PanelNoScrollOnFocus2.Location = New System.Drawing.Point(0, 45)
        Me.PanelNoScrollOnFocus2.Name = "PanelNoScrollOnFocus2"
        Me.PanelNoScrollOnFocus2.Size = New System.Drawing.Size(450, 411)
        Me.PanelNoScrollOnFocus2.TabIndex = 4
        '
        'MyDiscussNewPostList1
        '
        Me.MyDiscussNewPostList1.Location = New System.Drawing.Point(0, 0)
        Me.MyDiscussNewPostList1.Name = "MyDiscussNewPostList1"
        Me.MyDiscussNewPostList1.Size = New System.Drawing.Size(450, 409)
        Me.MyDiscussNewPostList1.TabIndex = 6
        '
        'PanelNoScrollOnFocus1
        '
        Me.PanelNoScrollOnFocus1.AutoSize = True
        Me.PanelNoScrollOnFocus1.Location = New System.Drawing.Point(0, 45)
        Me.PanelNoScrollOnFocus1.Name = "PanelNoScrollOnFocus1"
        Me.PanelNoScrollOnFocus1.Size = New System.Drawing.Size(450, 425)
        Me.PanelNoScrollOnFocus1.TabIndex = 0
        '
        'MyReadDiscussNewMsg
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel_ReadFormReply)
        Me.Controls.Add(Me.PanelNoScrollOnFocus2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel_Detail)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "MyReadDiscussNewMsg"
        Me.Size = New System.Drawing.Size(450, 2000)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel_Detail.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel_ReadFormReply.ResumeLayout(False)
        Me.Panel_ReadFormReply.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelNoScrollOnFocus2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel_Detail As System.Windows.Forms.Panel
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PanelNoScrollOnFocus1 As EvteLor.PanelNoScrollOnFocus
    Friend WithEvents PanelNoScrollOnFocus2 As EvteLor.PanelNoScrollOnFocus
    Friend WithEvents MyDiscussList1 As EvteLor.MyDiscussList
    Friend WithEvents Panel_ReadFormReply As System.Windows.Forms.Panel
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents PictureBox5 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox6 As System.Windows.Forms.PictureBox
    Friend WithEvents MyDiscussNewPostList1 As EvteLor.MyReadDiscussNewPostList
End Class
