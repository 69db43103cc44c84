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

    ''' <summary>
    ''' Signs in with the phone and SMS code when a phone is given, else with account and password.
    ''' On success the user is saved as the current one, the organization keys are fetched and ""
    ''' is returned; otherwise LoginDialog's error id ("1", "4"), or Nothing without the server.
    ''' </summary>
    Public Shared Function Login(ByVal account As String, ByVal password As String, ByVal phone As String, ByVal code As String) As String
        Dim reply As String = If(phone <> "", MssvcClient.LoginByPhone(phone, code), MssvcClient.Login(account, password))
        If reply Is Nothing OrElse Not reply.StartsWith("{") Then Return reply
        Dim user As User = User.CreateFromJSONString(reply)
        user.DeviceCode = GM.deviceCode
        user.Save()
        GM.currentUser = user
        GM.userDataPath = IO.Path.Combine(GM.dataPath, user.UserId)
        Dim org As Organization = MssvcClient.GetOrjSecret()
        If org IsNot Nothing Then MainFormBeautiful.ORG = org
        Return ""
    End Function

    ''' <summary>The book's details from the server ("PACKAGING_NAME", ...), or Nothing.</summary>
    Public Shared Function GetBookInfo(ByVal bookId As String) As Task(Of JObject)
        Return MssvcClient.GetBookInfo(bookId)
    End Function
End Class
