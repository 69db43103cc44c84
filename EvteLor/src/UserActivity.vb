''' <summary>
''' Stores activity records as JSON text in T_ACTIVITY of the "DS_MBP" connection, keyed by
''' ACTIVITY_UUID and carrying a SYNC_FLAG. SaveUserActivity does nothing for an empty UUID;
''' otherwise it calls GetById and inserts when no row exists, or updates JSON_CONTENT and SYNC_FLAG
''' when one does. GetAllList returns raw row dictionaries whose SYNC_FLAG is 'N', and
''' CreateFromDictionary turns a row into an instance, leaving Nothing for any missing column.
''' LastUpdateTime and BeginTime are neither saved nor loaded here. DeleteById removes the row
''' outright and ignores an empty UUID.
''' </summary>
Public Class UserActivity

    Private pActivityUuid As String = ""
    ''' <summary>
    ''' 活动UUID
    ''' </summary>
    Public Property ActivityUuid() As String
        Get
            Return pActivityUuid
        End Get
        Set(ByVal value As String)
            pActivityUuid = value
        End Set
    End Property

    Private pJsonContent As String = ""
    ''' <summary>
    ''' 活动的JSON内容
    ''' </summary>
    Public Property JsonContent() As String
        Get
            Return pJsonContent
        End Get
        Set(ByVal value As String)
            pJsonContent = value
        End Set
    End Property

    Private pSyncFlag As String = ""
    ''' <summary>
    ''' 同步标记Y/N
    ''' </summary>
    Public Property SyncFlag() As String
        Get
            Return pSyncFlag
        End Get
        Set(ByVal value As String)
            pSyncFlag = value
        End Set
    End Property

    Private pLastUpdateTime As String = ""
    Public Property LastUpdateTime() As String
        Get
            Return pLastUpdateTime
        End Get
        Set(ByVal value As String)
            pLastUpdateTime = value
        End Set
    End Property

    Private pBeginTime As String = ""
    Public Property BeginTime() As String
        Get
            Return pBeginTime
        End Get
        Set(ByVal value As String)
            pBeginTime = value
        End Set
    End Property

    Public Sub SaveUserActivity()
        If String.IsNullOrEmpty(Me.ActivityUuid) Then
            Return
        End If

        Dim SQL As String = ""
        Dim Paras As Dictionary(Of String, Object)
        Dim ac As UserActivity

        SQL = ""
        ac = GetById(Me.ActivityUuid)
        If ac Is Nothing Then
            SQL = "INSERT INTO T_ACTIVITY(ACTIVITY_UUID, JSON_CONTENT, SYNC_FLAG" + _
            ")  VALUES (:activityUuid, :jsonContent, :syncFlag" + _
            ")"
        Else
            SQL = "UPDATE T_ACTIVITY SET ACTIVITY_UUID = :activityUuid," + _
            "JSON_CONTENT= :jsonContent,SYNC_FLAG=:syncFlag " + _
            " WHERE ACTIVITY_UUID = :activityUuid"
        End If


        Paras = New Dictionary(Of String, Object)
        Paras("activityUuid") = Me.ActivityUuid
        Paras("jsonContent") = Me.JsonContent
        Paras("syncFlag") = Me.SyncFlag

        DBM.DBUpdate(DBM.GetConnection("DS_MBP"), SQL, Paras)

    End Sub

    Public Shared Function GetById(ByVal activityUuid As String) As UserActivity

        If String.IsNullOrEmpty(activityUuid) Then
            Return Nothing
        End If

        Dim SQL As String = ""
        Dim result As Dictionary(Of String, Object)

        SQL = "SELECT * FROM T_ACTIVITY WHERE ACTIVITY_UUID = ?"
        result = DBM.DBQueryVForOneRow(DBM.GetConnection("DS_MBP"), SQL, activityUuid)

        If result IsNot Nothing Then
            Return CreateFromDictionary(result)
        End If

        Return Nothing
    End Function


    Public Shared Function GetAllList() As IList(Of IDictionary(Of String, Object))

        Dim socialsList As IList(Of IDictionary(Of String, Object))
        Dim SQL As String = ""
        SQL = "SELECT * FROM T_ACTIVITY WHERE SYNC_FLAG ='N'"
        socialsList = DBM.DBQuery(DBM.GetConnection("DS_MBP"), SQL, Nothing)
        Return socialsList

    End Function

    Public Shared Function CreateFromDictionary(ByVal dict As IDictionary(Of String, Object)) As UserActivity
        Dim result As UserActivity = Nothing

        If dict Is Nothing Then
            Return result
        End If

        result = New UserActivity
        dict.TryGetValue("ACTIVITY_UUID", result.ActivityUuid)
        dict.TryGetValue("JSON_CONTENT", result.JsonContent)
        dict.TryGetValue("SYNC_FLAG", result.SyncFlag)

        Return result
    End Function

    Public Shared Sub DeleteById(ByVal uuid As String)
        If String.IsNullOrEmpty(uuid) Then
            Return
        End If

        Dim sql As String = "DELETE FROM T_ACTIVITY WHERE ACTIVITY_UUID = ?"
        DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), sql, uuid)
    End Sub

End Class
