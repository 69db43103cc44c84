<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NoteImageForm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NoteImageForm))
        Me.CloseButton = New System.Windows.Forms.Label()
        Me.zoomPanel = New System.Windows.Forms.Panel()
        Me.pageLabel = New System.Windows.Forms.Label()
        Me.ZoomOutBtn = New System.Windows.Forms.Label()
        Me.ZoomInBtn = New System.Windows.Forms.Label()
        Me.pictureBox = New System.Windows.Forms.PictureBox()
        Me.picturePanel = New System.Windows.Forms.Panel()
        Me.zoomPanel.SuspendLayout()
        CType(Me.pictureBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.picturePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'CloseButton
        '
        Me.CloseButton.Image = CType(resources.GetObject("CloseButton.Image"), System.Drawing.Image)
        Me.CloseButton.Location = New System.Drawing.Point(588, 0)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(22, 22)
        Me.CloseButton.TabIndex = 9
        '
        'zoomPanel
        '
        Me.zoomPanel.Controls.Add(Me.pageLabel)
        Me.zoomPanel.Controls.Add(Me.ZoomOutBtn)
        Me.zoomPanel.Controls.Add(Me.ZoomInBtn)
        Me.zoomPanel.Location = New System.Drawing.Point(210, 517)
        Me.zoomPanel.Name = "zoomPanel"
        Me.zoomPanel.Size = New System.Drawing.Size(200, 60)
        Me.zoomPanel.TabIndex = 10
        '
        'pageLabel
        '
        Me.pageLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(36, Byte), Integer))
        Me.pageLabel.Font = New System.Drawing.Font("微软雅黑", 22.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.pageLabel.ForeColor = System.Drawing.Color.White
        Me.pageLabel.Location = New System.Drawing.Point(61, 1)
        Me.pageLabel.Name = "pageLabel"
        Me.pageLabel.Size = New System.Drawing.Size(80, 60)
        Me.pageLabel.TabIndex = 46
        Me.pageLabel.Text = "0/0"
        Me.pageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ZoomOutBtn
        '
        Me.ZoomOutBtn.BackColor = System.Drawing.Color.Transparent
        Me.ZoomOutBtn.Enabled = False
        Me.ZoomOutBtn.Image = Global.EvteLor.My.Resources.Resources.zoom_out_grey
        Me.ZoomOutBtn.Location = New System.Drawing.Point(1, 1)
        Me.ZoomOutBtn.Name = "ZoomOutBtn"
        Me.ZoomOutBtn.Size = New System.Drawing.Size(60, 60)
        Me.ZoomOutBtn.TabIndex = 44
        '
        'ZoomInBtn
        '
        Me.ZoomInBtn.BackColor = System.Drawing.Color.Transparent
        Me.ZoomInBtn.Image = Global.EvteLor.My.Resources.Resources.zoom_in_active
        Me.ZoomInBtn.Location = New System.Drawing.Point(139, 1)
        Me.ZoomInBtn.Name = "ZoomInBtn"
        Me.ZoomInBtn.Size = New System.Drawing.Size(60, 60)
        Me.ZoomInBtn.TabIndex = 45
        '
        'pictureBox
        '
        Me.pictureBox.Location = New System.Drawing.Point(0, 0)
        Me.pictureBox.Name = "pictureBox"
        Me.pictureBox.Size = New System.Drawing.Size(100, 100)
        Me.pictureBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.pictureBox.TabIndex = 11
        Me.pictureBox.TabStop = False
        '
        'picturePanel
        '
        Me.picturePanel.Controls.Add(Me.pictureBox)
        Me.picturePanel.Location = New System.Drawing.Point(77, 73)
        Me.picturePanel.Name = "picturePanel"
        Me.picturePanel.Size = New System.Drawing.Size(122, 113)
        Me.picturePanel.TabIndex = 12
        '
        'NoteImageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(611, 578)
        Me.Controls.Add(Me.picturePanel)
        Me.Controls.Add(Me.zoomPanel)
        Me.Controls.Add(Me.CloseButton)
        Me.DoubleBuffered = True
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "NoteImageForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NoteImageForm"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.zoomPanel.ResumeLayout(False)
        CType(Me.pictureBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.picturePanel.ResumeLayout(False)
        Me.picturePanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CloseButton As Label
    Friend WithEvents zoomPanel As Panel
    Friend WithEvents ZoomOutBtn As Label
    Friend WithEvents ZoomInBtn As Label
    Friend WithEvents pageLabel As Label
    Private WithEvents pictureBox As PictureBox
    Private WithEvents picturePanel As Panel
End Class
