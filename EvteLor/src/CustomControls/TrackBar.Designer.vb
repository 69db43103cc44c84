Namespace CustomControls
    Partial Class TrackBar

        Private Sub InitializeComponent()
            Me.SuspendLayout()
            ' 
            ' CustomScrollbar
            ' 
            Me.Name = "CustomScrollbar"
            AddHandler Me.MouseDown, AddressOf CustomScrollbar_MouseDown
            AddHandler Me.MouseMove, AddressOf CustomScrollbar_MouseMove
            AddHandler Me.MouseUp, AddressOf CustomScrollbar_MouseUp
            Me.ResumeLayout(False)
        End Sub

    End Class
End Namespace
