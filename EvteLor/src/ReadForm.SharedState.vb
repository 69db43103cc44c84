' Shared fields of ReadForm keep one copy of the query, open notes and flags for every instance.
Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

#Region "窗体属性"

    ''' <summary>
    ''' Created once when the class is first used, not per form.
    ''' </summary>
    Public Shared nQuery As NoteQuery = New NoteQuery()
    Public Shared nowOpengNote As New List(Of Note) '当前打开的笔记
    Public Shared discussBookId As String = ""
    Public Shared BrivovikPlayerIsopen As Boolean = False
    Public Shared MessageForNoteColse As Integer = 0
    Public Shared DISCUSSMARK As String = ""
#End Region

End Class
