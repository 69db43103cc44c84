' Stores reading progress per book file in the T_READ_PROGRESS table on the DS_MBP connection
' through DBM, and builds the same records from database rows or server JSON. Save inserts a new
' row or overwrites one only when the reader has got further. GetAsyncProgress collects rows whose
' SYNC_FLAG is 0 for upload, and SycnProgressInAsyncStatus then removes rows by file id. Every
' field is a string that starts empty; IsSync is kept apart from SyncFlag and is not written by
' Save.
Imports System.Data.SQLite.SQLiteConnection
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Imports System.Data.SqlClient

Imports System.Net.Http
Imports System.Net.Http.Headers
Public Class ReadProgress
    Private pId As String = ""
    Public Property Id As String
        Get
            Return pId
        End Get
        Set(value As String)
            pId = value
        End Set
    End Property

    Private pBookId As String = ""
    Public Property BookId As String
        Get
            Return pBookId
        End Get
        Set(value As String)
            pBookId = value
        End Set
    End Property

    Private pChapterId As String = ""
    Public Property ChapterId As String
        Get
            Return pChapterId
        End Get
        Set(value As String)
            pChapterId = value
        End Set
    End Property

    Private pSectionId As String = ""
    Public Property SectionId As String
        Get
            Return pSectionId
        End Get
        Set(value As String)
            pSectionId = value
        End Set
    End Property
    Private pFileId As String = ""
    Public Property FileId As String
        Get
            Return pFileId
        End Get
        Set(value As String)
            pFileId = value
        End Set
    End Property

    Private pFileUrl As String = ""
    Public Property FileUrl As String
        Get
            Return pFileUrl
        End Get
        Set(value As String)
            pFileUrl = value
        End Set
    End Property
    ''' <summary>
    ''' Kept as text but compared as a number in Save, so it must start with digits for the
    ''' comparison to mean anything.
    ''' </summary>
    Private pLastExitPercent As String = ""
    Public Property LastExitPercent As String
        Get
            Return pLastExitPercent
        End Get
        Set(value As String)
            pLastExitPercent = value
        End Set
    End Property

    ''' <summary>
    ''' "0" marks a row not yet sent; GetAsyncProgress selects on that value, and the JSON builder
    ''' sets "1".
    ''' </summary>
    Private pSyncFlag As String = ""
    Public Property SyncFlag As String
        Get
            Return pSyncFlag
        End Get
        Set(value As String)
            pSyncFlag = value
        End Set
    End Property

    Private pSyncTime As String = ""
    Public Property SyncTime As String
        Get
            Return pSyncTime
        End Get
        Set(value As String)
            pSyncTime = value
        End Set
    End Property

    Public Enum IsSyncFlag
        No
        Yes
    End Enum
    ''' <summary>
    ''' Held only in memory; no method here reads it from or writes it to the table.
    ''' </summary>
    Private pIsSync As IsSyncFlag = IsSyncFlag.No
    Public Property IsSync As IsSyncFlag
        Get
            Return pIsSync
        End Get
        Set(value As IsSyncFlag)
            pIsSync = value
        End Set
    End Property

    ''' <summary>
    ''' With an empty Id, GetById returns Nothing without querying, so the insert branch runs.
    ''' </summary>
    Public Sub Save()
        Dim sql As String = ""
        Dim prg = GetById(Me.Id)
        If prg Is Nothing Then
            sql = "INSERT INTO T_READ_PROGRESS(ID,BOOK_ID,CHAPTER_ID,SECTION_ID,FILE_ID,FILE_URL,LAST_EXIT_PERCENT,SYNC_FLAG,SYNC_TIME) VALUES(:id,:bookid,:chapterId,:sectionId,:fileId,:fileUrl,:lastExitPercent,:SyncFlag,:SyncTime)"
        ElseIf Val(Me.LastExitPercent) > Val(prg.LastExitPercent) Then
            ' The update runs only when the new LastExitPercent compares greater than the stored
            ' one as a number. An equal or smaller value leaves sql empty, and nothing is written.
            sql = "UPDATE T_READ_PROGRESS SET ID= :id,BOOK_ID= :bookid,CHAPTER_ID= :chapterId,SECTION_ID= :sectionId,FILE_ID= :fileId,FILE_URL= :fileUrl,LAST_EXIT_PERCENT= :lastExitPercent,SYNC_FLAG= :SyncFlag,SYNC_TIME= :SyncTime WHERE ID= :id "
        End If
        ' Val reads only the leading number. "45.5" against a stored "30" gives 45.5 > 30 and an
        ' update, while text with no leading number counts as 0.
        If Not sql = "" Then
            ' The keys must match the :name placeholders in both statements without the colon. The
            ' same dictionary serves the insert and the update.
            Dim dict = New Dictionary(Of String, Object)
            dict("id") = Me.Id
            dict("bookid") = Me.BookId
            dict("chapterId") = Me.ChapterId
            dict("sectionId") = Me.SectionId
            dict("fileId") = Me.FileId
            dict("fileUrl") = Me.FileUrl
            dict("lastExitPercent") = Me.LastExitPercent
            dict("SyncFlag") = Me.SyncFlag
            dict("SyncTime") = Me.SyncTime
            DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, dict)
        End If
    End Sub

    ''' <summary>
    ''' When no rows are pending this returns Nothing rather than an empty list, so callers must
    ''' check for Nothing before looping.
    ''' </summary>
    Public Shared Function GetAsyncProgress() As IList(Of ReadProgress)
        Dim sql As String = "SELECT * FROM T_READ_PROGRESS WHERE SYNC_FLAG = 0"
        Dim dictList As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim result As IList(Of ReadProgress) = New List(Of ReadProgress)
        dictList = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
        If Not dictList Is Nothing AndAlso dictList.Count > 0 Then
            For index = 0 To dictList.Count - 1
                result.Add(ReadProgress.CreateFromDictionary(dictList(index)))
            Next
            Return result
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Rows are matched on FILE_ID, not ID, so every progress row for that file is removed at once.
    ''' The single value fills the positional ? parameter.
    ''' </summary>
    Public Shared Sub SycnProgressInAsyncStatus(FileId As String)
        Dim sqldel = "DELETE FROM T_READ_PROGRESS WHERE FILE_ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sqldel, {FileId})
    End Sub

    ''' <summary>
    ''' Each property is passed ByRef to TryGetValue and written back after the call, with the
    ''' Object value turned into a String; a numeric SYNC_FLAG of 0 arrives as "0". A missing key
    ''' writes back Nothing, so that property ends up Nothing instead of "".
    ''' </summary>
    Public Shared Function CreateFromDictionary(dict As IDictionary(Of String, Object)) As ReadProgress
        If dict Is Nothing Then Return Nothing
        Dim result = New ReadProgress()
        dict.TryGetValue("ID", result.Id)
        dict.TryGetValue("BOOK_ID", result.BookId)
        dict.TryGetValue("CHAPTER_ID", result.ChapterId)
        dict.TryGetValue("SECTION_ID", result.SectionId)
        dict.TryGetValue("FILE_ID", result.FileId)
        dict.TryGetValue("FILE_URL", result.FileUrl)
        dict.TryGetValue("LAST_EXIT_PERCENT", result.LastExitPercent)
        dict.TryGetValue("SYNC_FLAG", result.SyncFlag)
        dict.TryGetValue("SYNC_TIME", result.SyncTime)
        Return result
    End Function

    '提供单一主键查询
    Public Shared Function GetById(ByVal Id As String) As ReadProgress
        If String.IsNullOrEmpty(Id) Then
            Return Nothing
        End If
        Dim sql As String = "SELECT * FROM T_READ_PROGRESS WHERE ID = ?"
        Dim prgDict As Dictionary(Of String, Object) = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), sql, {Id})
        If Not prgDict Is Nothing Then
            Return CreateFromDictionary(prgDict)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Unlike GetAsyncProgress, this always returns a list, which is empty when the query yields
    ''' nothing.
    ''' </summary>
    Public Shared Function ListClazz() As IList(Of ReadProgress)
        Dim sql = "select * from T_READ_PROGRESS"
        Dim result As List(Of ReadProgress) = New List(Of ReadProgress)
        Dim listDict = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
        If (Not listDict Is Nothing) Then
            For Each dict In listDict
                result.Add(ReadProgress.CreateFromDictionary(dict))
            Next
        End If
        Return result
    End Function

    ''' <summary>
    ''' The keys are those MssvcClient.saveReadProgress sends. ChapterId, SectionId and SyncTime
    ''' are always empty, and a record read from JSON counts as synced. A missing key makes
    ''' ToString fail on Nothing, and the whole parse throws.
    ''' </summary>
    Public Shared Function CreateFromJSONString(jstring As String) As ReadProgress
        Dim json As JObject = JObject.Parse(jstring)
        Dim result = New ReadProgress()
        result.Id = json("id").ToString
        result.BookId = json("book_id").ToString
        result.ChapterId = ""
        result.SectionId = ""
        result.FileId = json("file_id").ToString
        result.FileUrl = json("file_url").ToString
        result.LastExitPercent = json("last_exit_percent").ToString
        result.SyncFlag = CStr(1)
        result.SyncTime = ""
        Return result

    End Function

    ''' <summary>
    ''' An empty array gives Nothing, not an empty list. Each element must be a JSON object, or the
    ''' For Each cast throws. Each one is written back to text and parsed again by
    ''' CreateFromJSONString.
    ''' </summary>
    Public Shared Function CreateFromJSONArrayString(jstring As String) As IList(Of ReadProgress)
        Dim jarray As JArray = JArray.Parse(jstring)
        Dim result As IList(Of ReadProgress) = Nothing
        If Not jarray Is Nothing AndAlso jarray.Count > 0 Then
            result = New List(Of ReadProgress)
            For Each json As JObject In jarray
                result.Add(ReadProgress.CreateFromJSONString(json.ToString()))
            Next
        End If
        Return result
    End Function
End Class
