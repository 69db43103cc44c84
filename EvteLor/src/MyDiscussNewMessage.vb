''' <summary>
''' 讨论区的一条新消息。
''' </summary>
Public Class MyDiscussNewMessage
    Public Property Id As String
    Public Property PostId As String
    ''' <summary>
    ''' CreateTime is held as plain text; nothing in this class parses or checks its format.
    ''' </summary>
    Public Property CreateTime As String
    Public Property Summary As String
    Public Property ReplySummary As String
    Public Property ReplyCommentId As String
    Public Property ReplyUserNickName As String
End Class
