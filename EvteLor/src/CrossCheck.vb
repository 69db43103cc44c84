''' <summary>
''' 页面交叉校验。Only the existence of the page file is checked here; the check against bookId
''' and uniqueKey is left for the job that needs it.
''' </summary>
Public Class CrossCheck
    Public Shared Function checkPage(bookId As String, uniqueKey As String, filePath As String) As Boolean
        Return IO.File.Exists(filePath)
    End Function
End Class
