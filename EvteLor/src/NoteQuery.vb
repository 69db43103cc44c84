''' <summary>
''' Holds the parameters of a note search: the book, file and creators to filter by, the search
''' text, whose notes to include, and the paging state. Each property reads and writes its backing
''' field directly, with no checks.
''' </summary>
Public Class NoteQuery
    Private pQueryBookId As String
    Private pQueryFileId As String
    Private pQueryCreators As String
    ''' <summary>
    ''' Public backing field of PageCount; writing either one changes both.
    ''' </summary>
    Public pPageCount As Integer
    ''' <summary>
    ''' Pages start at index 0; this is the same storage that PageIndex reads and writes.
    ''' </summary>
    Public pPageIndex As Integer = 0
    ''' <summary>
    ''' Defaults to the user's own notes.
    ''' </summary>
    Public MineOrOurs As MineOrOursFlag = MineOrOursFlag.Mine
    Public PageStatus As PageFlag = PageFlag.First

    Public Enum MineOrOursFlag
        Mine = 0
        All = 1
        Teacher = 2
        Classmate = 3
    End Enum

    ''' <summary>
    ''' The underscores are needed because Next and End are reserved words in Visual Basic.
    ''' </summary>
    Public Enum PageFlag
        First = 0
        Prev = 1
        _Next = 2
        _End = 3
    End Enum
    Private pSearchContent As String

    Public Property QueryBookId() As String
        Get
            Return pQueryBookId
        End Get
        Set(ByVal value As String)
            pQueryBookId = value
        End Set
    End Property

    Public Property QueryFileId() As String
        Get
            Return pQueryFileId
        End Get
        Set(ByVal value As String)
            pQueryFileId = value
        End Set
    End Property

    Public Property QueryCreators() As String
        Get
            Return pQueryCreators
        End Get
        Set(ByVal value As String)
            pQueryCreators = value
        End Set
    End Property

    ''' <summary> 获取或者设置页数 </summary>
    Public Property PageCount As Integer
        Get
            Return pPageCount
        End Get
        Set(value As Integer)
            pPageCount = value
        End Set
    End Property

    ''' <summary> 获取或者设置页码 </summary>
    Public Property PageIndex As Integer
        Get
            Return pPageIndex
        End Get
        Set(value As Integer)
            pPageIndex = value
        End Set
    End Property

    Public Property SearchContent As String
        Get
            Return pSearchContent
        End Get
        Set(ByVal value As String)
            pSearchContent = value
        End Set
    End Property

End Class
