' Stands in for the product's back-end server: books (cloud shelf, book packages, keys, chapters).
' The books come from the sample sources in MssvcBooks/<book_id>/ (stubs/Mssvc/books): book.json,
' cover.png and one folder of HTML pages per chapter. They are packed here on first request, in
' the layout EvteLor reads: META-INF.zip (mibook.xml and the cover AES-encrypted with the book's
' key, text-content.db plain SQLite) and one <chapter_id>.zip per chapter (pages AES-encrypted).
' Data: shelf.json (user id -> book ids, seeded from MssvcBooks/shelf.json), bindings.json (books
' whose key a user fetched). A book's paid chapters are those of a paid order (order_status "2") in
' the billing stand-in's billing.json, which answers unpaid: only a test writing that file pays. Packages and covers are served under <prefix>packages/ with HEAD and Range.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Security.Cryptography
Imports System.Text
Imports System.Threading
Imports System.Xml.Linq
Imports Newtonsoft.Json.Linq

Partial Public Module Server
    Private filesListener As HttpListener
    Private filesPrefix As String

    Private Function BooksDir() As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "MssvcBooks")
    End Function

    ''' <summary>The reply to one books action, or Nothing when the action is not one of them.</summary>
    Private Function AnswerBooks(ByVal action As String, ByVal req As JObject, ByVal users As JArray) As JObject
        Select Case action
            Case "books", "book_info", "book_meta_url", "book_key", "book_pay_status", "chapter_info", "book_unbind"
            Case "company"
                Dim found = AllBooks().FirstOrDefault(Function(b) Str(b, "packaging_name") = Str(req, "pub_id"))
                If found Is Nothing Then Return Code("1")
                Return Data(New JObject From {{"COMPANY_NAME", Str(found, "company_name")}})
            Case Else
                Return Nothing
        End Select
        Dim u = UserById(users, req)
        If u Is Nothing Then Return Code("1")
        Dim userId = Str(u, "user_id")
        If action = "books" Then
            Return Data(New JArray(ShelfOf(userId).Select(Function(id) ShelfEntry(BookSource(id), userId))))
        End If
        Dim bookId = Str(req, "book_id")
        If action = "chapter_info" Then
            Dim owner = AllBooks().FirstOrDefault(Function(b) b("chapters").Any(Function(c) Str(c, "id") = Str(req, "chapter_id")))
            If owner Is Nothing Then Return Code("2")
            bookId = Str(owner, "book_id")
        End If
        If action <> "book_unbind" AndAlso Not ShelfOf(userId).Contains(bookId) Then Return Code("2")
        Dim book = BookSource(bookId)
        Select Case action
            Case "book_info"
                Return Data(New JObject From {{"BOOK_ID", bookId}, {"TITLE", Str(book, "title")}, {"PACKAGING_NAME", Str(book, "packaging_name")}})
            Case "book_meta_url"
                Return Data(New JValue(FileUrl(bookId, "META-INF.zip", userId)))
            Case "book_key"
                ' The key goes back RSA-encrypted with the public key the client sent (PKCS#1 v1.5, Base64).
                Dim encrypted As String
                Using rsa As New RSACryptoServiceProvider()
                    rsa.FromXmlString(Str(req, "public_key"))
                    encrypted = Convert.ToBase64String(rsa.Encrypt(Encoding.UTF8.GetBytes(Str(book, "key")), False))
                End Using
                Dim bindings = LoadArray("bindings.json")
                If Not bindings.Any(Function(x) Str(x, "user_id") = userId AndAlso Str(x, "book_id") = bookId) Then
                    bindings.Add(New JObject From {{"user_id", userId}, {"book_id", bookId}})
                    Save("bindings.json", bindings)
                End If
                Return Data(New JValue(encrypted))
            Case "book_pay_status"
                Dim chapters = book("chapters").Children(Of JObject)()
                Return Data(New JArray(New JArray(chapters.Where(Function(c) CBool(c("free"))).Select(Function(c) Str(c, "id"))),
                                       New JArray(PaidChapters(userId, bookId))))
            Case "chapter_info"
                Dim chapterId = Str(req, "chapter_id")
                If Not MayDownload(userId, bookId, chapterId) Then Return Code("3")
                Return Data(New JObject From {{"book_id", bookId}, {"zip_file_name", chapterId & ".zip"},
                                              {"data_file_url", FileUrl(bookId, chapterId & ".zip", userId)}})
            Case Else ' book_unbind: the user's binding of the book, where there is one, is released; the book stays on the shelf.
                Dim bindings = LoadArray("bindings.json")
                For Each x In bindings.Children(Of JObject).Where(Function(b) Str(b, "user_id") = userId AndAlso Str(b, "book_id") = bookId).ToList()
                    x.Remove()
                Next
                Save("bindings.json", bindings)
                Return Code("0")
        End Select
    End Function

    Private Function Data(ByVal value As JToken) As JObject
        Dim reply = Code("0")
        reply("data") = value
        Return reply
    End Function

    Private Function AllBooks() As IEnumerable(Of JObject)
        Return Directory.GetDirectories(BooksDir()).Select(Function(d) BookSource(Path.GetFileName(d))).Where(Function(b) b IsNot Nothing).ToList()
    End Function

    Private Function BookSource(ByVal bookId As String) As JObject
        Dim file = Path.Combine(BooksDir(), bookId, "book.json")
        Return If(bookId <> "" AndAlso IO.File.Exists(file), JObject.Parse(IO.File.ReadAllText(file)), Nothing)
    End Function

    Private Function ShelfOf(ByVal userId As String) As List(Of String)
        If Not IO.File.Exists(Path.Combine(dataDir, "shelf.json")) Then
            IO.File.Copy(Path.Combine(BooksDir(), "shelf.json"), Path.Combine(dataDir, "shelf.json"))
        End If
        Dim ids = Load("shelf.json")(userId)
        Return If(ids Is Nothing, New List(Of String), ids.Select(Function(x) x.ToString()).ToList())
    End Function

    Private Function PaidChapters(ByVal userId As String, ByVal bookId As String) As List(Of String)
        Dim orders = TryCast(Load("billing.json")("orders"), JObject)
        If orders Is Nothing OrElse Not orders.Properties().Any(Function(o) Str(o.Value, "user_id") = userId AndAlso Str(o.Value, "book_id") = bookId AndAlso Str(o.Value, "order_status") = "2") Then
            Return New List(Of String)
        End If
        Return BookSource(bookId)("chapters").Where(Function(c) Not CBool(c("free"))).Select(Function(c) Str(c, "id")).ToList()
    End Function

    Private Function MayDownload(ByVal userId As String, ByVal bookId As String, ByVal chapterId As String) As Boolean
        Dim chapter = BookSource(bookId)("chapters").FirstOrDefault(Function(c) Str(c, "id") = chapterId)
        Return chapter IsNot Nothing AndAlso (CBool(chapter("free")) OrElse PaidChapters(userId, bookId).Contains(chapterId))
    End Function

    Private Function ShelfEntry(ByVal book As JObject, ByVal userId As String) As JObject
        Dim paidAll = book("chapters").Where(Function(c) Not CBool(c("free"))).All(Function(c) PaidChapters(userId, Str(book, "book_id")).Contains(Str(c, "id")))
        Dim cover = FileUrl(Str(book, "book_id"), "cover.png", "")
        Return New JObject From {{"book_id", book("book_id")}, {"title", book("title")}, {"publishers", book("publishers")},
            {"authors", book("authors")}, {"square_image_url", ""}, {"small_image_url", cover}, {"cover_image_url", cover},
            {"pay_flag", If(paidAll, "Y", "N")}, {"free_read_flag", book("free_read_flag")}, {"synchronizable", True}}
    End Function

    Private Function FileUrl(ByVal bookId As String, ByVal name As String, ByVal userId As String) As String
        Return filesPrefix & bookId & "/" & name & If(userId = "", "", "?user_id=" & Uri.EscapeDataString(userId))
    End Function

#Region "packages"
    ''' <summary>AES-128-CBC, PKCS7, key = MD5 of the key's UTF-8, a random IV written first (as UM.AESDecrypt reads it).</summary>
    Public Function AESEncrypt(ByVal bytes As Byte(), ByVal key As String) As Byte()
        Using aes As Aes = Aes.Create(), md As MD5 = MD5.Create()
            aes.Key = md.ComputeHash(Encoding.UTF8.GetBytes(key))
            aes.Mode = CipherMode.CBC
            aes.Padding = PaddingMode.PKCS7
            aes.GenerateIV()
            Using enc = aes.CreateEncryptor()
                Return aes.IV.Concat(enc.TransformFinalBlock(bytes, 0, bytes.Length)).ToArray()
            End Using
        End Using
    End Function

    ''' <summary>The packed file in dataDir/packages/<book_id>/, made from the book's source if it is not there yet.</summary>
    Private Function PackedFile(ByVal book As JObject, ByVal name As String) As String
        Dim bookId = Str(book, "book_id")
        Dim dir = Path.Combine(dataDir, "packages", bookId)
        Dim target = Path.Combine(dir, name)
        If IO.File.Exists(target) Then Return target
        Directory.CreateDirectory(dir)
        Dim key = Str(book, "key")
        Dim source = Path.Combine(BooksDir(), bookId)
        Using zip = ZipFile.Open(target & ".tmp", ZipArchiveMode.Create)
            If name = "META-INF.zip" Then
                zip.CreateEntry("META-INF/")
                zip.CreateEntry("META-INF/images/")
                AddEntry(zip, "META-INF/mibook.xml", AESEncrypt(Encoding.UTF8.GetBytes(MibookXml(book).ToString()), key))
                AddEntry(zip, "META-INF/images/cover.jpg", AESEncrypt(IO.File.ReadAllBytes(Path.Combine(source, "cover.png")), key))
                AddEntry(zip, "META-INF/text-content.db", TextContentDb(book, Path.Combine(dir, "text-content.db")))
            Else
                Dim chapterId = Path.GetFileNameWithoutExtension(name)
                zip.CreateEntry(chapterId & "/")
                For Each s In book("chapters").FirstOrDefault(Function(c) Str(c, "id") = chapterId)("sections")
                    AddEntry(zip, chapterId & "/" & Str(s, "file"), AESEncrypt(IO.File.ReadAllBytes(Path.Combine(source, chapterId, Str(s, "file"))), key))
                Next
            End If
        End Using
        IO.File.Move(target & ".tmp", target)
        Return target
    End Function

    Private Sub AddEntry(ByVal zip As ZipArchive, ByVal name As String, ByVal bytes As Byte())
        Using s = zip.CreateEntry(name).Open()
            s.Write(bytes, 0, bytes.Length)
        End Using
    End Sub

    ''' <summary>The catalogue as Chapter.CreateFromXMLContent reads it.</summary>
    Private Function MibookXml(ByVal book As JObject) As XElement
        Dim chapters = book("chapters").Children(Of JObject)()
        Return New XElement("book", New XAttribute("id", Str(book, "book_id")),
            New XElement("appMinVerPC", "27"), New XElement("formatVersion", "1"),
            New XElement("freeChapters", chapters.Where(Function(c) CBool(c("free"))).Select(Function(c) New XElement("chapter", New XAttribute("id", Str(c, "id"))))),
            New XElement("chapters", chapters.Select(Function(c) New XElement("chapter", New XAttribute("id", Str(c, "id")), New XAttribute("type", "C"),
                New XElement("title", Str(c, "title")), New XElement("image", "images/cover.jpg"), New XElement("file", PageUrl(c, c("sections")(0))),
                New XElement("sections", c("sections").Select(Function(s) New XElement("section", New XAttribute("id", Str(s, "id")),
                    New XElement("title", Str(s, "title")), New XElement("file", PageUrl(c, s)))))))))
    End Function

    Private Function PageUrl(ByVal chapter As JToken, ByVal section As JToken) As String
        Return "/" & Str(chapter, "id") & "/" & Str(section, "file")
    End Function

    ''' <summary>text-content.db: T_FILE (one file per section, its text for search) and T_PAGE (one page per file).</summary>
    Private Function TextContentDb(ByVal book As JObject, ByVal file As String) As Byte()
        If IO.File.Exists(file) Then IO.File.Delete(file)
        Dim page = 0
        Using conn As New System.Data.SQLite.SQLiteConnection(String.Format("Data Source={0};Pooling=false;", file))
            conn.Open()
            Using cmd = conn.CreateCommand()
                cmd.CommandText = "CREATE TABLE T_FILE(CHAPTER_ID TEXT, SECTION_ID TEXT, FILE_ID TEXT, FILE_URL TEXT, TITLE TEXT, TEXT_CONTENT TEXT); CREATE TABLE T_PAGE(PAGE_NO INTEGER, FILE_ID TEXT)"
                cmd.ExecuteNonQuery()
            End Using
            For Each c In book("chapters")
                For Each s In c("sections")
                    page += 1
                    Dim html = IO.File.ReadAllText(Path.Combine(BooksDir(), Str(book, "book_id"), Str(c, "id"), Str(s, "file")))
                    Using cmd = conn.CreateCommand()
                        cmd.CommandText = "INSERT INTO T_FILE VALUES(?, ?, ?, ?, ?, ?); INSERT INTO T_PAGE VALUES(?, ?)"
                        For Each v In New Object() {Str(c, "id"), Str(s, "id"), Str(s, "id") & "-f", PageUrl(c, s), Str(s, "title"),
                                                    Text.RegularExpressions.Regex.Replace(html, "<[^>]+>", " ").Trim(), page, Str(s, "id") & "-f"}
                            cmd.Parameters.Add(New System.Data.SQLite.SQLiteParameter() With {.Value = v})
                        Next
                        cmd.ExecuteNonQuery()
                    End Using
                Next
            Next
        End Using
        Return IO.File.ReadAllBytes(file)
    End Function
#End Region

#Region "files"
    ''' <summary>Serves covers and packages under prefix + "packages/"; called from Start.</summary>
    Public Sub StartBookFiles(ByVal prefix As String)
        If filesListener IsNot Nothing Then filesListener.Close()
        filesPrefix = If(prefix.EndsWith("/"), prefix, prefix & "/") & "packages/"
        filesListener = Listen(filesPrefix, AddressOf SendFile)
    End Sub

    ''' <summary>packages/<book_id>/cover.png to anyone; META-INF.zip to a user who has the book; a chapter zip only if free or paid.</summary>
    Private Sub SendFile(ByVal state As Object)
        Dim ctx = CType(state, HttpListenerContext)
        Try
            Dim parts = ctx.Request.Url.AbsolutePath.Substring(New Uri(filesPrefix).AbsolutePath.Length).Split("/"c)
            Dim userId = If(ctx.Request.QueryString("user_id"), "")
            Dim file As String = Nothing
            SyncLock dataLock
                Dim book = If(parts.Length = 2, BookSource(parts(0)), Nothing)
                If book Is Nothing Then
                ElseIf parts(1) = "cover.png" Then
                    file = Path.Combine(BooksDir(), parts(0), "cover.png")
                ElseIf ShelfOf(userId).Contains(parts(0)) AndAlso (parts(1) = "META-INF.zip" OrElse MayDownload(userId, parts(0), Path.GetFileNameWithoutExtension(parts(1)))) Then
                    file = PackedFile(book, parts(1))
                End If
            End SyncLock
            If file Is Nothing Then
                ctx.Response.StatusCode = 403
            Else
                Dim bytes = IO.File.ReadAllBytes(file)
                Dim from = 0
                Dim range = ctx.Request.Headers("Range")
                If range IsNot Nothing AndAlso range.StartsWith("bytes=") Then
                    from = Math.Min(CInt(range.Substring(6).Split("-"c)(0)), bytes.Length)
                    ctx.Response.StatusCode = 206
                    ctx.Response.AddHeader("Content-Range", String.Format("bytes {0}-{1}/{2}", from, bytes.Length - 1, bytes.Length))
                End If
                ctx.Response.ContentType = If(parts(1).EndsWith(".png"), "image/png", "application/zip")
                ctx.Response.ContentLength64 = bytes.Length - from
                If ctx.Request.HttpMethod <> "HEAD" Then ctx.Response.OutputStream.Write(bytes, from, bytes.Length - from)
            End If
        Catch ex As Exception
            Console.WriteLine("Mssvc files: " & ex.Message)
            ctx.Response.StatusCode = 500
        End Try
        ctx.Response.Close()
    End Sub
#End Region
End Module
