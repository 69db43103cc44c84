Imports System.IO

''' <summary>
''' Serves the reader's local web server. Editor, attachment-image and audio-tile requests are
''' answered before any signature check; every other request must pass CheckSignature and is then
''' served from a book's files. Each branch sets the status, type, length and body itself and
''' returns Stop.
''' </summary>
Public Class MIFileModule
    Implements Griffin.WebServer.Modules.IWorkerModule

    ''' <summary>
    ''' Books cached by id and shared across requests, so every read and write happens under
    ''' SyncLock.
    ''' </summary>
    Private books As Dictionary(Of String, Book) = New Dictionary(Of String, Book)()


    ''' <summary>
    ''' Nothing runs before or after a request; all routing is in HandleRequest.
    ''' </summary>
    Public Sub BeginRequest(context As Griffin.WebServer.IHttpContext) Implements Griffin.WebServer.Modules.IWorkerModule.BeginRequest

    End Sub

    Public Sub EndRequest(context As Griffin.WebServer.IHttpContext) Implements Griffin.WebServer.Modules.IWorkerModule.EndRequest

    End Sub

    Public Sub HandleRequestAsync(context As Griffin.WebServer.IHttpContext, callback As Action(Of Griffin.WebServer.Modules.IAsyncModuleResult)) Implements Griffin.WebServer.Modules.IWorkerModule.HandleRequestAsync
        ' HandleRequest runs synchronously on the calling thread, and its result is passed to the
        ' callback at once.
        callback.Invoke(New Griffin.WebServer.Modules.AsyncModuleResult(context, HandleRequest(context)))
    End Sub

    Public Function HandleRequest(context As Griffin.WebServer.IHttpContext) As Griffin.WebServer.Modules.ModuleResult Implements Griffin.WebServer.Modules.IWorkerModule.HandleRequest

        Dim request As Griffin.Networking.Protocol.Http.Protocol.IRequest = context.Request

        Dim requestUri As System.Uri = request.Uri

        Dim response As Griffin.Networking.Protocol.Http.Protocol.IResponse = context.Response

        ' Routes are matched by substring of the whole URI, query included, so the order of these
        ' checks decides which branch answers a request.
        If requestUri.ToString().Contains("/editor.html") Then
            Dim content As String = My.Resources.editor
            ' The template's placeholders are filled from the reader form's current note, so that
            ' note must be set before the editor page is requested.
            content = content.ToString().Replace("#rich_content#", GM.theReadForm.currentNote.RichText)
            content = content.ToString().Replace("#rich_title#", GM.theReadForm.currentNote.SelectionContent)
            Dim body As Byte() = System.Text.Encoding.UTF8.GetBytes(content)
            response.ContentType = "text/html"
            response.ContentLength = body.Length
            response.StatusCode = 200
            response.Body = New MemoryStream(body)
            Return Griffin.WebServer.Modules.ModuleResult.Stop
        End If

        If requestUri.ToString().Contains(".jpg?userId=") Then
            ''获取附件ID
            Dim segments As String() = requestUri.Segments
            ' The last segment is the attachment file name, such as "abc.jpg". A ".." or rooted
            ' name is refused before it is combined into the image folder path.
            If Not IsRelativeSegment(segments(segments.Length - 1)) Then
                response.StatusCode = 404
                Return Griffin.WebServer.Modules.ModuleResult.Stop
            End If

            ''创建文件夹
            Dim imageFolderPath = IO.Path.Combine(GM.userDataPath, GM.theReadForm.currentBook.BookId, "imagefile", "IMAGE")
            ' A per-book image folder under the user data path must exist before DownloadImage
            ' writes into it.
            If IO.Directory.Exists(imageFolderPath) = False Then
                IO.Directory.CreateDirectory(imageFolderPath)
            End If
            Dim imageFilePath = IO.Path.Combine(GM.userDataPath, GM.theReadForm.currentBook.BookId, "imagefile", "IMAGE", segments(segments.Length - 1))

            ''判断文件是否在本地
            If IO.File.Exists(imageFilePath) = False Then
                ''网络获取
                Dim attachmentUrl As String = MssvcClient.GetAttachmentInfo(segments(segments.Length - 1).Replace(".jpg", ""))
                ' The attachment id is the file name without ".jpg". DownloadImage reports
                ' nothing, so success is judged only by the file now existing.
                DownloadImage(attachmentUrl, imageFilePath)
                If IO.File.Exists(imageFilePath) = False Then
                    response.StatusCode = 404
                    Return Griffin.WebServer.Modules.ModuleResult.Stop
                End If
            End If

            ' A cached file is served as it is, so later requests for the same name skip the
            ' network.
            Dim body As Byte() = IO.File.ReadAllBytes(imageFilePath)
            response.ContentType = "image/jpeg"
            response.ContentLength = body.Length
            response.StatusCode = 200
            response.Body = New MemoryStream(body)
            Return Griffin.WebServer.Modules.ModuleResult.Stop
        End If

        ' Draws a 240×50 tile with a play icon, the title and the duration as mm:ss, then returns
        ' it as a JPEG.
        If requestUri.ToString().Contains("duration=") Then
            ''生成音频文件的图标
            Dim queryString As System.Collections.Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(New Uri(requestUri.ToString()).Query)
            Using bp As Bitmap = New Bitmap(240, 50)
                Using g As Graphics = Graphics.FromImage(bp), borderPen As New Pen(Color.FromArgb(178, 178, 178)), textFont As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel), titleBrush As New SolidBrush(Color.FromArgb(51, 51, 51)), durationBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
                    g.FillRectangle(Brushes.White, New Rectangle(0, 0, 240, 50))
                    ' The border is 239×49 because DrawRectangle's pen covers width+1 by height+1
                    ' pixels, which keeps the border inside the 240×50 bitmap.
                    g.DrawRectangle(borderPen, New Rectangle(0, 0, 239, 49))
                    g.DrawImage(My.Resources.ReadNoteCreatePlay, New Rectangle(15, 9, 30, 30))
                    g.DrawString(queryString("title"), textFont, titleBrush, New Rectangle(60, 9, 170, 20))
                    ' The duration string is converted to a number by late binding. Seconds under
                    ' 10 get a leading zero: 125 gives minutes 2, shown as "02", and seconds 5,
                    ' shown as "02:05"; 75 takes the other branch and shows "01:15".
                    If queryString("duration") Mod 60 < 10 Then
                        g.DrawString((queryString("duration") \ 60).ToString("00") + ":0" + CStr(queryString("duration") Mod 60), textFont, durationBrush, New Rectangle(60, 25, 170, 20))
                    Else
                        g.DrawString((queryString("duration") \ 60).ToString("00") + ":" + CStr(queryString("duration") Mod 60), textFont, durationBrush, New Rectangle(60, 25, 170, 20))
                    End If
                End Using

                Using ms As New IO.MemoryStream
                    ' The JPEG bytes are copied into a new stream because ms is disposed when its
                    ' Using block ends.
                    bp.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                    Dim body As Byte() = ms.ToArray()
                    response.ContentType = "image/jpeg"
                    response.ContentLength = body.Length
                    response.StatusCode = 200
                    response.Body = New MemoryStream(body)
                    Return Griffin.WebServer.Modules.ModuleResult.Stop
                End Using
            End Using
        End If

        ''签名判断
        If CheckSignature(request) = False Then
            ' A failed signature answers 404, the same as a missing file.
            response.StatusCode = 404
            Return Griffin.WebServer.Modules.ModuleResult.Stop
        End If

        ''页面加载完毕，生成dummy.png获取
        If requestUri.ToString().Contains("/pageDidPrepared/dummy.png") Then
            ' The page-ready ping goes to the reader form's UI thread with the full URI; no image
            ' body is needed, so 404 is returned.
            GM.theReadForm.Invoke(GM.theReadForm.MIBJSObjectReadyDelegate, requestUri.ToString())
            response.StatusCode = 404
            Return Griffin.WebServer.Modules.ModuleResult.Stop
        End If

        ''阅读时长声音发声，打点判断
        If requestUri.ToString().EndsWith("/save_activity_notification.action") Then
            ' Unlike the other branches, this one returns nothing here, so the request continues
            ' through the location and book-file routing below.
            GM.theReadForm.Invoke(GM.theReadForm.MIBActionActivityDelegate)
        End If

        ''位置查询dummy.png获取
        If requestUri.ToString().Contains("/location?") Then
            ' Any location request gets the embedded map page as UTF-8 HTML, whatever its query.
            Dim result As String = My.Resources.map
            Dim body As Byte() = System.Text.Encoding.UTF8.GetBytes(My.Resources.map)
            response.ContentType = "text/html"
            response.ContentLength = body.Length
            response.StatusCode = 200
            response.Body = New MemoryStream(body)
            Return Griffin.WebServer.Modules.ModuleResult.Stop
        End If

        Dim pathSegments = requestUri.Segments

        ' A book path needs at least "/", the book id and a file: "/book1/a.html" has Segments
        ' {"/", "book1/", "a.html"}.
        If pathSegments Is Nothing OrElse pathSegments.Length < 3 Then
            response.StatusCode = 404
            Return Griffin.WebServer.Modules.ModuleResult.Stop
        End If

        ' The book id is the second segment without its trailing slash, so "book1/" becomes
        ' "book1".
        Dim bookId = pathSegments(1).Substring(0, pathSegments(1).Length - 1)
        Dim foundBook As Book = Nothing
        SyncLock books
            ' A lookup that finds no book is not cached, so a later request tries Book.GetById
            ' again.
            If Not books.ContainsKey(bookId) Then
                Dim theBook As Book = Book.GetById(bookId)
                If theBook IsNot Nothing Then books.Add(bookId, theBook)
            End If

            books.TryGetValue(bookId, foundBook)
        End SyncLock

        If foundBook Is Nothing Then
            response.StatusCode = 404
            Return Griffin.WebServer.Modules.ModuleResult.Stop
        End If

        Dim filePath As String = ""
        ' Each remaining segment is checked and joined into a path relative to the book:
        ' {"OEBPS/", "text/", "c1.html"} becomes "OEBPS/text/c1.html".
        For i = 2 To pathSegments.Length - 1
            If Not IsRelativeSegment(pathSegments(i)) Then
                response.StatusCode = 404
                Return Griffin.WebServer.Modules.ModuleResult.Stop
            End If
            filePath = IO.Path.Combine(filePath, pathSegments(i))
        Next

        ' The MIME type is chosen from the file's extension.
        Dim contentType As String = Griffin.WebServer.Files.MimeTypeProvider.Instance.[Get](filePath)
        Dim bCheckCSSFont As Boolean = True

        ' A "misc/" segment anywhere in the path switches to streaming the local file from disk
        ' instead of reading it through the book.
        For Each str As String In pathSegments
            If str = "misc/" Then
                bCheckCSSFont = False
                Exit For
            End If
        Next

        If bCheckCSSFont Then
            ' GetFileAsByte returning Nothing is treated as a missing file.
            Dim data As Byte() = foundBook.GetFileAsByte(filePath)
            If data Is Nothing Then
                response.StatusCode = 404
                Return Griffin.WebServer.Modules.ModuleResult.Stop
            End If

            If contentType = "text/css" Then
                Dim content As String = System.Text.Encoding.UTF8.GetString(data)
                ' In CSS, each whole-word "sans-serif", in any case, is replaced by a quoted font
                ' family name, so book styles render with that font.
                content = System.Text.RegularExpressions.Regex.Replace(content, "\bsans-serif\b", """微软雅黑""", System.Text.RegularExpressions.RegexOptions.IgnoreCase Or System.Text.RegularExpressions.RegexOptions.Multiline)
                data = System.Text.Encoding.UTF8.GetBytes(content)
            End If

            response.StatusCode = 200
            response.ContentType = contentType
            response.ContentLength = data.Length
            response.Body = New MemoryStream(data)
        Else
            ' The response body is the open file stream, and its length is cast to Integer for
            ' ContentLength.
            Dim localPath As String = foundBook.GetLocalFilePath(filePath)
            response.StatusCode = 200
            response.ContentType = contentType
            response.ContentLength = CInt((New FileInfo(localPath)).Length)
            response.Body = File.OpenRead(localPath)
        End If

        Return Griffin.WebServer.Modules.ModuleResult.Stop
    End Function

    ''检查签名合法性
    Public Function CheckSignature(request As Griffin.Networking.Protocol.Http.Protocol.IRequest) As Boolean

        ' The signature comes from this request's own query (the bootstrap page) or from its
        ' Referer's query (resources that page loads).
        Dim request_sig As String = ""

        ''bootstraper第一请求，检查url里的签名
        If request.QueryString.Exists("signature") Then
            Dim request_uri As Uri = request.Uri

            Dim org_uri As String = ""
            If request_uri.ToString().Contains("&signature=") Then
                ' The signed URL is the part before the signature marker. The marker is turned
                ' into "+" and the split keeps arr(0), so "/b/p?a=1&signature=xyz" gives
                ' "/b/p?a=1".
                Dim arr As String() = request_uri.ToString().Replace("&signature=", "+").Split("+")
                org_uri = arr(0)
            ElseIf request_uri.ToString().Contains("?signature") Then
                Dim arr As String() = request_uri.ToString().Replace("?signature=", "+").Split("+")
                org_uri = arr(0)
            End If
            ' Without either marker there is no original URL to hash, so the check fails.
            If org_uri = "" Then
                Return False
            End If
            '从url里获取签名
            request_sig = request.QueryString.Get("signature").Value
            Return CompareSignatureMD5(request_sig, org_uri)
        Else
            '非bootstraper第一请求
            '从header里获取上级网页
            If request.Headers("Referer") Is Nothing Then
                ' Without a Referer there is no signature to check.
                Return False
            End If
            Dim request_sig_url As String = request.Headers("Referer").Value
            '取得header里的签名和原请求
            Dim base_uri As Uri = New Uri(request_sig_url)
            Dim queryString As System.Collections.Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(base_uri.Query)
            request_sig = queryString("signature")
            Dim org_url As String = ""
            If request_sig_url.Contains("&signature") Then
                Dim arr As String() = request_sig_url.Replace("&signature=", "+").Split("+")
                org_url = arr(0)
            ElseIf request_sig_url.Contains("?signature") Then
                Dim arr As String() = request_sig_url.Replace("?signature=", "+").Split("+")
                org_url = arr(0)
            End If
            ' If the Referer has no signature marker, org_url stays empty and is still passed to
            ' the comparison.
            Return CompareSignatureMD5(request_sig, org_url)
        End If
    End Function

    ''重新组合原请求并计算MD5，和RSA解密后的签名做比较，判断是否匹配
    Public Function CompareSignatureMD5(signature As String, originalUri As String) As Boolean

        ' The signature matches when its RSA decryption equals the MD5 of the original URL as
        ' recombined with GM.guid and the current process id.
        Dim recombineUrl As String = GM.RecombineUrl(originalUri, GM.guid, System.Diagnostics.Process.GetCurrentProcess().Id.ToString())
        Dim MD5 As String = UM.MD5(recombineUrl)
        Dim decString = UM.RSADecrypt(signature)
        If MD5 <> decString Then
            Return False
        End If
        Return True
    End Function

    Private Shared Function IsRelativeSegment(segment As String) As Boolean
        ' Uri segments keep their trailing slash, so it is trimmed first: "../" becomes "..".
        Dim name As String = segment.TrimEnd("/"c)
        Return name <> ".." AndAlso Not IO.Path.IsPathRooted(name)
    End Function

    ''' <summary>
    ''' Only a 200 reply is decoded and saved. Any exception leaves no file, which the caller
    ''' detects with File.Exists.
    ''' </summary>
    Private Sub DownloadImage(surl As String, path As String)
        Try
            Dim request As System.Net.HttpWebRequest = System.Net.WebRequest.CreateHttp(surl)
            Using response As System.Net.HttpWebResponse = request.GetResponse()
                If response.StatusCode = Net.HttpStatusCode.OK Then
                    Using imageFile As System.Drawing.Image = System.Drawing.Image.FromStream(response.GetResponseStream())
                        imageFile.Save(path)
                    End Using
                End If
            End Using
        Catch ex As Exception

        End Try
    End Sub


End Class
