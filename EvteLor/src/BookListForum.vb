' Holds one book's forum summary as plain strings and builds instances from JSON text.
' CreateFromJSONArrayString parses an array, turns each element back into JSON text and hands it
' to CreateFromJSONString, which reads fixed keys into the properties. Counts and times are kept
' as text exactly as the JSON gives them, so callers convert them as needed.
Imports Newtonsoft.Json.Linq

Public Class BookListForum
    Private pBookId As String = ""
    Property BookId() As String
        Get
            Return pBookId
        End Get
        Set(ByVal value As String)
            pBookId = value
        End Set
    End Property
    Private pBookName As String = ""
    Property BookName() As String
        Get
            Return pBookName
        End Get
        Set(ByVal value As String)
            pBookName = value
        End Set
    End Property

    Private pBookSmallImageUrl As String = ""
    Property BookSmallImageUrl() As String
        Get
            Return pBookSmallImageUrl
        End Get
        Set(ByVal value As String)
            pBookSmallImageUrl = value
        End Set
    End Property

    Private pBookSquareImageUrl As String = ""
    Property BookSquareImageUrl() As String
        Get
            Return pBookSquareImageUrl
        End Get
        Set(ByVal value As String)
            pBookSquareImageUrl = value
        End Set
    End Property

    Private pLastPost As String = ""
    Property LastPost() As String
        Get
            Return pLastPost
        End Get
        Set(ByVal value As String)
            pLastPost = value
        End Set
    End Property

    ''' <summary>
    ''' Defaults to "0" rather than empty so a count that was never set still reads as zero;
    ''' UnReadPostCount follows the same rule.
    ''' </summary>
    Private pPostCount As String = "0"
    Property PostCount() As String
        Get
            Return pPostCount
        End Get
        Set(ByVal value As String)
            pPostCount = value
        End Set
    End Property

    Private pLastTime As String = ""
    Property LastTime() As String
        Get
            Return pLastTime
        End Get
        Set(ByVal value As String)
            pLastTime = value
        End Set
    End Property

    Private pUnReadPostCount As String = "0"
    Property UnReadPostCount() As String
        Get
            Return pUnReadPostCount
        End Get
        Set(ByVal value As String)
            pUnReadPostCount = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, not an empty list, when the array has no elements, so callers must check
    ''' for Nothing. Input that is not a JSON array makes JArray.Parse throw.
    ''' </summary>
    Public Shared Function CreateFromJSONArrayString(jstring As String) As IList(Of BookListForum)
        Dim jobjectarray As JArray
        Dim listbook As IList(Of BookListForum) = Nothing

        jobjectarray = JArray.Parse(jstring)
        If Not jobjectarray Is Nothing Then
            If jobjectarray.Count > 0 Then
                listbook = New List(Of BookListForum)
                ' Each element is cast to JObject and serialized again so the single-object parser
                ' can be reused.
                For Each jitemobject As JObject In jobjectarray
                    listbook.Add(CreateFromJSONString(jitemobject.ToString))
                Next
            End If
        End If

        Return listbook
    End Function

    Public Shared Function CreateFromJSONString(jstring As String) As BookListForum
        Dim resultbook As BookListForum
        Dim jresultobject As JObject
        ' Each key read below must be present, since ToString is called on every lookup result; a
        ' number such as 12 is stored as the text "12".
        jresultobject = JObject.Parse(jstring)
        resultbook = New BookListForum()
        resultbook.BookId = jresultobject.Item("book_id").ToString
        resultbook.BookName = jresultobject.Item("book_title").ToString
        resultbook.BookSmallImageUrl = jresultobject.Item("small_image_url").ToString
        resultbook.BookSquareImageUrl = jresultobject.Item("square_image_url").ToString
        resultbook.LastPost = jresultobject.Item("last_post_summary").ToString
        resultbook.PostCount = jresultobject.Item("post_count").ToString
        ' Writes the backing field directly, which has the same effect as setting LastTime.
        resultbook.pLastTime = jresultobject.Item("last_post_time").ToString
        resultbook.UnReadPostCount = jresultobject.Item("unread_msg_count").ToString

        Return resultbook
    End Function

End Class
