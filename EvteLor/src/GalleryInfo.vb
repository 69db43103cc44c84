''' <summary>
''' Holds a title, an index and a list of ImageInfo entries. Items starts as a new empty list rather
''' than Nothing, and DefaultIndex starts at 0. Each property reads and writes its backing field
''' with no check, so DefaultIndex is not kept within the bounds of Items.
''' </summary>
Public Class GalleryInfo

#Region "Fields"

    Private pTitle As String
    Private pDefaultIndex As Integer = 0

    Private pItems As IList(Of ImageInfo) = New List(Of ImageInfo)()
#End Region

#Region "Properties"
    Public Property Title As String
        Get
            Return pTitle
        End Get
        Set(value As String)
            pTitle = value
        End Set
    End Property


    Public Property DefaultIndex As Integer
        Get
            Return pDefaultIndex
        End Get
        Set(value As Integer)
            pDefaultIndex = value
        End Set
    End Property


    Public Property Items As IList(Of ImageInfo)
        Get
            Return pItems
        End Get
        Set(value As IList(Of ImageInfo))
            pItems = value
        End Set
    End Property
#End Region

End Class
