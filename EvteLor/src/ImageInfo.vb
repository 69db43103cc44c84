Imports System.IO

''' <summary>
''' One gallery image: its source path, a thumbnail path derived from it, the loaded images, and
''' display text.
''' </summary>
Public Class ImageInfo
#Region "Fields"
    Private pFileUrl As String
    ''' <summary>
    ''' This class only stores the flag and never sets it itself, so callers must keep it in step
    ''' with the images they assign.
    ''' </summary>
    Private pLoaded As Boolean = False
    Private pThumbnailImage As Image
    Private pImage As Image
    Private pDescription As String
    Private pTitle As String
    ''' <summary>
    ''' Starts at 0, and any value is stored without a range check.
    ''' </summary>
    Private pCurrentIndex As Integer = 0
    ''' <summary>
    ''' 是否已经清除所占用的资源
    ''' </summary>
    ''' <remarks></remarks>
    Private pIsClear As Boolean = False

#End Region

#Region "Properties"
    Public Property FileUrl As String
        Get
            Return pFileUrl
        End Get
        Set(value As String)
            pFileUrl = value
        End Set
    End Property

    ''' <summary>
    ''' The thumbnail path is worked out from pFileUrl on every read. Nothing is cached, so setting
    ''' FileUrl changes it at once.
    ''' </summary>
    Public ReadOnly Property ThumbnailFileUrl() As String
        Get
            ' A null or empty FileUrl gives an empty thumbnail path, so Path.GetDirectoryName is
            ' never called on it.
            If String.IsNullOrEmpty(pFileUrl) Then
                Return ""
            End If
            Dim sThumb As String = ""
            '-t.42@2x.jpg
            sThumb = Path.Combine(Path.GetDirectoryName(pFileUrl), Path.GetFileNameWithoutExtension(pFileUrl) & "-t" & Path.GetExtension(pFileUrl))

            If sThumb.Contains("@2x-t") Then
                sThumb = sThumb.Replace("@2x-t", "-t@2x")
            End If
            Return sThumb
        End Get
    End Property

    Public Property Loaded As Boolean
        Get
            Return pLoaded
        End Get
        Set(value As Boolean)
            pLoaded = value
        End Set
    End Property

    Public Property ThumbnailImage As Image
        Get
            Return pThumbnailImage
        End Get
        Set(value As Image)
            pThumbnailImage = value
        End Set
    End Property


    Public Property Image As Image
        Get
            Return pImage
        End Get
        Set(value As Image)
            pImage = value
        End Set
    End Property


    Public Property Description As String
        Get
            Return pDescription
        End Get
        Set(value As String)
            pDescription = value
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


    Public Property CurrentIndex As Integer
        Get
            Return pCurrentIndex
        End Get
        Set(value As Integer)
            pCurrentIndex = value
        End Set
    End Property

    Public Property IsClear As Boolean
        Get
            Return pIsClear
        End Get
        Set(value As Boolean)
            pIsClear = value
        End Set
    End Property


#End Region

End Class
