Imports System.Net
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Client of the back-end server at My.Settings.MssvcUrl. Each call POSTs a JSON object to
''' MssvcUrl + "/action" and reads a JSON object back; a failed call gives Nothing (or False).
''' Codes come back in "code": "0" is success.
''' </summary>
Public Class MssvcClient

    Private Shared Function ServiceUri(ByVal service As String) As String
        Return My.Settings.MssvcUrl.TrimEnd("/"c) + service
    End Function

    Private Shared Function PostJson(ByVal service As String, ByVal body As JObject) As JObject
        Dim httpWebRequest As HttpWebRequest = Nothing
        Dim httpWebResponse As HttpWebResponse = Nothing
        Try
            httpWebRequest = CType(WebRequest.Create(ServiceUri(service)), HttpWebRequest)
            httpWebRequest.Method = "POST"
            httpWebRequest.Accept = "application/json"
            httpWebRequest.ContentType = "application/json"
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body.ToString(Formatting.None))
            httpWebRequest.ContentLength = bytes.Length
            Dim stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(bytes, 0, bytes.Length)
            stream.Close()
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            If httpWebResponse.StatusCode = HttpStatusCode.OK Then
                Dim streamReader As StreamReader = New StreamReader(httpWebResponse.GetResponseStream, Encoding.UTF8)
                Return JObject.Parse(streamReader.ReadToEnd)
            End If
        Catch ex As Exception
        Finally
            If httpWebResponse IsNot Nothing Then
                httpWebResponse.Close()
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>The reply's "code", or Nothing when the call failed.</summary>
    Private Shared Function PostCode(ByVal service As String, ByVal body As JObject) As String
        Dim reply = PostJson(service, body)
        If reply Is Nothing OrElse reply("code") Is Nothing Then Return Nothing
        Return reply("code").ToString
    End Function

    Private Shared Function CurrentUserId() As String
        If GM.currentUser Is Nothing Then Return ""
        Return GM.currentUser.UserId
    End Function

#Region "start-up and account"
    ''' <summary>version_name, version_id, new_version_url, version_description; Nothing on failure.</summary>
    Public Shared Function UpdateVersion() As JObject
        Dim reply = PostJson("/version", New JObject())
        If reply Is Nothing OrElse reply("version_name") Is Nothing Then Return Nothing
        Return reply
    End Function

    ''' <summary>True when the server offers a version other than this one.</summary>
    Public Shared Function CheckUpgrade() As Boolean
        Dim newversion = UpdateVersion()
        Return newversion IsNot Nothing AndAlso newversion("version_id").ToString <> GM.theVersionNumber
    End Function

    ''' <summary>
    ''' Fetches the organization and caches it in T_ORGANIZATION; without the server the cached row
    ''' is returned (Nothing if none).
    ''' </summary>
    Public Shared Function GetOrjSecret() As Organization
        Dim reply = PostJson("/org", New JObject())
        If reply IsNot Nothing AndAlso reply("access_id") IsNot Nothing Then
            Dim org As Organization = Organization.CreateFromJSONString(reply.ToString)
            Organization.SaveOrg(org.ACCESS_SECRET, org.ACCESS_ID, org.OrganizationID)
            Return org
        End If
        Try
            Return New Organization().GetOrgFromDB()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The user's JSON (for User.CreateFromJSONString), or LoginDialog's error id: "1" unknown
    ''' account, "4" wrong password or code. Nothing when the server cannot be reached.
    ''' </summary>
    Public Shared Function Login(ByVal account As String, ByVal password As String) As String
        Return LoginReply(PostJson("/login", New JObject From {{"account", account}, {"password", password}}))
    End Function

    Public Shared Function LoginByPhone(ByVal phone As String, ByVal code As String) As String
        Return LoginReply(PostJson("/login_phone", New JObject From {{"phone", phone}, {"code", code}}))
    End Function

    Private Shared Function LoginReply(ByVal reply As JObject) As String
        If reply Is Nothing OrElse reply("code") Is Nothing Then Return Nothing
        If reply("code").ToString = "0" Then Return reply("user").ToString(Formatting.None)
        Return reply("code").ToString
    End Function

    ''' <summary>kind "LGN" (log-in) or "BND" (relate). Countdown seconds, or "1101"/"1102"/"1103"/"1104".</summary>
    Public Shared Function GetPhoneMessage(ByVal phone As String, ByVal kind As String) As String
        Return PostCode("/sms", New JObject From {{"phone", phone}, {"type", kind}})
    End Function

    ''' <summary>Relates the phone to the current user: "0", "1101", "1102", "1103" or "1104".</summary>
    Public Shared Function PhoneRelate(ByVal phone As String, ByVal key As String) As String
        Return PostCode("/phone_relate", New JObject From {{"user_id", CurrentUserId()}, {"phone", phone}, {"code", key}})
    End Function

    Public Shared Function OneTimeToken(ByVal user As User) As Task(Of String)
        Return Task.Run(Function()
                            Dim reply = PostJson("/token", New JObject From {{"user_id", user.UserId}})
                            If reply Is Nothing OrElse reply("token") Is Nothing Then Return ""
                            Return reply("token").ToString
                        End Function)
    End Function

    Public Shared Function logout() As Task(Of Boolean)
        Dim userId = CurrentUserId()
        Return Task.Run(Function() PostCode("/logout", New JObject From {{"user_id", userId}}) = "0")
    End Function
#End Region

#Region "reading data"
    ''' <summary>On success the file's progress rows are deleted (synced).</summary>
    Public Shared Function saveReadProgress(ByVal progress As ReadProgress, ByVal user As User) As Boolean
        Try
            Dim body As New JObject From {{"user_id", user.UserId}, {"id", progress.Id}, {"book_id", progress.BookId},
                {"chapter_id", progress.ChapterId}, {"section_id", progress.SectionId}, {"file_id", progress.FileId},
                {"file_url", progress.FileUrl}, {"last_exit_percent", progress.LastExitPercent}}
            If PostCode("/read_progress", body) = "0" Then
                ReadProgress.SycnProgressInAsyncStatus(progress.FileId)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>On success the session row is deleted (synced).</summary>
    Public Shared Function saveReadTime(ByVal time As ReadTime, ByVal user As User) As Boolean
        Try
            Dim body As New JObject From {{"user_id", user.UserId}, {"id", time.Id}, {"book_id", time.BookId},
                {"chapter_id", time.ChapterId}, {"section_id", time.SectionId}, {"file_id", time.FileId},
                {"file_url", time.FileUrl}, {"enter_time", time.EnterTime}, {"exit_time", time.ExitTime}}
            If PostCode("/read_time", body) = "0" Then
                ReadTime.SycnTimeInAsyncStatus(time.Id)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>Keys as UserBehavior.CreateFromJSONString reads them.</summary>
    Private Shared Function BehaviorToJSON(ByVal behavior As UserBehavior) As JObject
        Dim userId = behavior.UserId
        If String.IsNullOrEmpty(userId) Then userId = CurrentUserId()
        Return New JObject From {{"user_id", userId}, {"book_id", behavior.BookId}, {"chapter_id", behavior.ChapterId},
            {"section_id", behavior.SectionId}, {"file_id", behavior.FileId}, {"file_url", behavior.FileUrl},
            {"data_type", behavior.DataType}, {"data_content", behavior.DataContent}, {"activity_type", behavior.ActivityType},
            {"activity_title", behavior.ActivityTitle}, {"activity_score", behavior.ActivityScore}, {"progress", behavior.Progress},
            {"duration", behavior.Duration}, {"behavior_type", behavior.BehaviorType}, {"enter_time", behavior.EnterTime},
            {"exit_time", behavior.ExitTime}, {"client_create_time", behavior.CreateTime},
            {"client_last_update_time", behavior.LastUpdateTime}, {"device_code", behavior.DeviceCode}}
    End Function

    ''' <summary>On success the file's behaviour rows get SYNC_FLAG 'Y'.</summary>
    Public Shared Function userBehaviorData(ByVal behavior As UserBehavior) As Boolean
        Try
            If PostCode("/behavior", BehaviorToJSON(behavior)) = "0" Then
                DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), "UPDATE T_USER_BEHAVIOR SET SYNC_FLAG = 'Y' WHERE FILE_ID = ?", behavior.FileId)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>The server's copy of the current user's behaviour for this file and type, or Nothing.</summary>
    Public Shared Function userBehaviorDataGetSingle(ByVal fileId As String, ByVal behaviorType As String) As UserBehavior
        Try
            Dim reply = PostJson("/behavior_get", New JObject From {{"user_id", CurrentUserId()}, {"file_id", fileId}, {"behavior_type", behaviorType}})
            If reply IsNot Nothing AndAlso reply("code").ToString = "0" Then
                Return UserBehavior.CreateFromJSONString(reply("behavior").ToString, False)
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>On success the activity row gets SYNC_FLAG 'Y'.</summary>
    Public Shared Function UploadUserActivity(ByVal jsonContent As String, ByVal activityUuid As String) As Boolean
        If PostCode("/activity", New JObject From {{"user_id", CurrentUserId()}, {"activity_uuid", activityUuid}, {"json_content", jsonContent}}) = "0" Then
            Dim activity As UserActivity = UserActivity.GetById(activityUuid)
            If activity IsNot Nothing Then
                activity.SyncFlag = "Y"
                activity.SaveUserActivity()
            End If
            Return True
        End If
        Return False
    End Function

    Public Shared Function saveBookVideoRecord(ByVal record As VideoRecord) As Boolean
        Return PostCode("/video_record", New JObject From {{"user_id", CurrentUserId()}, {"book_id", record.BookId},
            {"chapter_id", record.ChapterId}, {"section_id", record.SectionId}, {"file_id", record.FileId},
            {"media_file_url", record.MediaFileUrl}, {"media_title", record.MediaTitle}, {"watch_to", record.WatchTo},
            {"duration", record.Duration}, {"record_time", record.RecordTime}}) = "0"
    End Function
#End Region

#Region "books"
    ''' <summary>The reply's "data" as text, or Nothing when the call failed or code is not "0".</summary>
    Private Shared Function PostData(ByVal service As String, ByVal body As JObject) As String
        Dim reply = PostJson(service, body)
        If reply Is Nothing OrElse reply("code") Is Nothing OrElse reply("code").ToString <> "0" Then Return Nothing
        Return reply("data").ToString(Formatting.None)
    End Function

    Private Shared Function BookBody(ByVal bookId As String) As JObject
        Return New JObject From {{"user_id", CurrentUserId()}, {"book_id", bookId}}
    End Function

    Public Shared Function ListMyBooks() As List(Of Book)
        Try
            Dim data = PostData("/books", New JObject From {{"user_id", CurrentUserId()}})
            If data IsNot Nothing Then Return Book.CreateFromJSONArrayString(data)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>The book's details ("PACKAGING_NAME", ...), or Nothing.</summary>
    Public Shared Function GetBookInfo(ByVal bookId As String) As Task(Of JObject)
        Return Task.Run(Function()
                            Dim data = PostData("/book_info", BookBody(bookId))
                            If data Is Nothing Then Return Nothing
                            Return JObject.Parse(data)
                        End Function)
    End Function

    Public Shared Function GetMetaInfoUrl(ByVal bookId As String) As Task(Of String)
        Return Task.Run(Function() PostData("/book_meta_url", BookBody(bookId)))
    End Function

    Public Shared Function RequestBookKey(ByVal bookId As String) As Task(Of String)
        Return Task.Run(Function() PostData("/book_key", BookBody(bookId)))
    End Function

    ''' <summary>Two lists: [0] free chapter ids, [1] paid chapter ids.</summary>
    Public Shared Function CheckBookPayStatus(ByVal bookId As String) As Task(Of List(Of List(Of String)))
        Return Task.Run(Function()
                            Dim data = PostData("/book_pay_status", BookBody(bookId))
                            If data Is Nothing Then Return Nothing
                            Return JsonConvert.DeserializeObject(Of List(Of List(Of String)))(data)
                        End Function)
    End Function

    Public Shared Function GetChapterInfo(ByVal chapterId As String) As Task(Of Chapter)
        Return Task.Run(Function()
                            Dim data = PostData("/chapter_info", New JObject From {{"user_id", CurrentUserId()}, {"chapter_id", chapterId}})
                            If data Is Nothing Then Return Nothing
                            Dim jo = JObject.Parse(data)
                            Dim info As New Chapter()
                            info.ChapterId = chapterId
                            info.BookId = jo("book_id").ToString
                            info.ZipFileName = jo("zip_file_name").ToString
                            info.DataFileUrl = jo("data_file_url").ToString
                            Return info
                        End Function)
    End Function

    Public Shared Function GetCompanyNameInfoFromPubid(ByVal pubId As String) As Task(Of JObject)
        Return Task.Run(Function()
                            Dim data = PostData("/company", New JObject From {{"pub_id", pubId}})
                            If data Is Nothing Then Return Nothing
                            Return JObject.Parse(data)
                        End Function)
    End Function

    Public Shared Function UnbindBook(ByVal bookId As String) As Task(Of Boolean)
        Return Task.Run(Function() PostCode("/book_unbind", BookBody(bookId)) = "0")
    End Function

    Public Shared Function DeleteUnbindBook(ByVal bookId As String) As Boolean
        Return PostCode("/book_unbind", BookBody(bookId)) = "0"
    End Function
#End Region

#Region "notes and attachments"
    Public Shared Function ListNote(ByVal query As NoteQuery) As Task(Of List(Of Note))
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
            If PostCode("/note_save", New JObject From {{"user_id", CurrentUserId()}, {"note", JObject.FromObject(pnote)}}) = "0" Then
                Note.SycnNoteInAsyncStatus(pnote.MarkId)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    Public Shared Function DeleteNote(ByVal markId As String) As Boolean
        Return PostCode("/note_delete", New JObject From {{"user_id", CurrentUserId()}, {"mark_id", markId}}) = "0"
    End Function

    ''' <summary>On success the attachment is marked synced.</summary>
    Public Shared Function SaveAttachment(ByVal pattachment As Attachment, ByVal bookId As String) As Boolean
        Try
            Dim body As New JObject From {{"user_id", CurrentUserId()}, {"book_id", bookId}, {"mark_id", pattachment.MarkId},
                {"attachment_id", pattachment.AttachmentId}, {"attachment_type", pattachment.AttachmentType},
                {"attachment_title", pattachment.AttachmentTitle}, {"attachment_url", pattachment.AttachmentUrl}}
            If PostCode("/attachment_save", body) = "0" Then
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
        Return PostData("/attachment_url", New JObject From {{"attachment_id", id}})
    End Function

    Public Shared Function GetAttachmentUrl(ByVal id As String) As String
        Return GetAttachmentInfo(id)
    End Function

    ''' <summary>Sends the unsynced attachments, then the unsynced notes.</summary>
    Public Shared Sub SyncMarksAndAttachments(ByVal user As User, ByVal includeAttachments As Boolean)
        If includeAttachments Then
            Dim attachments As IList(Of Attachment) = Attachment.GetAsyncAttachments()
            If attachments IsNot Nothing Then
                For Each a In attachments
                    SaveAttachment(a, Note.GetBookId(a.MarkId))
                Next
            End If
        End If
        Dim notes As IList(Of Note) = Note.GetAsyncNotes()
        If notes IsNot Nothing Then
            For Each n In notes
                SaveNote(n)
            Next
        End If
    End Sub
#End Region

#Region "forum"
    Public Shared Function GetBookListForum() As List(Of BookListForum)
        Try
            Dim data = PostData("/forum_books", New JObject From {{"user_id", CurrentUserId()}})
            If data IsNot Nothing Then Return BookListForum.CreateFromJSONArrayString(data)
        Catch ex As Exception
        End Try
        Return New List(Of BookListForum)
    End Function

    Public Shared Function GetBookStructure(ByVal bookId As String) As List(Of BookCatalog)
        Try
            Dim reply = PostJson("/book_structure", BookBody(bookId))
            If reply IsNot Nothing AndAlso reply("code").ToString = "0" Then
                Return BookCatalog.CreateFromJSONArrayString(reply("data").ToString(Formatting.None), bookId, reply("title").ToString)
            End If
        Catch ex As Exception
        End Try
        Return New List(Of BookCatalog)
    End Function

    ''' <summary>Sets the caller's DISCUSSMARK (reader or main form) to the next page mark, "0" at the end.</summary>
    Public Shared Function GetPostList(ByVal fromReader As Boolean, ByVal bookId As String, ByVal chapterId As String, ByVal sectionId As String,
                                       ByVal markId As String, ByVal fileId As String, ByVal scope As String) As List(Of DiscussList)
        Try
            Dim reply = PostJson("/posts", New JObject From {{"user_id", CurrentUserId()}, {"book_id", bookId}, {"chapter_id", chapterId},
                {"section_id", sectionId}, {"mark", markId}, {"file_id", fileId}, {"scope", scope}})
            If reply IsNot Nothing AndAlso reply("code").ToString = "0" Then
                If fromReader Then
                    ReadForm.DISCUSSMARK = reply("mark").ToString
                Else
                    MainFormBeautiful.DISCUSSMARK = reply("mark").ToString
                End If
                Dim list = DiscussList.CreateFromJSONArrayString(reply("data").ToString(Formatting.None))
                If list IsNot Nothing Then Return list
            End If
        Catch ex As Exception
        End Try
        Return New List(Of DiscussList)
    End Function

    Public Shared Function GetPostDetial(ByVal postId As String) As List(Of DiscussList)
        Try
            Dim data = PostData("/post_detail", New JObject From {{"user_id", CurrentUserId()}, {"post_id", postId}})
            If data IsNot Nothing Then
                Dim list = DiscussList.CreateFromJSONArrayString(data)
                If list IsNot Nothing Then Return list
            End If
        Catch ex As Exception
        End Try
        Return New List(Of DiscussList)
    End Function

    Public Shared Function GetNewMessage(ByVal bookId As String) As List(Of MyDiscussNewMessage)
        Dim result As New List(Of MyDiscussNewMessage)
        Try
            Dim data = PostData("/new_messages", BookBody(bookId))
            If data IsNot Nothing Then
                For Each jo As JObject In JArray.Parse(data)
                    Dim msg As New MyDiscussNewMessage()
                    msg.Id = jo("id").ToString
                    msg.PostId = jo("post_id").ToString
                    msg.CreateTime = jo("create_time").ToString
                    msg.Summary = jo("summary").ToString
                    msg.ReplySummary = jo("reply_summary").ToString
                    msg.ReplyCommentId = jo("reply_comment_id").ToString
                    msg.ReplyUserNickName = jo("reply_user_nick_name").ToString
                    result.Add(msg)
                Next
            End If
        Catch ex As Exception
        End Try
        Return result
    End Function

    Public Shared Function GetNewMessageCount(ByVal bookId As String) As String
        Dim data = PostData("/new_message_count", BookBody(bookId))
        If data Is Nothing Then Return "0"
        Return data.Trim(""""c)
    End Function

    Public Shared Function SaveForum(ByVal forum As BookForum) As DiscussList
        Try
            Dim data = PostData("/post_save", New JObject From {{"user_id", CurrentUserId()}, {"book_id", forum.BookId},
                {"chapter_id", forum.ChapterId}, {"section_id", forum.SectionId}, {"file_id", forum.FileId},
                {"reply_to_id", forum.ReplyToId}, {"content", forum.Content}, {"ref_content", forum.RefContent},
                {"attachment_ids", forum.AttachmentIds}, {"invitee_ids", forum.InviteeIds}})
            If data IsNot Nothing Then Return DiscussList.CreateFromJSONString(data)
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    Public Shared Function DelPost(ByVal id As String) As Boolean
        Return PostCode("/post_delete", New JObject From {{"user_id", CurrentUserId()}, {"post_id", id}}) = "0"
    End Function

    ''' <summary>The post's new like count.</summary>
    Public Shared Function HaveLike(ByVal postId As String) As String
        Dim data = PostData("/post_like", New JObject From {{"user_id", CurrentUserId()}, {"post_id", postId}})
        If data Is Nothing Then Return Nothing
        Return data.Trim(""""c)
    End Function

    ''' <summary>Uploads an image file and returns its attachment id ("" on failure).</summary>
    Public Shared Function UploadImage(ByVal path As String) As String
        Try
            Dim data = PostData("/image_upload", New JObject From {{"user_id", CurrentUserId()}, {"name", IO.Path.GetFileName(path)},
                {"content", Convert.ToBase64String(File.ReadAllBytes(path))}})
            If data IsNot Nothing Then Return data.Trim(""""c)
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>kind "teacher" or "classmate"; a JSON array text.</summary>
    Public Shared Function GetInviteeNames(ByVal bookId As String, ByVal kind As String) As String
        Return PostData("/invitee_names", New JObject From {{"user_id", CurrentUserId()}, {"book_id", bookId}, {"kind", kind}})
    End Function

    Public Shared Function InviteClassmate(ByVal bookId As String) As List(Of Invitees)
        Try
            Dim data = PostData("/invitees", BookBody(bookId))
            If data IsNot Nothing Then
                Dim list = Invitees.CreateFromJSONArrayString(data)
                If list IsNot Nothing Then Return list
            End If
        Catch ex As Exception
        End Try
        Return New List(Of Invitees)
    End Function

    ''' <summary>reportOption "IP", "PORN" or "LAW".</summary>
    Public Shared Function PostReport(ByVal postId As String, ByVal reportOption As String, ByVal content As String) As Boolean
        Return PostCode("/post_report", New JObject From {{"user_id", CurrentUserId()}, {"post_id", postId}, {"option", reportOption}, {"content", content}}) = "0"
    End Function
#End Region
End Class
