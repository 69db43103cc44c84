' Carries one forum comment anchored to a place in a book. It holds the book, chapter, section and
' file ids, the comment text, a quoted paragraph, the id it replies to, and attachment and invitee
' ids. It only stores these values, and nothing here parses, validates or saves them.
Imports System.Data.SQLite
Imports Newtonsoft.Json.Linq

Public Class BookForum

    ''' <summary>
    ''' Every field starts as an empty string, so unset properties read as "" rather than Nothing.
    ''' </summary>
    Private pInviteeIds As String = ""
    ''' <summary>
    ''' Attachment and invitee ids are each kept as a single string, and this class does not split
    ''' them into separate ids.
    ''' </summary>
    Private pAttachmentIds As String = ""
    Private pRefContent As String = ""
    Private pContent As String = ""

    Private pReplyToId As String = ""

    Private pFileId As String = ""
    Private pSectionId As String = ""
    Private pBookId As String = ""
    Private pChapterId As String = ""


    ''' <summary>
    ''' 评论发送对象Messages.
    ''' </summary>
    ''' <returns></returns>
    Public Property InviteeIds() As String
        Get
            Return pInviteeIds
        End Get
        Set(ByVal value As String)
            pInviteeIds = value
        End Set
    End Property

    ''' <summary>
    ''' 此Forum的附件Id列表.
    ''' </summary>
    ''' <returns></returns>
    Public Property AttachmentIds() As String
        Get
            Return pAttachmentIds
        End Get
        Set(ByVal value As String)
            pAttachmentIds = value
        End Set
    End Property

    ''' <summary>
    ''' 此Forum的相关联段落.
    ''' 格式:##节点ID#@#段落文字内容
    ''' </summary>
    ''' <returns></returns>
    Public Property RefContent() As String
        Get
            Return pRefContent
        End Get
        Set(ByVal value As String)
            pRefContent = value
        End Set
    End Property

    ''' <summary>
    ''' 此Forum的内容.
    ''' </summary>
    ''' <returns></returns>
    Public Property Content() As String
        Get
            Return pContent
        End Get
        Set(ByVal value As String)
            pContent = value
        End Set
    End Property

    ''' <summary>
    ''' 此Forum是回复一条Forum所产生，输入被回复的Forum Id.
    ''' </summary>
    ''' <returns></returns>
    Public Property ReplyToId() As String
        Get
            Return pReplyToId
        End Get
        Set(ByVal value As String)
            pReplyToId = value
        End Set
    End Property

    ''' <summary>
    ''' The four location ids are independent strings, and nothing here checks that a section or
    ''' chapter belongs to the given BookId.
    ''' </summary>
    Public Property FileId() As String
        Get
            Return pFileId
        End Get
        Set(ByVal value As String)
            pFileId = value
        End Set
    End Property

    Public Property SectionId() As String
        Get
            Return pSectionId
        End Get
        Set(ByVal value As String)
            pSectionId = value
        End Set
    End Property

    Public Property BookId() As String
        Get
            Return pBookId
        End Get
        Set(ByVal value As String)
            pBookId = value
        End Set
    End Property

    Public Property ChapterId() As String
        Get
            Return pChapterId
        End Get
        Set(ByVal value As String)
            pChapterId = value
        End Set
    End Property
End Class
