Imports System.IO

Public Class CheckVersionForm
    Const MSSVC_VERSION As String = "http://203.0.113.10/mssvc/ver-windows.php"
    Private WithEvents _downloadCenter As DownloadCenter = DownloadCenter.Instance
    Private WithEvents _unzipCenter As UnzipCenter = UnzipCenter.Instance
    Private Sub CheckVersionForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim commands() As String = Environment.GetCommandLineArgs()
            If Not commands Is Nothing And commands.Length > 1 Then
                ' The argument is split on "#": the part before it is the download URL and the
                ' part after it fills the second column of every file row. For example, "u#2"
                ' queues "u" and shows "2". An argument without "#" makes this index throw, and
                ' the catch below reports it.
                Dim FileItem0 As String() = New String() {"EvteLor.exe", commands(1).Split("#")(1)}
                FileListView.Items.Add(New ListViewItem(FileItem0))
                Dim FileItem1 As String() = New String() {"EvteLor.exe.manifest", commands(1).Split("#")(1)}
                FileListView.Items.Add(New ListViewItem(FileItem1))
                Dim FileItem2 As String() = New String() {"EvteLor.pdb", commands(1).Split("#")(1)}
                FileListView.Items.Add(New ListViewItem(FileItem2))
                Dim FileItem3 As String() = New String() {"EvteLor.application", commands(1).Split("#")(1)}
                FileListView.Items.Add(New ListViewItem(FileItem3))
                Dim FileItem4 As String() = New String() {"EvteLor.xml", commands(1).Split("#")(1)}
                FileListView.Items.Add(New ListViewItem(FileItem4))
                ' The download is saved as a zip in the startup directory, and the completion
                ' handler later unzips it in place.
                Dim task As New DownloadTaskInfo()
                task.Status = DownloadTaskInfo.StatusCode.Queued
                task.FileUrlString = commands(1).Split("#")(0)
                task.TargetFileName = Path.Combine(Application.StartupPath & "\EvteLor.zip")
                DownloadCenter.Instance.AddTask(task)
            End If
        Catch ex As Exception
            MessageBox.Show("更新失败：" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Download events are handled through Me.Invoke so that every control update runs on the
    ''' form's thread. Cancelled and Fail match an empty case, so the form shows nothing for them.
    ''' </summary>
    Private Sub DownloadStatusChangeEvent(sender As Object, ByRef task As DownloadTaskInfo) Handles _downloadCenter.DownloadStatusChangeEvent
        Try
            Select Case task.Status
                Case DownloadTaskInfo.StatusCode.Cancelled, DownloadTaskInfo.StatusCode.Fail
                Case DownloadTaskInfo.StatusCode.TotalLengthDetected
                    'b. 下载长度检测到, 更新UI
                    Me.Invoke(Sub()
                                  DownLabel.Text = "准备更新..."

                              End Sub)
                Case DownloadTaskInfo.StatusCode.DownloadedLengthChanged
                    'c. 下载长度改变, 更新UI
                    Dim percent As Integer = task.Percent
                    Dim speed As Integer = task.DownloadSpeed
                    Me.Invoke(Sub()
                                  ProgressBar.Value = percent
                                  ' Speed is divided by 1024 and shown with two decimals: 2048
                                  ' shows "2.00". A speed of zero or below shows "-".
                                  DownLabel.Text = String.Format("下载中: {0}%    {1}KB/s", percent, IIf(speed > 0, String.Format("{0:f2}", CType(speed / 1024, Double)), "-"))

                              End Sub)
                Case DownloadTaskInfo.StatusCode.OK
                    'd. 下载完成, 更新UI
                    Dim FileName As String = task.TargetFileName
                    ' The downloaded zip is queued for extraction into the startup directory. Its
                    ' completion is reported through OnUnzipTaskStatusChange.
                    Me.Invoke(Sub()

                                  DownLabel.Text = "下载完成"
                                  '解压缩
                                  Dim newTask As New UnzipTaskInfo()
                                  newTask.FileName = FileName
                                  newTask.BaseDirectory = Application.StartupPath
                                  _unzipCenter.AddTask(newTask)
                                  DownLabel.Text = "正在解压更新..."

                              End Sub)
                Case DownloadTaskInfo.StatusCode.CopyingFile
                    'e. 正在复制缓存文件到目标文件
                    Me.Invoke(Sub()
                                  DownLabel.Text = "复制文件..."
                              End Sub)

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.StackTrace)
        End Try
    End Sub

    Private Sub OnUnzipTaskStatusChange(sender As Object, task As UnzipTaskInfo) Handles _unzipCenter.UnzipTaskStatusChangeEvent
        If task Is Nothing Then Return
        ' Any status other than Init counts as finished. The zip is deleted, and StartBtn is
        ' enabled. FormClosing reads that enabled state as its flag that the update is done.
        If task.Status = UnzipTaskInfo.TaskStatus.Init Then Return
        If File.Exists(task.FileName) Then
            File.Delete(task.FileName)
        End If
        Me.Invoke(Sub()
                      DownLabel.Text = "更新完成"
                      CanceBtn.Text = "关闭"
                      StartBtn.Enabled = True
                  End Sub)
    End Sub


    Private Sub CanceBtn_Click(sender As Object, e As EventArgs) Handles CanceBtn.Click
        Me.Close()
        ' Close runs FormClosing first. If the user refuses the confirmation, the form stays
        ' visible, and the download is not cancelled.
        If Not Me.Visible Then DownloadCenter.Instance.CancelTask()
    End Sub

    Private Sub StartBtn_Click(sender As Object, e As EventArgs) Handles StartBtn.Click
        ' Starts the unpacked EvteLor.exe. Because StartBtn is enabled at this point, the close
        ' below skips the confirmation.
        System.Diagnostics.Process.Start(IO.Path.Combine(Application.StartupPath, "EvteLor.exe"))
        Me.Close()
    End Sub

    Private Sub CheckVersionForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' While StartBtn is disabled, the update is unfinished, so closing needs a Yes. Any other
        ' answer cancels the close and leaves the download running.
        If Not StartBtn.Enabled Then
            If System.Windows.Forms.MessageBox.Show("确认本次取消应用程序的升级吗？", "请确认", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then
                e.Cancel = True
            Else
                DownloadCenter.Instance.CancelTask()
                DownloadCenter.Instance.StopAll()
            End If
        Else
            ' After a finished update, closing stops the download center without asking.
            DownloadCenter.Instance.CancelTask()
            DownloadCenter.Instance.StopAll()
        End If
    End Sub

End Class
