<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPayPwd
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
        Me.Pan_Head = New System.Windows.Forms.Panel()
        Me.Pic_Close = New System.Windows.Forms.PictureBox()
        Me.Lab_Getbook = New System.Windows.Forms.Label()
        Me.Pan_Key = New System.Windows.Forms.Panel()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Lab_Buy = New System.Windows.Forms.Label()
        Me.Txt_key = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Pic_text_boder = New System.Windows.Forms.PictureBox()
        Me.Btn_UP = New System.Windows.Forms.Button()
        Me.Pan_Head.SuspendLayout()
        CType(Me.Pic_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_Key.SuspendLayout()
        CType(Me.Pic_text_boder, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pan_Head
        '
        Me.Pan_Head.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(181, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.Pan_Head.Controls.Add(Me.Pic_Close)
        Me.Pan_Head.Controls.Add(Me.Lab_Getbook)
        Me.Pan_Head.Dock = System.Windows.Forms.DockStyle.Top
        Me.Pan_Head.Location = New System.Drawing.Point(0, 0)
        Me.Pan_Head.Name = "Pan_Head"
        Me.Pan_Head.Size = New System.Drawing.Size(380, 44)
        Me.Pan_Head.TabIndex = 5
        '
        'Pic_Close
        '
        Me.Pic_Close.Image = Global.EvteLor.My.Resources.Resources.close
        Me.Pic_Close.Location = New System.Drawing.Point(337, 0)
        Me.Pic_Close.Name = "Pic_Close"
        Me.Pic_Close.Size = New System.Drawing.Size(36, 44)
        Me.Pic_Close.TabIndex = 1
        Me.Pic_Close.TabStop = False
        '
        'Lab_Getbook
        '
        Me.Lab_Getbook.AutoSize = True
        Me.Lab_Getbook.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Getbook.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Lab_Getbook.Location = New System.Drawing.Point(8, 9)
        Me.Lab_Getbook.Name = "Lab_Getbook"
        Me.Lab_Getbook.Size = New System.Drawing.Size(90, 21)
        Me.Lab_Getbook.TabIndex = 0
        Me.Lab_Getbook.Text = "获取完整版"
        '
        'Pan_Key
        '
        Me.Pan_Key.Controls.Add(Me.Label1)
        Me.Pan_Key.Controls.Add(Me.Lab_Buy)
        Me.Pan_Key.Controls.Add(Me.Txt_key)
        Me.Pan_Key.Controls.Add(Me.btnOk)
        Me.Pan_Key.Controls.Add(Me.Pic_text_boder)
        Me.Pan_Key.Controls.Add(Me.Btn_UP)
        Me.Pan_Key.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Pan_Key.Location = New System.Drawing.Point(0, 44)
        Me.Pan_Key.Name = "Pan_Key"
        Me.Pan_Key.Size = New System.Drawing.Size(380, 197)
        Me.Pan_Key.TabIndex = 12
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("宋体", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Label1.Location = New System.Drawing.Point(244, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(124, 13)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "忘记蓝豆消费密码？"
        '
        'Lab_Buy
        '
        Me.Lab_Buy.AutoSize = True
        Me.Lab_Buy.Font = New System.Drawing.Font("宋体", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Lab_Buy.Location = New System.Drawing.Point(12, 18)
        Me.Lab_Buy.Name = "Lab_Buy"
        Me.Lab_Buy.Size = New System.Drawing.Size(157, 15)
        Me.Lab_Buy.TabIndex = 13
        Me.Lab_Buy.Text = "请输入蓝豆消费密码："
        '
        'Txt_key
        '
        Me.Txt_key.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Txt_key.Font = New System.Drawing.Font("宋体", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.Txt_key.Location = New System.Drawing.Point(42, 60)
        Me.Txt_key.Name = "Txt_key"
        Me.Txt_key.PasswordChar = Global.Microsoft.VisualBasic.ChrW(8226)
        Me.Txt_key.Size = New System.Drawing.Size(316, 18)
        Me.Txt_key.TabIndex = 6
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.White
        Me.btnOk.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.btnOk.Location = New System.Drawing.Point(263, 146)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(110, 32)
        Me.btnOk.TabIndex = 8
        Me.btnOk.Text = "确定"
        Me.btnOk.UseVisualStyleBackColor = False
        '
        'Pic_text_boder
        '
        Me.Pic_text_boder.Image = Global.EvteLor.My.Resources.Resources.input_box
        Me.Pic_text_boder.Location = New System.Drawing.Point(8, 50)
        Me.Pic_text_boder.Name = "Pic_text_boder"
        Me.Pic_text_boder.Size = New System.Drawing.Size(364, 40)
        Me.Pic_text_boder.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_text_boder.TabIndex = 3
        Me.Pic_text_boder.TabStop = False
        '
        'Btn_UP
        '
        Me.Btn_UP.BackColor = System.Drawing.Color.White
        Me.Btn_UP.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.Btn_UP.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Btn_UP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(153, Byte), Integer), CType(CType(124, Byte), Integer), CType(CType(78, Byte), Integer))
        Me.Btn_UP.Location = New System.Drawing.Point(130, 146)
        Me.Btn_UP.Name = "Btn_UP"
        Me.Btn_UP.Size = New System.Drawing.Size(110, 32)
        Me.Btn_UP.TabIndex = 7
        Me.Btn_UP.Text = "取消"
        Me.Btn_UP.UseVisualStyleBackColor = False
        '
        'FrmPayPwd
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(380, 241)
        Me.Controls.Add(Me.Pan_Key)
        Me.Controls.Add(Me.Pan_Head)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FrmPayPwd"
        Me.Text = "FrmPayPwd"
        Me.Pan_Head.ResumeLayout(False)
        Me.Pan_Head.PerformLayout()
        CType(Me.Pic_Close, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_Key.ResumeLayout(False)
        Me.Pan_Key.PerformLayout()
        CType(Me.Pic_text_boder, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pan_Head As System.Windows.Forms.Panel
    Friend WithEvents Pic_Close As System.Windows.Forms.PictureBox
    Friend WithEvents Lab_Getbook As System.Windows.Forms.Label
    Friend WithEvents Pan_Key As System.Windows.Forms.Panel
    Friend WithEvents Txt_key As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Pic_text_boder As System.Windows.Forms.PictureBox
    Friend WithEvents Btn_UP As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Lab_Buy As System.Windows.Forms.Label
End Class
