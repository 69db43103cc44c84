' Stands in for the product's back-end server: notes, marks and attachments.
Imports System.IO
Imports Newtonsoft.Json.Linq

Partial Public Module Server
    ''' <summary>The reply to one notes action, or Nothing when the action is not one of them.</summary>
    Private Function AnswerNotes(ByVal action As String, ByVal req As JObject, ByVal users As JArray) As JObject
        Select Case action
        End Select
        Return Nothing
    End Function
End Module
