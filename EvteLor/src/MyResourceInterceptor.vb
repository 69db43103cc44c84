Imports Awesomium.Core
Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' Answers Awesomium page requests inside the application. Navigations either go to actions
''' registered by key or go to the read form's audio and image handlers. POSTs whose URL ends in
''' .json or .action read or write local tables, send mail, or sync user behavior, and get an
''' in-memory JSON reply. Requests that match no branch get Nothing back from OnRequest.
''' </summary>
Public Class MyResourceInterceptor
    Implements IResourceInterceptor
    ''' <summary>
    ''' Signature of a navigation action; the action receives the full URL string of the intercepted
    ''' navigation.
    ''' </summary>
    Public Delegate Sub MIBActionDelegate(ByVal urlstring As String)
    Public Delegate Sub MIBDelegate()
    ''' <summary>
    ''' Maps a URL path segment, such as "play/", to the action run for it; keys are unique because
    ''' Dictionary.Add refuses duplicates.
    ''' </summary>
    Dim MIBActionsMap As Dictionary(Of String, MIBActionDelegate) = New Dictionary(Of String, MIBActionDelegate)()
    ''' <summary>
    ''' Registering a key that is already present throws ArgumentException from Dictionary.Add. The
    ''' delegate is only read, never reassigned, despite ByRef.
    ''' </summary>
    Public Sub AddActionDelegate(ByVal actionKey As String, ByRef theDelegate As MIBActionDelegate)
        MIBActionsMap.Add(actionKey, theDelegate)
    End Sub
    ''' <summary>
    ''' Returns True when the navigation was dispatched here and False when no registered action
    ''' matches its path. Every dispatch goes through Control.Invoke, so the handler runs on the
    ''' read form's UI thread while this call waits.
    ''' </summary>
    Public Function OnFilterNavigation(request As NavigationRequest) As Boolean Implements IResourceInterceptor.OnFilterNavigation
        'For navigating host in MIB
        Dim segments As String() = request.Url.Segments
        If segments Is Nothing Or segments.Length < 2 Then
            If request.Url.ToString().Contains("&type=audio&title=") Then

                Dim uri As New Uri(request.Url.ToString())
                Dim parameters As Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uri.Query)
                ' The handler receives the whole URL rather than parsed parameters, so it must
                ' read the query itself.
                GM.theReadForm.Invoke(GM.theReadForm.MIBActionNoteAudioDelegate, request.Url.ToString())
            ElseIf request.Url.ToString().Contains("&uuids=") Then
                Dim uri As New Uri(request.Url.ToString())
                Dim parameters As Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uri.Query)
                GM.theReadForm.Invoke(GM.theReadForm.MIBActionNoteImageDelegate, request.Url.ToString())
            End If

            ' Root-level URLs are reported handled even when neither query marker matched.
            Return True
        End If
        Dim actionKey As String = segments(1)
        Dim newActionDelegate As MIBActionDelegate
        If MIBActionsMap.ContainsKey(actionKey) Then
            newActionDelegate = MIBActionsMap(actionKey)
            GM.theReadForm.Invoke(newActionDelegate, request.Url.ToString())
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Dispatches on method and URL suffix. Each branch parses the first upload element as a
    ''' URL-encoded form body. A branch either returns a built JSON response or falls through to
    ''' Nothing at the end.
    ''' </summary>
    Public Function OnRequest(request As ResourceRequest) As ResourceResponse Implements IResourceInterceptor.OnRequest
        If request.Method = "POST" And request.Url.ToString().EndsWith(".json") Then
            If request.Url.ToString().EndsWith("/saveUserGenData.json") Then
                '添加或更新
                If request.Count > 0 Then
                    ' Only the first upload element is read; its text is key=value pairs joined by
                    ' &.
                    Dim uploadElement As UploadElement = request.GetUploadElements(0)
                    Dim param As Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uploadElement.Bytes)
                    Dim sql As String = ""
                    ' Insert-or-update: the lookup matches contentId alone, so any existing row
                    ' for that content is overwritten whatever its user.
                    Dim dic As IList(Of IDictionary(Of String, Object)) = GetByDataId(param("contentId"))
                    If dic Is Nothing OrElse dic.Count = 0 Then
                        sql = "INSERT INTO T_USER_GEN_DATA(CONTENT_UUID,USER_UUID,BOOK_UUID,CHAPTER_UUID,SECTION_UUID,FILE_UUID,FILE_URL,USER_GEN_DATA,IS_SYNC,SYNC_FLAG,DATA_TYPE,CREATE_TIME,LAST_UPDATE_TIME) VALUES('{0}','{1}','{2}','{3}','{4}','{5}','{6}','{7}','{8}','{9}','{10}','{11}','{12}')"
                        ' New rows start with IS_SYNC and SYNC_FLAG "N" and DATA_TYPE "json".
                        ' CREATE_TIME and LAST_UPDATE_TIME both hold the current time as
                        ' yyyy-MM-dd HH:mm:ss.
                        sql = String.Format(sql, SqlText(param("contentId")), SqlText(param("userId")), SqlText(param("bookId")), SqlText(param("chapterId")), SqlText(param("sectionId")), SqlText(param("fileId")), SqlText(param("fileUrl")), SqlText(param("userGenData")), "N", "N", "json", DateTime.Parse(DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss"), DateTime.Parse(DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss"))
                    Else
                        ' The update keeps the stored IS_SYNC, SYNC_FLAG, DATA_TYPE and
                        ' CREATE_TIME and refreshes only LAST_UPDATE_TIME among the timestamps.
                        sql = "UPDATE T_USER_GEN_DATA SET CONTENT_UUID='{0}',USER_UUID='{1}',BOOK_UUID='{2}',CHAPTER_UUID='{3}',SECTION_UUID='{4}',FILE_UUID='{5}',FILE_URL='{6}',USER_GEN_DATA='{7}',LAST_UPDATE_TIME='{8}' WHERE CONTENT_UUID ='{9}'"
                        sql = String.Format(sql, SqlText(param("contentId")), SqlText(param("userId")), SqlText(param("bookId")), SqlText(param("chapterId")), SqlText(param("sectionId")), SqlText(param("fileId")), SqlText(param("fileUrl")), SqlText(param("userGenData")), DateTime.Parse(DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss"), SqlText(param("contentId")))
                    End If
                    DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
                End If
                ' The page gets resultCode 0 here even when the body was empty and nothing was
                ' written.
                Return allotResponse()
            ElseIf request.Url.ToString().EndsWith("/sendMail.json") Then
                If request.Count > 0 Then
                    Dim uploadElement As UploadElement = request.GetUploadElements(0)
                    Dim param As Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uploadElement.Bytes)
                    Dim regKey As Microsoft.Win32.RegistryKey
                    ' Reads the registered mailto open command from HKEY_CLASSES_ROOT without
                    ' write access. If the key is absent, no mail is attempted but success is
                    ' still returned.
                    regKey = Microsoft.Win32.Registry.ClassesRoot.OpenSubKey("mailto\shell\open\command", False)

                    If Not regKey Is Nothing Then
                        ' GetValue(Nothing) reads the key's default value; lowercasing it makes
                        ' the ".exe" test case-insensitive.
                        Dim appPath As String = regKey.GetValue(Nothing).ToString.ToLower
                        regKey.Close()
                        ' A command without ".exe" counts as no mail client, and the Else branch
                        ' offers the HTML through the clipboard instead.
                        If appPath.Contains(".exe") Then
                            '创建一个临时的邮件内容文件
                            Dim filePath = IO.Path.Combine(GM.dataPath, "temp", "Mail.html")
                            Dim strContent As String = "<!DOCTYPE html> <head> <meta content=""text/html; charset=utf-8"" http-equiv=""content-type"" /> </head> <body>" & param("contentHTML") & "</body>"
                            IO.File.WriteAllText(filePath, strContent, System.Text.Encoding.UTF8)

                            With New SendFileTo.MAPI
                                .AddAttachment(filePath)
                                Try
                                    ' Extra attachments come as attachCount plus attachFileId0,
                                    ' attachFileId1 and so on. The loop runs from 0 to attachCount
                                    ' inclusive and skips ids that are absent. With attachCount=2
                                    ' it checks attachFileId0 through attachFileId2.
                                    Dim attachCount = param("attachCount")
                                    If attachCount <> Nothing Then
                                        Dim bookId = param("bookId")
                                        For i = 0 To Convert.ToInt32(attachCount)
                                            Dim fileId = param("attachFileId" & i.ToString)
                                            If fileId <> Nothing Then
                                                Dim audioFilePath As String = IO.Path.Combine(GM.userDataPath, bookId, "audiofile", "AUDIO", fileId & ".mp4")
                                                ' An id such as "..\..\x" resolves outside the user
                                                ' data folder and is dropped, as is any path that
                                                ' does not exist.
                                                If IsInsideFolder(GM.userDataPath, audioFilePath) AndAlso IO.File.Exists(audioFilePath) Then
                                                    .AddAttachment(audioFilePath)
                                                End If
                                            End If
                                        Next
                                    End If
                                Catch ex As Exception

                                End Try

                                Dim content As String = "请见附件"
                                .SendMailPopup(param("subject"), content)
                            End With

                            Dim sql As String = ""
                            ' Same insert-or-update by contentId for the send log; LAST_SEND_TIME
                            ' records this send.
                            Dim dic As IList(Of IDictionary(Of String, Object)) = GetByMailId(param("contentId"))
                            If dic Is Nothing OrElse dic.Count = 0 Then
                                sql = "INSERT INTO T_USER_SEND_MAIL(USER_UUID,BOOK_UUID,CHAPTER_UUID,SECTION_UUID,FILE_UUID,CONTENT_UUID,LAST_SEND_TIME) VALUES('{0}','{1}','{2}','{3}','{4}','{5}','{6}')"
                                sql = String.Format(sql, SqlText(param("userId")), SqlText(param("bookId")), SqlText(param("chapterId")), SqlText(param("sectionId")), SqlText(param("fileId")), SqlText(param("contentId")), DateTime.Parse(DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss"))
                            Else
                                sql = "UPDATE T_USER_SEND_MAIL SET USER_UUID='{0}',BOOK_UUID='{1}',CHAPTER_UUID='{2}',SECTION_UUID='{3}',FILE_UUID='{4}',CONTENT_UUID='{5}',LAST_SEND_TIME='{6}' WHERE CONTENT_UUID ='{7}'"
                                sql = String.Format(sql, SqlText(param("userId")), SqlText(param("bookId")), SqlText(param("chapterId")), SqlText(param("sectionId")), SqlText(param("fileId")), SqlText(param("contentId")), DateTime.Parse(DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss"), SqlText(param("contentId")))
                            End If
                            DBM.DBUpdate(DBM.GetConnection("DS_MBP"), sql, Nothing)
                        Else
                            ' Fallback path: the HTML goes to the clipboard in CF_HTML format,
                            ' then a modal dialog is shown.
                            CopyHtmlToClipBoard(param("contentHTML"))
                            Dim form As New NoMailClientDialog()
                            form.ShowDialog()
                        End If
                    End If
                    ' This return sits inside the Count check, so an empty body falls through to
                    ' Nothing at the end.
                    Return allotResponse()
                End If
            ElseIf request.Url.ToString().EndsWith("/loadUserGenData.json") Then
                '读取
                If request.Count > 0 Then
                    Dim uploadElement As UploadElement = request.GetUploadElements(0)
                    Dim param As Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uploadElement.Bytes)
                    Dim sql As String = ""
                    ' Loading matches contentId and userId together, while saving matches
                    ' contentId only.
                    Dim dic As IList(Of IDictionary(Of String, Object)) = GetLoadDataId(param("contentId"), param("userId"))
                    If dic IsNot Nothing AndAlso dic.Count > 0 Then
                        ' Only the first matching row is returned as the JSON body.
                        Dim strData As String = dic(0)("USER_GEN_DATA")
                        Dim byteData As Byte() = Encoding.UTF8.GetBytes(strData)
                        ' ResourceResponse.Create takes a pointer and a byte length, so the UTF-8
                        ' bytes are staged in unmanaged memory. That memory is freed as soon as
                        ' Create returns.
                        Dim ptr As IntPtr = Marshal.AllocHGlobal(byteData.Length)
                        Marshal.Copy(byteData, 0, ptr, byteData.Length)
                        Dim response As ResourceResponse = ResourceResponse.Create(CType(byteData.Length, UInteger), ptr, "application/json")
                        Marshal.FreeHGlobal(ptr)
                        Return response
                    End If
                End If
            ElseIf request.Url.ToString().EndsWith("/listAudioRecords.json") Then
                Dim resInfo As String = ""
                ' Any exception here leaves resInfo empty and the request falls through to
                ' Nothing. Examples are a body with no upload element or a missing fileId, which
                ' makes ToString throw.
                Try
                    Dim uploadElement As UploadElement = request.GetUploadElements(0)
                    Dim param As Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uploadElement.Bytes)
                    resInfo = GetRecordsListFromDB(param("fileId").ToString, GM.currentUser.UserId)
                Catch ex As Exception
                End Try

                ' The records query returns Nothing for an empty fileId, and VB compares Nothing
                ' equal to "", so that case is also skipped.
                If Not resInfo = "" Then
                    Dim byteData As Byte() = Encoding.UTF8.GetBytes(resInfo)
                    Dim ptr As IntPtr = Marshal.AllocHGlobal(byteData.Length)
                    Marshal.Copy(byteData, 0, ptr, byteData.Length)
                    Dim response As ResourceResponse = ResourceResponse.Create(CType(byteData.Length, UInteger), ptr, "application/json")
                    Marshal.FreeHGlobal(ptr)
                    Return response
                End If
            End If
        ElseIf request.Method = "POST" And request.Url.ToString().EndsWith(".action") Then
            If request.Url.ToString().EndsWith("/save_user_behavior_data.action") Then
                If request.Count > 0 Then
                    Dim uploadElement As UploadElement = request.GetUploadElements(0)
                    Dim param As Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uploadElement.Bytes)
                    ' Every field copied with .ToString must be present in the body. Otherwise
                    ' NullReferenceException leaves OnRequest, because nothing here catches it.
                    Dim behavior As New UserBehavior
                    behavior.UserId = param("userId").ToString
                    behavior.BookId = param("book_id").ToString
                    behavior.ChapterId = param("chapter_id").ToString
                    behavior.SectionId = param("section_id").ToString
                    behavior.FileId = param("file_id").ToString
                    behavior.FileUrl = param("file_url").ToString
                    behavior.DataType = param("data_type").ToString
                    behavior.DataContent = param("data_content").ToString
                    behavior.ActivityType = param("activity_type").ToString
                    behavior.ActivityTitle = param("activity_title").ToString
                    ' activity_score and progress are optional: an absent value is Nothing, and
                    ' Nothing <> "" is False in VB, so the property stays unset.
                    If param("activity_score") <> "" Then
                        behavior.ActivityScore = param("activity_score")
                    End If
                    If param("progress") <> "" Then
                        behavior.Progress = param("progress")
                    End If
                    ' Behavior rows are stored locally first, then handed to MssvcClient.
                    behavior.IsSync = "Y"
                    behavior.SyncFlag = "N"
                    behavior.BehaviorType = param("behavior_type").ToString
                    behavior.CreateTime = DateTime.Parse(DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss")
                    behavior.LastUpdateTime = DateTime.Parse(DateTime.Now).ToString("yyyy-MM-dd HH:mm:ss")
                    behavior.Save()
                    MssvcClient.userBehaviorData(behavior)
                End If
                Return allotResponse()
            End If
            If request.Url.ToString().EndsWith("/load_user_behavior_data.action") Then
                If request.Count > 0 Then
                    Dim uploadElement As UploadElement = request.GetUploadElements(0)
                    Dim param As Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uploadElement.Bytes)
                    ' Reconciles the server copy with the local copy for this file_id. When both
                    ' exist, the later LAST_UPDATE_TIME wins. The server copy is saved locally
                    ' whenever it wins or no local row exists.
                    Dim behaviorFromServer As UserBehavior = MssvcClient.userBehaviorDataGetSingle(param("file_id").ToString, param("behavior_type").ToString)
                    Dim dic As IList(Of IDictionary(Of String, Object)) = UserBehavior.GetByDataId(param("file_id").ToString)
                    Dim resultStr As String = Nothing
                    If Not behaviorFromServer Is Nothing Then
                        If Not dic Is Nothing AndAlso dic.Count > 0 Then
                            ' Late-bound string comparison; two yyyy-MM-dd HH:mm:ss stamps sort in
                            ' time order as text, for example "… 10:05:00" > "… 09:59:59".
                            If behaviorFromServer.LastUpdateTime > dic(0)("LAST_UPDATE_TIME") Then
                                behaviorFromServer.Save()
                                resultStr = behaviorFromServer.DataContent
                            Else
                                resultStr = dic(0)("DATA_CONTENT")
                            End If
                        Else
                            behaviorFromServer.Save()
                            resultStr = behaviorFromServer.DataContent
                        End If
                    Else
                        If Not dic Is Nothing AndAlso dic.Count > 0 Then
                            resultStr = dic(0)("DATA_CONTENT")
                        End If
                    End If
                    ' resultStr stays Nothing when neither the server nor the local table has
                    ' data, and the request then returns Nothing.
                    If Not resultStr Is Nothing Then
                        Dim byteData As Byte() = Encoding.UTF8.GetBytes(resultStr)
                        Dim ptr As IntPtr = Marshal.AllocHGlobal(byteData.Length)
                        Marshal.Copy(byteData, 0, ptr, byteData.Length)
                        Dim response As ResourceResponse = ResourceResponse.Create(CType(byteData.Length, Integer), ptr, "application/json")
                        Marshal.FreeHGlobal(ptr)
                        Return response
                    End If
                End If
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Builds the CF_HTML clipboard format, a text header giving byte offsets of the HTML and of
    ''' the fragment within the whole payload.
    ''' </summary>
    Private Sub CopyHtmlToClipBoard(ByVal html As String)
        Dim utf8 As Encoding = System.Text.Encoding.UTF8
        Dim template As String = "Version:0.9" & vbCrLf & "StartHTML:{0:000000}" & vbCrLf & "EndHTML:{1:000000}" & vbCrLf & "StartFragment:{2:000000}" & vbCrLf & "EndFragment:{3:000000}" & vbCrLf
        Dim prefix As String = "<html>" & vbCrLf & "<head>" & vbCrLf & "<meta http-equiv=""Content-Type"" content=""text/html; charset=" + utf8.WebName + """>" & vbCrLf & "<title>HTML clipboard</title>" & vbCrLf & "</head>" & vbCrLf & "<body>" & vbCrLf & "<!--StartFragment-->"
        Dim suffix As String = "<!--EndFragment-->" & vbCrLf & "</body>" & vbCrLf & "</html>" & vbCrLf
        ' The header is first formatted with zeros only to measure it. Each field is padded to six
        ' digits, so the real header has the same byte length, which caps offsets at 999999.
        Dim HeaderStr As String = String.Format(template, 0, 0, 0, 0)
        Dim HeaderCount As Integer = utf8.GetByteCount(HeaderStr)
        Dim PrefixCount As Integer = utf8.GetByteCount(prefix)
        Dim SegmentCount As Integer = utf8.GetByteCount(html)
        Dim SuffixCount As Integer = utf8.GetByteCount(suffix)
        ' With header H, prefix P, fragment S and suffix X bytes: StartHTML=H, StartFragment=H+P,
        ' EndFragment=H+P+S, EndHTML=H+P+S+X. Counting UTF-8 bytes rather than characters keeps
        ' the offsets right for non-ASCII text.
        Dim finalString As String = String.Format(template, HeaderCount, HeaderCount + PrefixCount + SegmentCount + SuffixCount, HeaderCount + PrefixCount, HeaderCount + PrefixCount + SegmentCount) + prefix + html + suffix


        Dim dataObject As DataObject = New DataObject

        ' The payload is supplied as a stream of the same UTF-8 bytes that were counted.
        ' SetDataObject with True then keeps it on the clipboard after the application exits.
        dataObject.SetData(DataFormats.Html, New IO.MemoryStream(utf8.GetBytes(finalString)))
        '打开剪贴板
        Clipboard.SetDataObject(dataObject, True)

    End Sub

    ''' <summary>
    ''' Fixed success body {"resultCode": 0}. Save, mail and behavior-save all return it whether or
    ''' not their work succeeded.
    ''' </summary>
    Private Function allotResponse() As ResourceResponse
        Dim byteData As Byte() = Encoding.UTF8.GetBytes("{""resultCode"": 0}")
        Dim ptr As IntPtr = Marshal.AllocHGlobal(byteData.Length)
        Marshal.Copy(byteData, 0, ptr, byteData.Length)
        Dim response As ResourceResponse = ResourceResponse.Create(CType(byteData.Length, Integer), ptr, "application/json")
        Marshal.FreeHGlobal(ptr)
        Return response
    End Function
    ''' <summary>
    ''' Doubles single quotes so a value fits inside a '...' SQL literal: it's becomes it''s.
    ''' Nothing stays Nothing, which String.Format renders as an empty string.
    ''' </summary>
    Private Shared Function SqlText(ByVal value As String) As String
        If value Is Nothing Then
            Return Nothing
        End If
        Return value.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Resolves both paths to absolute form and compares prefixes ordinally, ignoring case. An
    ''' empty base means the current directory.
    ''' </summary>
    Private Shared Function IsInsideFolder(ByVal baseFolder As String, ByVal candidate As String) As Boolean
        Dim basePath As String = IO.Path.GetFullPath(If(String.IsNullOrEmpty(baseFolder), ".", baseFolder))
        ' The trailing separator stops "C:\data" from matching "C:\database\x".
        If Not basePath.EndsWith(IO.Path.DirectorySeparatorChar.ToString()) Then
            basePath &= IO.Path.DirectorySeparatorChar
        End If
        Return IO.Path.GetFullPath(candidate).StartsWith(basePath, StringComparison.OrdinalIgnoreCase)
    End Function
    ''' <summary>
    ''' Returns Nothing for an empty contentId or when the query returns Nothing; otherwise the
    ''' rows, possibly none.
    ''' </summary>
    Public Shared Function GetLoadDataId(ByVal contentId As String, ByVal userId As String) As IList(Of IDictionary(Of String, Object))
        If String.IsNullOrEmpty(contentId) Then
            Return Nothing
        Else
            Dim sql As String = String.Format("SELECT * FROM T_USER_GEN_DATA WHERE CONTENT_UUID ='{0}' AND USER_UUID='{1}'", SqlText(contentId), SqlText(userId))
            Dim dic As IList(Of IDictionary(Of String, Object)) = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
            If Not dic Is Nothing Then
                Return dic
            End If
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Lookup by content alone; the save branch uses it to choose between INSERT and UPDATE.
    ''' </summary>
    Public Shared Function GetByDataId(ByVal contentId As String) As IList(Of IDictionary(Of String, Object))
        If String.IsNullOrEmpty(contentId) Then
            Return Nothing
        Else
            Dim sql As String = String.Format("SELECT * FROM T_USER_GEN_DATA WHERE CONTENT_UUID ='{0}'", SqlText(contentId))
            Dim dic As IList(Of IDictionary(Of String, Object)) = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
            If Not dic Is Nothing Then
                Return dic
            End If
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Lookup in the send log; the mail branch uses it to choose between INSERT and UPDATE.
    ''' </summary>
    Public Shared Function GetByMailId(ByVal contentId As String) As IList(Of IDictionary(Of String, Object))
        If String.IsNullOrEmpty(contentId) Then
            Return Nothing
        Else
            Dim sql As String = String.Format("SELECT * FROM T_USER_SEND_MAIL WHERE CONTENT_UUID = '{0}'", SqlText(contentId))
            Dim dic As IList(Of IDictionary(Of String, Object)) = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
            If Not dic Is Nothing Then
                Return dic
            End If
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Returns the record ids of a file for one user as a JSON array of strings: rows a and b give
    ''' ["a","b"]. The result is "" when there are no rows, the query returns Nothing, or reading a
    ''' row throws. It is Nothing when fileID is empty.
    ''' </summary>
    Public Shared Function GetRecordsListFromDB(ByVal fileID As String, ByVal userId As String) As String
        If String.IsNullOrEmpty(fileID) Then
            Return Nothing
        Else
            Dim sql As String = String.Format("SELECT CONTENT_UUID FROM T_USER_GEN_DATA WHERE FILE_UUID ='{0}' AND USER_UUID='{1}' AND DATA_TYPE='record'", SqlText(fileID), SqlText(userId))
            Dim dic As IList(Of IDictionary(Of String, Object)) = DBM.DBQuery(DBM.GetConnection("DS_MBP"), sql, Nothing)
            If Not dic Is Nothing Then
                Dim resStr As String = "["
                Try
                    For i = 0 To dic.Count - 1
                        resStr &= """" & dic(i)("CONTENT_UUID").ToString & ""","
                    Next
                    If Not resStr = "[" Then
                        ' Drops the trailing comma left by the loop before closing the bracket.
                        resStr = resStr.Substring(0, resStr.Length - 1) & "]"
                        Return resStr
                    Else
                        Return ""
                    End If
                Catch ex As Exception
                    '格式不对
                    Return ""
                End Try
            Else
                Return ""
            End If
        End If
    End Function
End Class
