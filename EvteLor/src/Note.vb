' Maps note and highlight records between the local T_NOTE table, JSON text and Note objects.
' Database rows enter through CreateFromDictionary, which every query method calls; JSON enters
' through CreateFromJSONString, which the array parser calls once per element. Save chooses
' between insert and update by first reading any row with the same MARK_ID, and resolves a file
' name from T_FILE through GetFileUrl just before binding parameters. Two integer flags drive
' later passes. IS_SYNC = 0 keeps a row in GetAsyncNotes until SycnNoteInAsyncStatus sets it back
' to 1. IS_DELETE = 1 hides a row from the section, file and book lists, and keeps it in
' GetDeleteStatusNotes, until DeleteNotesInDeletedStatus removes it.
Imports Newtonsoft.Json.Linq
Imports System.Text.RegularExpressions

''' <summary>
''' A note is identified by MarkId throughout: Save, UpdatMarkColor, GetById and GetHashCode all key
''' on it, while the integer Id is only ever read from a row.
''' </summary>
Public Class Note

    ''' <summary>
    ''' These values are the integers stored in IS_DELETE, IS_PUBLIC and IS_SYNC; Save converts them
    ''' with Convert.ToInt16, so Yes is stored as 1 and No as 0, which is what the IS_DELETE = 0/1
    ''' and IS_SYNC = 0/1 queries test.
    ''' </summary>
    Enum IsDeleteFlag As Integer
        No = 0
        Yes = 1
    End Enum

    Enum IsPublicFlag As Integer
        No = 0
        Yes = 1
    End Enum

    Enum IsSyncFlag As Integer
        No = 0
        Yes = 1
    End Enum

    ''' <summary>
    ''' Save never writes an ID column, so this value changes only when CreateFromDictionary reads
    ''' one from a row.
    ''' </summary>
    Private pId As Integer = -1
    Private pMarkId As String = ""      ''标记ID
    Private pMarkColor As String = ""     ''标记颜色
    Private pNoteType As String       ''标记类型,Bookmark(书签),Mark(划线),H(荧光笔),U(笔记)
    Private pContent As String = ""      ''笔记内容
    Private pRichText As String = ""      ''浓缩笔记
    Private pStartPath As Integer = -1       ''开始位置,记录该标记在段落中的起始位置
    Private pEndPath As Integer = -1       ''终止位置，记录该标记在段落中的终止位置
    Private pSaveDate As String = ""     ''保存日期
    Private pIsDelete As IsDeleteFlag = IsDeleteFlag.No      ''是否删除
    Private pIsPublic As IsPublicFlag = IsPublicFlag.No       ''是否公开
    Private pSelectionContent As String = ""     ''标记内容
    Private pFileUrl As String     ''文件路径
    Private pFileUuid As String      ''文件ID
    ''' <summary>
    ''' Defaults to Yes, so a note built in code and saved without changing IsSync is stored with
    ''' IS_SYNC = 1 and is not returned by GetAsyncNotes.
    ''' </summary>
    Private pIsSync As IsSyncFlag = IsSyncFlag.Yes       ''是否同步
    Private pSectionUuid As String = ""      ''SectionID
    Private pChapterUuid As String = ""      ''ChapterID
    Private pBookUuid As String = ""      ''BookID
    Private pUserUuid As String = ""      ''UserID
    Private pHasAudio As String = "N"       ''是否包含音频
    Private pAudioIsSync As String = "N"      ''音频是否同步
    Private pPageTop As Integer = -1       ''选区高亮第一行的Top
    Private pPageBottom As Integer = -1      ''选区高亮最后一行的bottom
    Private pTop As Integer = -1      ''对应的Page的Top
    Private pBottom As Integer = -1      ''对应的Page的bottom
    Private pCreateDate As String = ""    ''新建时间
    Private pDeviceCode As String = ""     ''设备代码
    Private pBookmarkPosition As Integer = -1     ''书签位置
    Private pCreatorId As String = ""     ''创建者ID
    ''' <summary>
    ''' Evaluated each time a Note is constructed; CreateFromJSONString replaces it only when the
    ''' JSON carries nick_name.
    ''' </summary>
    Private pCreatorNickName As String = GM.currentUser.NickName    ''创建者名称
    Private pAudio As String = ""     ''音频
    Private pAudioFileName As String = ""      ''音频文件名
    ''' <summary>
    ''' Set by GetFileUrl to the last path segment of the T_FILE row; Save binds this value, not
    ''' FileUrl, to the FILE_URL column.
    ''' </summary>
    Public pNewFileUrl As String     ''文件名
    Public pIsSelectAllHighlight As Boolean = True
    ''' <summary>
    ''' Declared String but initialised with the number 0, so a fresh note holds "0"; GetById,
    ''' GetAllType and CreateFromJSONString store counts here.
    ''' </summary>
    Public pImageCount As String = 0       ''图片数量
    Public pAudioCount As String = 0       ''音频数量

    ''' <summary>
    ''' Each Note starts with its own empty list, so CreateFromJSONString can add attachments
    ''' directly; GetById replaces the list with the stored attachments.
    ''' </summary>
    Public pListAttachment As List(Of Attachment) = New List(Of Attachment)()       ''附件列表

    ''' <summary>
    ''' Writes this note to T_NOTE keyed by MarkId, updating an existing row in place or inserting a
    ''' new one. Neither statement writes ID, CREATE_DATE, DEVICE_CODE or the bookmark and creator
    ''' fields, so those properties are not persisted by this method.
    ''' </summary>
    Public Sub Save()
        Dim pnote As Note
        Dim params As New Dictionary(Of String, Object)
        Dim sql As String

        ''Again, ensure notId is a must
        If String.IsNullOrEmpty(Me.MarkId) Then
            ' Without a MarkId there is no key for the existence check or the WHERE clause, so
            ' nothing is written.
            Exit Sub
        End If

        ' The existence check is a separate query before the write; only whether a row comes back
        ' matters, and its values are discarded.
        pnote = Note.CreateFromDictionary(DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "SELECT * FROM T_NOTE WHERE MARK_ID = ?", Me.MarkId))

        If pnote Is Nothing Then
            ' Columns and placeholders are listed in the same order; a column added here needs a
            ' matching :name placeholder and a params entry below.
            sql = "INSERT INTO T_NOTE(" & _
                  "MARK_ID, " & _
                  "NOTE_TYPE, " & _
                  "CONTENT," & _
                  "RICH_TEXT, " & _
                  "START_PATH, " & _
                  "END_PATH, " & _
                  "SAVE_DATE, " & _
                  "IS_DELETE, " & _
                  " IS_PUBLIC, " & _
                  "SELECTED_CONTENT, " & _
                  "FILE_URL, " & _
                  "IS_SYNC, " & _
                  "SECTION_UUID, " & _
                  "FILE_UUID, " & _
                  " CHAPTER_UUID, " & _
                  "BOOK_UUID, " & _
                  "USER_UUID, " & _
                  "HAS_AUDIO, " & _
                  "AUDIO_IS_SYNC," & _
                  "MARK_COLOR" & _
                  ") VALUES(" & _
                  ":markId, " & _
                  ":noteType, " & _
                   " :content, " & _
                  ":richText, " & _
                  ":startPath, " & _
                  ":endPath, " & _
                  ":saveDate, " & _
                  ":isDelete, " & _
                  ":isPublic, " & _
                  ":selectedContent, " & _
                  ":fileUrl, " & _
                  " :isSync, " & _
                  ":sectionUuid, " & _
                  ":fileUuid, " & _
                   ":chapterUuid, " & _
                  ":bookUuid, " & _
                  ":userUuid, " & _
                  ":hasAudio, " & _
                  ":audioIsSync," & _
                  ":markcolor" & _
                  ")"
        Else
            ' Every column except MARK_ID is overwritten with the object's current values, so a
            ' property left at its default replaces the stored value with that default.
            sql = "UPDATE T_NOTE SET NOTE_TYPE = :noteType, CONTENT = :content, RICH_TEXT = :richText," & _
                  "START_PATH = :startPath,  END_PATH = :endPath, SAVE_DATE = :saveDate, IS_DELETE = :isDelete, IS_PUBLIC = :isPublic, " & _
                  " SELECTED_CONTENT = :selectedContent, FILE_URL = :fileUrl, IS_SYNC = :isSync, " & _
                  " SECTION_UUID = :sectionUuid, FILE_UUID = :fileUuid, CHAPTER_UUID = :chapterUuid, " & _
                  " BOOK_UUID = :bookUuid, USER_UUID = :userUuid, HAS_AUDIO = :hasAudio, AUDIO_IS_SYNC = :audioIsSync,MARK_COLOR=:markcolor " & _
                  " WHERE MARK_ID = :markId"
        End If

        ' Must run before the parameters are bound, because it sets NewFileUrl, the value bound to
        ' :fileUrl. For example, a T_FILE url of a/b/c.html stores c.html.
        Me.GetFileUrl()
        params.Add("markId", Me.MarkId)
        params.Add("noteType", Me.NoteType)
        params.Add("content", Me.Content)
        params.Add("richText", Me.RichText)
        params.Add("startPath", Me.StartPath)
        params.Add("endPath", Me.EndPath)
        params.Add("saveDate", Me.SaveDate)
        ' Converting the enum to Int16 yields 0 or 1, matching the flag values that the list
        ' queries filter on.
        params.Add("isDelete", Convert.ToInt16(Me.IsDelete))
        params.Add("isPublic", Convert.ToInt16(Me.IsPublic))
        params.Add("selectedContent", Me.SelectionContent)
        params.Add("fileUrl", Me.NewFileUrl)
        params.Add("isSync", Convert.ToInt16(Me.IsSync))
        params.Add("sectionUuid", Me.SectionUuid)
        params.Add("fileUuid", Me.FileUuid)
        params.Add("chapterUuid", Me.ChapterUuid)
        params.Add("bookUuid", Me.BookUuid)
        params.Add("userUuid", Me.UserUuid)
        params.Add("hasAudio", Me.HasAudio)
        params.Add("audioIsSync", Me.AudioIsSync)
        params.Add("markcolor", Me.MarkColor)

        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, params)

    End Sub
    ''' <summary>
    ''' Changes only the colour of a stored note and sets IS_SYNC = 0, then re-reads the full row
    ''' and passes it to MssvcClient.SaveNote. If no row matches, the UPDATE changes nothing, the
    ''' re-read returns Nothing, and no call is made.
    ''' </summary>
    Public Shared Sub UpdatMarkColor(ByVal markId As String, ByVal markColor As String)
        Dim pnote As Note
        Dim params As New Dictionary(Of String, Object)
        Dim sql As String

        ''Again, ensure notId is a must
        If String.IsNullOrEmpty(markId) Then
            Exit Sub
        End If

        ' IS_SYNC = 0 keeps the row in GetAsyncNotes' result until SycnNoteInAsyncStatus sets it
        ' back to 1.
        sql = "UPDATE T_NOTE SET MARK_COLOR=:markcolor,IS_SYNC = 0 " & _
              " WHERE MARK_ID = :markId"

        params.Add("markId", markId)

        params.Add("markcolor", markColor)

        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, params)


        ' Reading after the update means the note passed on carries the new colour and IS_SYNC = 0
        ' together with every other stored column.
        pnote = Note.CreateFromDictionary(DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), "SELECT * FROM T_NOTE WHERE MARK_ID = ?", markId))

        If pnote IsNot Nothing Then
            MssvcClient.SaveNote(pnote)
        End If
    End Sub
    ''根据MarkId获取标记数据
    ''参数:MarkId
    ''返回:标记
    Public Shared Function GetById(ByVal markId As String) As Note
        ' Unlike the list queries, this lookup does not test IS_DELETE, so a note flagged as
        ' deleted is still returned; Nothing comes back when no row has this MarkId.
        Dim obj As Note = Nothing
        Dim dict As IDictionary(Of String, Object) = Nothing
        Dim sql As String = "SELECT * FROM T_NOTE WHERE MARK_ID = ?"
        Dim pRegex As Regex

        dict = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, markId)

        If dict IsNot Nothing Then
            obj = Note.CreateFromDictionary(dict)

            ' Counts are literal pattern matches in the stored HTML. For example, a RichText with
            ' two elements carrying data-type="image" and one carrying data-type="audio" gives
            ' ImageCount "2" and AudioCount "1".
            pRegex = New Regex("data-type=""image""")
            obj.ImageCount = pRegex.Matches(obj.RichText).Count

            pRegex = New Regex("data-type=""audio""")
            obj.AudioCount = pRegex.Matches(obj.RichText).Count

            ' Stored attachments come from Attachment.ListByNoteId and replace the empty list the
            ' constructor created.
            obj.ListAttachment = Attachment.ListByNoteId(markId)
        End If

        Return obj
    End Function
    ''函数名称:GetBookId
    ''函数功能:根据MarkId获取BookId
    ''参数:MarkId
    ''返回:BookId 
    Public Shared Function GetBookId(ByVal markId As String) As String
        ' Only BOOK_UUID is selected, so no Note is built; the result is Nothing when no row has
        ' this MarkId.
        Dim bookId As String = Nothing
        Dim dict As IDictionary(Of String, Object) = Nothing
        Dim sql As String = "SELECT BOOK_UUID FROM T_NOTE WHERE MARK_ID = ?"

        dict = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, markId)

        If dict IsNot Nothing Then
            bookId = dict("BOOK_UUID").ToString()
        End If

        Return bookId
    End Function
    ''' <summary>
    ''' Returns Nothing, not an empty list, when the section has no undeleted notes, so callers must
    ''' test for Nothing; ListByFileId returns an empty list in the same case.
    ''' </summary>
    Public Shared Function GetNotesInSection(ByVal sectionId As String) As IList(Of Note)
        Dim dicts As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim marks As IList(Of Note)
        Dim sql As String = "SELECT * FROM T_NOTE WHERE SECTION_UUID = ? AND IS_DELETE = 0"

        dicts = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, sectionId)
        marks = New List(Of Note)

        If dicts IsNot Nothing AndAlso dicts.Count > 0 Then
            For i As Integer = 0 To dicts.Count - 1
                marks.Add(Note.CreateFromDictionary(dicts(i)))
            Next

            Return marks
        End If

        Return Nothing
    End Function

    ''函数名称:ListByFileId
    ''函数功能:根据fileId查询所有标记
    ''参数:fileId:文件唯一标识
    ''返回:标记列表
    Public Shared Function ListByFileId(ByVal fileId As String) As IList(Of Note)
        ' Returns Nothing only for an empty id; no matches give an empty list. Rows flagged
        ' deleted wait only for the sync and are left out, so the page does not draw them again.
        If String.IsNullOrEmpty(fileId) Then
            Return Nothing
        End If

        Dim results As IList(Of Note)
        Dim dicts As IList(Of IDictionary(Of String, Object)) = New List(Of IDictionary(Of String, Object))
        Dim sql As String = String.Format("SELECT * FROM T_NOTE WHERE FILE_UUID = ? AND IS_DELETE = 0")


        dicts = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, fileId)

        results = New List(Of Note)

        ' A Nothing result from the query is handled like zero rows, leaving the empty list to be
        ' returned.
        If dicts IsNot Nothing AndAlso dicts.Count > 0 Then
            For Each dict In dicts
                results.Add(Note.CreateFromDictionary(dict))
            Next
        End If

        Return results
    End Function
    ''函数名称:GetAllType
    ''函数功能:根据BookId获取该书下所有类型的标记
    ''参数:BookId
    ''返回:IList<Note> 标记集合
    Public Shared Function GetAllType(ByVal id As String, ByVal search As String) As IList(Of Note)
        ' id is a book id. Notes are inner-joined to T_CHAPTER on CHAPTER_UUID, so a note whose
        ' chapter has no row there is left out. Results come in chapter ITEM_ORDER, with the
        ' newest SAVE_DATE first within each chapter. No rows give an empty list, and any
        ' exception gives Nothing.
        Try


            Dim dicts As IList(Of IDictionary(Of String, Object)) = Nothing
            Dim marks As IList(Of Note)
            Dim sql As String
            sql = String.Empty
            ' A Nothing search also takes this branch, because VB string equality treats Nothing
            ' as equal to "".
            If search = "" Then
                sql = "SELECT T_NOTE.* FROM T_NOTE INNER JOIN T_CHAPTER ON T_NOTE.CHAPTER_UUID=T_CHAPTER.CHAPTER_ID WHERE T_NOTE.BOOK_UUID = ? AND T_NOTE.IS_DELETE = 0 ORDER BY T_CHAPTER.ITEM_ORDER,T_NOTE.SAVE_DATE DESC"
                dicts = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, id)
            Else
                sql = "SELECT T_NOTE.* FROM T_NOTE INNER JOIN T_CHAPTER ON T_NOTE.CHAPTER_UUID=T_CHAPTER.CHAPTER_ID WHERE T_NOTE.BOOK_UUID = ? AND T_NOTE.IS_DELETE = 0 AND (T_NOTE.CONTENT LIKE ? OR T_NOTE.SELECTED_CONTENT LIKE ?) ORDER BY T_CHAPTER.ITEM_ORDER,T_NOTE.SAVE_DATE DESC"
                ' The search text is wrapped in % for a substring LIKE match on either CONTENT or
                ' SELECTED_CONTENT, and is bound twice. For example, "tree" becomes "%tree%". A %
                ' or _ inside the search text acts as a LIKE wildcard.
                dicts = DBM.DBQueryV(DBM.GetConnection("DS_MBP"), sql, id, "%" & search & "%", "%" & search & "%")
            End If

            marks = New List(Of Note)

            Dim pRegext As Regex
            Dim pTmpNote As Note
            If dicts IsNot Nothing AndAlso dicts.Count > 0 Then
                For i As Integer = 0 To dicts.Count - 1
                    pTmpNote = Note.CreateFromDictionary(dicts(i))
                    pRegext = New Regex("data-type=""image""")
                    ' Counts are taken from the raw RICH_TEXT column value rather than the Note
                    ' property, using the same patterns as GetById.
                    pTmpNote.ImageCount = pRegext.Matches(dicts(i)("RICH_TEXT")).Count
                    pRegext = New Regex("data-type=""audio""")
                    pTmpNote.AudioCount = pRegext.Matches(dicts(i)("RICH_TEXT")).Count
                    marks.Add(pTmpNote)
                Next

                Return marks
            End If

            Return New List(Of Note)
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Each TryGetValue receives a property by reference. VB copies the property in, lets
    ''' TryGetValue write its out value, and then writes that value back through the setter,
    ''' converted to the property's type. A key missing from dict comes back as Nothing and
    ''' overwrites the default, so Id and StartPath become 0 rather than -1.
    ''' </summary>
    Public Shared Function CreateFromDictionary(ByVal dict As IDictionary(Of String, Object)) As Note
        Dim objNote As New Note()

        ' This check runs after the Note is constructed. A Nothing row yields Nothing, which Save
        ' and UpdatMarkColor treat as "no such row".
        If dict Is Nothing Then
            Return Nothing
        End If


        dict.TryGetValue("ID", objNote.Id)
        dict.TryGetValue("MARK_ID", objNote.MarkId)
        dict.TryGetValue("NOTE_TYPE", objNote.NoteType)
        dict.TryGetValue("CONTENT", objNote.Content)
        dict.TryGetValue("RICH_TEXT", objNote.RichText)
        dict.TryGetValue("START_PATH", objNote.StartPath)
        dict.TryGetValue("END_PATH", objNote.EndPath)
        dict.TryGetValue("SAVE_DATE", objNote.SaveDate)
        dict.TryGetValue("IS_DELETE", objNote.IsDelete)
        dict.TryGetValue("IS_PUBLIC", objNote.IsPublic)
        dict.TryGetValue("SELECTED_CONTENT", objNote.SelectionContent)
        dict.TryGetValue("FILE_URL", objNote.FileUrl)
        dict.TryGetValue("IS_SYNC", objNote.IsSync)
        dict.TryGetValue("SECTION_UUID", objNote.SectionUuid)
        dict.TryGetValue("FILE_UUID", objNote.FileUuid)
        dict.TryGetValue("CHAPTER_UUID", objNote.ChapterUuid)
        dict.TryGetValue("BOOK_UUID", objNote.BookUuid)
        dict.TryGetValue("USER_UUID", objNote.UserUuid)
        dict.TryGetValue("HAS_AUDIO", objNote.HasAudio)
        dict.TryGetValue("AUDIO_IS_SYNC", objNote.AudioIsSync)
        dict.TryGetValue("MARK_COLOR", objNote.MarkColor)
        ' DEVICE_CODE, CREATE_DATE, bookmark and creator columns are not read, so notes loaded
        ' from the table keep the defaults for DeviceCode, CreateDate, BookmarkPosition and
        ' CreatorId, and hold "0" counts unless a caller sets them.
        Return objNote
    End Function

    ''创建标记对象，并对标记对象赋值
    ''参数:标记数据
    ''返回:标记
    Public Shared Function CreateFromJSONString(ByVal jstring As String) As Note
        ' Throws if jstring is not a JSON object. Every key read through jobj(...).ToString() must
        ' be present, because the JObject indexer returns Nothing for a missing key; only
        ' nick_name, image_count, audio_count and attachments are optional. The parsed note is not
        ' stored until Save is called.
        Dim jobj As JObject = JObject.Parse(jstring)
        Dim objNote As Note
        Dim tokens As JToken
        Dim jAttachment As JObject
        Dim objAttachment As Attachment
        Dim deleteFlag As String
        Dim IsPublic As String

        objNote = New Note()

        ''读取标记属性
        objNote.MarkId = jobj("mark_id").ToString()
        objNote.BookUuid = jobj("book_id").ToString()
        objNote.ChapterUuid = jobj("chapter_id").ToString()
        objNote.SectionUuid = jobj("section_id").ToString()
        objNote.FileUuid = jobj("file_id").ToString()
        objNote.FileUrl = jobj("file_url").ToString()
        objNote.UserUuid = jobj("user_id").ToString()
        objNote.DeviceCode = jobj("device_code").ToString()
        ' Assigning the text to an Integer property converts it, so start_offset and end_offset
        ' must hold numeric text; for example, "120" becomes 120.
        objNote.StartPath = jobj("start_offset").ToString()
        objNote.EndPath = jobj("end_offset").ToString()
        objNote.CreateDate = jobj("create_time").ToString()
        objNote.SaveDate = jobj("last_update_time").ToString()
        objNote.MarkColor = jobj("highlight_color").ToString()

        ' An empty highlight_color falls back to a fixed default, so MarkColor is not empty after
        ' parsing.
        If objNote.MarkColor = "" Then
            objNote.MarkColor = "#feeb6b"
        End If
        objNote.NoteType = jobj("type").ToString()
        ' delete_flag accepts either 0/1 or N/Y. Any other text leaves IsDelete at its default No;
        ' for example, "Y" gives Yes and "2" gives No.
        If jobj("delete_flag").ToString() = "1" OrElse jobj("delete_flag").ToString() = "0" Then
            objNote.IsDelete = Convert.ToInt32(jobj("delete_flag").ToString())
        Else
            deleteFlag = jobj("delete_flag").ToString()

            Select Case deleteFlag
                Case "N"
                    objNote.IsDelete = IsDeleteFlag.No
                Case "Y"
                    objNote.IsDelete = IsDeleteFlag.Yes
            End Select
        End If

        ' public_flag uses the same two encodings as delete_flag, and unrecognised text keeps
        ' IsPublic at No.
        If jobj("public_flag").ToString() = "1" OrElse jobj("public_flag").ToString() = "0" Then
            objNote.IsPublic = Convert.ToInt32(jobj("public_flag").ToString())
        Else
            IsPublic = jobj("public_flag").ToString()

            Select Case IsPublic
                Case "N"
                    objNote.IsPublic = IsPublicFlag.No
                Case "Y"
                    objNote.IsPublic = IsPublicFlag.Yes
            End Select
        End If

        objNote.SelectionContent = jobj("mark_text").ToString()
        objNote.Content = jobj("note_text").ToString()
        objNote.RichText = jobj("rich_text").ToString()
        objNote.HasAudio = jobj("has_audio").ToString()
        ' An empty bookmark_position maps to -1, the same value an unset Note holds; any other
        ' text must be numeric for Convert.ToInt32.
        If jobj("bookmark_position").ToString() = "" Then
            objNote.BookmarkPosition = -1
        Else
            objNote.BookmarkPosition = Convert.ToInt32(jobj("bookmark_position").ToString())
        End If

        ' CreatorId and UserUuid are both filled from user_id.
        objNote.CreatorId = jobj("user_id").ToString()
        If jobj("nick_name") IsNot Nothing Then
            objNote.CreatorNickName = jobj("nick_name").ToString()
        End If

        ' A count that is absent from the JSON becomes 0.
        objNote.ImageCount = IIf(jobj("image_count") IsNot Nothing, jobj("image_count"), 0)
        objNote.AudioCount = IIf(jobj("audio_count") IsNot Nothing, jobj("audio_count"), 0)
        ''读取附件
        tokens = jobj("attachments")

        ' Each element must be an object, since it is assigned to a JObject, and must carry
        ' attachment_id, attachment_type and create_time.
        If tokens IsNot Nothing AndAlso tokens.Count > 0 Then
            For Each token In tokens
                jAttachment = token
                objAttachment = New Attachment()
                objAttachment.MarkId = objNote.MarkId
                objAttachment.AttachmentId = jAttachment("attachment_id").ToString()
                objAttachment.AttachmentType = jAttachment("attachment_type").ToString()
                objAttachment.CreateTime = jAttachment("create_time").ToString()
                ' Every attachment built from JSON gets the parent's MarkId as its link and
                ' SyncFlag "Y".
                objAttachment.SyncFlag = "Y"

                objNote.ListAttachment.Add(objAttachment)
            Next
        End If

        Return objNote
    End Function

    ''' <summary>
    ''' Returns Nothing for an empty array, and otherwise one Note per element in array order. Each
    ''' element is serialised back to text and parsed again by CreateFromJSONString, so that
    ''' method's required keys apply to every element, and a single element that fails throws for
    ''' the whole array.
    ''' </summary>
    Public Shared Function CreateFromJSONArrayString(ByVal jstring As String) As IList(Of Note)
        Dim jaNotes As JArray = JArray.Parse(jstring)
        Dim results As IList(Of Note) = Nothing
        Dim jobjNote As JObject

        If jaNotes IsNot Nothing AndAlso jaNotes.Count > 0 Then
            results = New List(Of Note)
            For Each token In jaNotes
                ' Each element must be a JSON object for this assignment to succeed.
                jobjNote = token
                results.Add(Note.CreateFromJSONString(jobjNote.ToString()))
            Next
        End If

        Return results
    End Function
    ''函数名称:DeleteById
    ''函数功能:根据markId删除标记
    ''参数:MarkId
    ''返回:无
    Public Shared Sub DeleteById(ByVal markId As String)

        ' Removes the row immediately, whereas SetDeleteStatus only flags it.
        Dim sql As String = "DELETE FROM T_NOTE WHERE MARK_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, markId)
    End Sub
    Public Shared Sub SetDeleteStatus(ByVal markId As String)
        ' A soft delete: the row stays, drops out of the IS_DELETE = 0 lists, and is returned by
        ' GetDeleteStatusNotes until DeleteNotesInDeletedStatus removes it. IS_SYNC is left
        ' unchanged.
        Dim sql As String = "UPDATE T_NOTE SET IS_DELETE = 1 WHERE MARK_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, markId)
    End Sub

    Public Shared Function GetDeleteStatusNotes() As IList(Of Note)
        ' Returns Nothing when no row is flagged; the list created at the start is returned only
        ' when it has entries. This must be called before DeleteNotesInDeletedStatus, which
        ' removes the same rows.
        Dim sql As String = "SELECT * FROM T_NOTE WHERE IS_DELETE = 1"
        Dim dicts As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim results As IList(Of Note) = New List(Of Note)

        dicts = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)

        If dicts IsNot Nothing AndAlso dicts.Count > 0 Then
            For i As Integer = 0 To dicts.Count - 1
                results.Add(Note.CreateFromDictionary(dicts(i)))
            Next

            Return results
        End If

        Return Nothing
    End Function
    ''函数名称:GetContentFilter
    ''函数功能:浓缩笔记去标签
    ''参数:RichText
    ''返回:去标签后的文本
    Public Shared Function GetContentFilter(ByVal richText As String) As String
        ' The lazy match strips each tag on its own, so "<b>x</b>" keeps "x". Stray angle brackets
        ' left by unclosed tags are removed afterwards. "<p>a&nbsp;b</p>" gives "a b".
        Dim tagRegex As New Regex("<.+?>", RegexOptions.IgnoreCase)
        ' richText must not be Nothing, because Regex.Replace throws on a null input.
        Dim result As String = tagRegex.Replace(richText, "")

        result = result.Replace("<", "")
        result = result.Replace(">", "")
        result = result.Replace("&nbsp;", " ")
        result = result.Replace(" ", " ")

        Return result
    End Function

    Public Shared Sub DeleteNotesInDeletedStatus()
        ' Permanently removes all soft-deleted rows in one statement, with no parameters bound.
        Dim sql As String = "DELETE FROM T_NOTE WHERE IS_DELETE = 1"

        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
    End Sub

    Public Shared Function GetAsyncNotes() As IList(Of Note)
        ' Collects rows with IS_SYNC = 0, such as those UpdatMarkColor changed. Returns Nothing,
        ' not an empty list, when there are none.
        Dim sql As String = "SELECT * FROM T_NOTE WHERE IS_SYNC = 0"
        Dim dicts As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim results As IList(Of Note) = New List(Of Note)

        dicts = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)

        If dicts IsNot Nothing AndAlso dicts.Count > 0 Then
            For i As Integer = 0 To dicts.Count - 1
                results.Add(Note.CreateFromDictionary(dicts(i)))
            Next

            Return results
        End If

        Return Nothing
    End Function

    Public Shared Sub SycnNoteInAsyncStatus(ByVal MarkId As String)
        ' Sets IS_SYNC = 1 for one note so that it drops out of GetAsyncNotes; no other column
        ' changes.
        Dim sql As String = "UPDATE T_NOTE SET IS_SYNC = 1 WHERE MARK_ID = ?"

        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, MarkId)
    End Sub

    Public Overrides Function GetHashCode() As Integer
        ' The hash depends only on MarkId, so two Note objects for the same mark hash alike.
        ' MarkId should not change while the note is a key in a hash-based collection, and a
        ' Nothing MarkId throws here.
        Return Me.MarkId.GetHashCode()
    End Function

    ''' <summary>
    ''' Looks up this note's FileUuid in T_FILE and keeps only the part after the last slash. For
    ''' example, "a/b/c.html" gives "c.html"; a value with no slash gives LastIndexOf -1, a start
    ''' index of 0, and the whole string. If no row matches, NewFileUrl keeps its previous value.
    ''' </summary>
    Public Sub GetFileUrl()
        Dim sql As String
        Dim resDict As IDictionary(Of String, Object) = Nothing

        sql = "SELECT FILE_URL FROM T_FILE WHERE FILE_ID = ?"

        resDict = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, Me.FileUuid)

        If resDict IsNot Nothing AndAlso resDict.Count > 0 Then
            Me.NewFileUrl = resDict("FILE_URL").ToString().Substring(resDict("FILE_URL").ToString().LastIndexOf("/") + 1)
        End If
    End Sub

    ''' <summary>
    ''' Returns the full stored FILE_URL for any file id, whereas GetFileUrl trims it to the last
    ''' segment and writes the result to the note. Returns Nothing when no row matches, and uses no
    ''' instance state.
    ''' </summary>
    Public Function GetPathFileUrl(ByVal tmpFileId As String) As String
        Dim sql As String
        Dim resDict As IDictionary(Of String, Object) = Nothing

        sql = "SELECT FILE_URL FROM T_FILE WHERE FILE_ID = ?"

        resDict = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, tmpFileId)

        If resDict IsNot Nothing AndAlso resDict.Count > 0 Then
            Return resDict("FILE_URL").ToString()
        End If

        Return Nothing
    End Function
    ''标记ID
    Public Property Id() As Integer
        Get
            Return pId
        End Get

        Set(ByVal value As Integer)
            pId = value
        End Set
    End Property

    ''' <summary>
    ''' Save and UpdatMarkColor do nothing while this is empty, and the lookups, updates and hash
    ''' all key on this value.
    ''' </summary>
    Public Property MarkId() As String
        Get
            Return pMarkId
        End Get

        Set(ByVal value As String)
            pMarkId = value
        End Set
    End Property

    ''标记颜色
    Public Property MarkColor() As String
        Get
            Return pMarkColor
        End Get

        Set(ByVal value As String)
            pMarkColor = value
        End Set
    End Property

    ''标记类型,Bookmark(书签),Mark(划线),H(荧光笔),U(笔记)
    Public Property NoteType() As String
        Get
            Return pNoteType
        End Get

        Set(ByVal value As String)
            pNoteType = value
        End Set
    End Property

    ''笔记内容
    Public Property Content() As String
        Get
            Return pContent
        End Get

        Set(ByVal value As String)
            pContent = value
        End Set
    End Property

    ''标记对应段落的html内容
    Public Property RichText() As String
        Get
            Return pRichText
        End Get

        Set(ByVal value As String)
            pRichText = value
        End Set
    End Property

    ''标记对应的段落在该章节中的起始位置
    Public Property StartPath() As Integer
        Get
            Return pStartPath
        End Get

        Set(ByVal value As Integer)
            pStartPath = value
        End Set
    End Property

    ''标记的终止位置
    Public Property EndPath() As Integer
        Get
            Return pEndPath
        End Get

        Set(ByVal value As Integer)
            pEndPath = value
        End Set
    End Property

    ''保存日期
    Public Property SaveDate() As String
        Get
            Return pSaveDate
        End Get

        Set(ByVal value As String)
            pSaveDate = value
        End Set
    End Property

    ''是否删除,0:否 1:是
    Public Property IsDelete() As IsDeleteFlag
        Get
            Return pIsDelete
        End Get

        Set(ByVal value As IsDeleteFlag)
            pIsDelete = value
        End Set
    End Property

    ''是否公开,0:否 1:是
    Public Property IsPublic() As IsPublicFlag
        Get
            Return pIsPublic
        End Get

        Set(ByVal value As IsPublicFlag)
            pIsPublic = value
        End Set
    End Property

    ''原文内容
    Public Property SelectionContent() As String
        Get
            Return pSelectionContent
        End Get

        Set(ByVal value As String)
            pSelectionContent = value
        End Set
    End Property

    ''' <summary>
    ''' Holds file_url from JSON or FILE_URL from a row; Save does not write this property and binds
    ''' NewFileUrl instead.
    ''' </summary>
    Public Property FileUrl() As String
        Get
            Return pFileUrl
        End Get

        Set(ByVal value As String)
            pFileUrl = value
        End Set
    End Property

    ''' <summary>
    ''' GetFileUrl uses this value as the T_FILE key, and ListByFileId filters on the same column.
    ''' </summary>
    Public Property FileUuid() As String
        Get
            Return pFileUuid
        End Get

        Set(ByVal value As String)
            pFileUuid = value
        End Set
    End Property

    ''是否同步,IsSyncFlag.Yes:已同步,IsSyncFlag.No:未同步
    Public Property IsSync() As IsSyncFlag
        Get
            Return pIsSync
        End Get

        Set(ByVal value As IsSyncFlag)
            pIsSync = value
        End Set
    End Property

    ''' <summary>
    ''' GetNotesInSection selects notes by this value.
    ''' </summary>
    Public Property SectionUuid() As String
        Get
            Return pSectionUuid
        End Get

        Set(ByVal value As String)
            pSectionUuid = value
        End Set
    End Property

    ''' <summary>
    ''' Must match a T_CHAPTER.CHAPTER_ID for the note to appear in GetAllType.
    ''' </summary>
    Public Property ChapterUuid() As String
        Get
            Return pChapterUuid
        End Get

        Set(ByVal value As String)
            pChapterUuid = value
        End Set
    End Property

    ''' <summary>
    ''' This is the column GetAllType filters on and GetBookId returns.
    ''' </summary>
    Public Property BookUuid() As String
        Get
            Return pBookUuid
        End Get

        Set(ByVal value As String)
            pBookUuid = value
        End Set
    End Property

    ''' <summary>
    ''' Filled from user_id in JSON, the same source as CreatorId.
    ''' </summary>
    Public Property UserUuid() As String
        Get
            Return pUserUuid
        End Get

        Set(ByVal value As String)
            pUserUuid = value
        End Set
    End Property

    ''是否含有音频,Y:有, N:无
    Public Property HasAudio() As String
        Get
            Return pHasAudio
        End Get

        Set(ByVal value As String)
            pHasAudio = value
        End Set
    End Property

    ''音频是否同步
    Public Property AudioIsSync() As String
        Get
            Return pAudioIsSync
        End Get

        Set(ByVal value As String)
            pAudioIsSync = value
        End Set
    End Property

    ''标记相对于当前页面的Top，像素
    Public Property PageTop() As Integer
        Get
            Return pPageTop
        End Get

        Set(ByVal value As Integer)
            pPageTop = value
        End Set
    End Property

    ''标记相对于当前页面的Bottom，像素
    Public Property PageBottom() As Integer
        Get
            Return pPageBottom
        End Get

        Set(ByVal value As Integer)
            pPageBottom = value
        End Set
    End Property

    ''标记相对于整个章节的Top，像素
    Public Property Top() As Integer
        Get
            Return pTop
        End Get

        Set(ByVal value As Integer)
            pTop = value
        End Set
    End Property

    ''标记相对于整个章节的Bottom，像素
    Public Property Bottom() As Integer
        Get
            Return pBottom
        End Get

        Set(ByVal value As Integer)
            pBottom = value
        End Set
    End Property

    ''创建日期
    Public Property CreateDate() As String
        Get
            Return pCreateDate
        End Get

        Set(ByVal value As String)
            pCreateDate = value
        End Set
    End Property

    ''设备代码
    Public Property DeviceCode() As String
        Get
            Return pDeviceCode
        End Get

        Set(ByVal value As String)
            pDeviceCode = value
        End Set
    End Property

    ''书签位置
    Public Property BookmarkPosition() As Integer
        Get
            Return pBookmarkPosition
        End Get

        Set(ByVal value As Integer)
            pBookmarkPosition = value
        End Set
    End Property

    ''创建者ID
    Public Property CreatorId() As String
        Get
            Return pCreatorId
        End Get

        Set(ByVal value As String)
            pCreatorId = value
        End Set
    End Property

    ''创建者昵称
    Public Property CreatorNickName() As String
        Get
            Return pCreatorNickName
        End Get

        Set(ByVal value As String)
            pCreatorNickName = value
        End Set
    End Property

    ''音频
    Public Property Audio() As String
        Get
            Return pAudio
        End Get

        Set(ByVal value As String)
            pAudio = value
        End Set
    End Property

    ''音频文件名
    Public Property AudioFileName() As String
        Get
            Return pAudioFileName
        End Get

        Set(ByVal value As String)
            pAudioFileName = value
        End Set
    End Property

    ''' <summary>
    ''' Wraps the public field pNewFileUrl, so both the property and the field read and write the
    ''' same value.
    ''' </summary>
    Public Property NewFileUrl() As String
        Get
            Return pNewFileUrl
        End Get

        Set(ByVal value As String)
            pNewFileUrl = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to True; the backing field is also public, so it can be set without going through
    ''' this property.
    ''' </summary>
    Public Property IsSelectAllHighlight() As Boolean
        Get
            Return pIsSelectAllHighlight
        End Get

        Set(ByVal value As Boolean)
            pIsSelectAllHighlight = value
        End Set
    End Property

    ''' <summary>
    ''' String-typed: the Integer counts assigned by GetById and GetAllType are stored as text, so 3
    ''' becomes "3".
    ''' </summary>
    Public Property ImageCount() As String
        Get
            Return pImageCount
        End Get

        Set(ByVal value As String)
            pImageCount = value
        End Set
    End Property

    ''' <summary>
    ''' Holds the audio count as text, filled the same way as ImageCount.
    ''' </summary>
    Public Property AudioCount() As String
        Get
            Return pAudioCount
        End Get

        Set(ByVal value As String)
            pAudioCount = value
        End Set
    End Property

    ''附件列表
    Public Property ListAttachment() As List(Of Attachment)
        Get
            ' Returns the note's own list, so a caller that adds to it changes the note's
            ' attachments.
            Return pListAttachment
        End Get

        Set(ByVal value As List(Of Attachment))
            pListAttachment = value
        End Set
    End Property

End Class
