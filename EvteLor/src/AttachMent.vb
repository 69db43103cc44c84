''' <summary>
''' Maps rows of the T_MARK_ATTACHMENT table to Attachment objects and back, always through the
''' DS_MBP connection obtained from DBM. Every read turns a column dictionary into an instance
''' through CreateFromDictionary, and Save writes an instance back, inserting or updating depending
''' on whether its id is already stored. Deletion is either physical through DeleteById, which also
''' removes the media file under the user data folder, or logical through SetDeleteStatus setting
''' DELETE_FLAG to 'Y'. SYNC_FLAG tracks syncing: GetAsyncAttachments returns rows still at 'N' and
''' SycnAttachmentInAsyncStatus sets a row to 'Y'.
''' </summary>
Public Class Attachment
    ' T_MARK_ATTACHMENT
    Private pAttachmentId As String
    Private pAttachmentUrl As String
    Private pAttachmentPath As String
    ''' <summary>
    ''' Only the id, mark, type, title, duration, flags and create time are read or written by this
    ''' class; the URL, path and byte array fields stay on the instance and are never persisted by
    ''' Save.
    ''' </summary>
    Private pSoundImageByte As Byte()
    Private pMarkId As String
    Private pAttachmentType As String    ' image, audio, video
    Private pAttachmentTitle As String   ' 对应音频，视频时文件名称。 图片时，为missionId或时间串加 .png 或.jpg
    Private pAttachmentAudioDuration As Integer
    ''' <summary>
    ''' New instances start as not deleted and not synced, so saving a fresh instance stores a row
    ''' that GetAsyncAttachments will return.
    ''' </summary>
    Private pDeleteFlag As String = "N"
    Private pSyncFlag As String = "N"
    Private pCreateTime As String
    ''' <summary>
    ''' Save attachment
    ''' </summary>
    Public Sub Save()
        Dim sql As String
        Dim paraDict As New Dictionary(Of String, Object)
        ' Without an id there is no key to look up or insert under, so the call does nothing.
        If String.IsNullOrEmpty(Me.AttachmentId) Then
            Exit Sub
        End If
        ' Check if the record exists
        Dim oldInstance As Attachment = _
            Attachment.CreateFromDictionary( _
                DBM.DBQueryVForOneRow( _
                    DBM.GetConnection("DS_MBP"), _
                    "SELECT * FROM T_MARK_ATTACHMENT WHERE attachment_id = ?", _
                    Me.AttachmentId))
        If oldInstance Is Nothing Then
            sql = "INSERT INTO T_MARK_ATTACHMENT(" & _
            "ATTACHMENT_ID, MARK_ID, ATTACHMENT_TYPE, ATTACHMENT_TITLE, " & _
            "ATTACHMENT_AUDIO_DURATION, " & _
            " DELETE_FLAG, SYNC_FLAG,CREATE_TIME) VALUES(" & _
            ":attachmentId, :markId, :attachmentType, :attachmentTitle, " & _
            ":attachmentAudioDuration, " & _
            ":deleteFlag, :syncFlag, :createTime)"
        Else
            sql = "UPDATE T_MARK_ATTACHMENT SET ATTACHMENT_ID = :attachmentId, " & _
            "MARK_ID = :markId, ATTACHMENT_TYPE = :attachmentType, " & _
            " ATTACHMENT_TITLE = :attachmentTitle, " & _
            "ATTACHMENT_AUDIO_DURATION = :attachmentAudioDuration, " & _
            "DELETE_FLAG = :deleteFlag, " & _
            " SYNC_FLAG = :syncFlag, CREATE_TIME = :createTime " & _
            " WHERE ATTACHMENT_ID = :attachmentId"
        End If
        ' One parameter set serves both statements; in the update attachmentId binds both the SET
        ' and the WHERE, so the stored id itself is never changed.
        paraDict.Add("attachmentId", Me.AttachmentId)
        paraDict.Add("markId", Me.MarkId)
        paraDict.Add("attachmentType", Me.AttachmentType)
        paraDict.Add("attachmentTitle", Me.AttachmentTitle)
        paraDict.Add("attachmentAudioDuration", Me.pAttachmentAudioDuration)
        paraDict.Add("deleteFlag", Me.DeleteFlag)
        paraDict.Add("syncFlag", Me.SyncFlag)
        paraDict.Add("createTime", Me.CreateTime)
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, paraDict)
    End Sub
    ''' <summary>
    ''' Get attachment by id
    ''' </summary>
    ''' <param name="attachmentId">attachmentId</param>
    Public Shared Function GetById(ByVal attachmentId As String) As Attachment
        Dim result As Attachment = Nothing
        Dim sql As String
        Dim row As IDictionary(Of String, Object) = Nothing
        sql = "SELECT * FROM T_MARK_ATTACHMENT WHERE ATTACHMENT_ID = ?"

        ' When no row matches, CreateFromDictionary is skipped and Nothing is returned.
        row = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, attachmentId)
        If row IsNot Nothing Then
            result = CreateFromDictionary(row)
        End If
        Return result
    End Function
    ''' <summary>
    ''' 根据NoteId获取对应的附件
    ''' </summary>
    ''' <param name="markId"></param>
    ''' <returns></returns>
    Public Shared Function ListByNoteId(ByVal markId As String) As IList(Of Attachment)
        ' An empty or missing markId gives Nothing, whereas a valid id with no rows gives an empty
        ' list, so callers have to handle both.
        If String.IsNullOrEmpty(markId) Then
            Return Nothing
        End If
        Dim query As IList(Of IDictionary(Of String, Object)) _
                = New List(Of IDictionary(Of String, Object))
        Dim sql As String = String.Format("SELECT * FROM T_MARK_ATTACHMENT " &
                                            "WHERE MARK_ID= ?")
        Dim row As IDictionary(Of String, Object)
        Dim result As IList(Of Attachment)
        query = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, markId)
        result = New List(Of Attachment)
        If query IsNot Nothing AndAlso query.Count > 0 Then
            For Each row In query
                result.Add(CreateFromDictionary(row))
            Next
        End If
        Return result
    End Function
    ''' <summary>
    ''' Delete attachment by id
    ''' </summary>
    ''' <param name="attachmentId">attachmentId</param>
    Public Shared Sub DeleteById(ByVal attachmentId As String)
        Dim sql As String
        Dim attach As Attachment
        sql = "DELETE FROM T_MARK_ATTACHMENT WHERE ATTACHMENT_ID = ?"
        ' The record is read before its row is deleted because its type is needed afterwards to
        ' build the file path and extension.
        attach = Attachment.GetById(attachmentId)
        Dim filePath As String
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, attachmentId)
        ' 删除文件
        If attach IsNot Nothing Then
            ' The path is userDataPath, the current book id, "imagefile", the type, then the id
            ' plus extension; for example type "audio" and id "a1" end in imagefile\audio\a1.mp4,
            ' since every type other than "image" gets ".mp4". This needs
            ' GM.theReadForm.currentBook to be set.
            filePath = IO.Path.Combine(
                GM.userDataPath,
                GM.theReadForm.currentBook.BookId,
                "imagefile",
                attach.AttachmentType,
                attachmentId & IIf(attach.AttachmentType = "image", ".jpg", ".mp4")
                )
            ' A row without a stored file is still deleted without error, because the file step is
            ' skipped when nothing exists at the path.
            If IO.File.Exists(filePath) Then
                IO.File.Delete(filePath)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Set the attachment specias by attachmentId been deleted.
    ''' </summary>
    ''' <param name="attachmentId">Attachment's id</param>
    Public Shared Sub SetDeleteStatus(ByVal attachmentId As String)
        ' Logical delete only: the row remains and GetById and ListByNoteId still return it, now
        ' with DeleteFlag "Y".
        Dim sql As String
        sql = "UPDATE T_MARK_ATTACHMENT SET DELETE_FLAG = 'Y' " & _
            "WHERE ATTACHMENT_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, attachmentId)
    End Sub

    Public Shared Sub SycnAttachmentInAsyncStatus(attachmentId As String)
        ' Setting the flag to 'Y' removes the row from what GetAsyncAttachments selects.
        Dim sql = "UPDATE T_MARK_ATTACHMENT SET SYNC_FLAG = 'Y' " & _
            "WHERE ATTACHMENT_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"),sql , attachmentId)
    End Sub

    Public Shared Function GetAsyncAttachments() As IList(Of Attachment)
        ' Rows flagged as deleted are included as well, since only SYNC_FLAG is filtered.
        Dim sql As String = "SELECT * FROM T_MARK_ATTACHMENT WHERE SYNC_FLAG ='N' "
        Dim rows As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim attachments As IList(Of Attachment) = New List(Of Attachment)
        Dim i As Integer
        rows = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
        ' Unlike ListByNoteId, this returns Nothing rather than an empty list when nothing is
        ' pending.
        If rows IsNot Nothing AndAlso rows.Count > 0 Then
            For i = 0 To rows.Count - 1
                attachments.Add(CreateFromDictionary(rows(i)))
            Next
            Return attachments
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Compare two  objects.
    ''' </summary>
    ''' <param name="obj">The object will be compared.</param>
    ''' <returns>Return true if they are same , return
    ''' false if they are different.</returns>
    Public Overrides Function Equals(ByVal obj As Object) As Boolean
        Dim otherInstance As Attachment
        If obj Is Nothing Then
            Return False
        End If
        If TypeOf (obj) Is Attachment Then
            otherInstance = CType(obj, Attachment)
            ' Identity is the attachment id alone; all other fields are ignored in the comparison.
            If Me.AttachmentId.Equals(otherInstance.AttachmentId) Then
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Create from a dictionary object
    ''' </summary>
    ''' <param name="dict">a dictionary</param>
    Public Shared Function CreateFromDictionary(ByVal dict As IDictionary(Of String, Object)) As Attachment
        Dim result As New Attachment
        If dict Is Nothing Then
            Return Nothing
        End If
        ' Each column is read into its property through Visual Basic's copy-in, copy-out handling
        ' of properties passed ByRef; a missing key sets the property to Nothing (0 for the
        ' duration), so the "N" flag defaults are replaced when a flag column is absent.
        dict.TryGetValue("ATTACHMENT_ID", result.AttachmentId)
        dict.TryGetValue("MARK_ID", result.MarkId)
        dict.TryGetValue("ATTACHMENT_TYPE", result.AttachmentType)
        dict.TryGetValue("ATTACHMENT_TITLE", result.AttachmentTitle)
        dict.TryGetValue("ATTACHMENT_AUDIO_DURATION", result.AttachmentAudioDuration)
        dict.TryGetValue("DELETE_FLAG", result.DeleteFlag)
        dict.TryGetValue("SYNC_FLAG", result.SyncFlag)
        dict.TryGetValue("CREATE_TIME", result.CreateTime)
        Return result
    End Function
    Public Property AttachmentId As String
        Get
            Return Me.pAttachmentId
        End Get
        Set(value As String)
            Me.pAttachmentId = value
        End Set
    End Property
    Public Property AttachmentUrl As String
        Get
            Return Me.pAttachmentUrl
        End Get
        Set(value As String)
            Me.pAttachmentUrl = value
        End Set
    End Property
    Public Property AttachmentPath As String
        Get
            Return Me.pAttachmentPath
        End Get
        Set(value As String)
            Me.pAttachmentPath = value
        End Set
    End Property
    Public Property SoundImageByte As Byte()
        Get
            Return Me.pSoundImageByte
        End Get
        Set(value As Byte())
            Me.pSoundImageByte = value
        End Set
    End Property
    Public Property MarkId As String
        Get
            Return Me.pMarkId
        End Get
        Set(value As String)
            Me.pMarkId = value
        End Set
    End Property
    Public Property AttachmentType As String
        Get
            Return Me.pAttachmentType
        End Get
        Set(value As String)
            Me.pAttachmentType = value
        End Set
    End Property
    Public Property AttachmentTitle As String
        Get
            Return Me.pAttachmentTitle
        End Get
        Set(value As String)
            Me.pAttachmentTitle = value
        End Set
    End Property
    Public Property AttachmentAudioDuration As Integer
        Get
            Return Me.pAttachmentAudioDuration
        End Get
        Set(value As Integer)
            Me.pAttachmentAudioDuration = value
        End Set
    End Property
    Public Property DeleteFlag As String
        Get
            Return Me.pDeleteFlag
        End Get
        Set(value As String)
            Me.pDeleteFlag = value
        End Set
    End Property
    Public Property SyncFlag As String
        Get
            Return Me.pSyncFlag
        End Get
        Set(value As String)
            Me.pSyncFlag = value
        End Set
    End Property
    Public Property CreateTime As String
        Get
            Return Me.pCreateTime
        End Get
        Set(value As String)
            Me.pCreateTime = value
        End Set
    End Property

End Class
