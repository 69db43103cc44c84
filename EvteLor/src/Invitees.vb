' Builds Invitees objects from JSON that arrives as an array of user objects.
' CreateFromJSONArrayString parses the array and passes each element, turned back into text, to
' CreateFromJSONString, which copies four fields into a new instance.
Imports Newtonsoft.Json.Linq

Public Class Invitees
#Region "Fields"
    Private pInviteesId As String = ""
    Private pNickName As String = ""
    Private pFullName As String = ""
    Private pUserName As String = ""
    Private pChanged As Boolean = False
#End Region

#Region "Properties"

    Public Property InviteesId As String
        Get
            Return pInviteesId
        End Get
        Set(value As String)
            pInviteesId = value
        End Set
    End Property

    Public Property NickName As String
        Get
            Return pNickName
        End Get
        Set(value As String)
            pNickName = value
        End Set
    End Property

    Public Property FullName As String
        Get
            Return pFullName
        End Get
        Set(value As String)
            pFullName = value
        End Set
    End Property

    Public Property UserName As String
        Get
            Return pUserName
        End Get
        Set(value As String)
            pUserName = value
        End Set
    End Property

    Public Property Changed As String
        Get
            Return pChanged
        End Get
        Set(value As String)
            pChanged = value
        End Set
    End Property
#End Region

    Public Shared Function CreateFromJSONArrayString(ByVal jstring As String) As IList(Of Invitees)
        ' An empty array returns Nothing rather than an empty list, so callers must check for
        ' Nothing. Each element must be a JSON object, or the cast in the For Each throws.
        Dim jarray As JArray = JArray.Parse(jstring)
        Dim invitees As IList(Of Invitees) = Nothing

        If Not jarray Is Nothing AndAlso jarray.Count > 0 Then
            invitees = New List(Of Invitees)()

            For Each item As JObject In jarray
                invitees.Add(CreateFromJSONString(item.ToString))
            Next
        End If

        Return invitees
    End Function

    Public Shared Function CreateFromJSONString(ByVal jstring As String) As Invitees
        Dim jobject As JObject = JObject.Parse(jstring)
        Dim invitee As Invitees = New Invitees

        ' The keys nick_name, user_id, full_name and user_name must all be present. For a missing
        ' key the indexer returns Nothing and ToString then throws, while a JSON null value
        ' becomes an empty string.
        invitee.NickName = jobject("nick_name").ToString()
        invitee.InviteesId = jobject("user_id").ToString()
        invitee.FullName = jobject("full_name").ToString()
        invitee.UserName = jobject("user_name").ToString()

        Return invitee
    End Function

End Class
