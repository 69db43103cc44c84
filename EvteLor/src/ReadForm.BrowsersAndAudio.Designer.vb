Partial Class ReadForm
    Inherits System.Windows.Forms.Form

    Private WithEvents ContentBrowser As Awesomium.Windows.Forms.WebControl
    Private WithEvents SubContentBrowser As Awesomium.Windows.Forms.WebControl
    Private WithEvents ResourcesContentBrowser As Awesomium.Windows.Forms.WebControl
    Private WithEvents NoteBrowser As Awesomium.Windows.Forms.WebControl
    Friend WithEvents NoteTrackBar As CustomControls.NoteTrackBar
    Friend WithEvents AudioNotePanel As System.Windows.Forms.Panel
    Friend WithEvents AudioLongLabel As System.Windows.Forms.Label
    Friend WithEvents AudioTimerLabel As System.Windows.Forms.Label
    Friend WithEvents AudioNoteCloseLabel As System.Windows.Forms.Label
    Friend WithEvents AudioLabel As System.Windows.Forms.Label
    Friend WithEvents NoteAudioTimer As System.Windows.Forms.Timer
    Friend WithEvents MergeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

    Private WithEvents MapSubContentBrowser As Awesomium.Windows.Forms.WebControl
    Friend WithEvents ReciteDToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents LabRecordTime As System.Windows.Forms.Label
    Friend WithEvents TimerRecord As System.Windows.Forms.Timer
    Friend WithEvents RecordWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents ChangeColorToolStripMenu As System.Windows.Forms.ToolStripMenuItem
End Class
