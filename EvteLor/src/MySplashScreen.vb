''' <summary>
''' Shows a splash form labeled with the version from GM.theVersion, then closes itself with an OK
''' result the first time SplashTimer ticks.
''' </summary>
Public NotInheritable Class MySplashScreen


    Private Sub MySplashScreen_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Version.Text = "Ver " & GM.theVersion
    End Sub

    Private Sub SplashTimer_Tick(sender As Object, e As EventArgs) Handles SplashTimer.Tick
        SplashTimer.Enabled = False
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
