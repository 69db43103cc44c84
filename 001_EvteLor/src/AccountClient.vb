Imports Newtonsoft.Json.Linq

''' <summary>
''' Account calls of the main window, on top of MssvcClient.
''' </summary>
Public Class AccountClient

    ''' <summary>
    ''' Ends the session on the server, then drops the local one: the user row is soft-deleted, so
    ''' the next start finds no current user, and GM.currentUser is left without its access keys.
    ''' Returns False (and keeps the session) when the server did not confirm.
    ''' </summary>
    Public Shared Function Logout() As Boolean
        If GM.currentUser Is Nothing Then Return True
        If Not MssvcClient.logout().Result Then Return False
        User.DeleteById(GM.currentUser.UserId)
        GM.currentUser.AccessID = ""
        GM.currentUser.AccessSecret = ""
        Return True
    End Function

    ''' <summary>The book's details from the server ("PACKAGING_NAME", ...), or Nothing.</summary>
    Public Shared Function GetBookInfo(ByVal bookId As String) As Task(Of JObject)
        Return MssvcClient.GetBookInfo(bookId)
    End Function
End Class
