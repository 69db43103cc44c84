''' <summary>
''' Book-store hooks of the main window.
''' </summary>
Public Class BookStoreClient

    ''' <summary>
    ''' Called on a pool thread once a book's META-INF is unpacked (MainFormBeautiful.4.vb). Its job
    ''' is not written yet.
    ''' </summary>
    Public Shared Sub OnBookDownloadComplete(ByVal book As Book)
    End Sub
End Class
