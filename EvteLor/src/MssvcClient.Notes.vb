Imports System.Net
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class MssvcClient
#Region "notes and attachments"
    Public Shared Function ListNote(ByVal query As NoteQuery) As Task(Of List(Of Note))
        ' The request runs on the thread pool, and query.PageCount is written from that thread, so
        ' callers should read PageCount only after the task completes. A failed call or a non-"0"
        ' code gives a task result of Nothing, not an empty list. Exceptions are not caught here
        ' and fault the task.
        Return Task.Run(Function()
                            Dim reply = PostJson("/notes", New JObject From {{"user_id", CurrentUserId()}, {"book_id", query.QueryBookId},
                                {"file_id", query.QueryFileId}, {"creators", query.QueryCreators}, {"page_index", query.PageIndex},
                                {"search", query.SearchContent}})
                            If reply Is Nothing OrElse reply("code").ToString <> "0" Then Return Nothing
                            query.PageCount = CInt(reply("page_count"))
                            Return CType(Note.CreateFromJSONArrayString(reply("data").ToString(Formatting.None)), List(Of Note))
                        End Function)
    End Function

    ''' <summary>On success the note is marked synced.</summary>
    Public Shared Function SaveNote(ByVal pnote As Note) As Boolean
        Try
            ' Only a "0" reply clears the note's unsynced state; any other outcome leaves it for
            ' the next SyncMarksAndAttachments pass.
            If PostCode("/note_save", New JObject From {{"user_id", CurrentUserId()}, {"note", NoteToJSON(pnote)}}) = "0" Then
                Note.SycnNoteInAsyncStatus(pnote.MarkId)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>The note in the keys the server sends back (Note.CreateFromJSONString).</summary>
    Private Shared Function NoteToJSON(ByVal pnote As Note) As JObject
        ' device_code comes from GM.deviceCode, the running device, not from the note. StartPath
        ' and EndPath go out as start_offset and end_offset.
        Return New JObject From {{"mark_id", pnote.MarkId}, {"book_id", pnote.BookUuid}, {"chapter_id", pnote.ChapterUuid},
            {"section_id", pnote.SectionUuid}, {"file_id", pnote.FileUuid}, {"file_url", pnote.FileUrl}, {"user_id", pnote.UserUuid},
            {"device_code", GM.deviceCode}, {"start_offset", pnote.StartPath}, {"end_offset", pnote.EndPath},
            {"create_time", pnote.CreateDate}, {"last_update_time", pnote.SaveDate}, {"highlight_color", pnote.MarkColor},
            {"type", pnote.NoteType}, {"delete_flag", CInt(pnote.IsDelete)}, {"public_flag", CInt(pnote.IsPublic)},
            {"mark_text", pnote.SelectionContent}, {"note_text", pnote.Content}, {"rich_text", pnote.RichText},
            {"has_audio", pnote.HasAudio}, {"bookmark_position", pnote.BookmarkPosition}}
    End Function

    Public Shared Function DeleteNote(ByVal markId As String) As Boolean
        Return PostCode("/note_delete", New JObject From {{"user_id", CurrentUserId()}, {"mark_id", markId}}) = "0"
    End Function

    ''' <summary>On success the attachment is marked synced.</summary>
    Public Shared Function SaveAttachment(ByVal pattachment As Attachment, ByVal bookId As String) As Boolean
        Try
            Dim body As New JObject From {{"user_id", CurrentUserId()}, {"book_id", bookId}, {"mark_id", pattachment.MarkId},
                {"attachment_id", pattachment.AttachmentId}, {"attachment_type", pattachment.AttachmentType},
                {"attachment_title", pattachment.AttachmentTitle}, {"attachment_audio_duration", pattachment.AttachmentAudioDuration}}
            ' The file the note editor saved: imagefile\IMAGE\<id>.jpg or imagefile\AUDIO\<id>.mp4.
            Dim file = IO.Path.Combine(GM.userDataPath, bookId, "imagefile", If(pattachment.AttachmentType = "image", "IMAGE", "AUDIO"),
                pattachment.AttachmentId & If(pattachment.AttachmentType = "image", ".jpg", ".mp4"))
            ' Any type other than "image" is looked up as audio. When the file is absent the
            ' record is still sent, only without a content field.
            If IO.File.Exists(file) Then body("content") = Convert.ToBase64String(IO.File.ReadAllBytes(file))
            If PostCode("/attachment_save", body) = "0" Then
                ' The row is marked by AttachmentId, so only this attachment leaves the unsynced
                ' set.
                Attachment.SycnAttachmentInAsyncStatus(pattachment.AttachmentId)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    Public Shared Function DeleteAttachment(ByVal markId As String, ByVal attachmentId As String) As Boolean
        Return PostCode("/attachment_delete", New JObject From {{"user_id", CurrentUserId()}, {"mark_id", markId}, {"attachment_id", attachmentId}}) = "0"
    End Function

    ''' <summary>Download URL of an attachment (image or audio).</summary>
    Public Shared Function GetAttachmentInfo(ByVal id As String) As String
        Dim reply = PostJson("/attachment_url", New JObject From {{"user_id", CurrentUserId()}, {"attachment_id", id}})
        ' A reply without a code key is treated as failure before ToString is called on it.
        If reply Is Nothing OrElse reply("code") Is Nothing OrElse reply("code").ToString <> "0" Then Return Nothing
        Return reply("data").ToString
    End Function

    Public Shared Function GetAttachmentUrl(ByVal id As String) As String
        ' If maps a Nothing from GetAttachmentInfo to "" before trimming surrounding double
        ' quotes, so a failed lookup gives "" instead of Nothing.
        Return If(GetAttachmentInfo(id), "").Trim(""""c)
    End Function

    ''' <summary>Sends the unsynced attachments, then the unsynced notes.</summary>
    Public Shared Sub SyncMarksAndAttachments(ByVal user As User, ByVal includeAttachments As Boolean)
        ' Attachments go first. Each is sent with the book id that Note.GetBookId returns for its
        ' MarkId, and SaveAttachment uses that id both in the body and in the local file path.
        If includeAttachments Then
            Dim attachments As IList(Of Attachment) = Attachment.GetAsyncAttachments()
            If attachments IsNot Nothing Then
                For Each a In attachments
                    SaveAttachment(a, Note.GetBookId(a.MarkId))
                Next
            End If
        End If
        ' Each note is sent on its own and its result is ignored, so a failed note stays unsynced
        ' for the next call. The requests run one after another on the calling thread.
        Dim notes As IList(Of Note) = Note.GetAsyncNotes()
        If notes IsNot Nothing Then
            For Each n In notes
                SaveNote(n)
            Next
        End If
    End Sub
#End Region
End Class
