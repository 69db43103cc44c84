Namespace CustomControls
Partial Class BrivovikPlayerSoundTrackBar

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'BrivovikPlayerSoundTrackBar
        '
        Me.Name = "BrivovikPlayerSoundTrackBar"
        Me.Size = New System.Drawing.Size(257, 217)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
