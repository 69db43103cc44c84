Imports System.Net
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Partial Public Class MssvcClient
#Region "forum"
    ''' <summary>
    ''' Any exception, including one raised while parsing, is swallowed, so a call that fails gives
    ''' an empty list rather than an error.
    ''' </summary>
    Public Shared Function GetBookListForum() As List(Of BookListForum)
        Try
            ' The body carries only the user id, which is "" when nobody is logged in (see
            ' CurrentUserId).
            Dim data = PostData("/forum_books", New JObject From {{"user_id", CurrentUserId()}})
            If data IsNot Nothing Then Return BookListForum.CreateFromJSONArrayString(data)
        Catch ex As Exception
        End Try
        Return New List(Of BookListForum)
    End Function

    Public Shared Function GetBookStructure(ByVal bookId As String) As List(Of BookCatalog)
        Try
            Dim reply = PostJson("/book_structure", BookBody(bookId))
            ' A reply without a "code" key makes reply("code") Nothing, and its ToString call
            ' throws into the Catch below, giving an empty list.
            If reply IsNot Nothing AndAlso reply("code").ToString = "0" Then
                ' The data array is re-serialized compactly and parsed again by BookCatalog,
                ' together with the book id and the reply's top-level title.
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
                    ' The mark is stored before the data is parsed, so a reply whose data fails to
                    ' parse still advances the paging mark even though an empty list is returned.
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
        ' result fills as each element is read. If reading stops part way, the messages read so
        ' far are returned: when the third object lacks "summary", jo("summary") is Nothing,
        ' ToString throws, and the first two come back.
        Dim result As New List(Of MyDiscussNewMessage)
        Try
            Dim data = PostData("/new_messages", BookBody(bookId))
            If data IsNot Nothing Then
                ' Each array element must be an object; any other element fails the cast and ends
                ' the loop through the Catch.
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
        ' Nothing gives "0". Nothing here catches an exception, so one raised during the call
        ' reaches the caller.
        Dim data = PostData("/new_message_count", BookBody(bookId))
        If data Is Nothing Then Return "0"
        ' Only the surrounding double quotes are removed, so a reply text of 5 wrapped in quotes
        ' becomes 5.
        Return data.Trim(""""c)
    End Function

    ''' <summary>
    ''' Nothing on any failure; the reply boxes in MyDiscussList test for Nothing to show their
    ''' failure message and close the panel.
    ''' </summary>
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
        ' PostCode gives Nothing when the call fails, and VB compares Nothing as an empty string
        ' here, so the result is False rather than an exception.
        Return PostCode("/post_delete", New JObject From {{"user_id", CurrentUserId()}, {"post_id", id}}) = "0"
    End Function

    ''' <summary>The post's new like count.</summary>
    Public Shared Function HaveLike(ByVal postId As String) As String
        ' Nothing on failure; MyDiscussList stores whatever comes back directly as the row's
        ' LikeCount.
        Dim data = PostData("/post_like", New JObject From {{"user_id", CurrentUserId()}, {"post_id", postId}})
        If data Is Nothing Then Return Nothing
        Return data.Trim(""""c)
    End Function

    ''' <summary>Uploads an image file and returns its attachment id ("" on failure).</summary>
    Public Shared Function UploadImage(ByVal path As String) As String
        Try
            ' Only the file name, not its folder, is sent. The whole file is read into memory, and
            ' Base64 makes it about a third larger, so a 3 MB image becomes a field of roughly 4
            ' MB. A missing or unreadable file throws into the Catch and yields "".
            Dim data = PostData("/image_upload", New JObject From {{"user_id", CurrentUserId()}, {"name", IO.Path.GetFileName(path)},
                {"content", Convert.ToBase64String(File.ReadAllBytes(path))}})
            If data IsNot Nothing Then Return data.Trim(""""c)
        Catch ex As Exception
        End Try
        Return ""
    End Function

    ''' <summary>
    ''' kind "teacher" or "classmate"; a JSON array text ("" on failure). For classmates,
    ''' MainFormBeautiful.inviteeChangeFlag tells whether there is another batch ("Y").
    ''' </summary>
    Public Shared Function GetInviteeNames(ByVal bookId As String, ByVal kind As String) As String
        Dim reply = PostJson("/invitee_names", New JObject From {{"user_id", CurrentUserId()}, {"book_id", bookId}, {"kind", kind}})
        ' The "code" key is checked for Nothing first, so ToString is never called on a missing
        ' key.
        If reply Is Nothing OrElse reply("code") Is Nothing OrElse reply("code").ToString <> "0" Then Return ""
        ' Only classmate lookups write the flag; a teacher lookup leaves the previous value in
        ' place.
        If kind = "classmate" Then MainFormBeautiful.inviteeChangeFlag = reply("more").ToString
        Return reply("data").ToString(Formatting.None)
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
        ' True only when the server answers code "0"; a failed call gives Nothing and so False.
        Return PostCode("/post_report", New JObject From {{"user_id", CurrentUserId()}, {"post_id", postId}, {"option", reportOption}, {"content", content}}) = "0"
    End Function
#End Region
End Class
