Imports System.IO
Imports System.Net
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip
Imports WindowsApplication1
Imports Xunit

' The server module, GM, DBM and My.Settings are process-wide: test classes run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' The updater's job through its own classes: DownloadCenter fetches the zip from a server on
' this machine, UnzipCenter unpacks it beside the target folder.
Public Class UpdaterTests
    ''' <summary>
    ''' Auto-reset, so each Set releases one WaitOne and closes again; each Download call waits for
    ''' its own final status.
    ''' </summary>
    Private ReadOnly _done As New AutoResetEvent(False)
    ''' <summary>
    ''' Written on the download center's thread before Set, and read only after WaitOne returns.
    ''' </summary>
    Private _last As DownloadTaskInfo.StatusCode

    ''' <summary>
    ''' Only the final statuses OK and Fail end the wait; in-between statuses are ignored. The task
    ''' is taken ByRef to match the event's delegate.
    ''' </summary>
    Private Sub OnStatus(sender As Object, ByRef task As DownloadTaskInfo)
        If task.Status = DownloadTaskInfo.StatusCode.OK OrElse task.Status = DownloadTaskInfo.StatusCode.Fail Then
            _last = task.Status
            _done.Set()
        End If
    End Sub

    Private Shared Function MakeZip() As Byte()
        Using ms As New MemoryStream()
            Using zip As New ZipOutputStream(ms)
                zip.PutNextEntry(New ZipEntry("EvteLor.xml"))
                ' Random bytes do not compress, so the zip is large enough to resume part-way.
                Dim data(50000) As Byte
                Dim rnd As New Random(7)
                rnd.NextBytes(data)
                ' The version tag is appended at the end, so the unzip test can check the file's
                ' tail with EndsWith.
                data = data.Concat(Text.Encoding.UTF8.GetBytes("<version>2</version>")).ToArray()
                zip.Write(data, 0, data.Length)
                zip.CloseEntry()
                ' A file in a folder the zip has no entry of its own for.
                zip.PutNextEntry(New ZipEntry("x/a.txt"))
                ' A single byte 65, which the unzip test reads back as "A".
                zip.Write({65}, 0, 1)
                zip.CloseEntry()
            End Using
            ' Read only after the zip stream's disposal has written the archive's trailing
            ' directory; MemoryStream.ToArray still works on a closed stream.
            Return ms.ToArray()
        End Using
    End Function

    ' Serves one byte array on 127.0.0.1, honouring HEAD and "Range: bytes=N-" (unless told to answer
    ' 200 with the whole body); records the ranges asked.
    Private Shared Function Serve(body As Byte(), ranges As List(Of String), Optional ignoreRange As Boolean = False) As HttpListener
        Dim port As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start() : port = CType(probe.LocalEndpoint, IPEndPoint).Port : probe.Stop()
        Dim listener As New HttpListener()
        listener.Prefixes.Add(String.Format("http://127.0.0.1:{0}/", port))
        listener.Start()
        Dim t As New Thread(Sub()
                                Try
                                    Do
                                        ' GetContext blocks. Once listener.Stop is called it
                                        ' throws, and the empty Catch ends the thread.
                                        Dim ctx = listener.GetContext()
                                        Dim range As String = ctx.Request.Headers("Range")
                                        Dim start As Integer = 0
                                        If range IsNot Nothing AndAlso Not ignoreRange Then
                                            SyncLock ranges : ranges.Add(range) : End SyncLock
                                            ' For "bytes=1000-", Substring(6) gives "1000-" and
                                            ' TrimEnd gives "1000", so start is 1000 and the 206
                                            ' reply carries body.Length - 1000 bytes.
                                            start = CInt(range.Substring(6).TrimEnd("-"c))
                                            ctx.Response.StatusCode = 206
                                        End If
                                        ' With ignoreRange, start stays 0 and the status keeps its
                                        ' default of 200 with the full length.
                                        ctx.Response.ContentLength64 = body.Length - start
                                        ' A HEAD request gets the length header but no body.
                                        If ctx.Request.HttpMethod <> "HEAD" Then ctx.Response.OutputStream.Write(body, start, body.Length - start)
                                        ctx.Response.Close()
                                    Loop
                                Catch
                                End Try
                            End Sub)
        ' As a background thread, a thread left waiting in GetContext does not keep the test
        ' process alive.
        t.IsBackground = True
        t.Start()
        Return listener
    End Function

    Private Function Download(url As String, target As String) As DownloadTaskInfo.StatusCode
        ' DownloadCenter is a single shared instance, so the handler is removed in Finally and
        ' later tests do not call back into this object.
        AddHandler DownloadCenter.Instance.DownloadStatusChangeEvent, AddressOf OnStatus
        Try
            Dim task As New DownloadTaskInfo()
            task.FileUrlString = url
            task.TargetFileName = target
            DownloadCenter.Instance.AddTask(task)
            ' A 20-second limit makes a stuck download fail the test instead of hanging.
            Assert.True(_done.WaitOne(20000), "download did not finish")
            Return _last
        Finally
            RemoveHandler DownloadCenter.Instance.DownloadStatusChangeEvent, AddressOf OnStatus
        End Try
    End Function

    <Fact>
    Public Sub DownloadsAndUnzipsTheUpdate()
        Dim zip As Byte() = MakeZip()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim listener = Serve(zip, New List(Of String))
        Try
            Dim target As String = Path.Combine(dir, "EvteLor.zip")
            ' The prefix ends with "/", so appending the file name gives the full URL.
            Assert.Equal(DownloadTaskInfo.StatusCode.OK, Download(listener.Prefixes.First() & "EvteLor.zip", target))
            Assert.Equal(zip, File.ReadAllBytes(target))

            Dim unzipped As New ManualResetEvent(False)
            Dim status As UnzipTaskInfo.TaskStatus = UnzipTaskInfo.TaskStatus.Init
            Dim handler As UnzipCenter.UnzipTaskStatusChangeEventEventHandler =
                Sub(s, t)
                    ' Any status other than Init counts as the end; status is set before the event
                    ' is signalled, so the assertion reads the final value.
                    If t.Status <> UnzipTaskInfo.TaskStatus.Init Then status = t.Status : unzipped.Set()
                End Sub
            AddHandler UnzipCenter.Instance.UnzipTaskStatusChangeEvent, handler
            Dim unzipTask As New UnzipTaskInfo()
            unzipTask.FileName = target
            ' Files are unpacked straight into dir, next to the zip.
            unzipTask.BaseDirectory = dir
            UnzipCenter.Instance.AddTask(unzipTask)
            Assert.True(unzipped.WaitOne(20000))
            RemoveHandler UnzipCenter.Instance.UnzipTaskStatusChangeEvent, handler
            Assert.Equal(UnzipTaskInfo.TaskStatus.OK, status)
            Assert.EndsWith("<version>2</version>", Text.Encoding.UTF8.GetString(File.ReadAllBytes(Path.Combine(dir, "EvteLor.xml"))))
            ' x/a.txt is written even though the zip holds no entry for folder x, so the unzipper
            ' must create that folder itself.
            Assert.Equal("A", File.ReadAllText(Path.Combine(dir, "x", "a.txt")))
        Finally
            listener.Stop()
            Directory.Delete(dir, True)
        End Try
    End Sub

    <Fact>
    Public Sub ResumesAPartialDownloadWithRange()
        Dim zip As Byte() = MakeZip()
        Dim dir As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(dir)
        Dim ranges As New List(Of String)
        Dim listener = Serve(zip, ranges)
        Try
            Dim target As String = Path.Combine(dir, "EvteLor.zip")
            ' The first 1000 bytes are written as an unfinished download; the downloader must ask
            ' for "bytes=1000-" exactly once and append the rest.
            File.WriteAllBytes(target, zip.Take(1000).ToArray())
            Assert.Equal(DownloadTaskInfo.StatusCode.OK, Download(listener.Prefixes.First() & "EvteLor.zip", target))
            Assert.Equal(zip, File.ReadAllBytes(target))
            Assert.Equal({"bytes=1000-"}, ranges.ToArray())

            ' A server that ignores the range and sends the whole file: it replaces the partial one.
            listener.Stop()
            ' The same ranges list is passed, but with ignoreRange nothing more is recorded.
            listener = Serve(zip, ranges, ignoreRange:=True)
            File.WriteAllBytes(target, zip.Take(1000).ToArray())
            ' The full body arrives with status 200 over the 1000-byte file; the result must equal
            ' the zip, not 1000 bytes followed by the whole file.
            Assert.Equal(DownloadTaskInfo.StatusCode.OK, Download(listener.Prefixes.First() & "EvteLor.zip", target))
            Assert.Equal(zip, File.ReadAllBytes(target))
        Finally
            listener.Stop()
            Directory.Delete(dir, True)
        End Try
    End Sub
End Class
