' A single shared instance runs three background worker threads that take download tasks from a
' pending queue and fetch each over HTTP GET into its local file. AddTask appends to _tasks and
' pulses that list's monitor. A waiting worker moves the first task into _downloadingTasks,
' downloads it, and removes it again in its Finally block. An existing target file is checked
' against the remote length from a HEAD request: equal lengths end the task without downloading,
' otherwise a Range request resumes from the end of the file. Each state change is reported
' through DownloadStatusChangeEvent on the thread that caused it, and cancellation is passed to
' the copy loop through the task's Status, read under the task's own lock.
Imports System.Threading
Imports System.Net
Imports System.IO
Public Class DownloadCenter
    ''' <summary>
    ''' Number of worker threads, all started once in the constructor; the pool size is fixed for
    ''' the life of the instance.
    ''' </summary>
    Private Const MAX_WORKERS As Integer = 3
    ''' <summary>
    ''' Bytes asked for per read; the buffer in DoWork is declared with upper bound 8*1024, so it
    ''' holds 8193 bytes and a full read fits.
    ''' </summary>
    Private Const BUF_LEN As Integer = 8192
    ''' <summary>
    ''' Guards lazy creation of _instance, so concurrent first calls to Instance build one object
    ''' and therefore one worker pool.
    ''' </summary>
    Private Shared _theLock As New Object
    Private Shared _instance As DownloadCenter = Nothing
    ''' <summary>
    ''' Pending tasks in FIFO order; this list is also the monitor that workers wait on and that
    ''' AddTask and StopAll pulse.
    ''' </summary>
    Private _tasks As List(Of DownloadTaskInfo)
    ''' <summary>
    ''' Tasks a worker has taken and not yet finished; CancelTask marks these Cancelled.
    ''' </summary>
    Private _downloadingTasks As List(Of DownloadTaskInfo)
    Private _workers As List(Of Thread)
    ''' <summary>
    ''' Stop flag shared by all workers; StopAll sets it False and AddTask sets it True again.
    ''' </summary>
    Private _isRunning As Boolean = True

    ''' <summary>
    ''' Private, so the only instance comes from Instance; the first access to Instance therefore
    ''' also starts the worker threads.
    ''' </summary>
    Private Sub New()
        _tasks = New List(Of DownloadTaskInfo)
        _downloadingTasks = New List(Of DownloadTaskInfo)
        _workers = New List(Of Thread)
        For i As Integer = 1 To MAX_WORKERS
            Dim worker As New Thread(AddressOf DoWork)
            ' Background threads do not keep the process alive when the application exits.
            worker.IsBackground = True
            _workers.Add(worker)
            worker.Start()
        Next
    End Sub

    Public Shared ReadOnly Property Instance() As DownloadCenter
        Get
            SyncLock _theLock
                If _instance Is Nothing Then _instance = New DownloadCenter
                Return _instance
            End SyncLock
        End Get
    End Property

    ''' <summary>
    ''' Handlers run on whichever thread raises it, usually a worker thread, so they are not on the
    ''' UI thread.
    ''' </summary>
    Public Event DownloadStatusChangeEvent(sender As Object, ByRef task As DownloadTaskInfo)
    ''' <summary>
    ''' Clears both lists and wakes every waiting worker; with the flag False they leave their loop
    ''' and the thread ends. A worker in the middle of a download is not interrupted here and only
    ''' sees the flag when it returns to the top of its loop.
    ''' </summary>
    Sub StopAll()
        SyncLock _tasks
            _isRunning = False
            _tasks.Clear()
            ' Locks are nested _tasks then _downloadingTasks, the same order DoWork uses.
            SyncLock _downloadingTasks
                _downloadingTasks.Clear()
            End SyncLock
            Monitor.PulseAll(_tasks)
        End SyncLock
    End Sub
    ''' <summary>
    ''' Marks the task Queued before it becomes visible to workers; one Pulse wakes one waiting
    ''' worker, which matches the one task added.
    ''' </summary>
    Sub AddTask(ByRef task As DownloadTaskInfo)
        SyncLock _tasks
            task.Status = DownloadTaskInfo.StatusCode.Queued
            _tasks.Add(task)
            If Not _isRunning Then
                _isRunning = True
            End If
            Monitor.Pulse(_tasks)
        End SyncLock
    End Sub

    ''' <summary>
    ''' Empties the pending queue without changing those tasks' status or raising events, then marks
    ''' each in-progress task Cancelled and raises the event for it; the worker's copy loop notices
    ''' at its next chunk.
    ''' </summary>
    Sub CancelTask()
        Dim item As DownloadTaskInfo
        Dim idx As Integer
        SyncLock _tasks
            ' Walking backwards keeps the remaining indexes valid as items are removed.
            For idx = _tasks.Count - 1 To 0 Step -1
                item = _tasks(idx)
                _tasks.RemoveAt(idx)
            Next
        End SyncLock
        SyncLock _downloadingTasks
            For Each item In _downloadingTasks
                ' Same lock that the copy loop and SetStatusUnlessCancelled take, so the Cancelled
                ' write is not lost to a concurrent status write.
                SyncLock item
                    item.Status = DownloadTaskInfo.StatusCode.Cancelled
                End SyncLock
                RaiseEvent DownloadStatusChangeEvent(Me, item)
            Next
        End SyncLock
    End Sub
    Private Sub DoWork()
        Do
            Dim item As DownloadTaskInfo = Nothing
            Dim stm_src As Stream
            Dim stm_target As Stream
            Dim req As HttpWebRequest
            Dim resp As HttpWebResponse
            ' Fast exit read without the lock; the flag is read again under the lock after
            ' waiting.
            If (_isRunning = False) Then
                Return
            End If
            SyncLock _tasks
                ' A loop rather than a single test, because a woken worker may find the task
                ' already taken by another worker or the flag cleared by StopAll.
                While _tasks.Count = 0 AndAlso _isRunning
                    Monitor.Wait(_tasks)
                End While
                ' Exit Do leaves the outer loop, so the worker thread returns.
                If _isRunning = False Then Exit Do
                item = _tasks(0)
                _tasks.RemoveAt(0)
                SyncLock _downloadingTasks
                    _downloadingTasks.Add(item)
                End SyncLock
            End SyncLock

            stm_src = Nothing
            stm_target = Nothing
            req = Nothing
            resp = Nothing
            Try
                ' Keeps a Cancelled set between dequeue and here from being overwritten by Init.
                SetStatusUnlessCancelled(item, DownloadTaskInfo.StatusCode.Init)
                RaiseEvent DownloadStatusChangeEvent(Me, item)
                Dim orgLen As Long = 0
                req = CType(WebRequest.Create(item.FileUrlString), HttpWebRequest)
                req.Method = "GET"
                ' Resume path. Example: local file 400 bytes, HEAD reports 1000, so the request
                ' asks for bytes from offset 400. A failed HEAD returns -1, which never equals a
                ' file length, so that case also requests a range.
                If File.Exists(item.TargetFileName) Then
                    Dim totalLen As Long = DetectContentLength(item.FileUrlString)
                    Dim fi As New FileInfo(item.TargetFileName)
                    orgLen = fi.Length
                    ' Already complete: reports OK, CopyingFile, OK and skips the download;
                    ' Continue Do still runs Finally, which removes the task from
                    ' _downloadingTasks.
                    If (orgLen = totalLen) Then
                        item.Status = DownloadTaskInfo.StatusCode.OK
                        RaiseEvent DownloadStatusChangeEvent(Me, item)
                        item.Status = DownloadTaskInfo.StatusCode.CopyingFile
                        RaiseEvent DownloadStatusChangeEvent(Me, item)
                        item.Status = DownloadTaskInfo.StatusCode.OK
                        RaiseEvent DownloadStatusChangeEvent(Me, item)
                        Continue Do
                    Else
                        req.AddRange(fi.Length)
                    End If
                End If

                resp = CType(req.GetResponse(), HttpWebResponse)
                ' A server that ignores the range answers 200 with the whole body, so orgLen is
                ' reset to 0 and the file is recreated instead of appended to.
                If (resp.StatusCode = HttpStatusCode.OK) Or (resp.StatusCode = HttpStatusCode.PartialContent) Then
                    If resp.StatusCode = HttpStatusCode.OK Then orgLen = 0
                    SetStatusUnlessCancelled(item, DownloadTaskInfo.StatusCode.TotalLengthDetected)
                    ' A 206 reply's ContentLength counts only the remaining bytes. Example: 400 on
                    ' disk plus 600 in the reply gives TotalLength 1000 and DownloadedLength 400.
                    item.TotalLength = resp.ContentLength + orgLen
                    item.DownloadedLength = orgLen
                    RaiseEvent DownloadStatusChangeEvent(Me, item)
                Else
                    ' Any other status marks the task Fail with the code in Message and moves on
                    ' to the next task.
                    item.Message = String.Format("请求返回错误：{0}", resp.StatusCode.ToString)
                    item.Status = DownloadTaskInfo.StatusCode.Fail
                    RaiseEvent DownloadStatusChangeEvent(Me, item)
                    Continue Do
                End If

                stm_src = resp.GetResponseStream()
                ' Appends after existing bytes when resuming; otherwise File.Create truncates or
                ' creates the file.
                If orgLen > 0 Then
                    stm_target = File.OpenWrite(item.TargetFileName)
                    stm_target.Seek(0, SeekOrigin.End)
                Else
                    stm_target = File.Create(item.TargetFileName)
                End If
                Dim buf(8 * 1024) As Byte
                Dim len As Integer = 0
                Dim loop_num As Integer = 0
                Dim loop_len As Integer = 0
                ' tickspeed marks the start of the current speed-measuring window.
                Dim tickspeed As Long = My.Computer.Clock.TickCount
                Dim tickold As Long = My.Computer.Clock.TickCount
                SetStatusUnlessCancelled(item, DownloadTaskInfo.StatusCode.DownloadedLengthChanged)
                Do
                    Application.DoEvents()
                    SyncLock item
                        ' Cancellation is checked once per chunk, so it takes effect before the
                        ' next read.
                        If item.Status = DownloadTaskInfo.StatusCode.Cancelled Then
                            Exit Do
                        End If
                    End SyncLock

                    ' Read may return fewer than BUF_LEN bytes; 0 means the response body has
                    ' ended.
                    len = stm_src.Read(buf, 0, BUF_LEN)
                    If len = 0 Then
                        Exit Do
                    End If
                    loop_len += len
                    loop_num += 1
                    stm_target.Write(buf, 0, len)
                    Dim perc As Integer = item.Percent
                    item.DownloadedLength += len
                    RaiseEvent DownloadStatusChangeEvent(Me, item)

                    tickold = My.Computer.Clock.TickCount
                    ' Speed is bytes per second over windows longer than 1000 ms. Example: 300000
                    ' bytes in 1200 ms gives 300000 / 1200 * 1000 = 250000, converted to Integer.
                    If tickold - tickspeed > 1000 Then
                        item.DownloadSpeed = loop_len / (tickold - tickspeed) * 1000
                        tickspeed = tickold
                        loop_len = 0
                    End If

                    ' Flushes every 256 chunks, about 2 MB when reads are full.
                    If loop_num Mod 256 = 0 Then
                        stm_target.Flush()
                        loop_num = 0
                    End If
                Loop While len <> 0
                stm_target.Flush()
                stm_target.Close()
                stm_target = Nothing
                ' A cancelled task gets one final event carrying Cancelled; a finished one goes
                ' through the same OK, CopyingFile, OK sequence as an already-complete file.
                If item.Status = DownloadTaskInfo.StatusCode.Cancelled Then
                    RaiseEvent DownloadStatusChangeEvent(Me, item)
                Else
                    item.Status = DownloadTaskInfo.StatusCode.OK
                End If
                If item.Status = DownloadTaskInfo.StatusCode.OK Then
                    item.Status = DownloadTaskInfo.StatusCode.CopyingFile
                    RaiseEvent DownloadStatusChangeEvent(Me, item)

                    item.Status = DownloadTaskInfo.StatusCode.OK
                    RaiseEvent DownloadStatusChangeEvent(Me, item)
                End If

            Catch ex As Exception
                ' Any exception in the task shows a message box from the worker thread and marks
                ' the task Fail; the worker then continues with the next task.
                MessageBox.Show(ex.Message)
                item.Status = DownloadTaskInfo.StatusCode.Fail
                RaiseEvent DownloadStatusChangeEvent(Me, item)
            Finally
                ' Runs on normal end, on Continue Do and after exceptions, so streams are closed
                ' and the task always leaves _downloadingTasks.
                If (stm_src IsNot Nothing) Then
                    stm_src.Close()
                End If
                If (stm_target IsNot Nothing) Then
                    stm_target.Close()
                End If
                If (resp IsNot Nothing) Then
                    resp.Close()
                End If
                SyncLock _downloadingTasks
                    _downloadingTasks.Remove(item)
                End SyncLock
            End Try

        Loop
    End Sub
    ''' <summary>
    ''' Sends a HEAD request and returns the reported ContentLength on 200, or -1 on any other
    ''' status or any exception; ContentLength is itself -1 when the server sends no length.
    ''' </summary>
    Private Function DetectContentLength(ByVal urlstring As String) As Long
        Try
            Dim req As HttpWebRequest = Nothing
            Dim resp As HttpWebResponse = Nothing
            req = CType(WebRequest.Create(urlstring), HttpWebRequest)
            req.Method = "HEAD"
            resp = CType(req.GetResponse(), HttpWebResponse)
            If resp.StatusCode = HttpStatusCode.OK Then
                Dim contentLen As Long = resp.ContentLength
                resp.Close() : Return contentLen
            Else
                resp.Close() : Return -1
            End If

        Catch ex As Exception
            Return -1
        End Try

    End Function

    ''' <summary>
    ''' Under the task's lock, Cancelled is final: later progress states from the worker never
    ''' replace it.
    ''' </summary>
    Private Sub SetStatusUnlessCancelled(item As DownloadTaskInfo, status As DownloadTaskInfo.StatusCode)
        SyncLock item
            If item.Status <> DownloadTaskInfo.StatusCode.Cancelled Then
                item.Status = status
            End If
        End SyncLock
    End Sub
End Class


''' <summary>
''' State of one download, written by DownloadCenter workers and read by event handlers; each
''' instance gets a distinct run-time id.
''' </summary>
Public Class DownloadTaskInfo
    ''' ID 生成器
    Private Shared idGen As Integer = 0
    '''''''''''' 下载任务主键（不计划持久化和跨程序使用，仅用于运行期间区分不同任务）
    Private pTaskId As Integer
    ''''''''''工具类名称，可读
    Private pFullName As String
    ''''''''''''远程文件URL
    Private pUrl As String
    ''''''''''''本地文件名
    Private pTargetFileName As String
    Private pOverwriteExistingFile As Boolean
    '''''远程文件总长度
    Private pTotalLength As Long = -1
    ''''''''''''''''''' 已下载长度
    Private pDownloadedLength As Long = 0
    Private pStatus As StatusCode = StatusCode.Queued
    Private pMessage As String
    Private pPercent As Integer
    Private pFailMessage As String
    Private pDownloadSpeed As Integer
    ''' <summary>
    ''' Shared across all instances so id allocation from several threads is serialized; ids start
    ''' at 0 and rise by 1.
    ''' </summary>
    Private Shared _Mutex As New Mutex
    Public Sub New()
        DownloadedLength = 0
        TotalLength = 0
        OverwriteExistingFile = True

        _Mutex.WaitOne()
        Try
            pTaskId = idGen
            idGen += 1
        Finally
            _Mutex.ReleaseMutex()
        End Try
    End Sub

    Public ReadOnly Property TaskId() As Integer
        Get
            Return pTaskId
        End Get

    End Property
    Public Property FullName() As String
        Get
            Return pFullName
        End Get
        Set(ByVal value As String)
            pFullName = value
        End Set
    End Property
    Public Property FileUrlString() As String
        Get
            Return pUrl
        End Get
        Set(ByVal value As String)
            pUrl = value
        End Set
    End Property
    Public Property TargetFileName() As String
        Get
            Return pTargetFileName
        End Get
        Set(ByVal value As String)
            pTargetFileName = value
        End Set
    End Property
    Public Property OverwriteExistingFile() As Boolean
        Get
            Return pOverwriteExistingFile
        End Get
        Set(ByVal value As Boolean)
            pOverwriteExistingFile = value
        End Set
    End Property
    Public Property TotalLength() As Long
        Get
            Return pTotalLength
        End Get
        Set(ByVal value As Long)
            pTotalLength = value
        End Set
    End Property

    Public Property DownloadedLength() As Long
        Get
            Return pDownloadedLength
        End Get
        Set(ByVal value As Long)
            pDownloadedLength = value
        End Set
    End Property
    Public Property Status() As StatusCode
        Get
            Return pStatus
        End Get
        Set(ByVal value As StatusCode)
            pStatus = value
        End Set
    End Property
    Public Property Message() As String
        Get
            Return pMessage
        End Get
        Set(ByVal value As String)
            pMessage = value
        End Set
    End Property
    ''' <summary>
    ''' Floating division, then converted to Integer. Example: 400 of 1000 gives 40; a total of 0 or
    ''' less gives 0 to avoid dividing by zero.
    ''' </summary>
    Public ReadOnly Property Percent() As Integer
        Get
            If TotalLength <= 0 Then Return 0
            Return DownloadedLength / TotalLength * 100
        End Get
    End Property
    Public Property FailMessage() As String
        Get
            Return pFailMessage
        End Get
        Set(ByVal value As String)
            pFailMessage = value
        End Set
    End Property
    Public Property DownloadSpeed() As Integer
        Get
            Return pDownloadSpeed
        End Get
        Set(ByVal value As Integer)
            pDownloadSpeed = value
        End Set
    End Property

    ''' <summary>
    ''' Usual flow is Queued, Init, TotalLengthDetected, DownloadedLengthChanged, then OK,
    ''' CopyingFile, OK; Fail and Cancelled end a task early.
    ''' </summary>
    Public Enum StatusCode
        Queued
        Init
        OK
        TotalLengthDetected
        DownloadedLengthChanged
        CopyingFile
        Fail
        Cancelled
    End Enum
End Class
