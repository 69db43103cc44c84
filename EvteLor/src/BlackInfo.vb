' Holds a Url, a ScrollTop value and a BlackImage, with no logic of its own. ScrollTop is a
' String, so any numeric use needs conversion by the caller.
Imports System.Data.SQLite

Public Class BlackInfo

    Private pUrl As String
    Private pScrollTop As String
    Private pBlackImage As Image

    Public Property Url() As String
        Get
            Return pUrl
        End Get
        Set(ByVal value As String)
            pUrl = value
        End Set
    End Property

    Public Property ScrollTop() As String
        Get
            Return pScrollTop
        End Get
        Set(ByVal value As String)
            pScrollTop = value
        End Set
    End Property

    Public Property BlackImage() As Image
        Get
            Return pBlackImage
        End Get
        Set(ByVal value As Image)
            pBlackImage = value
        End Set
    End Property
End Class
