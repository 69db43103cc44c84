''' <summary>
''' Watches the mouse anywhere on the screen while hooked. There are no system hooks here: a timer
''' polls Control.MousePosition and raises MouseMoveEvent, with screen coordinates, when it moves.
''' </summary>
Public Class MouseHook
    Private WithEvents _timer As New System.Windows.Forms.Timer() With {.Interval = 50}
    Private _lastPosition As Point

    Public Event MouseMoveEvent(sender As Object, e As MouseEventArgs)

    Public Sub SetHook()
        _lastPosition = Control.MousePosition
        _timer.Start()
    End Sub

    Public Sub UnHook()
        _timer.Stop()
    End Sub

    Private Sub _timer_Tick(sender As Object, e As EventArgs) Handles _timer.Tick
        Dim p As Point = Control.MousePosition
        If p <> _lastPosition Then
            _lastPosition = p
            RaiseEvent MouseMoveEvent(Me, New MouseEventArgs(Control.MouseButtons, 0, p.X, p.Y, 0))
        End If
    End Sub
End Class
