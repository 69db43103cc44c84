<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBuyBook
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Lab_Title = New System.Windows.Forms.Label()
        Me.Lab_Price = New System.Windows.Forms.Label()
        Me.Lab_Balance = New System.Windows.Forms.Label()
        Me.Lab_Code = New System.Windows.Forms.Label()
        Me.Txt_Code = New System.Windows.Forms.TextBox()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.Btn_UP = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Lab_Title
        '
        Me.Lab_Title.AutoSize = True
        Me.Lab_Title.Location = New System.Drawing.Point(20, 20)
        Me.Lab_Title.Name = "Lab_Title"
        '
        'Lab_Price
        '
        Me.Lab_Price.AutoSize = True
        Me.Lab_Price.Location = New System.Drawing.Point(20, 50)
        Me.Lab_Price.Name = "Lab_Price"
        '
        'Lab_Balance
        '
        Me.Lab_Balance.AutoSize = True
        Me.Lab_Balance.Location = New System.Drawing.Point(20, 75)
        Me.Lab_Balance.Name = "Lab_Balance"
        '
        'Lab_Code
        '
        Me.Lab_Code.AutoSize = True
        Me.Lab_Code.Location = New System.Drawing.Point(20, 108)
        Me.Lab_Code.Name = "Lab_Code"
        Me.Lab_Code.Text = "兑换码（可不填）："
        '
        'Txt_Code
        '
        Me.Txt_Code.Location = New System.Drawing.Point(140, 105)
        Me.Txt_Code.Name = "Txt_Code"
        Me.Txt_Code.Size = New System.Drawing.Size(160, 20)
        '
        'btnOk
        '
        Me.btnOk.Location = New System.Drawing.Point(225, 145)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(75, 28)
        Me.btnOk.Text = "购买"
        '
        'Btn_UP
        '
        Me.Btn_UP.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Btn_UP.Location = New System.Drawing.Point(140, 145)
        Me.Btn_UP.Name = "Btn_UP"
        Me.Btn_UP.Size = New System.Drawing.Size(75, 28)
        Me.Btn_UP.Text = "取消"
        '
        'FrmBuyBook
        '
        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.Btn_UP
        Me.ClientSize = New System.Drawing.Size(320, 190)
        Me.Controls.Add(Me.Lab_Title)
        Me.Controls.Add(Me.Lab_Price)
        Me.Controls.Add(Me.Lab_Balance)
        Me.Controls.Add(Me.Lab_Code)
        Me.Controls.Add(Me.Txt_Code)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.Btn_UP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmBuyBook"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "获取完整版"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Lab_Title As System.Windows.Forms.Label
    Friend WithEvents Lab_Price As System.Windows.Forms.Label
    Friend WithEvents Lab_Balance As System.Windows.Forms.Label
    Friend WithEvents Lab_Code As System.Windows.Forms.Label
    Friend WithEvents Txt_Code As System.Windows.Forms.TextBox
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents Btn_UP As System.Windows.Forms.Button
End Class
