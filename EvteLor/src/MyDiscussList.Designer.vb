<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyDiscussList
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

    ''' <summary>
    ''' DiscussPanel holds LinkLabel1..39 (replies) and RichTextBox1..20 (post texts), which the
    ''' paint pass places; jSRichTextBoxn only measures. The two reply panels sit at the bottom:
    ''' Panel_MainFormReply for the 550 layout, Panel_ReadFormReply (placed by code) for the reader.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.MyVScrollBar = New System.Windows.Forms.VScrollBar()
        Me.DiscussPanel = New System.Windows.Forms.Panel()
        Me.PictureBox7 = New System.Windows.Forms.PictureBox()
        Me.But_NewMsg = New System.Windows.Forms.Button()
        Me.jSRichTextBoxn = New System.Windows.Forms.RichTextBox()
        Me.Panel_MainFormReply = New System.Windows.Forms.Panel()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.Panel_ReadFormReply = New System.Windows.Forms.Panel()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.PictureBox5 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.DiscussPanel.SuspendLayout()
        Me.Panel_MainFormReply.SuspendLayout()
        Me.Panel_ReadFormReply.SuspendLayout()
        Me.SuspendLayout()
        '
        'MyVScrollBar
        '
        Me.MyVScrollBar.Dock = System.Windows.Forms.DockStyle.Right
        Me.MyVScrollBar.Location = New System.Drawing.Point(644, 0)
        Me.MyVScrollBar.Maximum = 0
        Me.MyVScrollBar.Name = "MyVScrollBar"
        Me.MyVScrollBar.Size = New System.Drawing.Size(17, 596)
        Me.MyVScrollBar.TabIndex = 1
        '
        'DiscussPanel
        '
        Me.DiscussPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        For i As Integer = 1 To 39
            Dim link As New System.Windows.Forms.LinkLabel()
            link.Name = "LinkLabel" & i.ToString
            link.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
            link.LinkColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(186, Byte), Integer), CType(CType(201, Byte), Integer))
            link.ForeColor = System.Drawing.Color.FromArgb(CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer), CType(CType(51, Byte), Integer))
            link.Visible = False
            Me.DiscussPanel.Controls.Add(link)
        Next
        For i As Integer = 1 To 20
            Dim rtb As New System.Windows.Forms.RichTextBox()
            rtb.Name = "RichTextBox" & i.ToString
            rtb.BorderStyle = System.Windows.Forms.BorderStyle.None
            rtb.ReadOnly = True
            rtb.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
            rtb.Visible = False
            Me.DiscussPanel.Controls.Add(rtb)
        Next
        Me.RichTextBox1 = CType(Me.DiscussPanel.Controls("RichTextBox1"), System.Windows.Forms.RichTextBox)
        Me.RichTextBox2 = CType(Me.DiscussPanel.Controls("RichTextBox2"), System.Windows.Forms.RichTextBox)
        Me.RichTextBox3 = CType(Me.DiscussPanel.Controls("RichTextBox3"), System.Windows.Forms.RichTextBox)
        Me.DiscussPanel.Controls.Add(Me.PictureBox7)
        Me.DiscussPanel.Controls.Add(Me.But_NewMsg)
        Me.DiscussPanel.Controls.Add(Me.jSRichTextBoxn)
        Me.DiscussPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DiscussPanel.Location = New System.Drawing.Point(0, 0)
        Me.DiscussPanel.Name = "DiscussPanel"
        Me.DiscussPanel.Size = New System.Drawing.Size(644, 596)
        Me.DiscussPanel.TabIndex = 0
        '
        'PictureBox7
        '
        Me.PictureBox7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.PictureBox7.Image = Global.EvteLor.My.Resources.Resources.pc_not_data
        Me.PictureBox7.Location = New System.Drawing.Point(275, 277)
        Me.PictureBox7.Name = "PictureBox7"
        Me.PictureBox7.Size = New System.Drawing.Size(100, 100)
        Me.PictureBox7.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox7.TabStop = False
        Me.PictureBox7.Visible = False
        '
        'But_NewMsg
        '
        Me.But_NewMsg.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(187, Byte), Integer), CType(CType(201, Byte), Integer))
        Me.But_NewMsg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.But_NewMsg.ForeColor = System.Drawing.Color.White
        Me.But_NewMsg.Location = New System.Drawing.Point(260, 16)
        Me.But_NewMsg.Name = "But_NewMsg"
        Me.But_NewMsg.Size = New System.Drawing.Size(124, 30)
        Me.But_NewMsg.TabStop = False
        Me.But_NewMsg.UseVisualStyleBackColor = False
        Me.But_NewMsg.Visible = False
        '
        'jSRichTextBoxn
        '
        Me.jSRichTextBoxn.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.jSRichTextBoxn.Font = New System.Drawing.Font("微软雅黑", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel)
        Me.jSRichTextBoxn.Location = New System.Drawing.Point(0, -3000)
        Me.jSRichTextBoxn.Name = "jSRichTextBoxn"
        Me.jSRichTextBoxn.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.jSRichTextBoxn.Size = New System.Drawing.Size(550, 20)
        Me.jSRichTextBoxn.TabStop = False
        '
        'Panel_MainFormReply
        '
        Me.Panel_MainFormReply.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel_MainFormReply.BackColor = System.Drawing.Color.White
        Me.Panel_MainFormReply.Controls.Add(Me.PictureBox4)
        Me.Panel_MainFormReply.Controls.Add(Me.TextBox1)
        Me.Panel_MainFormReply.Controls.Add(Me.PictureBox3)
        Me.Panel_MainFormReply.Location = New System.Drawing.Point(0, 462)
        Me.Panel_MainFormReply.Name = "Panel_MainFormReply"
        Me.Panel_MainFormReply.Size = New System.Drawing.Size(644, 134)
        Me.Panel_MainFormReply.TabIndex = 2
        Me.Panel_MainFormReply.Visible = False
        '
        'TextBox1
        '
        Me.TextBox1.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TextBox1.Location = New System.Drawing.Point(29, 22)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(585, 50)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Tag = "|"
        '
        'PictureBox3
        '
        Me.PictureBox3.Enabled = False
        Me.PictureBox3.Image = Global.EvteLor.My.Resources.Resources.send_unable
        Me.PictureBox3.Location = New System.Drawing.Point(550, 89)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(64, 34)
        Me.PictureBox3.TabStop = False
        '
        'PictureBox4
        '
        Me.PictureBox4.Image = Global.EvteLor.My.Resources.Resources.cancel
        Me.PictureBox4.Location = New System.Drawing.Point(480, 89)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(64, 34)
        Me.PictureBox4.TabStop = False
        '
        'Panel_ReadFormReply
        '
        Me.Panel_ReadFormReply.BackColor = System.Drawing.Color.White
        Me.Panel_ReadFormReply.Controls.Add(Me.PictureBox1)
        Me.Panel_ReadFormReply.Controls.Add(Me.TextBox2)
        Me.Panel_ReadFormReply.Controls.Add(Me.PictureBox5)
        Me.Panel_ReadFormReply.Location = New System.Drawing.Point(0, 462)
        Me.Panel_ReadFormReply.Name = "Panel_ReadFormReply"
        Me.Panel_ReadFormReply.Size = New System.Drawing.Size(450, 134)
        Me.Panel_ReadFormReply.TabIndex = 3
        Me.Panel_ReadFormReply.Visible = False
        '
        'TextBox2
        '
        Me.TextBox2.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TextBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.TextBox2.Location = New System.Drawing.Point(30, 22)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(390, 50)
        Me.TextBox2.TabIndex = 0
        Me.TextBox2.Tag = "|"
        '
        'PictureBox5
        '
        Me.PictureBox5.Enabled = False
        Me.PictureBox5.Image = Global.EvteLor.My.Resources.Resources.send_unable
        Me.PictureBox5.Location = New System.Drawing.Point(356, 88)
        Me.PictureBox5.Name = "PictureBox5"
        Me.PictureBox5.Size = New System.Drawing.Size(64, 34)
        Me.PictureBox5.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = Global.EvteLor.My.Resources.Resources.cancel
        Me.PictureBox1.Location = New System.Drawing.Point(286, 88)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(64, 34)
        Me.PictureBox1.TabStop = False
        '
        'MyDiscussList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.Controls.Add(Me.Panel_MainFormReply)
        Me.Controls.Add(Me.Panel_ReadFormReply)
        Me.Controls.Add(Me.DiscussPanel)
        Me.Controls.Add(Me.MyVScrollBar)
        Me.Name = "MyDiscussList"
        Me.Size = New System.Drawing.Size(661, 596)
        Me.DiscussPanel.ResumeLayout(False)
        Me.Panel_MainFormReply.ResumeLayout(False)
        Me.Panel_MainFormReply.PerformLayout()
        Me.Panel_ReadFormReply.ResumeLayout(False)
        Me.Panel_ReadFormReply.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox

End Class
