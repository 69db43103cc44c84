Imports System.Net
Imports System.Text
Imports System.IO
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

''' <summary>
''' Client of the back-end server at My.Settings.MssvcUrl. Each call POSTs a JSON object to
''' MssvcUrl + "/action" and reads a JSON object back; a failed call gives Nothing (or False).
''' Codes come back in "code": "0" is success.
''' </summary>
Partial Public Class MssvcClient

    ''' <summary>
    ''' Trailing slashes on the setting are removed first, so a base ending in "/api/" joined with
    ''' "/login" gives ".../api/login" with one slash. Service names therefore need to start with
    ''' "/".
    ''' </summary>
    Private Shared Function ServiceUri(ByVal service As String) As String
        Return My.Settings.MssvcUrl.TrimEnd("/"c) + service
    End Function

    ''' <summary>
    ''' Any exception is swallowed and gives Nothing, so callers see Nothing rather than an
    ''' exception. That covers creating the request, writing it, a failure status that GetResponse
    ''' raises as a WebException, and parsing.
    ''' </summary>
    Private Shared Function PostJson(ByVal service As String, ByVal body As JObject) As JObject
        Dim httpWebRequest As HttpWebRequest = Nothing
        Dim httpWebResponse As HttpWebResponse = Nothing
        Try
            httpWebRequest = CType(WebRequest.Create(ServiceUri(service)), HttpWebRequest)
            httpWebRequest.Method = "POST"
            httpWebRequest.Accept = "application/json"
            httpWebRequest.ContentType = "application/json"
            ' ContentLength must be the UTF-8 byte count, not the character count: a 10-character
            ' Chinese note is 30 bytes.
            Dim bytes As Byte() = Encoding.UTF8.GetBytes(body.ToString(Formatting.None))
            httpWebRequest.ContentLength = bytes.Length
            Dim stream As Stream = httpWebRequest.GetRequestStream()
            stream.Write(bytes, 0, bytes.Length)
            stream.Close()
            httpWebResponse = CType(httpWebRequest.GetResponse(), HttpWebResponse)
            ' A success status other than 200, such as 204, also falls through to Nothing.
            If httpWebResponse.StatusCode = HttpStatusCode.OK Then
                Dim streamReader As StreamReader = New StreamReader(httpWebResponse.GetResponseStream, Encoding.UTF8)
                ' JObject.Parse rejects a reply that is a JSON array or a plain value, which
                ' therefore also ends as Nothing.
                Return JObject.Parse(streamReader.ReadToEnd)
            End If
        Catch ex As Exception
        Finally
            ' Finally also runs after the Return inside Try, so the response is closed on every
            ' path that obtained one.
            If httpWebResponse IsNot Nothing Then
                httpWebResponse.Close()
            End If
        End Try
        Return Nothing
    End Function

    ''' <summary>The reply's "code", or Nothing when the call failed.</summary>
    Private Shared Function PostCode(ByVal service As String, ByVal body As JObject) As String
        Dim reply = PostJson(service, body)
        ' Nothing never equals a code string, so callers comparing with "0" treat a failed call as
        ' a failure.
        If reply Is Nothing OrElse reply("code") Is Nothing Then Return Nothing
        Return reply("code").ToString
    End Function

    Private Shared Function CurrentUserId() As String
        ' With nobody logged in the id is "", and requests are still sent with that empty id.
        If GM.currentUser Is Nothing Then Return ""
        Return GM.currentUser.UserId
    End Function

#Region "start-up and account"
    ''' <summary>version_name, version_id, new_version_url, version_description; Nothing on failure.</summary>
    Public Shared Function UpdateVersion() As JObject
        ' The body is an empty object; a reply lacking version_name counts as a failure.
        Dim reply = PostJson("/version", New JObject())
        If reply Is Nothing OrElse reply("version_name") Is Nothing Then Return Nothing
        Return reply
    End Function

    ''' <summary>True when the server offers a version other than this one.</summary>
    Public Shared Function CheckUpgrade() As Boolean
        Dim newversion = UpdateVersion()
        ' There is no ordering in this test: a server version_id of "9" against a local "10" also
        ' returns True.
        Return newversion IsNot Nothing AndAlso newversion("version_id").ToString <> GM.theVersionNumber
    End Function

    ''' <summary>
    ''' Fetches the organization and caches it in T_ORGANIZATION; without the server the cached row
    ''' is returned (Nothing if none).
    ''' </summary>
    Public Shared Function GetOrjSecret() As Organization
        Dim reply = PostJson("/org", New JObject())
        ' The whole reply is the organization, and access_id marks a usable one. It is cached
        ' before returning, so a later call without the server can read it.
        If reply IsNot Nothing AndAlso reply("access_id") IsNot Nothing Then
            Dim org As Organization = Organization.CreateFromJSONString(reply.ToString)
            Organization.SaveOrg(org.ACCESS_SECRET, org.ACCESS_ID, org.OrganizationID)
            Return org
        End If
        Try
            ' A database error in the fallback read is caught and yields Nothing.
            Return New Organization().GetOrgFromDB()
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The user's JSON (for User.CreateFromJSONString), or LoginDialog's error id: "1" unknown
    ''' account, "4" wrong password or code. Nothing when the server cannot be reached.
    ''' </summary>
    Public Shared Function Login(ByVal account As String, ByVal password As String) As String
        ' Both log-in routes share LoginReply, so they return results of the same shapes.
        Return LoginReply(PostJson("/login", New JObject From {{"account", account}, {"password", password}}))
    End Function

    Public Shared Function LoginByPhone(ByVal phone As String, ByVal code As String) As String
        Return LoginReply(PostJson("/login_phone", New JObject From {{"phone", phone}, {"code", code}}))
    End Function

    Private Shared Function LoginReply(ByVal reply As JObject) As String
        ' Code "0" yields the compact user object text. Any other code is returned as is, so
        ' {"code":"4"} gives "4".
        If reply Is Nothing OrElse reply("code") Is Nothing Then Return Nothing
        If reply("code").ToString = "0" Then Return reply("user").ToString(Formatting.None)
        Return reply("code").ToString
    End Function

    ''' <summary>kind "LGN" (log-in) or "BND" (relate). Countdown seconds, or "1101"/"1102"/"1103"/"1104".</summary>
    Public Shared Function GetPhoneMessage(ByVal phone As String, ByVal kind As String) As String
        ' The reply's code field itself carries the countdown seconds or an error code, so
        ' PostCode's value is returned unchanged.
        Return PostCode("/sms", New JObject From {{"phone", phone}, {"type", kind}})
    End Function

    ''' <summary>Relates the phone to the current user: "0", "1101", "1102", "1103" or "1104".</summary>
    Public Shared Function PhoneRelate(ByVal phone As String, ByVal key As String) As String
        Return PostCode("/phone_relate", New JObject From {{"user_id", CurrentUserId()}, {"phone", phone}, {"code", key}})
    End Function

    Public Shared Function OneTimeToken(ByVal user As User) As Task(Of String)
        ' Runs on the thread pool; failure gives "" rather than Nothing.
        Return Task.Run(Function()
                            Dim reply = PostJson("/token", New JObject From {{"user_id", user.UserId}})
                            If reply Is Nothing OrElse reply("token") Is Nothing Then Return ""
                            Return reply("token").ToString
                        End Function)
    End Function

    Public Shared Function logout() As Task(Of Boolean)
        ' The id is read on the calling thread before the task starts, so clearing GM.currentUser
        ' right after calling logout does not change the id sent.
        Dim userId = CurrentUserId()
        Return Task.Run(Function() PostCode("/logout", New JObject From {{"user_id", userId}}) = "0")
    End Function
#End Region

#Region "reading data"
    ''' <summary>On success the file's progress rows are deleted (synced).</summary>
    Public Shared Function saveReadProgress(ByVal progress As ReadProgress, ByVal user As User) As Boolean
        Try
            ' user.UserId is sent here rather than CurrentUserId, so the caller decides whose
            ' progress this is.
            Dim body As New JObject From {{"user_id", user.UserId}, {"id", progress.Id}, {"book_id", progress.BookId},
                {"chapter_id", progress.ChapterId}, {"section_id", progress.SectionId}, {"file_id", progress.FileId},
                {"file_url", progress.FileUrl}, {"last_exit_percent", progress.LastExitPercent}}
            If PostCode("/read_progress", body) = "0" Then
                ' Keyed by FileId, so every local progress row of this file is settled, not just
                ' progress.Id.
                ReadProgress.SycnProgressInAsyncStatus(progress.FileId)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>On success the session row is deleted (synced).</summary>
    Public Shared Function saveReadTime(ByVal time As ReadTime, ByVal user As User) As Boolean
        Try
            Dim body As New JObject From {{"user_id", user.UserId}, {"id", time.Id}, {"book_id", time.BookId},
                {"chapter_id", time.ChapterId}, {"section_id", time.SectionId}, {"file_id", time.FileId},
                {"file_url", time.FileUrl}, {"enter_time", time.EnterTime}, {"exit_time", time.ExitTime}}
            If PostCode("/read_time", body) = "0" Then
                ' Keyed by the session's own Id, unlike saveReadProgress.
                ReadTime.SycnTimeInAsyncStatus(time.Id)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>Keys as UserBehavior.CreateFromJSONString reads them.</summary>
    Private Shared Function BehaviorToJSON(ByVal behavior As UserBehavior) As JObject
        Dim userId = behavior.UserId
        ' An empty or missing user id on the behaviour falls back to the logged-in user.
        If String.IsNullOrEmpty(userId) Then userId = CurrentUserId()
        Return New JObject From {{"user_id", userId}, {"book_id", behavior.BookId}, {"chapter_id", behavior.ChapterId},
            {"section_id", behavior.SectionId}, {"file_id", behavior.FileId}, {"file_url", behavior.FileUrl},
            {"data_type", behavior.DataType}, {"data_content", behavior.DataContent}, {"activity_type", behavior.ActivityType},
            {"activity_title", behavior.ActivityTitle}, {"activity_score", behavior.ActivityScore}, {"progress", behavior.Progress},
            {"duration", behavior.Duration}, {"behavior_type", behavior.BehaviorType}, {"enter_time", behavior.EnterTime},
            {"exit_time", behavior.ExitTime}, {"client_create_time", behavior.CreateTime},
            {"client_last_update_time", behavior.LastUpdateTime}, {"device_code", behavior.DeviceCode}}
    End Function

    ''' <summary>On success the file's behaviour rows get SYNC_FLAG 'Y'.</summary>
    Public Shared Function userBehaviorData(ByVal behavior As UserBehavior) As Boolean
        Try
            If PostCode("/behavior", BehaviorToJSON(behavior)) = "0" Then
                ' The update matches on FILE_ID alone, so all behaviour rows for the file are
                ' flagged, whatever their type, including rows not part of this request. The ? is
                ' a bound parameter.
                DBM.DBUpdateV(DBM.GetConnection("DS_MBP"), "UPDATE T_USER_BEHAVIOR SET SYNC_FLAG = 'Y' WHERE FILE_ID = ?", behavior.FileId)
                Return True
            End If
        Catch ex As Exception
        End Try
        Return False
    End Function

    ''' <summary>The server's copy of the current user's behaviour for this file and type, or Nothing.</summary>
    Public Shared Function userBehaviorDataGetSingle(ByVal fileId As String, ByVal behaviorType As String) As UserBehavior
        Try
            Dim reply = PostJson("/behavior_get", New JObject From {{"user_id", CurrentUserId()}, {"file_id", fileId}, {"behavior_type", behaviorType}})
            ' A reply without a code key throws on ToString and lands in the Catch, giving
            ' Nothing.
            If reply IsNot Nothing AndAlso reply("code").ToString = "0" Then
                Return UserBehavior.CreateFromJSONString(reply("behavior").ToString, False)
            End If
        Catch ex As Exception
        End Try
        Return Nothing
    End Function

    ''' <summary>On success the activity row gets SYNC_FLAG 'Y'.</summary>
    Public Shared Function UploadUserActivity(ByVal jsonContent As String, ByVal activityUuid As String) As Boolean
        ' Nothing here catches exceptions, so any raised by UserActivity.GetById or
        ' SaveUserActivity reach the caller.
        If PostCode("/activity", New JObject From {{"user_id", CurrentUserId()}, {"activity_uuid", activityUuid}, {"json_content", jsonContent}}) = "0" Then
            Dim activity As UserActivity = UserActivity.GetById(activityUuid)
            ' True is returned once the server accepts, even when no local row with this id
            ' exists.
            If activity IsNot Nothing Then
                activity.SyncFlag = "Y"
                activity.SaveUserActivity()
            End If
            Return True
        End If
        Return False
    End Function

    Public Shared Function saveBookVideoRecord(ByVal record As VideoRecord) As Boolean
        ' No local state changes here; the result only reports whether the server answered "0".
        Return PostCode("/video_record", New JObject From {{"user_id", CurrentUserId()}, {"book_id", record.BookId},
            {"chapter_id", record.ChapterId}, {"section_id", record.SectionId}, {"file_id", record.FileId},
            {"media_file_url", record.MediaFileUrl}, {"media_title", record.MediaTitle}, {"watch_to", record.WatchTo},
            {"duration", record.Duration}, {"record_time", record.RecordTime}}) = "0"
    End Function
#End Region



End Class
