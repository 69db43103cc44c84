''' <summary>
''' Holds where a video sits in a book (BookId, ChapterId, SectionId, FileId) together with its
''' media URL and title, how far it was watched in WatchTo, its Duration and a RecordTime string.
''' Every property reads and writes its backing field unchanged, with no checks or conversion.
''' String fields start as "", so an unfilled record yields empty identifiers rather than Nothing.
''' WatchTo and Duration both start at 0.
''' </summary>
Public Class VideoRecord
    Public Property BookId() As String
        Get
            Return pBookId
        End Get
        Set(value As String)
            pBookId = value
        End Set
    End Property

    Private pBookId As String = ""

    Public Property ChapterId() As String
        Get
            Return pChapterId
        End Get
        Set(value As String)
            pChapterId = value
        End Set
    End Property

    Private pChapterId As String = ""

    Public Property SectionId() As String
        Get
            Return pSectionId
        End Get
        Set(value As String)
            pSectionId = value
        End Set
    End Property

    Private pSectionId As String = ""

    Public Property FileId() As String
        Get
            Return pFileId
        End Get
        Set(value As String)
            pFileId = value
        End Set
    End Property

    Private pFileId As String = ""

    Public Property MediaFileUrl() As String
        Get
            Return pMediaFileUrl
        End Get
        Set(value As String)
            pMediaFileUrl = value
        End Set
    End Property

    Private pMediaFileUrl As String = ""

    Public Property MediaTitle() As String
        Get
            Return pMediaTitle
        End Get
        Set(value As String)
            pMediaTitle = value
        End Set
    End Property

    Private pMediaTitle As String = ""

    Public Property WatchTo() As Integer
        Get
            Return pWatchTo
        End Get
        Set(value As Integer)
            pWatchTo = value
        End Set
    End Property

    Private pWatchTo As Integer = 0

    Public Property Duration() As Integer
        Get
            Return pDuration
        End Get
        Set(value As Integer)
            pDuration = value
        End Set
    End Property

    Private pDuration As Integer


    Public Property RecordTime() As String
        Get
            Return pRecordTime
        End Get
        Set(value As String)
            pRecordTime = value
        End Set
    End Property

    Private pRecordTime As String = ""
End Class
