' Builds a VideoInfo from a link whose query string carries videoFile, title, section_id and
' file_id; there is no result without a query or a videoFile.
Imports System.Web
Public Class VideoInfo
    Public Sub New()

    End Sub
    ''' <summary>
    ''' New Uri throws on a relative or malformed string, and ParseQueryString decodes escapes. For
    ''' example "?videoFile=a%2Fb.mp4&amp;title=T" gives FileUrl "a/b.mp4", Title "T", and Nothing
    ''' for SectionId and FileId.
    ''' </summary>
    Public Shared Function FromUrlString(ByVal urlstring As String) As VideoInfo
        Dim parsedUri = New Uri(urlstring)
        Dim qscoll = HttpUtility.ParseQueryString(parsedUri.Query)
        If qscoll Is Nothing OrElse qscoll.Count = 0 Then
            Return Nothing
        End If

        Dim fileUrl = qscoll("videoFile")
        If String.IsNullOrEmpty(fileUrl) Then
            Return Nothing
        End If

        Dim vInfo As New VideoInfo
        vInfo.FileUrl = fileUrl
        vInfo.Title = qscoll("title")
        vInfo.SectionId = qscoll("section_id")
        vInfo.FileId = qscoll("file_id")
        Return vInfo
    End Function
    Public Property FileUrl() As String
        Get
            Return pFileUrl
        End Get
        Set(value As String)
            pFileUrl = value
        End Set
    End Property

    Private pFileUrl As String

    Public Property Title() As String
        Get
            Return pTitle
        End Get
        Set(value As String)
            pTitle = value
        End Set
    End Property

    Private pTitle As String

    Public Property SectionId() As String
        Get
            Return pSectionId
        End Get
        Set(value As String)
            pSectionId = value
        End Set
    End Property

    Private pSectionId As String
    Public Property FileId() As String
        Get
            Return pFileId
        End Get
        Set(value As String)
            pFileId = value
        End Set
    End Property

    Private pFileId As String
End Class
