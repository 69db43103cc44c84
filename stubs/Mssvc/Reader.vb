' Stands in for the product's back-end server: what the reader window uploads (video watch records).
Imports Newtonsoft.Json.Linq

Partial Public Module Server
    ''' <summary>The reply to one reader action, or Nothing when the action is not one of them.</summary>
    Private Function AnswerReader(ByVal action As String, ByVal req As JObject, ByVal users As JArray) As JObject
        Select Case action
            Case "video_record"
                ' One record per user and watched media file; a later one replaces it.
                Return Keep(users, req, "videorecord.json", "user_id", "file_id", "media_file_url")
        End Select
        Return Nothing
    End Function
End Module
