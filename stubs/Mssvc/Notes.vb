' Stands in for the product's back-end server: notes, marks and attachments.
' notes.json holds each note as the client reads it back (Note.CreateFromJSONString), owned by
' user_id; attachments.json their attachments, whose files are kept in the attachments folder and
' served under <prefix>attachments/. Who sees which note: "mine" the user's own; "teacher" the
' public notes of a teacher (users.json role "teacher") of the user's class (class_id);
' "classmate" the public notes of the other students of that class; "all" the three together.
Imports System.IO
Imports System.Net
Imports System.Threading
Imports Newtonsoft.Json.Linq

Partial Public Module Server
    ''' <summary>Notes per page of a list.</summary>
    Public Const NotePageSize As Integer = 10

    Private ReadOnly NoteKeys As String() = {"mark_id", "book_id", "chapter_id", "section_id", "file_id", "file_url", "user_id",
        "device_code", "start_offset", "end_offset", "create_time", "last_update_time", "highlight_color", "type", "delete_flag",
        "public_flag", "mark_text", "note_text", "rich_text", "has_audio", "bookmark_position"}
    Private fileListener As HttpListener

    ''' <summary>The reply to one notes action, or Nothing when the action is not one of them.</summary>
    Private Function AnswerNotes(ByVal action As String, ByVal req As JObject, ByVal users As JArray) As JObject
        Select Case action
            Case "notes", "note_save", "note_delete", "attachment_save", "attachment_delete", "attachment_url"
            Case Else
                Return Nothing
        End Select
        Dim u = UserById(users, req)
        If u Is Nothing Then Return Code("1")
        Dim notes = LoadArray("notes.json")
        Dim attachments = LoadArray("attachments.json")
        Select Case action
            Case "notes"
                Dim found = notes.Children(Of JObject).Where(
                    Function(n) Str(n, "book_id") = Str(req, "book_id") AndAlso Str(n, "delete_flag") <> "1" AndAlso
                        (Str(req, "file_id") = "" OrElse Str(n, "file_id") = Str(req, "file_id")) AndAlso
                        (Str(req, "search") = "" OrElse Str(n, "note_text").Contains(Str(req, "search")) OrElse Str(n, "mark_text").Contains(Str(req, "search"))) AndAlso
                        MaySee(u, n, Str(req, "creators"), users)).
                    OrderBy(Function(n) Str(n, "chapter_id")).ThenByDescending(Function(n) Str(n, "last_update_time")).ToList()
                Dim pageIndex = Math.Max(1, CInt(Val(Str(req, "page_index"))))
                Dim page As New JArray
                For Each n In found.Skip((pageIndex - 1) * NotePageSize).Take(NotePageSize)
                    Dim item = CType(n.DeepClone(), JObject)
                    Dim owner = users.Children(Of JObject).FirstOrDefault(Function(x) Str(x, "user_id") = Str(n, "user_id"))
                    item("nick_name") = If(owner Is Nothing, "", Str(owner, "nick_name"))
                    Dim own = attachments.Children(Of JObject).Where(Function(a) Str(a, "mark_id") = Str(n, "mark_id")).ToList()
                    item("attachments") = New JArray(own.Select(Function(a) New JObject From {{"attachment_id", a("attachment_id")},
                        {"attachment_type", a("attachment_type")}, {"create_time", a("create_time")}}))
                    item("image_count") = own.Where(Function(a) Str(a, "attachment_type") = "image").Count()
                    item("audio_count") = own.Where(Function(a) Str(a, "attachment_type") = "audio").Count()
                    page.Add(item)
                Next
                Dim reply = Code("0")
                reply("page_count") = (found.Count + NotePageSize - 1) \ NotePageSize
                reply("data") = page
                Return reply
            Case "note_save"
                Dim n = TryCast(req("note"), JObject)
                If n Is Nothing OrElse Str(n, "mark_id") = "" Then Return Code("1")
                Dim old = ByKey(notes, "mark_id", Str(n, "mark_id"))
                If old IsNot Nothing AndAlso Str(old, "user_id") <> Str(u, "user_id") Then Return Code("1")
                Dim stored As New JObject
                For Each k In NoteKeys
                    stored(k) = Str(n, k)
                Next
                stored("user_id") = Str(u, "user_id")
                If old IsNot Nothing Then
                    stored("create_time") = Str(old, "create_time")
                    old.Remove()
                End If
                If Str(stored, "create_time") = "" Then stored("create_time") = DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")
                notes.Add(stored)
                Save("notes.json", notes)
                Return Code("0")
            Case "note_delete"
                Dim old = ByKey(notes, "mark_id", Str(req, "mark_id"))
                If old Is Nothing Then Return Code("0")
                If Str(old, "user_id") <> Str(u, "user_id") Then Return Code("1")
                old.Remove()
                For Each a In attachments.Children(Of JObject).Where(Function(x) Str(x, "mark_id") = Str(req, "mark_id")).ToList()
                    RemoveAttachment(a)
                Next
                Save("notes.json", notes)
                Save("attachments.json", attachments)
                Return Code("0")
            Case "attachment_save"
                Dim old = ByKey(attachments, "attachment_id", Str(req, "attachment_id"))
                If Str(req, "attachment_id") = "" OrElse (old IsNot Nothing AndAlso Str(old, "user_id") <> Str(u, "user_id")) Then Return Code("1")
                If old IsNot Nothing Then old.Remove()
                Dim a As New JObject From {{"attachment_id", Str(req, "attachment_id")}, {"mark_id", Str(req, "mark_id")},
                    {"user_id", Str(u, "user_id")}, {"book_id", Str(req, "book_id")}, {"attachment_type", Str(req, "attachment_type")},
                    {"attachment_title", Str(req, "attachment_title")}, {"attachment_audio_duration", Str(req, "attachment_audio_duration")},
                    {"create_time", DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss")}}
                a("file") = Path.GetFileName(Str(a, "attachment_id")) & If(Str(a, "attachment_type") = "image", ".jpg", ".mp4")
                If Str(req, "content") <> "" Then
                    Directory.CreateDirectory(Path.Combine(dataDir, "attachments"))
                    File.WriteAllBytes(Path.Combine(dataDir, "attachments", Str(a, "file")), Convert.FromBase64String(Str(req, "content")))
                End If
                attachments.Add(a)
                Save("attachments.json", attachments)
                Return Code("0")
            Case "attachment_delete"
                Dim old = ByKey(attachments, "attachment_id", Str(req, "attachment_id"))
                If old Is Nothing Then Return Code("0")
                If Str(old, "user_id") <> Str(u, "user_id") Then Return Code("1")
                RemoveAttachment(old)
                Save("attachments.json", attachments)
                Return Code("0")
            Case "attachment_url"
                Dim a = ByKey(attachments, "attachment_id", Str(req, "attachment_id"))
                ' An id that is no note attachment may be a forum picture: the forum answers it.
                If a Is Nothing Then Return Nothing
                If Not File.Exists(Path.Combine(dataDir, "attachments", Str(a, "file"))) Then Return Code("1")
                Dim reply = Code("0")
                reply("data") = FilePrefix() & Str(a, "file")
                Return reply
        End Select
        Return Nothing
    End Function

    ''' <summary>Whether user u may see note n in the list of the given creators.</summary>
    Private Function MaySee(ByVal u As JObject, ByVal n As JObject, ByVal creators As String, ByVal users As JArray) As Boolean
        If Str(n, "user_id") = Str(u, "user_id") Then Return creators = "mine" OrElse creators = "all"
        Dim owner = users.Children(Of JObject).FirstOrDefault(Function(x) Str(x, "user_id") = Str(n, "user_id"))
        If owner Is Nothing OrElse Str(n, "public_flag") <> "1" OrElse Str(owner, "class_id") = "" OrElse
            Str(owner, "class_id") <> Str(u, "class_id") Then Return False
        Dim isTeacher = Str(owner, "role") = "teacher"
        Return creators = "all" OrElse (creators = "teacher" AndAlso isTeacher) OrElse (creators = "classmate" AndAlso Not isTeacher)
    End Function

    Private Function ByKey(ByVal items As JArray, ByVal key As String, ByVal value As String) As JObject
        Return items.Children(Of JObject).FirstOrDefault(Function(x) value <> "" AndAlso Str(x, key) = value)
    End Function

    Private Sub RemoveAttachment(ByVal a As JObject)
        Dim p = Path.Combine(dataDir, "attachments", Str(a, "file"))
        If Str(a, "file") <> "" AndAlso File.Exists(p) Then File.Delete(p)
        a.Remove()
    End Sub

    ''' <summary>
    ''' The URL under which the attachment files are served; its listener starts with the first
    ''' URL handed out.
    ''' </summary>
    Private Function FilePrefix() As String
        Dim prefix = listener.Prefixes.First() & "attachments/"
        If fileListener Is Nothing OrElse Not fileListener.IsListening OrElse Not fileListener.Prefixes.Contains(prefix) Then
            If fileListener IsNot Nothing Then fileListener.Close()
            fileListener = Listen(prefix, AddressOf SendAttachment)
        End If
        Return prefix
    End Function

    Private Sub SendAttachment(ByVal state As Object)
        Dim ctx = CType(state, HttpListenerContext)
        Try
            Dim p = Path.Combine(dataDir, "attachments", Path.GetFileName(ctx.Request.Url.AbsolutePath))
            If File.Exists(p) Then
                Dim bytes = File.ReadAllBytes(p)
                ctx.Response.ContentLength64 = bytes.Length
                ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            Else
                ctx.Response.StatusCode = 404
            End If
        Catch ex As Exception
        End Try
        ctx.Response.Close()
    End Sub
End Module
