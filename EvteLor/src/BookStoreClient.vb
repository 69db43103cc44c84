''' <summary>
''' Book-store hooks of the main window.
''' </summary>
Public Class BookStoreClient

    ''' <summary>
    ''' Called on a pool thread once a book's META-INF is unpacked (MainFormBeautiful.BookEvents.vb): the
    ''' chapters' pay status is fetched and the free chapters are downloaded.
    ''' </summary>
    Public Shared Sub OnBookDownloadComplete(ByVal book As Book)
        GM.theMainFormBeautiful.DownloadFreeChapters(book)
    End Sub
End Class
