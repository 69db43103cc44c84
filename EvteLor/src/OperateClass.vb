''' <summary>
''' 图片框辅助操作。
''' </summary>
Public Class OperateClass
    ''' <summary>
    ''' Fits the picture into the panel, keeping its aspect ratio (never enlarging it), and centres
    ''' it there.
    ''' </summary>
    Public Shared Sub SetSuitPictureBox(pic As PictureBox, panel As Panel)
        pic.SizeMode = PictureBoxSizeMode.StretchImage
        Dim scale As Double = Math.Min(1, Math.Min(panel.Width / pic.Image.Width, panel.Height / pic.Image.Height))
        pic.Size = New Size(CInt(pic.Image.Width * scale), CInt(pic.Image.Height * scale))
        pic.Location = New Point((panel.Width - pic.Width) \ 2, (panel.Height - pic.Height) \ 2)
    End Sub

    ''' <summary>
    ''' Puts the cursor back to normal; MouseMove sets the paging cursors again.
    ''' </summary>
    Public Shared Sub resetPic(pic As PictureBox)
        pic.Cursor = Cursors.Default
    End Sub
End Class
