Partial Public Class ReadForm

    ''' <summary>
    ''' The note editor's save button. Nothing creates it: the editor's 完成 (MyRoundPanel) runs its
    ''' handler through saveNote.
    ''' </summary>
    Friend WithEvents plButtonNoteSave As Panel

    ''' <summary>
    ''' Notes are listed grouped by chapter; a note ("N") row is 142 px high, a highlight ("H") 70
    ''' and a bookmark ("B") 60, as MyNotePanel draws them.
    ''' </summary>
    Private Function NoteGroupKey(n As Note) As String
        Return n.ChapterUuid
    End Function

    Private Function IsTallNote(n As Note) As Boolean
        Return n.NoteType = "N"
    End Function

    Private Function IsMediumNote(n As Note) As Boolean
        Return n.NoteType = "H"
    End Function

    Private Function IsShortNote(n As Note) As Boolean
        Return n.NoteType = "B"
    End Function

    ''' <summary>
    ''' Sends the marks deleted here, then the unsynced attachments and notes, to the server. A
    ''' deletion the server took is dropped from T_NOTE; SaveNote and SaveAttachment mark theirs synced.
    ''' </summary>
    Private Sub SyncNote()
        Dim deletedNotes As IList(Of Note) = Note.GetDeleteStatusNotes()
        If deletedNotes IsNot Nothing Then
            For Each n In deletedNotes
                If MssvcClient.DeleteNote(n.MarkId) Then
                    Note.DeleteById(n.MarkId)
                End If
            Next
        End If
        Dim asyncAttachments As IList(Of Attachment) = Attachment.GetAsyncAttachments()
        If asyncAttachments IsNot Nothing Then
            For Each a In asyncAttachments
                If a.DeleteFlag <> "Y" Then
                    MssvcClient.SaveAttachment(a, Note.GetBookId(a.MarkId))
                ElseIf MssvcClient.DeleteAttachment(a.MarkId, a.AttachmentId) Then
                    Attachment.SycnAttachmentInAsyncStatus(a.AttachmentId)
                End If
            Next
        End If
        Dim asyncNotes As IList(Of Note) = Note.GetAsyncNotes()
        If asyncNotes IsNot Nothing Then
            For Each n In asyncNotes
                MssvcClient.SaveNote(n)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The page reported its activity (save_activity_notification): save it and start the upload,
    ''' as closing the activity does.
    ''' </summary>
    Private Sub cm()
        SaveUserActivity()
        Try
            If Not GM.theMainFormBeautiful.UploadUserActivityWorker.IsBusy AndAlso GM.currentUser IsNot Nothing Then
                GM.theMainFormBeautiful.UploadUserActivityWorker.RunWorkerAsync()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs after a search jump has loaded the other page: the result's chapter becomes the
    ''' current one and the search runs again on that page, its text back in the search box.
    ''' </summary>
    Private Sub Chapter_StateChangedOnClick(book As Book, chapter As Chapter, text As String)
        currentChapter = chapter
        LoadSearch(text)
        _headSearchPanel.AutoSearchText(text)
    End Sub

End Class
