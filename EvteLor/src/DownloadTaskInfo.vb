''' <summary>
''' Describes one download job for DownloadCenter: what to fetch, where the file goes, and the
''' progress and status that the workers update as they run. Each instance gets a sequence number
''' when built. Equals and GetHashCode take identity from ChapterId, or from BookId when there is no
''' chapter id, which is how DownloadCenter finds a task in its lists.
''' </summary>
Public Class DownloadTaskInfo
    Enum EnumTaskType
        META_INF = 0
        Chapter = 1
        ClazzCourseFile = 2
    End Enum

    ''' <summary>
    ''' OK is raised once, after the file has been moved to TargetFileName.
    ''' </summary>
    Enum StatusCode
        ''' <summary>
        ''' The numbers do not follow the order a task passes through, since OK comes before
        ''' TotalLengthDetected; DownloadCenter compares states only for equality.
        ''' </summary>
        Queued = 0
        Init
        OK
        TotalLengthDetected
        DownloadedLengthChanged
        CopyingFile
        Fail
        Cancelled
    End Enum

    ''' <summary>
    ''' Next id to hand out. The unnamed Mutex is local to this process and gives each constructor a
    ''' distinct value: 0, 1, 2 and so on.
    ''' </summary>
    Private Shared idGen As Integer = 0
    Private Shared _Mutex As New System.Threading.Mutex

    Private pTaskId As Integer
    Private _type As EnumTaskType
    Private pBookId As String
    Private pChapterId As String
    Private pFileId As String
    Private pFullName As String
    Private pUrl As String
    Private pTargetFileName As String
    Private pOverwriteExistingFile As Boolean
    ''' <summary>
    ''' The -1 initializer runs before the constructor, which sets 0, so a new task reports a
    ''' TotalLength of 0.
    ''' </summary>
    Private pTotalLength As Long = -1
    Private pDownloadedLength As Long = 0
    Private pStatus As StatusCode = StatusCode.Queued
    Private pMessage As String

    Private pPercent As Integer
    Private pFailMessage As String
    Private pDownloadSpeed As Integer

    Public Sub New()
        Me.DownloadedLength = 0
        Me.TotalLength = 0
        Me.OverwriteExistingFile = True
        _Mutex.WaitOne()
        Try
            pTaskId = idGen
            idGen = idGen + 1
        Finally
            _Mutex.ReleaseMutex()
        End Try

    End Sub

    ''' <summary>
    ''' Two tasks with chapter ids are equal when the ids match exactly, whatever their TaskType or
    ''' TaskId. A task without a chapter id equals only another one without, having the same BookId.
    ''' With an empty ChapterId, BookId must not be Nothing, or the call throws.
    ''' </summary>
    Public Overrides Function Equals(obj As Object) As Boolean
        If obj Is Nothing Then
            Return False
        End If
        If TypeOf obj Is DownloadTaskInfo Then
            If String.IsNullOrEmpty(Me.ChapterId) Then
                If String.IsNullOrEmpty(DirectCast(obj, DownloadTaskInfo).ChapterId) AndAlso Me.BookId.Equals(DirectCast(obj, DownloadTaskInfo).BookId) Then
                    Return True
                Else
                    Return False
                End If
            Else
                If Me.ChapterId.Equals(DirectCast(obj, DownloadTaskInfo).ChapterId) Then
                    Return True
                Else
                    Return False
                End If
            End If
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Hashes the same key string that Equals compares, so equal tasks give equal hashes; changing
    ''' ChapterId or BookId changes the hash of a task already stored in a hashed collection.
    ''' </summary>
    Public Overrides Function GetHashCode() As Integer
        If String.IsNullOrEmpty(Me.ChapterId) Then
            Return Me.BookId.GetHashCode
        Else
            Return Me.ChapterId.GetHashCode
        End If
    End Function

    Public ReadOnly Property TaskId As Integer
        Get
            Return Me.pTaskId
        End Get
    End Property

    ''' <summary>
    ''' 一个任务的种类
    ''' </summary>
    Public Property TaskType As EnumTaskType
        Get
            Return Me._type
        End Get
        Set(value As EnumTaskType)
            Me._type = value
        End Set
    End Property


    Public Property BookId As String
        Get
            Return pBookId
        End Get
        Set(value As String)
            pBookId = value
        End Set
    End Property

    Public Property ChapterId As String
        Get
            Return pChapterId
        End Get
        Set(value As String)
            pChapterId = value
        End Set
    End Property

    Public Property FileId As String
        Get
            Return Me.pFileId
        End Get
        Set(value As String)
            Me.pFileId = value
        End Set
    End Property

    Public Property FullName As String
        Get
            Return Me.pFullName
        End Get
        Set(value As String)
            Me.pFullName = value
        End Set
    End Property
    Public Property FileUrlString As String
        Get
            Return Me.pUrl
        End Get
        Set(value As String)
            Me.pUrl = value
        End Set
    End Property

    Public Property TargetFileName As String
        Get
            Return Me.pTargetFileName
        End Get
        Set(value As String)
            Me.pTargetFileName = value
        End Set
    End Property


    Public Property OverwriteExistingFile As Boolean
        Get
            Return Me.pOverwriteExistingFile
        End Get
        Set(value As Boolean)
            Me.pOverwriteExistingFile = value
        End Set
    End Property

    Public Property TotalLength As Long
        Get
            Return Me.pTotalLength
        End Get
        Set(value As Long)
            Me.pTotalLength = value
        End Set
    End Property

    Public Property DownloadedLength As Long
        Get
            Return Me.pDownloadedLength
        End Get
        Set(value As Long)
            Me.pDownloadedLength = value
        End Set
    End Property

    ''' <summary>
    ''' 已下载的字节数 (the same count as DownloadedLength).
    ''' </summary>
    Public ReadOnly Property DownloadedByte As Long
        Get
            Return Me.pDownloadedLength
        End Get
    End Property

    Public Property Status As StatusCode
        Get
            Return Me.pStatus
        End Get
        Set(value As StatusCode)
            Me.pStatus = value
        End Set
    End Property

    ''' <summary>
    ''' DownloadCenter writes its error text here when a reply has an unexpected success status.
    ''' </summary>
    Public Property Message As String
        Get
            Return Me.pMessage
        End Get
        Set(value As String)
            Me.pMessage = value
        End Set
    End Property


    ''' <summary>
    ''' A total of 0 or less, as before the response is read, gives 0 instead of being divided by.
    ''' The division is floating-point and CInt rounds: 333 of 1000 bytes gives 33.3, so 33.
    ''' </summary>
    Public ReadOnly Property Percent As Integer
        Get
            If Me.TotalLength <= 0 Then
                Return 0
            End If
            Return CInt(Me.DownloadedLength / Me.TotalLength * 100)
        End Get
    End Property

    Public Property FailMessage As String
        Get
            Return Me.pFailMessage
        End Get
        Set(value As String)
            Me.pFailMessage = value
        End Set
    End Property

    ''' <summary>
    ''' 下载速度，每秒多少字节
    ''' </summary>
    Public Property DownloadSpeed As Integer
        Get
            Return Me.pDownloadSpeed
        End Get
        Set(value As Integer)
            Me.pDownloadSpeed = value
        End Set
    End Property


End Class
