' A single shared instance extracts zip archives with SharpZipLib, starting a new thread for each
' task. AddTask hands the task to DoUnzipTask, which streams every entry to a path under the
' task's BaseDirectory and reports Init, then OK or Fail, through UnzipTaskStatusChangeEvent on
' that thread. ResolveEntryPath turns each entry name into a full path and throws for names that
' land outside the base directory, which ends the task as Fail.
Imports System.Threading
Imports ICSharpCode.SharpZipLib.Zip
Imports System.IO
Public Class UnzipCenter
    Private Shared _theLock As New Object
    Private Shared _instance As UnzipCenter = Nothing
    Private Sub New()

    End Sub

    Public Shared ReadOnly Property Instance() As UnzipCenter
        Get
            SyncLock _theLock
                If _instance Is Nothing Then _instance = New UnzipCenter
                Return _instance
            End SyncLock

        End Get
    End Property

    Public Event UnzipTaskStatusChangeEvent(sender As Object, task As UnzipTaskInfo)
    ''' <summary>
    ''' No queue or limit: each call starts its own foreground thread, which keeps the process alive
    ''' until extraction ends; a Nothing task is ignored.
    ''' </summary>
    Public Sub AddTask(ByVal task As UnzipTaskInfo)
        If task Is Nothing Then Return
        Dim t As New Thread(New ParameterizedThreadStart(AddressOf DoUnzipTask))
        t.Start(task)
    End Sub
    Private Sub DoUnzipTask(task As UnzipTaskInfo)
        Dim fileName As String = task.FileName
        Dim baseDirectory As String = task.BaseDirectory
        ' A missing archive fails before the Init event, so listeners can receive Fail without
        ' Init.
        If Not File.Exists(fileName) Then
            task.Status = UnzipTaskInfo.TaskStatus.Fail
            task.FailMessage = "未找到文件 " & fileName
            RaiseEvent UnzipTaskStatusChangeEvent(Me, task)
            Exit Sub
        End If
        Dim zipStream As ZipInputStream = Nothing
        Dim currentStream As FileStream = Nothing
        Dim data As Byte() = New Byte(8192) {}
        Dim fileNameInZip As String = ""
        Dim size As Integer = 0
        Dim currentEntry As ZipEntry = Nothing

        Try
            task.Status = UnzipTaskInfo.TaskStatus.Init
            RaiseEvent UnzipTaskStatusChangeEvent(Me, task)
            zipStream = New ZipInputStream(File.OpenRead(fileName), 8192)

            Do
                currentEntry = zipStream.GetNextEntry
                If currentEntry Is Nothing Then Exit Do
                ' The path is checked before any directory or file is created, so an escaping name
                ' aborts the task at that entry; entries already written stay on disk.
                fileNameInZip = ResolveEntryPath(baseDirectory, currentEntry.Name)

                If currentEntry.IsDirectory Then
                    If Not System.IO.Directory.Exists(fileNameInZip) Then
                        System.IO.Directory.CreateDirectory(fileNameInZip)
                    End If
                ElseIf currentEntry.IsFile Then
                    ' Creates parent folders for files whose directory entry is absent or comes
                    ' later in the archive.
                    System.IO.Directory.CreateDirectory(Path.GetDirectoryName(fileNameInZip))
                    ' FileMode.Create replaces an existing file of the same name.
                    currentStream = New FileStream(fileNameInZip, FileMode.Create)

                    Do
                        size = zipStream.Read(data, 0, 8192)

                        ' Read returns 0 at the end of the current entry's data, not of the whole
                        ' archive.
                        If size = 0 Then currentStream.Close() : Exit Do

                        currentStream.Write(data, 0, size)
                        currentStream.Flush()
                    Loop

                    currentStream.Close()
                    currentStream = Nothing
                End If
            Loop
            task.Status = UnzipTaskInfo.TaskStatus.OK
            RaiseEvent UnzipTaskStatusChangeEvent(Me, task)
        Catch ex As Exception
            ' Failures from opening, reading, path checks or writing all end here with the
            ' exception's message.
            task.Status = UnzipTaskInfo.TaskStatus.Fail
            task.FailMessage = ex.Message
            RaiseEvent UnzipTaskStatusChangeEvent(Me, task)
        Finally
            If zipStream IsNot Nothing Then zipStream.Close()
            If currentStream IsNot Nothing Then currentStream.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Example: base C:\out and entry a/b.txt give C:\out\a\b.txt; entry ../x gives C:\x, which
    ''' fails both tests and throws. The trailing separator in prefix stops C:\out2 from passing as
    ''' inside C:\out, comparison ignores case, and an empty base falls back to the current
    ''' directory.
    ''' </summary>
    Private Shared Function ResolveEntryPath(ByVal baseDirectory As String, ByVal entryName As String) As String
        Dim root As String = Path.GetFullPath(If(String.IsNullOrEmpty(baseDirectory), ".", baseDirectory))
        Dim rootTrimmed As String = root.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar)
        Dim prefix As String = rootTrimmed & Path.DirectorySeparatorChar
        Dim target As String = Path.GetFullPath(Path.Combine(root, entryName))
        If Not target.StartsWith(prefix, StringComparison.OrdinalIgnoreCase) AndAlso
           Not String.Equals(target.TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar), rootTrimmed, StringComparison.OrdinalIgnoreCase) Then
            Throw New IOException("压缩包条目路径超出目标目录: " & entryName)
        End If
        Return target
    End Function

End Class


Public Class UnzipTaskInfo
    ''''''''''压缩文件完整名
    Private pFileName As String

    ''''''''解压目的基目录（不允许为空）
    Private pBaseDirectory As String
    Private pFailMessage As String
    ''' <summary>
    ''' DoUnzipTask sets Init when it starts and OK or Fail when it ends.
    ''' </summary>
    Private pStatus As TaskStatus = TaskStatus.Init
    Public Property FileName() As String
        Get
            Return pFileName
        End Get
        Set(ByVal value As String)
            pFileName = value
        End Set
    End Property
    Public Property BaseDirectory() As String
        Get
            Return pBaseDirectory
        End Get
        Set(ByVal value As String)
            pBaseDirectory = value
        End Set
    End Property
    Public Property FailMessage() As String
        Get
            Return pFailMessage
        End Get
        Set(ByVal value As String)
            pFailMessage = value
        End Set
    End Property
    Public Property Status() As TaskStatus
        Get
            Return pStatus
        End Get
        Set(ByVal value As TaskStatus)
            pStatus = value
        End Set
    End Property

    Public Enum TaskStatus
        Init
        OK
        Fail
    End Enum

    ''''''''解压任务的种类（EvteLor 用：书的 META-INF 或章节）
    Public Property TaskType() As TaskTypeEnum
    Public Property BookId() As String
    Public Property ChapterId() As String

    Public Enum TaskTypeEnum
        META_INF
        Chapter
    End Enum
End Class
