' Runs queued file downloads on a fixed pool of background threads, shared through one lazily
' created instance. AddTask appends a task to _tasks and pulses a waiting worker. DoWork takes
' tasks from the head, moves them to _downloadingTasks and streams the URL into a cache zip under
' GM.tempPath, resuming with an HTTP range request when a partial file exists. It then moves the
' finished file to the task's TargetFileName. Both lists change under the lock on _tasks, and each
' task's status is guarded by a lock on the task itself so a cancellation is not overwritten.
Imports System.Threading
Public Class DownloadCenter
    ''' <summary>
    ''' Number of worker threads the constructor starts, and so the most downloads that run at once.
    ''' </summary>
    Const MAX_WORKERS As Integer = 3
    Const BUF_LEN As Integer = 8192
    Dim _tasks As List(Of DownloadTaskInfo)
    Dim _downloadingTasks As List(Of DownloadTaskInfo)
    Dim _workers As List(Of System.Threading.Thread)
    ''' <summary>
    ''' Cleared by StopAll so workers leave their loops, and set again by AddTask.
    ''' </summary>
    Private _isRunning As Boolean = True

    Private Shared _theLock As Object = New Object()
    Private Shared _instance As DownloadCenter = Nothing

    ''' <summary>
    ''' Handlers run on the raising thread, most often a worker, not a UI thread.
    ''' </summary>
    Event DownloadStatusChangeEvent(sender As Object, ByRef task As DownloadTaskInfo)


    ''' <summary>
    ''' Private, so Instance is the only way to get one. It starts the MAX_WORKERS background
    ''' threads at once, and they block in DoWork until a task is added.
    ''' </summary>
    Private Sub New()
        _tasks = New List(Of DownloadTaskInfo)
        _downloadingTasks = New List(Of DownloadTaskInfo)
        _workers = New List(Of System.Threading.Thread)
        For i As Integer = 1 To MAX_WORKERS
            Dim worker As New System.Threading.Thread(AddressOf DoWork) With {.IsBackground = True}
            _workers.Add(worker)
            worker.Start()
        Next
    End Sub

    Public Shared ReadOnly Property Instance As DownloadCenter
        Get
            SyncLock _theLock
                If _instance Is Nothing Then
                    _instance = New DownloadCenter()
                End If
                Return _instance
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' The chapter's task, downloading or queued, or Nothing.
    ''' </summary>
    Public Function GetTaskStatusAt_old(chapterId As String) As DownloadTaskInfo
        SyncLock _tasks
            Return _downloadingTasks.Concat(_tasks).FirstOrDefault(Function(t) t.ChapterId = chapterId)
        End SyncLock
    End Function

    ''' <summary>
    ''' Stops the task as CancelTask does; a later AddTask resumes from the bytes already cached.
    ''' </summary>
    Public Sub PauseATask(task As DownloadTaskInfo)
        CancelTask(task.TaskType, task.ChapterId)
    End Sub

    ''' <summary>
    ''' Drops every queued task, empties the downloading list and wakes all waiting workers so they
    ''' see the cleared flag and exit. A worker in the middle of a download is not signalled: it
    ''' finishes that task and exits at the top of its next loop.
    ''' </summary>
    Public Sub StopAll()
        SyncLock _tasks
            _isRunning = False
            _tasks.Clear()
            _downloadingTasks.Clear()
            Monitor.PulseAll(_tasks)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Tasks start in the order they were added. Nothing checks whether a task is already queued,
    ''' so adding one twice downloads it twice. Pulse wakes one worker, matching the one task added.
    ''' </summary>
    Public Sub AddTask(ByRef task As DownloadTaskInfo)
        SyncLock _tasks
            task.Status = DownloadTaskInfo.StatusCode.Queued
            _tasks.Add(task)
            If _isRunning = False Then
                _isRunning = True
            End If
            Monitor.Pulse(_tasks)
        End SyncLock
    End Sub

    Public Sub CancelTask(taskType As DownloadTaskInfo.EnumTaskType, theId As String)
        ' An empty or missing id matches nothing, so the call does nothing.
        If String.IsNullOrEmpty(theId) = True Then
            Return
        End If
        Dim task As DownloadTaskInfo
        Dim i As Integer
        SyncLock _tasks
            ' Walks backwards so RemoveAt does not shift the entries not yet visited. Chapter and
            ' ClazzCourseFile tasks both match on ChapterId; a META_INF task matches no case, so
            ' it is neither removed nor cancelled by this method.
            For i = _tasks.Count - 1 To 0 Step -1
                task = _tasks(i)
                If task.TaskType = taskType Then
                    Select Case task.TaskType
                        Case DownloadTaskInfo.EnumTaskType.Chapter
                            If task.ChapterId = theId Then
                                _tasks.RemoveAt(i)
                            End If
                        Case DownloadTaskInfo.EnumTaskType.ClazzCourseFile
                            If task.ChapterId = theId Then
                                _tasks.RemoveAt(i)
                            End If
                    End Select
                End If
            Next
        End SyncLock

        ' The running tasks are copied under _tasks, the lock every change to the list takes.
        Dim running As DownloadTaskInfo()
        SyncLock _tasks
            running = _downloadingTasks.ToArray()
        End SyncLock
        ' Running tasks are not removed but marked Cancelled under the task's own lock, the one
        ' SetStatusUnlessCancelled takes; the worker sees the mark before its next read.
        SyncLock _downloadingTasks
            For Each task In running
                If task.TaskType = taskType Then
                    Select Case task.TaskType
                        Case DownloadTaskInfo.EnumTaskType.Chapter
                            If task.ChapterId = theId Then
                                SyncLock task
                                    task.Status = DownloadTaskInfo.StatusCode.Cancelled
                                End SyncLock
                                RaiseEvent DownloadStatusChangeEvent(Me, task)
                            End If
                        Case DownloadTaskInfo.EnumTaskType.ClazzCourseFile
                            If task.ChapterId = theId Then
                                SyncLock task
                                    task.Status = DownloadTaskInfo.StatusCode.Cancelled
                                End SyncLock
                                RaiseEvent DownloadStatusChangeEvent(Me, task)
                            End If
                    End Select
                End If
            Next
        End SyncLock
    End Sub


    ''' <summary>
    ''' Worker loop run by each pool thread. It takes one task at a time and carries it through
    ''' Init, TotalLengthDetected and DownloadedLengthChanged to CopyingFile and OK, or to Fail or
    ''' Cancelled.
    ''' </summary>
    Private Sub DoWork()
        Do
            Dim task As DownloadTaskInfo = Nothing
            Dim fStream As IO.Stream = Nothing
            Dim fileStream As IO.Stream = Nothing
            Dim httpReq As Net.HttpWebRequest = Nothing
            Dim httpResp As Net.HttpWebResponse = Nothing

            If _isRunning = False Then
                Exit Do
            End If
            SyncLock _tasks
                ' The While rechecks after each wake-up, since another worker may already have
                ' taken the task that caused the pulse.
                While _tasks.Count = 0 AndAlso _isRunning
                    Monitor.Wait(_tasks)
                End While
                If _isRunning = False Then
                    Exit Do
                End If
                task = _tasks(0)
                _tasks.RemoveAt(0)
                _downloadingTasks.Add(task)
            End SyncLock

            Dim fullCacheZipFileName As String = ""
            ' A task without a chapter id caches under its book id, as in 42-META-INF.zip; tasks
            ' with the same chapter id share one cache file.
            If String.IsNullOrEmpty(task.ChapterId) = True Then
                fullCacheZipFileName = IO.Path.Combine(GM.tempPath, task.BookId & "-META-INF.zip")
            Else
                fullCacheZipFileName = IO.Path.Combine(GM.tempPath, task.ChapterId & ".zip")
            End If

            Dim currentLength As Long = 0
            Dim fileInf As IO.FileInfo
            Try
                SetStatusUnlessCancelled(task, DownloadTaskInfo.StatusCode.Init)
                RaiseEvent DownloadStatusChangeEvent(Me, task)

                currentLength = 0
                httpReq = System.Net.HttpWebRequest.Create(task.FileUrlString)
                httpReq.Method = "GET"
                ' An existing cache file is either complete or the start of a resume.
                ' DetectContentLength returns -1 when the length is unknown, which never equals a
                ' file length, so such a file is resumed.
                If IO.File.Exists(fullCacheZipFileName) = True Then
                    Dim fullLength As Long = DetectContentLength(task.FileUrlString)
                    fileInf = New IO.FileInfo(fullCacheZipFileName)
                    currentLength = fileInf.Length
                    If currentLength = fullLength Then
                        task.Status = DownloadTaskInfo.StatusCode.CopyingFile
                        RaiseEvent DownloadStatusChangeEvent(Me, task)
                        SyncLock GM.pathLockObject
                            Dim dirName As String = IO.Path.GetDirectoryName(task.TargetFileName)
                            If IO.Directory.Exists(dirName) = False Then
                                IO.Directory.CreateDirectory(dirName)
                            End If
                        End SyncLock
                        If IO.File.Exists(task.TargetFileName) = True Then
                            IO.File.Delete(task.TargetFileName)
                        End If
                        IO.File.Move(fullCacheZipFileName, task.TargetFileName)
                        task.Status = DownloadTaskInfo.StatusCode.OK
                        RaiseEvent DownloadStatusChangeEvent(Me, task)
                        ' Exit Try skips the download but still runs Finally, which removes the
                        ' task from the downloading list.
                        Exit Try
                    End If
                    ' Asks for the bytes from the cached length to the end, for example from byte
                    ' 4000 when 4000 bytes are cached.
                    httpReq.AddRange(fileInf.Length)
                End If
                ' HttpWebRequest throws a WebException for an error status, such as a range past
                ' the end of the file, so such replies end in the Catch rather than the Else
                ' below.
                httpResp = httpReq.GetResponse()
                If httpResp.StatusCode = Net.HttpStatusCode.OK Or httpResp.StatusCode = Net.HttpStatusCode.PartialContent Then
                    ' A 200 reply carries the whole body, as when the server ignores the range, so
                    ' the count restarts at 0 and the cache file is created anew below. A 206
                    ' reply of 6000 bytes after 4000 cached gives a TotalLength of 10000 and
                    ' starts progress at 40 percent.
                    If httpResp.StatusCode = Net.HttpStatusCode.OK Then
                        currentLength = 0
                    End If
                    SetStatusUnlessCancelled(task, DownloadTaskInfo.StatusCode.TotalLengthDetected)
                    task.TotalLength = httpResp.ContentLength + currentLength
                    task.DownloadedLength = currentLength
                    RaiseEvent DownloadStatusChangeEvent(Me, task)
                    fStream = httpResp.GetResponseStream()
                    If currentLength > 0 AndAlso IO.File.Exists(fullCacheZipFileName) = True Then
                        fileStream = IO.File.OpenWrite(fullCacheZipFileName)
                        fileStream.Seek(0, IO.SeekOrigin.End)
                    Else
                        fileStream = IO.File.Create(fullCacheZipFileName)
                    End If
                    ' A VB array bound of BUF_LEN gives BUF_LEN + 1 bytes; each read asks for at
                    ' most BUF_LEN.
                    Dim byts(BUF_LEN) As Byte
                    Dim readCount = 0
                    Dim cnt As Integer = 0
                    Dim bytsRead As Integer = 0
                    Dim startTick As Long = My.Computer.Clock.TickCount
                    Dim endTick As Long = My.Computer.Clock.TickCount
                    SetStatusUnlessCancelled(task, DownloadTaskInfo.StatusCode.DownloadedLengthChanged)
                    Do
                        Application.DoEvents()
                        ' Cancellation is checked once per buffer, so a cancelled task stops after
                        ' at most one more read.
                        SyncLock task
                            If task.Status = DownloadTaskInfo.StatusCode.Cancelled Then
                                Exit Do
                            End If
                        End SyncLock
                        readCount = fStream.Read(byts, 0, BUF_LEN)
                        If readCount = 0 Then
                            Exit Do
                        End If
                        bytsRead += readCount
                        cnt += 1
                        fileStream.Write(byts, 0, readCount)
                        Dim percent As Integer = task.Percent
                        task.DownloadedLength += readCount
                        RaiseEvent DownloadStatusChangeEvent(Me, task)
                        endTick = My.Computer.Clock.TickCount
                        ' Speed is sampled once more than a second has passed: 300000 bytes over
                        ' 1500 ms gives 300000 / 1500 * 1000 = 200000 bytes per second.
                        If (endTick - startTick) > 1000 Then
                            task.DownloadSpeed = CInt(bytsRead / (endTick - startTick) * 1000)
                            startTick = endTick
                            bytsRead = 0
                        End If

                        ' Flushes every 256 writes, that is after at most 256 * 8192 = 2097152
                        ' bytes, so an interrupted download leaves most of its bytes in the cache
                        ' file.
                        If cnt Mod 256 = 0 Then
                            fileStream.Flush()
                            cnt = 0
                        End If
                    Loop While readCount <> 0
                    fileStream.Flush()
                    fileStream.Close()
                    fileStream = Nothing
                    ' A cancelled task keeps its partial cache file and is reported once more;
                    ' only a read that ran to the end goes on to OK and the move below.
                    If task.Status = DownloadTaskInfo.StatusCode.Cancelled Then
                        RaiseEvent DownloadStatusChangeEvent(Me, task)
                    Else
                        task.Status = DownloadTaskInfo.StatusCode.OK
                    End If
                    '下载进程OK的时候，移动文件进原始的路径
                    SyncLock _tasks
                    If (task.TaskType = DownloadTaskInfo.EnumTaskType.META_INF) Then
                        ' The probe relies on DownloadTaskInfo.Equals: with no chapter id it
                        ' matches by BookId, otherwise by ChapterId. The task leaves the list
                        ' before the move, so a CancelTask arriving during the move no longer
                        ' finds it.
                        Dim index As Integer = _downloadingTasks.IndexOf(New DownloadTaskInfo With {.BookId = task.BookId})
                        If index <> -1 Then
                            _downloadingTasks.RemoveAt(index)
                        End If
                    Else
                        Dim index As Integer = _downloadingTasks.IndexOf(New DownloadTaskInfo With {.ChapterId = task.ChapterId})
                        If index <> -1 Then
                            _downloadingTasks.RemoveAt(index)
                        End If
                    End If
                    End SyncLock


                    If task.Status = DownloadTaskInfo.StatusCode.OK Then
                        '尝试移动文件，如果存在的话，此时文件被锁定可能失败
                        task.Status = DownloadTaskInfo.StatusCode.CopyingFile
                        RaiseEvent DownloadStatusChangeEvent(Me, task)
                        SyncLock GM.pathLockObject
                            Dim dirName As String = IO.Path.GetDirectoryName(task.TargetFileName)
                            If IO.Directory.Exists(dirName) = False Then
                                IO.Directory.CreateDirectory(dirName)
                            End If
                        End SyncLock
                        ' File.Move throws when the target exists, so the old file is deleted
                        ' first; a failure here, such as a locked file, ends in the Catch with
                        ' Fail.
                        If IO.File.Exists(task.TargetFileName) = True Then
                            IO.File.Delete(task.TargetFileName)
                        End If
                        IO.File.Move(fullCacheZipFileName, task.TargetFileName)
                        task.Status = DownloadTaskInfo.StatusCode.OK
                        RaiseEvent DownloadStatusChangeEvent(Me, task)
                    End If
                Else
                    ' Reached only for a success status other than 200 or 206.
                    task.Message = String.Format("请求返回错误：{0}", httpResp.StatusCode.ToString)
                    task.Status = DownloadTaskInfo.StatusCode.Fail
                    RaiseEvent DownloadStatusChangeEvent(Me, task)
                End If

            Catch ex As Exception
                ' Any exception, from the network, the file system or the move, marks the task
                ' Fail; the cache file is not deleted, so a later AddTask can resume from it.
                task.Status = DownloadTaskInfo.StatusCode.Fail
                RaiseEvent DownloadStatusChangeEvent(Me, task)
            Finally
                ' A failed or already cached task leaves the downloading list here too.
                SyncLock _tasks
                    _downloadingTasks.Remove(task)
                End SyncLock
                ' After a normal finish fileStream is already closed and Nothing, so only the
                ' response stream and the response are closed here.
                If fStream IsNot Nothing Then
                    fStream.Close()
                End If
                If fileStream IsNot Nothing Then
                    fileStream.Close()
                End If
                If httpResp IsNot Nothing Then
                    httpResp.Close()
                End If
            End Try

        Loop
    End Sub

    ''' <summary>
    ''' Sends a HEAD request and returns the reported length, or -1 for a non-200 reply or any
    ''' exception; ContentLength is itself -1 when the server sends no length.
    ''' </summary>
    Private Function DetectContentLength(urlstring As String) As Long
        Try
            Dim httpReq As Net.HttpWebRequest = Nothing
            Dim httpResp As Net.HttpWebResponse = Nothing
            httpReq = System.Net.HttpWebRequest.Create(urlstring)
            httpReq.Method = "HEAD"
            httpResp = httpReq.GetResponse()
            If httpResp.StatusCode = Net.HttpStatusCode.OK Then
                Dim length As Long = httpResp.ContentLength
                httpResp.Close()
                Return length
            Else
                httpResp.Close()
                Return -1
            End If
        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Takes the same lock as CancelTask, so a Cancelled status set from another thread is never
    ''' replaced by these progress states.
    ''' </summary>
    Private Sub SetStatusUnlessCancelled(task As DownloadTaskInfo, status As DownloadTaskInfo.StatusCode)
        SyncLock task
            If task.Status <> DownloadTaskInfo.StatusCode.Cancelled Then
                task.Status = status
            End If
        End SyncLock
    End Sub
End Class
