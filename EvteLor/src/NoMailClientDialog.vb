''' <summary>
''' Dialog where clicking the label passes a web address to Process.Start, and OK disposes the form.
''' </summary>
Public Class NoMailClientDialog
    Private Sub MailLabel_Click(sender As Object, e As EventArgs) Handles MailLabel.Click
        Process.Start("http://www.foxmail.com/")
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        Me.Dispose()
    End Sub
End Class
