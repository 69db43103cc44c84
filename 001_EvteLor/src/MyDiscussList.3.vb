Partial Public Class MyDiscussList

    ''' <summary>
    ''' One row of the list: a post or reply (PostData) or the new-message bar (HaveNewPost), and
    ''' where it lies on DiscussPanel.
    ''' </summary>
    Private Class ForumPostRow
        Public Property BoundingRect As Rectangle
        Public Property PostData As DiscussList
        Public Property HaveNewPost As Boolean = False
    End Class

    Public Event saveNewPost()
    Public Event ReSavePost()
    Public Event CancleReSavePost()

    Public Sub RePaint()
        isRePaint = True
        DiscussPanel.Invalidate()
    End Sub

    ''' <summary>
    ''' Closes both reply panels; as on every other closing path, CancleReSavePost is raised.
    ''' </summary>
    Public Sub HideTextPanel()
        Panel_MainFormReply.Visible = False
        Panel_ReadFormReply.Visible = False
        RaiseEvent CancleReSavePost()
    End Sub

    ''' <summary>
    ''' Appends text at the end of the box in its current font.
    ''' </summary>
    Public Sub AddRbText(richText As RichTextBox, text As String)
        richText.SelectionStart = richText.TextLength
        richText.SelectedText = text
    End Sub
End Class
