' Saving a note runs JavaScript in the embedded NoteBrowser page to get two things: the editor's
' HTML and a JSON array describing the attachments. The handler fills currentNote from them and
' compares the attachments with those already stored for the note. Every change is written first
' to the local store and then through MssvcClient. Panel_Note.Tag carries the note being edited,
' if any, and currentNote is the note being built; both are cleared once a save goes through.
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports Awesomium.Core
Imports Awesomium.Windows.Forms
Imports System.Management
Imports System.Web

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form


#Region "笔记相关"

    ''' <summary>
    ''' Saving reads the editor HTML and the attachment list from NoteBrowser, rejects an empty
    ''' note, enforces the picture and audio limits, replaces the note being edited, then stores
    ''' locally before sending to the server.
    ''' </summary>
    Private Sub plButtonNoteSave_Click_1(sender As Object, e As EventArgs) Handles plButtonNoteSave.Click
        Try
            Dim richTxt As String = CType(NoteBrowser.ExecuteJavascriptWithResult("document.getElementById('editor').innerHTML"), String)
            ' saveAsJson must return a JSON array whose entries carry id, title, type and
            ' duration. If it returns anything else, JArray.Parse throws and the handler only
            ' shows the failure message.
            Dim result = NoteBrowser.ExecuteJavascriptWithResult("saveAsJson()")
            Dim jsonText = CType(result, String)
            Dim json = JArray.Parse(jsonText)
            currentNote.Content = Note.GetContentFilter(richTxt)
            currentNote.RichText = richTxt
            ' Date.Now is turned into text and parsed back, then formatted as a 24-hour timestamp
            ' to the second. Fractional seconds never reach SaveDate.
            currentNote.SaveDate = Date.Parse(Date.Now()).ToString("yyyy-MM-dd HH:mm:ss")
            ' A note counts as empty only when its text is blank after removing &nbsp; and
            ' trimming, and the attachment array has no entries.
            If currentNote.Content.Replace("&nbsp;", "").Trim = "" AndAlso json.Count = 0 Then
                MessageBox.Show("笔记内容不能为空", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                '把书签显示回来
                If Panel_Note.Tag IsNot Nothing Then
                    Dim pnlNoteTemp As Note = Panel_Note.Tag
                    Dim loadScript As String = CheckBookForLoadMark(pnlNoteTemp.MarkId, pnlNoteTemp.StartPath, pnlNoteTemp.EndPath, pnlNoteTemp.NoteType, GM.currentUser.UserId, pnlNoteTemp.MarkColor)
                    ContentBrowser.ExecuteJavascript(loadScript)
                End If
                Return
            End If

            ' The limits are checked before an edited note is deleted below.
            '验证图片个数
            '验证图片个数
            Dim listPic = json.Where(Function(t) t("type") = "image" And t("id") IsNot Nothing).Select(Of JToken)(Function(t) t("id"))
            If listPic.Count > 20 Then
                MessageBox.Show("笔记图片不能超过20张", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            '验证音频个数
            Dim listMp3 = json.Where(Function(t) t("type") = "audio" And t("id") IsNot Nothing).Select(Of JToken)(Function(t) t("id"))
            If listMp3.Count > 20 Then
                MessageBox.Show("笔记音频不能超过20个", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            '如果是修改，先删除原来的笔记
            If Panel_Note.Tag IsNot Nothing Then
                Dim noteTmp As Note = Panel_Note.Tag
                DeleteNote(noteTmp.MarkId, False)
                MssvcClient.DeleteNote(noteTmp.MarkId)
                Panel_Note.Tag = Nothing
            End If
            currentNote.FileUuid = Me.currentFileId
            currentNote.IsSync = Note.IsSyncFlag.No

            ' When the array is empty this block is skipped, so attachments already stored for the
            ' note are left as they are.
            If json IsNot Nothing AndAlso json.Count > 0 Then
                Dim listAttachment As List(Of Attachment) = Attachment.ListByNoteId(currentNote.MarkId)
                Dim listAttachmentNew = New List(Of Attachment)()
                For index = 0 To json.Count - 1
                    ' The lookup uses IndexOf with a probe that holds only AttachmentId, so
                    ' whether an entry matches depends on how Attachment defines equality.
                    If listAttachment.IndexOf(New Attachment() With {
                        .AttachmentId = json(index)("id")
                    }) = -1 Then
                        Dim attachmentItem As New Attachment()
                        attachmentItem.MarkId = Me.currentNote.MarkId
                        attachmentItem.AttachmentId = json(index)("id")
                        attachmentItem.AttachmentTitle = json(index)("title")
                        attachmentItem.AttachmentType = json(index)("type")
                        attachmentItem.AttachmentAudioDuration = json(index)("duration")
                        attachmentItem.DeleteFlag = "N"
                        attachmentItem.SyncFlag = "N"
                        attachmentItem.CreateTime = Date.Parse(Date.Now()).ToString("yyyy-MM-dd HH:mm:ss")
                        Dim newAttachment = attachmentItem
                        newAttachment.Save()
                        MssvcClient.SaveAttachment(newAttachment, Me.currentBook.BookId)
                    End If
                    ' Every id from the editor is collected, whether new or existing, so the
                    ' second loop can find stored attachments that are no longer in the note.
                    ' Example: stored {a, b} and editor {b, c} saves c, leaves b, and deletes a.
                    listAttachmentNew.Add(New Attachment() With {.AttachmentId = json(index)("id")})
                Next

                For index = 0 To listAttachment.Count - 1
                    If listAttachmentNew.IndexOf(New Attachment() With {.AttachmentId = listAttachment(index).AttachmentId}) = -1 Then
                        ' A dropped attachment is only flagged as deleted in the local store, and
                        ' the server is told to remove it from this note.
                        Attachment.SetDeleteStatus(listAttachment(index).AttachmentId)
                        MssvcClient.DeleteAttachment(Me.currentNote.MarkId, listAttachment(index).AttachmentId)
                    End If
                Next
            End If

            ' The note is written locally with IsSync set to No before MssvcClient.SaveNote runs.
            ' If the server call throws, the local copy stays.
            currentNote.Save()

            MssvcClient.SaveNote(currentNote)

            ' Setting currentNote to Nothing makes the next note start from a fresh object.
            Me.currentNote = Nothing
            _noteCreatePanel.Hide()

            If Me.NoteListFocusPanel.Visible Then
                Me.LoadNotes()
            End If

        Catch ex As Exception
            ' Any exception along the way ends here. Steps already done, such as deleting the old
            ' note or saving attachments, are not undone.
            MessageBox.Show("笔记保存失败，请稍后重试", "提示", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' The explicit values 0 to 8 fix each member's integer, so reordering the members would not
    ''' change what a given number means.
    ''' </summary>
    Private Enum MIJSSelectionResult
        SRInvalidSelection = 0
        SRNeitherHighlightNorNoteInclude = 1
        SROneHighlightInclude = 2
        SRMoreThanOneHighlightInclude = 3
        SROneNoteInclude = 4
        SRMoreThanOneNoteInclude = 5
        SRBothHighlightAndNoteInclude = 6
        SRTooManySelected = 7
        SRInSide = 8
    End Enum

    Public Enum ViewOnResult
        ContentResult = 0
        ResourcesResult = 1
    End Enum

End Class
