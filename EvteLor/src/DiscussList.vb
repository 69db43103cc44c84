' Holds one discussion post or reply read from a JSON object, with each field kept as the raw text
' of its JSON value. CreateFromJSONArrayString parses an array and hands each element, turned back
' into text, to CreateFromJSONString. That method fills the string properties and builds the
' Attachments list of nested ImageClass entries from the attachments array. Every scalar field,
' including counts, flags and times, stays a string, so callers convert them themselves.
Imports Newtonsoft.Json
Public Class DiscussList
    ''' <summary>
    ''' Every string field starts as empty text, so a DiscussList made with New and never filled
    ''' returns empty strings rather than Nothing.
    ''' </summary>
    Private pDiscussListId As String = ""
    Private pCreater As String = ""
    Private pBookId As String = ""
    Private pCreaterID As String = ""
    Private pReplyPostId As String = ""
    Private pReplyCommentId As String = ""
    Private pCreaterImageUrl As String = ""
    Private pRefContent As String = ""
    Private pContent As String = ""
    Private pLevel As String = ""
    Private pCreateTime As String = ""
    Private pLikeCount As String = ""
    Private pReviewNeeded As String = ""
    Private pReviewFlag As String = ""
    Private pHaveLike As String = ""
    ''' <summary>
    ''' Starts as an empty list; CreateFromJSONString replaces it with a fresh list, so a parsed
    ''' post never shares this first instance.
    ''' </summary>
    Private pAttachments As New List(Of ImageClass)
    Private pReplyUserName As String = ""

    Public Property DiscussListId As String
        Get
            Return pDiscussListId
        End Get
        Set(value As String)
            pDiscussListId = value
        End Set
    End Property
    Public Property Creater As String
        Get
            Return pCreater
        End Get
        Set(value As String)
            pCreater = value
        End Set
    End Property
    Public Property BookId As String
        Get
            Return pBookId
        End Get
        Set(value As String)
            pBookId = value
        End Set
    End Property
    Public Property CreaterID As String
        Get
            Return pCreaterID
        End Get
        Set(value As String)
            pCreaterID = value
        End Set
    End Property
    Public Property ReplyPostId As String
        Get
            Return pReplyPostId
        End Get
        Set(value As String)
            pReplyPostId = value
        End Set
    End Property
    Public Property ReplyCommentId As String
        Get
            Return pReplyCommentId
        End Get
        Set(value As String)
            pReplyCommentId = value
        End Set
    End Property
    Public Property CreaterImageUrl As String
        Get
            Return pCreaterImageUrl
        End Get
        Set(value As String)
            pCreaterImageUrl = value
        End Set
    End Property
    Public Property RefContent As String
        Get
            Return pRefContent
        End Get
        Set(value As String)
            pRefContent = value
        End Set
    End Property
    Public Property Content As String
        Get
            Return pContent
        End Get
        Set(value As String)
            pContent = value
        End Set
    End Property
    Public Property Level As String
        Get
            Return pLevel
        End Get
        Set(value As String)
            pLevel = value
        End Set
    End Property
    Public Property CreateTime As String
        Get
            Return pCreateTime
        End Get
        Set(value As String)
            pCreateTime = value
        End Set
    End Property
    Public Property LikeCount As String
        Get
            Return pLikeCount
        End Get
        Set(value As String)
            pLikeCount = value
        End Set
    End Property
    Public Property ReviewNeeded As String
        Get
            Return pReviewNeeded
        End Get
        Set(value As String)
            pReviewNeeded = value
        End Set
    End Property
    Public Property ReviewFlag As String
        Get
            Return pReviewFlag
        End Get
        Set(value As String)
            pReviewFlag = value
        End Set
    End Property
    Public Property HaveLike As String
        Get
            Return pHaveLike
        End Get
        Set(value As String)
            pHaveLike = value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the caller's list object itself, so later changes made through that list
    ''' show through this property.
    ''' </summary>
    Public Property Attachments As List(Of ImageClass)
        Get
            Return pAttachments
        End Get
        Set(value As List(Of ImageClass))
            pAttachments = value
        End Set
    End Property
    ''' <summary>
    ''' 回复用户的昵称
    ''' </summary>
    Public Property ReplyUserName As String
        Get
            Return pReplyUserName
        End Get
        Set(value As String)
            pReplyUserName = value
        End Set
    End Property

    ''' <summary>
    ''' Returns Nothing, not an empty list, when the array has no elements, so callers must check
    ''' for Nothing. The For Each casts each element to JObject, so an array holding a non-object
    ''' item throws an InvalidCastException. Text that is not a JSON array makes JArray.Parse throw.
    ''' </summary>
    Public Shared Function CreateFromJSONArrayString(jstring As String) As IList(Of DiscussList)
        Dim newArray As Linq.JArray = Linq.JArray.Parse(jstring)
        Dim newList As IList(Of DiscussList) = Nothing
        If newArray IsNot Nothing AndAlso newArray.Count > 0 Then
            newList = New List(Of DiscussList)
            Dim obj As Linq.JObject
            For Each obj In newArray
                ' Each element is turned back into JSON text and parsed again, so all field
                ' reading stays in CreateFromJSONString.
                newList.Add(CreateFromJSONString(obj.ToString))
            Next
        End If
        Return newList
    End Function

    ''' <summary>
    ''' Each key read below must be present: for a missing key the JObject indexer returns Nothing
    ''' and the ToString call throws a NullReferenceException. Values keep their JSON text form, so
    ''' a like_count of 12 becomes the string "12" and a have_liked of true becomes "True".
    ''' </summary>
    Public Shared Function CreateFromJSONString(jstring As String) As DiscussList
        Dim jsobj As Linq.JObject = Linq.JObject.Parse(jstring)
        Dim temp As New DiscussList

        temp.BookId = jsobj("book_id").ToString
        temp.DiscussListId = jsobj("id").ToString
        temp.Creater = jsobj("creater_nick_name").ToString
        temp.CreaterImageUrl = jsobj("creater_avatar_url").ToString
        Dim img As String = ""
        Dim attachments As New List(Of ImageClass)
        Dim jarray As Linq.JArray
        Dim oo As DiscussList.ImageClass
        ' In VB a String compared to Nothing with <> is compared as empty text, so the attachments
        ' array is parsed only when its text is non-empty.
        If jsobj("attachments").ToString <> Nothing Then
            jarray = Linq.JArray.Parse(jsobj("attachments").ToString)

            If jarray IsNot Nothing AndAlso jarray.Count > 0 Then
                Dim obj As Linq.JObject
                ' Each attachment must be an object with id and thumbnail_url keys; only the
                ' thumbnail address is kept, as ImageUrl.
                For Each obj In jarray
                    oo = New ImageClass
                    oo.ImageId = obj("id").ToString
                    oo.ImageUrl = obj("thumbnail_url").ToString
                    attachments.Add(oo)
                Next
            End If
        End If
        ' Assigned even when no attachments were read, so Attachments is an empty list, never
        ' Nothing, after parsing.
        temp.Attachments = attachments
        temp.HaveLike = jsobj("have_liked").ToString
        temp.Level = jsobj("level").ToString
        temp.LikeCount = jsobj("like_count").ToString
        temp.Content = jsobj("content").ToString
        temp.RefContent = jsobj("ref_content").ToString
        temp.ReplyUserName = jsobj("reply_to_user_nick_name").ToString
        temp.CreateTime = jsobj("create_time").ToString
        temp.ReplyCommentId = jsobj("reply_to_comment_id").ToString
        temp.ReplyPostId = jsobj("reply_to_post_id").ToString
        temp.CreaterID = jsobj("creater_id").ToString
        temp.ReviewFlag = jsobj("review_flag").ToString
        temp.ReviewNeeded = jsobj("review_needed").ToString
        Return temp
    End Function


    ''' <summary>
    ''' One attachment of a post: its id and the thumbnail address taken from the attachment's
    ''' thumbnail_url.
    ''' </summary>
    Public Class ImageClass
        Private pImageId As String = ""
        Private pImageUrl As String = ""
        Public Property ImageId As String
            Get
                Return pImageId
            End Get
            Set(value As String)
                pImageId = value
            End Set
        End Property
        Public Property ImageUrl As String
            Get
                Return pImageUrl
            End Get
            Set(value As String)
                pImageUrl = value
            End Set
        End Property
    End Class


End Class
