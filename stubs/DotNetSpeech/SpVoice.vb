' Stand-in for DotNetSpeech (the SAPI speech voice): a plain speech device that keeps its
' settings and speaks nothing.
Namespace DotNetSpeech

    Public Enum SpeechVoiceSpeakFlags
        SVSFDefault = 0
        SVSFlagsAsync = 1
    End Enum

    Public Class SpObjectToken
        Public Sub New(description As String)
            Me.Description = description
        End Sub
        Public ReadOnly Property Description As String
    End Class

    Public Class SpObjectTokens
        Private ReadOnly _tokens As New List(Of SpObjectToken)

        Friend Sub New(ParamArray names As String())
            For Each name In names
                _tokens.Add(New SpObjectToken(name))
            Next
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _tokens.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As SpObjectToken
            Get
                Return _tokens(index)
            End Get
        End Property
    End Class

    Public Class SpVoice
        Public Property Rate As Integer
        Public Property Voice As SpObjectToken

        ''' <summary>The stand-in device's two voices.</summary>
        Public Function GetVoices(Optional requiredAttributes As String = "", Optional optionalAttributes As String = "") As SpObjectTokens
            ' Both attribute filters are ignored and the same two voices come back every time,
            ' whereas SAPI returns the installed voices that match the attributes.
            Return New SpObjectTokens("Stand-in voice 1", "Stand-in voice 2")
        End Function

        Public Function Speak(text As String, Optional flags As SpeechVoiceSpeakFlags = SpeechVoiceSpeakFlags.SVSFDefault) As Integer
            ' Nothing is spoken and 0 comes back at once, whereas SAPI voices the text.
            Return 0
        End Function
    End Class

End Namespace
