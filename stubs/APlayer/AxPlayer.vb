' Stand-in for the APlayer ActiveX player (AxAPlayer3Lib.AxPlayer): a plain device that keeps
' the file, state, position and volume it is given and plays nothing. A control rather than an
' AxHost (there is no COM here), but it takes what the designer sets.
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace AxAPlayer3Lib

    Public Class AxPlayer
        Inherits Control
        Implements ISupportInitialize

        ' The states the program reads: 0 ready (nothing open or stopped), 3 paused, 5 playing.
        Private Const StateReady As Integer = 0
        Private Const StatePaused As Integer = 3
        Private Const StatePlaying As Integer = 5

        Private _file As String
        Private _state As Integer = StateReady
        Private _position As Integer
        Private _volume As Integer = 50

        Public Event OnOpenSucceeded As EventHandler
        Public Event OnStateChanged As EventHandler

        Public Property OcxState As AxHost.State

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>Takes the file if it exists: the player is then paused at 0 and OnOpenSucceeded is raised.</summary>
        Public Sub Open(path As String)
            If Not IO.File.Exists(path) Then Return
            _file = path
            _position = 0
            SetState(StatePaused)
            RaiseEvent OnOpenSucceeded(Me, EventArgs.Empty)
        End Sub

        Public Sub Play()
            If _file IsNot Nothing Then SetState(StatePlaying)
        End Sub

        Public Sub Pause()
            If _state = StatePlaying Then SetState(StatePaused)
        End Sub

        Public Function GetState() As Integer
            Return _state
        End Function

        ''' <summary>Nothing is decoded, so the length is 0 ms.</summary>
        Public Function GetDuration() As Integer
            Return 0
        End Function

        Public Function GetPosition() As Integer
            Return _position
        End Function

        Public Sub SetPosition(position As Integer)
            _position = position
        End Sub

        Public Function GetVolume() As Integer
            Return _volume
        End Function

        Public Sub SetVolume(volume As Integer)
            _volume = volume
        End Sub

        Private Sub SetState(state As Integer)
            If _state = state Then Return
            _state = state
            RaiseEvent OnStateChanged(Me, EventArgs.Empty)
        End Sub
    End Class

End Namespace
