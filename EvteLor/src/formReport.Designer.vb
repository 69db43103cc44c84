<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormReport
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
        Me.pane_Head = New System.Windows.Forms.Panel()
        Me.lab_Report = New System.Windows.Forms.Label()
        Me.PicBox_Close = New System.Windows.Forms.PictureBox()
        Me.RadBtn_First = New System.Windows.Forms.RadioButton()
        Me.PicBox_ReportBtn = New System.Windows.Forms.PictureBox()
        Me.PicBox_Text = New System.Windows.Forms.PictureBox()
        Me.RadBtn_Second = New System.Windows.Forms.RadioButton()
        Me.RadBtn_Third = New System.Windows.Forms.RadioButton()
        Me.RadBtn_Others = New System.Windows.Forms.RadioButton()
        Me.TxtContent = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.pane_Head.SuspendLayout()
        CType(Me.PicBox_Close, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBox_ReportBtn, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicBox_Text, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pane_Head
        '
        Me.pane_Head.BackColor = System.Drawing.Color.FromArgb(CType(CType(229, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.pane_Head.Controls.Add(Me.Panel6)
        Me.pane_Head.Controls.Add(Me.Panel5)
        Me.pane_Head.Controls.Add(Me.Panel4)
        Me.pane_Head.Controls.Add(Me.lab_Report)
        Me.pane_Head.Controls.Add(Me.PicBox_Close)
        Me.pane_Head.Dock = System.Windows.Forms.DockStyle.Top
        Me.pane_Head.Location = New System.Drawing.Point(0, 0)
        Me.pane_Head.Name = "pane_Head"
        Me.pane_Head.Size = New System.Drawing.Size(460, 44)
        Me.pane_Head.TabIndex = 0
        '
        'lab_Report
        '
        Me.lab_Report.AutoSize = True
        Me.lab_Report.Font = New System.Drawing.Font("微软雅黑", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.lab_Report.ForeColor = System.Drawing.Color.FromArgb(CType(CType(1, Byte), Integer), CType(CType(148, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.lab_Report.Location = New System.Drawing.Point(16, 11)
        Me.lab_Report.Name = "lab_Report"
        Me.lab_Report.Size = New System.Drawing.Size(106, 21)
        Me.lab_Report.TabIndex = 1
        Me.lab_Report.Text = "选择举报原因"
        '
        'PicBox_Close
        '
        Me.PicBox_Close.Image = My.Resources.Resources.reportX
        Me.PicBox_Close.Location = New System.Drawing.Point(434, 2)
        Me.PicBox_Close.Name = "PicBox_Close"
        Me.PicBox_Close.Size = New System.Drawing.Size(14, 42)
        Me.PicBox_Close.TabIndex = 0
        Me.PicBox_Close.TabStop = False
        '
        'RadBtn_First
        '
        Me.RadBtn_First.AutoSize = True
        Me.RadBtn_First.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadBtn_First.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadBtn_First.Location = New System.Drawing.Point(18, 60)
        Me.RadBtn_First.Name = "RadBtn_First"
        Me.RadBtn_First.Size = New System.Drawing.Size(104, 23)
        Me.RadBtn_First.TabIndex = 5
        Me.RadBtn_First.TabStop = True
        Me.RadBtn_First.Text = "侵犯知识产权"
        Me.RadBtn_First.UseVisualStyleBackColor = True
        '
        'PicBox_ReportBtn
        '
        Me.PicBox_ReportBtn.Image = My.Resources.Resources.report
        Me.PicBox_ReportBtn.Location = New System.Drawing.Point(202, 129)
        Me.PicBox_ReportBtn.Name = "PicBox_ReportBtn"
        Me.PicBox_ReportBtn.Size = New System.Drawing.Size(52, 27)
        Me.PicBox_ReportBtn.TabIndex = 7
        Me.PicBox_ReportBtn.TabStop = False
        '
        'PicBox_Text
        '
        Me.PicBox_Text.Image = My.Resources.Resources.reportTEXT
        Me.PicBox_Text.Location = New System.Drawing.Point(8, 118)
        Me.PicBox_Text.Name = "PicBox_Text"
        Me.PicBox_Text.Size = New System.Drawing.Size(440, 60)
        Me.PicBox_Text.TabIndex = 8
        Me.PicBox_Text.TabStop = False
        Me.PicBox_Text.Visible = False
        '
        'RadBtn_Second
        '
        Me.RadBtn_Second.AutoSize = True
        Me.RadBtn_Second.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadBtn_Second.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadBtn_Second.Location = New System.Drawing.Point(253, 60)
        Me.RadBtn_Second.Name = "RadBtn_Second"
        Me.RadBtn_Second.Size = New System.Drawing.Size(169, 23)
        Me.RadBtn_Second.TabIndex = 9
        Me.RadBtn_Second.TabStop = True
        Me.RadBtn_Second.Text = "色情、暴力或垃圾信息等"
        Me.RadBtn_Second.UseVisualStyleBackColor = True
        '
        'RadBtn_Third
        '
        Me.RadBtn_Third.AutoSize = True
        Me.RadBtn_Third.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadBtn_Third.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadBtn_Third.Location = New System.Drawing.Point(18, 91)
        Me.RadBtn_Third.Name = "RadBtn_Third"
        Me.RadBtn_Third.Size = New System.Drawing.Size(169, 23)
        Me.RadBtn_Third.TabIndex = 10
        Me.RadBtn_Third.TabStop = True
        Me.RadBtn_Third.Text = "政治敏感或违反法律法规"
        Me.RadBtn_Third.UseVisualStyleBackColor = True
        '
        'RadBtn_Others
        '
        Me.RadBtn_Others.AutoSize = True
        Me.RadBtn_Others.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RadBtn_Others.Font = New System.Drawing.Font("微软雅黑", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RadBtn_Others.Location = New System.Drawing.Point(253, 91)
        Me.RadBtn_Others.Name = "RadBtn_Others"
        Me.RadBtn_Others.Size = New System.Drawing.Size(78, 23)
        Me.RadBtn_Others.TabIndex = 11
        Me.RadBtn_Others.TabStop = True
        Me.RadBtn_Others.Text = "其他原因"
        Me.RadBtn_Others.UseVisualStyleBackColor = True
        '
        'TxtContent
        '
        Me.TxtContent.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TxtContent.Font = New System.Drawing.Font("微软雅黑", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.TxtContent.Location = New System.Drawing.Point(22, 129)
        Me.TxtContent.MaxLength = 1000
        Me.TxtContent.Multiline = True
        Me.TxtContent.Name = "TxtContent"
        Me.TxtContent.Size = New System.Drawing.Size(416, 37)
        Me.TxtContent.TabIndex = 12
        Me.TxtContent.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 179)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(460, 1)
        Me.Panel1.TabIndex = 13
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(459, 44)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1, 135)
        Me.Panel2.TabIndex = 14
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 44)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1, 135)
        Me.Panel3.TabIndex = 15
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(460, 1)
        Me.Panel4.TabIndex = 14
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel5.Location = New System.Drawing.Point(0, 1)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1, 43)
        Me.Panel5.TabIndex = 16
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.Gainsboro
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(459, 1)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1, 43)
        Me.Panel6.TabIndex = 17
        '
        'FormReport
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(460, 180)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TxtContent)
        Me.Controls.Add(Me.RadBtn_Others)
        Me.Controls.Add(Me.RadBtn_Third)
        Me.Controls.Add(Me.RadBtn_Second)
        Me.Controls.Add(Me.PicBox_Text)
        Me.Controls.Add(Me.PicBox_ReportBtn)
        Me.Controls.Add(Me.RadBtn_First)
        Me.Controls.Add(Me.pane_Head)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "FormReport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "FormReport"
        Me.pane_Head.ResumeLayout(False)
        Me.pane_Head.PerformLayout()
        CType(Me.PicBox_Close, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBox_ReportBtn, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicBox_Text, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
    Friend WithEvents pane_Head As System.Windows.Forms.Panel
    Friend WithEvents PicBox_Close As System.Windows.Forms.PictureBox
    Friend WithEvents RadBtn_First As System.Windows.Forms.RadioButton
    Friend WithEvents PicBox_ReportBtn As System.Windows.Forms.PictureBox
    Friend WithEvents PicBox_Text As System.Windows.Forms.PictureBox
    Friend WithEvents lab_Report As System.Windows.Forms.Label
    Friend WithEvents RadBtn_Second As System.Windows.Forms.RadioButton
    Friend WithEvents RadBtn_Third As System.Windows.Forms.RadioButton
    Friend WithEvents RadBtn_Others As System.Windows.Forms.RadioButton
    Friend WithEvents TxtContent As System.Windows.Forms.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel6 As System.Windows.Forms.Panel
    Friend WithEvents Panel5 As System.Windows.Forms.Panel
End Class
