Partial Public Class MainFormBeautiful

    Friend WithEvents AddNoteWorker As New System.ComponentModel.BackgroundWorker()
    Friend WithEvents CoverShower As PictureBox
    Friend WithEvents ApplicationView As PictureBox
    ''' <summary>
    ''' A waiting window shown while the upgrade check runs; closed when the form is shown.
    ''' </summary>
    Friend UpgradeAPIWaiter As Form

    ''' <summary>
    ''' Reloads the local shelf from the database.
    ''' </summary>
    Private Sub ReadLocal()
        localBooks = Book.ListLocal
        _localPanel.ClearAllBooks()
        _localPanel.AddBooks(localBooks, cloudBooks)
    End Sub

    ''' <summary>
    ''' Downloads the cloud book whose download icon was clicked (the panel's selected book), in the
    ''' steps of DownloadSelectedBook: key and META-INF address from the server, then
    ''' userDataPath\&lt;BookId&gt;\META-INF.zip, which is where GetBookDirectory looks for it.
    ''' </summary>
    Private Function DirectlyDownloadBook(bookInfo As Object, companyName As String) As Task
        DownloadSelectedBook(Me._localPanel.GetSelectedBook().BookId)
        Return Task.CompletedTask
    End Function

End Class
