' Replacement for Griffin.WebServer's MIME type table: the content type for a file name's extension.
Namespace Griffin.WebServer.Files

    Public Class MimeTypeProvider
        Public Shared ReadOnly Property Instance As New MimeTypeProvider()

        ''' <summary>
        ''' Only these fourteen extensions are mapped here, while the library's own table covers far
        ''' more types.
        ''' </summary>
        Private ReadOnly _types As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
            {".html", "text/html"}, {".htm", "text/html"}, {".js", "application/javascript"}, {".css", "text/css"},
            {".png", "image/png"}, {".jpg", "image/jpeg"}, {".jpeg", "image/jpeg"}, {".gif", "image/gif"},
            {".mp3", "audio/mpeg"}, {".mp4", "video/mp4"}, {".svg", "image/svg+xml"}, {".json", "application/json"},
            {".xml", "text/xml"}, {".txt", "text/plain"}}

        Public Function [Get](path As String) As String
            Dim contentType As String = Nothing
            If _types.TryGetValue(IO.Path.GetExtension(path), contentType) Then Return contentType
            Return "application/octet-stream"
        End Function
    End Class

End Namespace
