<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyChapterHeadPanel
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
        Me.Pic_GetBook = New System.Windows.Forms.PictureBox()
        CType(Me.Pic_GetBook, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Pic_GetBook
        '
        Me.Pic_GetBook.Image = Global.EvteLor.My.Resources.Resources.acquire_full_edition_click
        Me.Pic_GetBook.Location = New System.Drawing.Point(38, 43)
        Me.Pic_GetBook.Name = "Pic_GetBook"
        Me.Pic_GetBook.Size = New System.Drawing.Size(80, 24)
        Me.Pic_GetBook.TabIndex = 0
        Me.Pic_GetBook.TabStop = False
        Me.Pic_GetBook.Visible = False
        '
        'MyChapterHeadPanel
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Pic_GetBook)
        Me.Name = "MyChapterHeadPanel"
        CType(Me.Pic_GetBook, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Pic_GetBook As System.Windows.Forms.PictureBox

End Class
