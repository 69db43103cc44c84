Namespace CustomControls
    ''' <summary>
    ''' Design-time helpers of the track bars; they follow NoteTrackBarControlDesigner's selection
    ''' rules.
    ''' </summary>
    Class TrackBarControlDesigner
        Inherits NoteTrackBarControlDesigner
    End Class

    Class TrackBarControlDesigners
        Inherits NoteTrackBarControlDesigner
    End Class

    Class SoundTrackBarControlDesigners
        Inherits NoteTrackBarControlDesigner
    End Class
End Namespace
