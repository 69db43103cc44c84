Namespace CustomControls
Partial Class NoteTrackBar
    Inherits System.Windows.Forms.UserControl

    Private Sub InitializeComponent()
        SuspendLayout()
        Name = "TrackBar"
        AddHandler MouseDown, New System.Windows.Forms.MouseEventHandler(AddressOf CustomScrollbar_MouseDown)
        AddHandler MouseMove, New System.Windows.Forms.MouseEventHandler(AddressOf CustomScrollbar_MouseMove)
        AddHandler MouseUp, New System.Windows.Forms.MouseEventHandler(AddressOf CustomScrollbar_MouseUp)
        ResumeLayout(False)
    End Sub
End Class
End Namespace
