' Builds an AudioInfo holding an audio file location and a title taken from the query string of a
' URL, using System.Web's query parser to split and decode the parameters.
Imports System.Web

Public Class AudioInfo
    Private pFileUrl As String
    Private pTitle As String
    ' Property definition and accessors.
    Public Property FileUrl As String
        Get
            Return pFileUrl
        End Get
        Set(value As String)
            pFileUrl = value
        End Set
    End Property
    Public Property Title As String
        Get
            Return pTitle
        End Get
        Set(value As String)
            pTitle = value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Requires an absolute URL, as New Uri throws otherwise; returns Nothing when there is no
    ''' query or no audioFile value, while a missing title leaves Title Nothing. For example
    ''' ?audioFile=a.mp3&amp;title=Song gives FileUrl "a.mp3" and Title "Song".
    ''' </summary>
    Public Shared Function FromUrlString(ByVal urlstring As String) As AudioInfo
        Dim uri As New Uri(urlstring)
        Dim nvc As Specialized.NameValueCollection = HttpUtility.ParseQueryString(uri.Query)
        Dim info As AudioInfo
        Dim filePath As String
        Dim title As String
        If nvc Is Nothing OrElse nvc.Count = 0 Then
            Return Nothing
        End If
        filePath = nvc.Get("audioFile")
        If String.IsNullOrEmpty(filePath) Then
            Return Nothing
        End If
        title = nvc.Get("title")
        info = New AudioInfo
        info.FileUrl = filePath
        info.Title = title
        Return info
    End Function
End Class
