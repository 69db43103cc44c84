''' <summary>
''' A form whose FormClosing handler cancels every close request, so the form stays open; its Load
''' handler does nothing.
''' </summary>
Public Class ProgressForm


    Private Sub ProgressForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub ProgressForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        e.Cancel = True
    End Sub
End Class
