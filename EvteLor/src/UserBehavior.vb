''' <summary>
''' Holds one row of the T_USER_BEHAVIOR table in the DS_MBP database and moves it between that
''' table, in-memory objects and JSON. Save writes the object as an insert or an update keyed on
''' FILE_ID, using GetByDataId to decide which. GetAsyncBehavior loads the rows whose SYNC_FLAG is
''' 'N' through CreateFromDictionary. The two JSON builders map snake_case keys onto the same
''' properties and mark the result IsSync "N", SyncFlag "Y", so such rows are not returned by
''' GetAsyncBehavior once saved. A fresh object defaults to SyncFlag "N", IsSync "Y", IsDelete "N"
''' and the current GM.deviceCode.
''' </summary>
Public Class UserBehavior

    Private _UserGenData As String

    ''' <summary>
    ''' Upserts by FILE_ID: when no row has this FileId, or FileId is empty so GetByDataId returns
    ''' Nothing, a new row is inserted; otherwise every row with that FILE_ID gets all 24 columns
    ''' rewritten.
    ''' </summary>
    Public Sub Save()
        ' A null or empty BookId makes Save a silent no-op: nothing is written and no error is
        ' raised.
        If String.IsNullOrEmpty(BookId) Then
            Return
        End If
        Dim existingDict = GetByDataId(FileId)
        Dim sql = ""
        If existingDict Is Nothing OrElse existingDict.Count = 0 Then
            ' Every column is bound by name, and one parameter dictionary serves both statements,
            ' so the placeholder names here, including ActivityTttle and ReservedType, must match
            ' the keys filled below exactly.
            sql = "INSERT INTO T_USER_BEHAVIOR" _
                + "(USER_ID,BOOK_ID,CHAPTER_ID,SECTION_ID,FILE_ID,DEVICE_CODE,DATA_TYPE,DATA_CONTENT,ACTIVITY_TYPE,ACTIVITY_TITLE,ACTIVITY_SCORE,IS_SYNC,IS_DELETE,SYNC_FLAG,PROGRESS,DURATION,BEHAVIOR_TYPE,ENTER_TIME,EXIT_TIME,CREATE_TIME,LAST_UPDATE_TIME,FILE_URL,RESERVED_FLAG,RESERVED_TYPE)" _
                + "VALUES(" _
                + ":userId, " _
                + ":bookId, " _
                + ":chapterId, " _
                + ":sectionId, " _
                + ":fileId, " _
                + ":deviceCode, " _
                + ":dataType, " _
                + ":dataContent, " _
                + ":ActivityType, " _
                + ":ActivityTttle, " _
                + ":ActivityScore, " _
                + ":isSync, " _
                + ":isDelete, " _
                + ":syncFlag, " _
                + ":progress, " _
                + ":duration, " _
                + ":behaviorType, " _
                + ":enterTime, " _
                + ":exitTime, " _
                + ":createTime, " _
                + ":lastUpdateTime, " _
                + ":fileUrl, " _
                + ":reservedFlag," _
                + ":ReservedType" _
                + ")"
        Else
            ' The UPDATE rewrites every column but filters on FILE_ID, so FileId acts as the row
            ' identity and cannot be changed through Save.
            sql = "UPDATE" + _
              " T_USER_BEHAVIOR" + _
              " SET" + _
              " USER_ID = :userId," + _
              " BOOK_ID = :bookId," + _
              " CHAPTER_ID = :chapterId," + _
              " SECTION_ID = :sectionId," + _
              " FILE_ID = :fileId," + _
              "DEVICE_CODE = :deviceCode ," + _
              " DATA_TYPE = :dataType," + _
              " DATA_CONTENT = :dataContent," + _
              " ACTIVITY_TYPE = :ActivityType," + _
              "ACTIVITY_TITLE = :ActivityTttle," + _
              "ACTIVITY_SCORE = :ActivityScore," + _
              " IS_SYNC = :isSync," + _
              " IS_DELETE = :isDelete," + _
              " SYNC_FLAG = :syncFlag," + _
              " PROGRESS = :progress ," + _
              " DURATION = :duration," + _
              "BEHAVIOR_TYPE = :behaviorType," + _
              " ENTER_TIME = :enterTime," + _
              " EXIT_TIME = :exitTime ," + _
              " CREATE_TIME = :createTime," + _
             " LAST_UPDATE_TIME = :lastUpdateTime," + _
             "FILE_URL = :fileUrl," + _
             " RESERVED_FLAG = :reservedFlag," + _
             " RESERVED_TYPE = :ReservedType" + _
              " WHERE" + _
              " FILE_ID = :fileId"
            ' The object's CreateTime is replaced by the first matching row's CREATE_TIME before
            ' binding. An update therefore keeps the stored creation time whatever the caller or
            ' JSON supplied, and the object itself is changed as a side effect.
            CreateTime = existingDict(0).Item("CREATE_TIME").ToString()
        End If

        Dim parameters = New Dictionary(Of String, Object)

        parameters("userId") = UserId
        parameters("bookId") = BookId
        parameters("chapterId") = ChapterId
        parameters("sectionId") = SectionId
        parameters("fileId") = FileId
        parameters("deviceCode") = DeviceCode
        parameters("dataType") = DataType
        parameters("dataContent") = DataContent
        parameters("ActivityType") = ActivityType
        parameters("ActivityTttle") = ActivityTitle
        parameters("ActivityScore") = ActivityScore
        parameters("isSync") = IsSync
        parameters("isDelete") = IsDelete
        parameters("syncFlag") = SyncFlag
        parameters("progress") = Progress
        parameters("duration") = Duration
        parameters("behaviorType") = BehaviorType
        parameters("enterTime") = EnterTime
        parameters("exitTime") = ExitTime
        parameters("createTime") = CreateTime
        parameters("lastUpdateTime") = LastUpdateTime
        parameters("fileUrl") = FileUrl
        parameters("reservedFlag") = ReservedFlag
        parameters("ReservedType") = ReservedType

        ' Both statements use the same DS_MBP connection as the reads in GetByDataId and
        ' GetAsyncBehavior.
        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, parameters)

    End Sub

    ''' <summary>
    ''' Returns every row whose FILE_ID equals fileID as column-name dictionaries. A null or empty
    ''' id gives Nothing; otherwise the result is whatever DBM.DBQuery returns, and Save treats
    ''' Nothing and an empty list alike.
    ''' </summary>
    Public Shared Function GetByDataId(fileID As String) As IList(Of IDictionary(Of String, Object))
        If String.IsNullOrEmpty(fileID) Then
            Return Nothing
        End If
        Dim sql As String = "SELECT * FROM T_USER_BEHAVIOR WHERE FILE_ID = :fileId"


        Dim parameters As IDictionary(Of String, Object) = New Dictionary(Of String, Object)
        parameters("fileId") = fileID
        Dim behaviorDict = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, parameters)
        If behaviorDict IsNot Nothing Then
            Return behaviorDict
        End If

        Return Nothing
    End Function

    ''' <summary>
    ''' Returns Nothing, not an empty list, when the query yields no rows, so callers must test for
    ''' Nothing before iterating.
    ''' </summary>
    Public Shared Function GetAsyncBehavior() As IList(Of UserBehavior)
        Dim sql As String = "SELECT * FROM T_USER_BEHAVIOR WHERE SYNC_FLAG = 'N'"
        Dim behaviorDict As IList(Of IDictionary(Of String, Object)) = Nothing
        Dim results = New List(Of UserBehavior)
        behaviorDict = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
        If behaviorDict IsNot Nothing AndAlso behaviorDict.Count > 0 Then
            For i = 0 To behaviorDict.Count - 1
                results.Add(CreateFromDictionary(behaviorDict(i)))
            Next
            Return results
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Each property is passed ByRef, so VB copies TryGetValue's result back through the setter. A
    ''' missing column therefore sets string properties to Nothing instead of their "" default and
    ''' Integer ones to 0. DEVICE_CODE is not kept, because the DeviceCode setter stores
    ''' GM.deviceCode.
    ''' </summary>
    Public Shared Function CreateFromDictionary(ByVal dict As IDictionary(Of String, Object)) As UserBehavior
        If dict Is Nothing Then
            Return Nothing
        End If
        Dim behavior = New UserBehavior()

        dict.TryGetValue("USER_ID", behavior.UserId)
        dict.TryGetValue("BOOK_ID", behavior.BookId)
        dict.TryGetValue("CHAPTER_ID", behavior.ChapterId)
        dict.TryGetValue("SECTION_ID", behavior.SectionId)
        dict.TryGetValue("FILE_ID", behavior.FileId)

        dict.TryGetValue("DEVICE_CODE", behavior.DeviceCode)
        dict.TryGetValue("DATA_TYPE", behavior.DataType)
        dict.TryGetValue("DATA_CONTENT", behavior.DataContent)
        dict.TryGetValue("ACTIVITY_TYPE", behavior.ActivityType)
        dict.TryGetValue("ACTIVITY_TITLE", behavior.ActivityTitle)
        dict.TryGetValue("ACTIVITY_SCORE", behavior.ActivityScore)
        dict.TryGetValue("IS_SYNC", behavior.IsSync)
        dict.TryGetValue("IS_DELETE", behavior.IsDelete)
        dict.TryGetValue("SYNC_FLAG", behavior.SyncFlag)

        dict.TryGetValue("PROGRESS", behavior.Progress)
        dict.TryGetValue("DURATION", behavior.Duration)
        dict.TryGetValue("BEHAVIOR_TYPE", behavior.BehaviorType)
        dict.TryGetValue("ENTER_TIME", behavior.EnterTime)
        dict.TryGetValue("EXIT_TIME", behavior.ExitTime)
        dict.TryGetValue("CREATE_TIME", behavior.CreateTime)
        dict.TryGetValue("LAST_UPDATE_TIME", behavior.LastUpdateTime)
        dict.TryGetValue("FILE_URL", behavior.FileUrl)

        dict.TryGetValue("RESERVED_FLAG", behavior.ReservedFlag)
        dict.TryGetValue("RESERVED_TYPE", behavior.ReservedType)
        Return behavior
    End Function

    ''' <summary>
    ''' Every listed key must be present: the JObject indexer gives Nothing for a missing key, and
    ''' ToString then throws. client_create_time and client_last_update_time feed CreateTime and
    ''' LastUpdateTime.
    ''' </summary>
    Public Shared Function CreateFromJSONString(ByVal jstring As String, ByVal isSave As Boolean) As UserBehavior
        Dim jobject As Newtonsoft.Json.Linq.JObject
        jobject = Newtonsoft.Json.Linq.JObject.Parse(jstring)

        Dim behavior = New UserBehavior()

        behavior.BookId = jobject("book_id").ToString()
        behavior.ChapterId = jobject("chapter_id").ToString()
        behavior.SectionId = jobject("section_id").ToString()
        behavior.FileId = jobject("file_id").ToString()
        behavior.DataContent = jobject("data_content").ToString()
        behavior.DataType = jobject("data_type").ToString()
        ' Sync markers for data arriving as JSON: SyncFlag "Y" keeps the row out of
        ' GetAsyncBehavior's 'N' query. ActivityScore, FileUrl and the reserved fields keep their
        ' defaults.
        behavior.IsSync = "N"
        behavior.SyncFlag = "Y"
        behavior.LastUpdateTime = jobject("client_last_update_time").ToString()
        behavior.UserId = jobject("user_id").ToString()
        behavior.ActivityType = jobject("activity_type").ToString()
        behavior.ActivityTitle = jobject("activity_title").ToString()
        behavior.Progress = jobject("progress").ToString()
        behavior.Duration = jobject("duration").ToString()
        behavior.BehaviorType = jobject("behavior_type").ToString()
        behavior.CreateTime = jobject("client_create_time").ToString()
        behavior.EnterTime = jobject("enter_time").ToString()
        behavior.ExitTime = jobject("exit_time").ToString()
        ' With isSave the object is written via Save and Nothing is returned, so the caller gets
        ' no object back; Save still skips it when book_id is empty.
        If isSave Then
            behavior.Save()
            Return Nothing
        Else
            Return behavior
        End If

    End Function

    ''' <summary>
    ''' Uses the same key mapping and sync markers as CreateFromJSONString for one array element.
    ''' The token's text is reparsed as a JObject, so it must be an object, and the result is never
    ''' saved.
    ''' </summary>
    Public Shared Function CreateFromJSONArrayString(ByVal jstring As Newtonsoft.Json.Linq.JToken) As UserBehavior
        Dim jobject As Newtonsoft.Json.Linq.JObject
        jobject = Newtonsoft.Json.Linq.JObject.Parse(jstring.ToString())
        Dim behavior As UserBehavior = Nothing
        If jstring IsNot Nothing Then

            behavior = New UserBehavior()
            behavior.BookId = jobject("book_id").ToString()
            behavior.ChapterId = jobject("chapter_id").ToString()
            behavior.SectionId = jobject("section_id").ToString()
            behavior.FileId = jobject("file_id").ToString()
            behavior.DataContent = jobject("data_content").ToString()
            behavior.DataType = jobject("data_type").ToString()
            behavior.IsSync = "N"
            behavior.SyncFlag = "Y"
            behavior.LastUpdateTime = jobject("client_last_update_time").ToString()
            behavior.UserId = jobject("user_id").ToString()
            behavior.ActivityType = jobject("activity_type").ToString()
            behavior.ActivityTitle = jobject("activity_title").ToString()
            behavior.Progress = jobject("progress").ToString()
            behavior.Duration = jobject("duration").ToString()
            behavior.BehaviorType = jobject("behavior_type").ToString()
            behavior.CreateTime = jobject("client_create_time").ToString()
            behavior.EnterTime = jobject("enter_time").ToString()
            behavior.ExitTime = jobject("exit_time").ToString()
        End If

        Return behavior
    End Function

    ''' <summary>
    ''' Save, CreateFromDictionary and the JSON builders neither read nor write this value, so it is
    ''' not persisted.
    ''' </summary>
    Public Property UserGenData() As String
        Get
            Return _UserGenData
        End Get
        Set(value As String)
            _UserGenData = value
        End Set
    End Property

    Public Property UserId() As String
        Get
            Return pUserId
        End Get
        Set(value As String)
            pUserId = value
        End Set
    End Property

    Private pUserId As String = ""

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

    ''' <summary>
    ''' The setter discards value and stores GM.deviceCode, so DeviceCode holds this machine's code
    ''' whatever was assigned or loaded.
    ''' </summary>
    Public Property DeviceCode() As String
        Get
            Return pDeviceCode
        End Get
        Set(value As String)
            pDeviceCode = GM.deviceCode
        End Set
    End Property

    Private pDeviceCode As String = GM.deviceCode

    Public Property DataType() As String
        Get
            Return pDataType
        End Get
        Set(value As String)
            pDataType = value
        End Set
    End Property

    Private pDataType As String = ""

    Public Property DataContent() As String
        Get
            Return pDataContent
        End Get
        Set(value As String)
            pDataContent = value
        End Set
    End Property

    Private pDataContent As String = ""

    Public Property ActivityType() As String
        Get
            Return pActivityType
        End Get
        Set(value As String)
            pActivityType = value
        End Set
    End Property

    Private pActivityType As String = ""

    Public Property ActivityTitle() As String
        Get
            Return pActivityTitle
        End Get
        Set(value As String)
            pActivityTitle = value
        End Set
    End Property

    Private pActivityTitle As String = ""

    ''' <summary>
    ''' Filled only from the ACTIVITY_SCORE column or by the caller; the JSON builders leave it at
    ''' 0.
    ''' </summary>
    Public Property ActivityScore() As Integer
        Get
            Return pActivityScore
        End Get
        Set(value As Integer)
            pActivityScore = value
        End Set
    End Property

    Private pActivityScore As Integer

    Public Property IsSync() As String
        Get
            Return pIsSync
        End Get
        Set(value As String)
            pIsSync = value
        End Set
    End Property

    ''' <summary>
    ''' New objects start with IsSync "Y" and SyncFlag "N", so GetAsyncBehavior picks them up once
    ''' saved; JSON-built ones get the reverse.
    ''' </summary>
    Private pIsSync As String = "Y"

    Public Property IsDelete() As String
        Get
            Return pIsDelete
        End Get
        Set(value As String)
            pIsDelete = value
        End Set
    End Property

    Private pIsDelete As String = "N"
    Public Property SyncFlag() As String
        Get
            Return pSyncFlag
        End Get
        Set(value As String)
            pSyncFlag = value
        End Set
    End Property

    Private pSyncFlag As String = "N"

    ''' <summary>
    ''' Integer-typed, so a JSON "progress" of "35" converts to 35, while a non-numeric string
    ''' throws inside the JSON builders.
    ''' </summary>
    Public Property Progress() As Integer
        Get
            Return pProgress
        End Get
        Set(value As Integer)
            pProgress = value
        End Set
    End Property

    Private pProgress As Integer


    Public Property Duration() As Integer
        Get
            Return pDuration
        End Get
        Set(value As Integer)
            pDuration = value
        End Set
    End Property

    Private pDuration As Integer

    Public Property BehaviorType() As String
        Get
            Return pBehaviorType
        End Get
        Set(value As String)
            pBehaviorType = value
        End Set
    End Property

    Private pBehaviorType As String = ""


    Public Property EnterTime() As String
        Get
            Return pEnterTime
        End Get
        Set(value As String)
            pEnterTime = value
        End Set
    End Property

    Private pEnterTime As String = ""


    Public Property ExitTime() As String
        Get
            Return pExitTime
        End Get
        Set(value As String)
            pExitTime = value
        End Set
    End Property

    Private pExitTime As String = ""

    ''' <summary>
    ''' On update Save replaces this with the stored CREATE_TIME, so a caller's value only takes
    ''' effect on insert.
    ''' </summary>
    Public Property CreateTime() As String
        Get
            Return pCreateTime
        End Get
        Set(value As String)
            pCreateTime = value
        End Set
    End Property

    Private pCreateTime As String = ""


    Public Property LastUpdateTime() As String
        Get
            Return pLastUpdateTime
        End Get
        Set(value As String)
            pLastUpdateTime = value
        End Set
    End Property

    Private pLastUpdateTime As String = ""
    ''' <summary>
    ''' Neither JSON builder sets this; only CreateFromDictionary or the caller fills it.
    ''' </summary>
    Public Property FileUrl() As String
        Get
            Return pFileUrl
        End Get
        Set(value As String)
            pFileUrl = value
        End Set
    End Property

    Private pFileUrl As String = ""

    Public Property ReservedFlag() As String
        Get
            Return pReservedFlag
        End Get
        Set(value As String)
            pReservedFlag = value
        End Set
    End Property

    Private pReservedFlag As String = ""


    Public Property ReservedType() As String
        Get
            Return pReservedType
        End Get
        Set(value As String)
            pReservedType = value
        End Set
    End Property

    Private pReservedType As String = ""

End Class
