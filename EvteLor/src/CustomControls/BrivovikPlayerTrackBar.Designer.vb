Namespace CustomControls
Partial Class BrivovikPlayerTrackBar

    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'BrivovikPlayerTrackBar
        '
        Me.Name = "BrivovikPlayerTrackBar"
        Me.Size = New System.Drawing.Size(257, 217)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
