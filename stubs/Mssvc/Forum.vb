' Stands in for the product's back-end server: the discussion forum.
Imports System.IO
Imports Newtonsoft.Json.Linq

Partial Public Module Server
    ''' <summary>The reply to one forum action, or Nothing when the action is not one of them.</summary>
    Private Function AnswerForum(ByVal action As String, ByVal req As JObject, ByVal users As JArray) As JObject
        Select Case action
        End Select
        Return Nothing
    End Function
End Module
