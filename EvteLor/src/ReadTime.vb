' Records reading sessions, each with an enter and an exit time for a book file, in the
' T_READ_TIME table on the DS_MBP connection through DBM. Save always inserts a new row and
' swallows any error. GetAsyncTime gathers rows whose SYNC_FLAG is 0 for upload, and
' SycnTimeInAsyncStatus removes one row by Id afterwards. The builders turn database rows or
' server JSON into records; JSON records are marked synced. IsSync lives only in memory and is not
' stored by Save.
Imports System.Data.SQLite.SQLiteConnection
Imports System.Data.SQLite
Imports System.Windows.Forms
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Data.SqlClient
Imports System.Net.Http
Imports System.Net.Http.Headers

Public Class ReadTime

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
    ''' Enter and exit times are plain text here and are never parsed or checked against each other.
    ''' </summary>
    Private pEnterTime As String = ""
    Public Property EnterTime As String
        Get
            Return pEnterTime
        End Get
        Set(value As String)
            pEnterTime = value
        End Set
    End Property

    Private pExitTime As String = ""
    Public Property ExitTime As String
        Get
            Return pExitTime
        End Get
        Set(value As String)
            pExitTime = value
        End Set
    End Property
    ''' <summary>
    ''' "0" marks a session not yet sent, which is what GetAsyncTime selects; records built from
    ''' JSON carry "1".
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
    ''' Each call inserts a new row and never updates one. A duplicate ID or any other database
    ''' error falls into the empty Catch, so the caller cannot tell the row was not written.
    ''' </summary>
    Public Sub Save()
        Try
            Dim sql As String = ""
            sql = "INSERT INTO T_READ_TIME(ID,BOOK_ID,CHAPTER_ID,SECTION_ID,FILE_ID,FILE_URL,ENTER_TIME,EXIT_TIME,SYNC_FLAG,SYNC_TIME) VALUES(:id,:bookid,:chapterId,:sectionId,:fileId,:fileUrl,:enterTime,:exitTime,:SyncFlag,:SyncTime)"
            ' The keys must match the :name placeholders in the INSERT without the colon.
            Dim dict = New Dictionary(Of String, Object)
            dict("id") = Me.Id
            dict("bookid") = Me.BookId
            dict("chapterId") = Me.ChapterId
            dict("sectionId") = Me.SectionId
            dict("fileId") = Me.FileId
            dict("fileUrl") = Me.FileUrl
            dict("enterTime") = Me.EnterTime
            dict("exitTime") = Me.ExitTime
            dict("SyncFlag") = Me.SyncFlag
            dict("SyncTime") = Me.SyncTime

            DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, dict)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Each property is passed ByRef to TryGetValue and written back as a String after the call. A
    ''' column missing from the row sets that property to Nothing rather than leaving "".
    ''' </summary>
    Public Shared Function CreateFromDictionary(dict As IDictionary(Of String, Object)) As ReadTime
        If dict Is Nothing Then Return Nothing
        Dim result = New ReadTime()
        dict.TryGetValue("ID", result.Id)
        dict.TryGetValue("BOOK_ID", result.BookId)
        dict.TryGetValue("CHAPTER_ID", result.ChapterId)
        dict.TryGetValue("SECTION_ID", result.SectionId)
        dict.TryGetValue("FILE_ID", result.FileId)
        dict.TryGetValue("FILE_URL", result.FileUrl)
        dict.TryGetValue("ENTER_TIME", result.EnterTime)
        dict.TryGetValue("EXIT_TIME", result.ExitTime)
        dict.TryGetValue("SYNC_FLAG", result.SyncFlag)
        dict.TryGetValue("SYNC_TIME", result.SyncTime)
        Return result
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty list, when no unsent rows exist.
    ''' </summary>
    Public Shared Function GetAsyncTime() As IList(Of ReadTime)
        Dim sql As String = "SELECT * FROM T_READ_TIME WHERE SYNC_FLAG = 0"
        Dim dictList As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim result As IList(Of ReadTime) = New List(Of ReadTime)
        dictList = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
        If Not dictList Is Nothing AndAlso dictList.Count > 0 Then
            For index = 0 To dictList.Count - 1
                result.Add(ReadTime.CreateFromDictionary(dictList(index)))
            Next
            Return result
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Rows are matched on ID, so only the one session row is removed. Progress rows, by contrast,
    ''' are removed by file.
    ''' </summary>
    Public Shared Sub SycnTimeInAsyncStatus(Id As String)
        Dim sqldel = "DELETE FROM T_READ_TIME WHERE ID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sqldel, {Id})
    End Sub

    ''' <summary>
    ''' Always returns a list, which is empty when the query yields nothing.
    ''' </summary>
    Public Shared Function ListClazz() As IList(Of ReadTime)
        Dim sql = "select * from T_READ_TIME"
        Dim result As List(Of ReadTime) = New List(Of ReadTime)
        Dim listDict = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
        If (Not listDict Is Nothing) Then
            For Each dict In listDict
                result.Add(ReadTime.CreateFromDictionary(dict))
            Next
        End If
        Return result
    End Function

    Public Shared Function CreateFromJSONString(jstring As String) As ReadTime
        Dim json As JObject = JObject.Parse(jstring)
        Dim result = New ReadTime()
        ' The keys are those MssvcClient.saveReadTime sends. ChapterId, SectionId and SyncTime are
        ' always empty, a record read from JSON counts as synced, and a missing key throws.
        result.Id = json("id").ToString
        result.BookId = json("book_id").ToString
        result.ChapterId = ""
        result.SectionId = ""
        result.FileId = json("file_id").ToString
        result.FileUrl = json("file_url").ToString
        result.EnterTime = json("enter_time").ToString
        result.ExitTime = json("exit_time").ToString
        result.SyncFlag = CStr(1)
        result.SyncTime = ""
        Return result

    End Function

    ''' <summary>
    ''' An empty array gives Nothing. Every element must be a JSON object, or the For Each cast
    ''' throws. Each one is written back to text and parsed again, so one bad element fails the
    ''' whole call.
    ''' </summary>
    Public Shared Function CreateFromJSONArrayString(jstring As String) As IList(Of ReadTime)
        Dim jarray As JArray = JArray.Parse(jstring)
        Dim result As IList(Of ReadTime) = Nothing
        If Not jarray Is Nothing AndAlso jarray.Count > 0 Then
            result = New List(Of ReadTime)
            For Each json As JObject In jarray
                result.Add(ReadTime.CreateFromJSONString(json.ToString()))
            Next
        End If
        Return result
    End Function
End Class
