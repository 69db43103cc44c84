Partial Module GM

    ''' <summary>
    ''' GetScrollPos 的垂直滚动条。
    ''' </summary>
    Public Const SB_VERT As Integer = 1

    ''' <summary>
    ''' Chapter downloads started from the reader's chapter list.
    ''' </summary>
    Private downloadChapterTasks As New List(Of DownloadTaskInfo)

    ''' <summary>
    ''' Returns 1 when the chapter already has a download task (the caller then pauses and removes
    ''' it), else records a new task for it, starts the chapter's download (or copy) in the reader
    ''' and returns 0.
    ''' </summary>
    Public Function AddDownloadChapterTask(chapterId As String, book As Book, sender As Object) As Integer
        SyncLock downloadChapterTasks
            If downloadChapterTasks.Exists(Function(t) t.ChapterId = chapterId) OrElse DownloadCenter.Instance.GetTaskStatusAt_old(chapterId) IsNot Nothing Then
                Return 1
            End If
            downloadChapterTasks.Add(New DownloadTaskInfo With {.BookId = book.BookId, .ChapterId = chapterId, .TaskType = DownloadTaskInfo.EnumTaskType.Chapter})
        End SyncLock
        theReadForm.HandleChapterClick(chapterId)
        Return 0
    End Function

    Public Sub RemoveDownloadChapterTask(task As DownloadTaskInfo)
        SyncLock downloadChapterTasks
            downloadChapterTasks.Remove(task)
        End SyncLock
    End Sub

End Module
