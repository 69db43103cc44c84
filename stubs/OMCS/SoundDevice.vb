' Stand-in for OMCS.Tools' sound-device queries: reads this machine's ALSA listing
' (/proc/asound) for the sound cards and capture devices it has.
Namespace OMCS.Tools

    Public Class MicrophoneInformation
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public ReadOnly Property Name As String
    End Class

    Public NotInheritable Class SoundDevice
        Public Shared Function IsSoundCardInstalled() As Boolean
            Return IO.File.Exists("/proc/asound/cards") AndAlso IO.File.ReadAllText("/proc/asound/cards").Trim() <> "--- no soundcards ---"
        End Function

        ''' <summary>One entry per line of /proc/asound/pcm that has a capture stream.</summary>
        Public Shared Function GetMicrophones() As IList(Of MicrophoneInformation)
            Dim mics As New List(Of MicrophoneInformation)
            If IO.File.Exists("/proc/asound/pcm") Then
                For Each line In IO.File.ReadAllLines("/proc/asound/pcm")
                    If line.Contains("capture") Then mics.Add(New MicrophoneInformation(line.Split(":"c)(0).Trim()))
                Next
            End If
            Return mics
        End Function
    End Class

End Namespace
