''' <summary>
''' 选择数据目录：the user types or browses to a folder and confirms it. The folder is created if
''' needed and kept in My.Settings.DataDir and GM.dataPath.
''' </summary>
Public Class SelectPathForm
    Inherits Form

    Private WithEvents PathBox As New TextBox() With {.Location = New Point(12, 40), .Width = 300}
    Private WithEvents BrowseButton As New Button() With {.Text = "浏览...", .Location = New Point(320, 38)}
    Private WithEvents OkButton As New Button() With {.Text = "确定", .Location = New Point(320, 75)}

    Public Sub New()
        Text = "请选择数据存放目录"
        ClientSize = New Size(410, 112)
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterScreen
        ' The box starts at the last saved directory, so reopening the dialog shows the current
        ' choice.
        PathBox.Text = My.Settings.DataDir
        Controls.Add(New Label() With {.Text = "数据目录：", .Location = New Point(12, 16), .AutoSize = True})
        Controls.AddRange(New Control() {PathBox, BrowseButton, OkButton})
        ' With AcceptButton set, Enter runs OkButton_Click, so typed paths get the same checks as
        ' a click.
        AcceptButton = OkButton
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        Using dialog As New FolderBrowserDialog()
            ' Browsing starts from the typed path, and Cancel leaves the box as it was.
            dialog.SelectedPath = PathBox.Text
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                PathBox.Text = dialog.SelectedPath
            End If
        End Using
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' Blank or whitespace-only input returns without closing, so nothing is created or saved
        ' and the dialog stays open.
        If PathBox.Text.Trim() = "" Then Return
        ' The folder is created before anything is saved, so a path that cannot be created throws
        ' here and the old setting stays. An existing folder is left as it is.
        IO.Directory.CreateDirectory(PathBox.Text.Trim())
        My.Settings.DataDir = PathBox.Text.Trim()
        My.Settings.Save()
        GM.dataPath = My.Settings.DataDir
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
