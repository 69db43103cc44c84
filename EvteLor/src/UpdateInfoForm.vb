''' <summary>
''' Shows an available update and hands off to a separate updater program. Callers set newUrl,
''' versionName and versionDescription before showing the form, because Load copies the last two
''' into Label2 and the group box caption. OK starts WinAutoUodate.exe from the startup folder only
''' when newUrl is set, using the RunAs verb and the argument "url#version", then exits this
''' process; any exception is swallowed and the form stays open. Cancel sets DialogResult to OK,
''' which closes a modal dialog.
''' </summary>
Public Class UpdateInfoForm

    Public newUrl As String = Nothing
    Public versionDescription As String = Nothing
    Public versionName As String = Nothing

    Private Sub OKButton_Click(sender As System.Object, e As System.EventArgs) Handles OKButton.Click
        Try
            If newUrl IsNot Nothing Then
                '启动升级的子进程
                Dim info As ProcessStartInfo = New ProcessStartInfo()
                info.FileName = IO.Path.Combine(Application.StartupPath, "WinAutoUodate.exe")
                info.Verb = "RunAs"
                info.LoadUserProfile = True
                info.Arguments = newUrl & "#" & versionName
                Process.Start(info)
                '退出主程序
                Environment.Exit(Environment.ExitCode)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CanceButton_Click(sender As System.Object, e As System.EventArgs) Handles CanceButton.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub UpdateInfoForm_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        CanceButton.Focus()
        Me.Label2.Text = versionDescription
        Me.GroupBox1.Text = "V" + versionName + " 更新说明"
    End Sub
End Class
