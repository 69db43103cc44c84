' Stands in for the product's back-end server: the discussion forum. The books that have a forum
' and their catalogues come from forum_books.json (seed); posts and replies (forum_posts.json),
' notices for the invited or replied-to user (forum_messages.json), reports (forum_reports.json)
' and uploaded pictures (forum_images.json, the files in files/) are kept in the data folder.
Imports System.IO
Imports System.Net
Imports Newtonsoft.Json.Linq

Partial Public Module Server
    ''' <summary>Posts (each with all its replies) per page of the post list.</summary>
    Public Const ForumPageSize As Integer = 10
    ''' <summary>Classmates per batch of the invitee picker ("换一批" shows the next batch).</summary>
    Public Const InviteeBatch As Integer = 20

    Private ReadOnly inviteeCursor As New Dictionary(Of String, Integer)

    ''' <summary>The reply to one forum action, or Nothing when the action is not one of them.</summary>
    Private Function AnswerForum(ByVal action As String, ByVal req As JObject, ByVal users As JArray) As JObject
        Select Case action
            Case "forum_books", "book_structure", "posts", "post_detail", "post_save", "post_delete", "post_like",
                 "post_report", "image_upload", "new_message_count", "new_messages", "invitee_names", "invitees"
            Case "attachment_url"
                Dim img = LoadArray("forum_images.json").Children(Of JObject).FirstOrDefault(Function(x) Str(x, "id") = Str(req, "attachment_id"))
                If img Is Nothing Then Return Nothing
                Return ForumData(ForumFileUrl(Str(img, "file")))
            Case Else
                Return Nothing
        End Select
        Dim who = UserById(users, req)
        If who Is Nothing Then Return Code("1")
        Dim uid = Str(who, "user_id")
        Dim posts = LoadArray("forum_posts.json")
        Dim messages = LoadArray("forum_messages.json")
        Select Case action
            Case "forum_books"
                Dim list As New JArray
                For Each b In LoadArray("forum_books.json").Children(Of JObject)
                    Dim bookPosts = posts.Children(Of JObject).Where(Function(p) Str(p, "book_id") = Str(b, "book_id") AndAlso Str(p, "level") = "0").ToList()
                    Dim last = bookPosts.OrderBy(Function(p) CLng(Str(p, "id"))).LastOrDefault()
                    list.Add(New JObject From {{"book_id", Str(b, "book_id")}, {"book_title", Str(b, "book_title")},
                        {"small_image_url", Str(b, "small_image_url")}, {"square_image_url", Str(b, "square_image_url")},
                        {"last_post_summary", If(last Is Nothing, "", Str(last, "content"))}, {"post_count", bookPosts.Count.ToString()},
                        {"last_post_time", If(last Is Nothing, "", Str(last, "create_time"))},
                        {"unread_msg_count", ForumUnread(messages, uid, Str(b, "book_id")).Count.ToString()}})
                Next
                Return ForumData(list)
            Case "book_structure"
                Dim b = LoadArray("forum_books.json").Children(Of JObject).FirstOrDefault(Function(x) Str(x, "book_id") = Str(req, "book_id"))
                If b Is Nothing Then Return Code("1")
                Dim reply = ForumData(If(b("chapters"), New JArray()))
                reply("title") = Str(b, "book_title")
                Return reply
            Case "posts"
                ' Newest post first; the mark is the id of the last post sent, the next page starts
                ' below it, and "0" says there is no more.
                Dim mark = Str(req, "mark")
                Dim chapter = Str(req, "chapter_id")
                Dim section = Str(req, "section_id").Trim()
                Dim found = posts.Children(Of JObject).Where(Function(p) Str(p, "level") = "0" AndAlso Str(p, "book_id") = Str(req, "book_id") AndAlso
                    (chapter = "" OrElse Str(p, "chapter_id") = chapter) AndAlso (section = "" OrElse section = "0" OrElse Str(p, "section_id") = section) AndAlso
                    (Str(req, "scope") <> "MINE" OrElse Str(p, "creater_id") = uid) AndAlso (mark = "" OrElse mark = "0" OrElse CLng(Str(p, "id")) < CLng(mark))).
                    OrderByDescending(Function(p) CLng(Str(p, "id"))).ToList()
                Dim page = found.Take(ForumPageSize).ToList()
                Dim list As New JArray
                For Each p In page
                    For Each row In ForumThread(posts, Str(p, "id"))
                        list.Add(ForumRow(row, users, uid))
                    Next
                Next
                Dim reply = ForumData(list)
                reply("mark") = If(found.Count > ForumPageSize, Str(page.Last(), "id"), "0")
                Return reply
            Case "post_detail"
                Dim list As New JArray
                For Each row In ForumThread(posts, Str(req, "post_id"))
                    list.Add(ForumRow(row, users, uid))
                Next
                Return ForumData(list)
            Case "post_save"
                ' A reply needs some text, a new post at least five characters.
                If Str(req, "content").Trim() = "" OrElse Str(req, "book_id") = "" Then Return Code("1")
                If Str(req, "reply_to_id") = "" AndAlso Str(req, "content").Trim().Length < 5 Then Return Code("1")
                Dim row As New JObject From {{"id", NextForumId()}, {"book_id", Str(req, "book_id")}, {"chapter_id", Str(req, "chapter_id")},
                    {"section_id", Str(req, "section_id")}, {"file_id", Str(req, "file_id")}, {"creater_id", uid},
                    {"content", Str(req, "content")}, {"ref_content", Str(req, "ref_content")}, {"level", "0"},
                    {"create_time", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")}, {"reply_to_post_id", ""}, {"reply_to_comment_id", "0"},
                    {"reply_to_user_id", ""}, {"likes", New JArray()},
                    {"attachments", New JArray(Str(req, "attachment_ids").Split(","c).Where(Function(a) a <> ""))}}
                Dim target = posts.Children(Of JObject).FirstOrDefault(Function(p) Str(req, "reply_to_id") <> "" AndAlso Str(p, "id") = Str(req, "reply_to_id"))
                If Str(req, "reply_to_id") <> "" Then
                    ' A reply to a post hangs under it ("0"); a reply to a reply hangs under the
                    ' same post and names the reply it answers.
                    If target Is Nothing Then Return Code("1")
                    row("level") = "1"
                    row("book_id") = Str(target, "book_id")
                    row("reply_to_post_id") = If(Str(target, "level") = "0", Str(target, "id"), Str(target, "reply_to_post_id"))
                    row("reply_to_comment_id") = If(Str(target, "level") = "0", "0", Str(target, "id"))
                    row("reply_to_user_id") = Str(target, "creater_id")
                    ForumNotify(messages, Str(target, "creater_id"), uid, row, Str(target, "content"), Str(row, "id"))
                Else
                    For Each invitee In Str(req, "invitee_ids").Split(","c).Where(Function(a) a <> "").Distinct()
                        ForumNotify(messages, invitee, uid, row, "邀请你参与讨论", Str(row, "id"))
                    Next
                End If
                posts.Add(row)
                Save("forum_posts.json", posts)
                Save("forum_messages.json", messages)
                Return ForumData(ForumRow(row, users, uid))
            Case "post_delete"
                ' Only the author deletes; a post goes with all its replies, and notices about
                ' what is gone go too.
                Dim target = posts.Children(Of JObject).FirstOrDefault(Function(p) Str(p, "id") = Str(req, "post_id"))
                If target Is Nothing OrElse Str(target, "creater_id") <> uid Then Return Code("1")
                Dim gone = posts.Children(Of JObject).Where(Function(p) p Is target OrElse (Str(target, "level") = "0" AndAlso Str(p, "reply_to_post_id") = Str(target, "id"))).ToList()
                Dim ids = gone.Select(Function(p) Str(p, "id")).ToList()
                For Each p In gone
                    p.Remove()
                Next
                For Each m In messages.Children(Of JObject).Where(Function(x) ids.Contains(Str(x, "post_id")) OrElse ids.Contains(Str(x, "reply_comment_id"))).ToList()
                    m.Remove()
                Next
                Save("forum_posts.json", posts)
                Save("forum_messages.json", messages)
                Return Code("0")
            Case "post_like"
                Dim target = posts.Children(Of JObject).FirstOrDefault(Function(p) Str(p, "id") = Str(req, "post_id"))
                If target Is Nothing Then Return Code("1")
                Dim likes = CType(target("likes"), JArray)
                If Not likes.Any(Function(x) x.ToString() = uid) Then likes.Add(uid)
                Save("forum_posts.json", posts)
                Return ForumData(likes.Count.ToString())
            Case "post_report"
                Dim reason = Str(req, "option").Trim()
                If Not posts.Children(Of JObject).Any(Function(p) Str(p, "id") = Str(req, "post_id")) Then Return Code("1")
                If Not {"IP", "PORN", "LAW", "OTHER"}.Contains(reason) OrElse (reason = "OTHER" AndAlso Str(req, "content").Trim() = "") Then Return Code("2")
                Dim reports = LoadArray("forum_reports.json")
                reports.Add(New JObject From {{"post_id", Str(req, "post_id")}, {"user_id", uid}, {"option", reason},
                    {"content", Str(req, "content")}, {"time", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")}})
                Save("forum_reports.json", reports)
                Return Code("0")
            Case "image_upload"
                Dim bytes As Byte()
                Try
                    bytes = Convert.FromBase64String(Str(req, "content"))
                Catch ex As FormatException
                    Return Code("1")
                End Try
                If bytes.Length = 0 Then Return Code("1")
                Dim id = NextForumId()
                Dim file = "forum-" & id & Path.GetExtension(Str(req, "name")).ToLowerInvariant()
                Directory.CreateDirectory(Path.Combine(dataDir, "files"))
                IO.File.WriteAllBytes(Path.Combine(dataDir, "files", file), bytes)
                Dim images = LoadArray("forum_images.json")
                images.Add(New JObject From {{"id", id}, {"user_id", uid}, {"name", Str(req, "name")}, {"file", file}})
                Save("forum_images.json", images)
                Return ForumData(id)
            Case "new_message_count"
                Return ForumData(ForumUnread(messages, uid, Str(req, "book_id")).Count.ToString())
            Case "new_messages"
                ' Once listed, a notice is read and no longer counted.
                Dim list As New JArray
                For Each m In ForumUnread(messages, uid, Str(req, "book_id")).OrderByDescending(Function(x) CLng(Str(x, "id")))
                    m("read") = True
                    list.Add(New JObject From {{"id", Str(m, "id")}, {"post_id", Str(m, "post_id")}, {"create_time", Str(m, "create_time")},
                        {"summary", Str(m, "summary")}, {"reply_summary", Str(m, "reply_summary")}, {"reply_comment_id", Str(m, "reply_comment_id")},
                        {"reply_user_nick_name", ForumNick(users, Str(m, "from_user_id"))}})
                Next
                Save("forum_messages.json", messages)
                Return ForumData(list)
            Case "invitee_names", "invitees"
                ' Teachers and classmates of the user's class; classmates come in batches, and
                ' "invitees" moves on to the next one.
                Dim teacher = Str(req, "kind") = "teacher"
                Dim found = users.Children(Of JObject).Where(Function(u) Str(u, "user_id") <> uid AndAlso Str(u, "class_id") = Str(who, "class_id") AndAlso
                    (Str(u, "role") = "teacher") = teacher).ToList()
                Dim start = 0
                If Not teacher Then
                    If action = "invitees" AndAlso inviteeCursor.ContainsKey(uid) Then start = inviteeCursor(uid) + InviteeBatch
                    If start >= found.Count Then start = 0
                    inviteeCursor(uid) = start
                    found = found.Skip(start).Take(InviteeBatch).ToList()
                End If
                Dim list As New JArray
                For Each u In found
                    list.Add(New JObject From {{"nick_name", Str(u, "nick_name")}, {"user_id", Str(u, "user_id")},
                        {"full_name", Str(u, "full_name")}, {"user_name", Str(u, "account_name")}})
                Next
                Dim reply = ForumData(list)
                reply("more") = If(Not teacher AndAlso users.Children(Of JObject).Count(Function(u) Str(u, "user_id") <> uid AndAlso
                    Str(u, "class_id") = Str(who, "class_id") AndAlso Str(u, "role") <> "teacher") > InviteeBatch, "Y", "N")
                Return reply
        End Select
        Return Nothing
    End Function

    Private Function ForumData(ByVal value As JToken) As JObject
        Dim reply = Code("0")
        reply("data") = value
        Return reply
    End Function

    ''' <summary>A post followed by its replies, oldest reply first.</summary>
    Private Function ForumThread(ByVal posts As JArray, ByVal postId As String) As List(Of JObject)
        Dim result = posts.Children(Of JObject).Where(Function(p) Str(p, "id") = postId AndAlso Str(p, "level") = "0").ToList()
        If result.Count = 0 Then Return result
        result.AddRange(posts.Children(Of JObject).Where(Function(p) Str(p, "reply_to_post_id") = postId).OrderBy(Function(p) CLng(Str(p, "id"))))
        Return result
    End Function

    ''' <summary>One row as DiscussList reads it, seen by user uid.</summary>
    Private Function ForumRow(ByVal p As JObject, ByVal users As JArray, ByVal uid As String) As JObject
        Dim images = LoadArray("forum_images.json")
        Dim attachments As New JArray
        For Each a In CType(p("attachments"), JArray)
            Dim img = images.Children(Of JObject).FirstOrDefault(Function(x) Str(x, "id") = a.ToString())
            If img IsNot Nothing Then attachments.Add(New JObject From {{"id", Str(img, "id")}, {"thumbnail_url", ForumFileUrl(Str(img, "file"))}})
        Next
        Dim likes = CType(p("likes"), JArray)
        Return New JObject From {{"id", Str(p, "id")}, {"book_id", Str(p, "book_id")}, {"creater_id", Str(p, "creater_id")},
            {"creater_nick_name", ForumNick(users, Str(p, "creater_id"))}, {"creater_avatar_url", ""}, {"content", Str(p, "content")},
            {"ref_content", Str(p, "ref_content")}, {"level", Str(p, "level")}, {"create_time", Str(p, "create_time")},
            {"like_count", likes.Count.ToString()}, {"have_liked", likes.Any(Function(x) x.ToString() = uid)},
            {"review_needed", "N"}, {"review_flag", "Y"}, {"reply_to_post_id", Str(p, "reply_to_post_id")},
            {"reply_to_comment_id", Str(p, "reply_to_comment_id")}, {"reply_to_user_nick_name", ForumNick(users, Str(p, "reply_to_user_id"))},
            {"attachments", attachments}}
    End Function

    ''' <summary>A notice for user toId about row (unless toId wrote it): summary is what it answers.</summary>
    Private Sub ForumNotify(ByVal messages As JArray, ByVal toId As String, ByVal fromId As String, ByVal row As JObject, ByVal summary As String, ByVal commentId As String)
        If toId = fromId OrElse toId = "" Then Exit Sub
        messages.Add(New JObject From {{"id", NextForumId()}, {"user_id", toId}, {"from_user_id", fromId}, {"book_id", Str(row, "book_id")},
            {"post_id", If(Str(row, "level") = "0", Str(row, "id"), Str(row, "reply_to_post_id"))}, {"reply_comment_id", commentId},
            {"summary", summary}, {"reply_summary", Str(row, "content")}, {"create_time", Str(row, "create_time")}, {"read", False}})
    End Sub

    Private Function ForumUnread(ByVal messages As JArray, ByVal uid As String, ByVal bookId As String) As List(Of JObject)
        Return messages.Children(Of JObject).Where(Function(m) Str(m, "user_id") = uid AndAlso Str(m, "book_id") = bookId AndAlso Str(m, "read") <> "True").ToList()
    End Function

    Private Function ForumNick(ByVal users As JArray, ByVal userId As String) As String
        Dim u = users.Children(Of JObject).FirstOrDefault(Function(x) userId <> "" AndAlso Str(x, "user_id") = userId)
        Return If(u Is Nothing, "", Str(u, "nick_name"))
    End Function

    ''' <summary>Ids of posts, replies, notices and pictures: one rising number.</summary>
    Private Function NextForumId() As String
        Dim seq = Load("forum_seq.json")
        Dim n = If(seq("next") Is Nothing, 1L, CLng(seq("next")))
        seq("next") = n + 1
        Save("forum_seq.json", seq)
        Return n.ToString()
    End Function

    Private Function ForumFileUrl(ByVal file As String) As String
        Return listener.Prefixes.First() & "files/" & file
    End Function

    ''' <summary>Answers a GET of [prefix]files/[name] with that file of the data folder's files/.</summary>
    Private Function ServeFile(ByVal ctx As HttpListenerContext) As Boolean
        Dim at = ctx.Request.Url.AbsolutePath.IndexOf("/files/")
        If at < 0 Then Return False
        Dim p = Path.Combine(dataDir, "files", Path.GetFileName(Uri.UnescapeDataString(ctx.Request.Url.AbsolutePath.Substring(at + 7))))
        If File.Exists(p) Then
            Dim bytes = File.ReadAllBytes(p)
            ctx.Response.ContentLength64 = bytes.Length
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
        Else
            ctx.Response.StatusCode = 404
        End If
        ctx.Response.Close()
        Return True
    End Function
End Module
