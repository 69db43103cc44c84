Namespace My
    ' 启动窗体：更新程序以 CheckVersionForm 为主窗体
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.WindowsApplication1.CheckVersionForm
        End Sub
    End Class
End Namespace
