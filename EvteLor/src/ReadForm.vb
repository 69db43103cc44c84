' A partial Windows Forms window class: this part holds the designer-style Dispose override, the
' WithEvents control fields, the form's reading and playback state, public delegate slots typed by
' MyResourceInterceptor, text-to-speech objects, and Win32 and MCI function declarations. Dispose
' releases the designer's components container before the base form. The Awesomium JSValue fields
' hold values that come back from script. The Declare and DllImport entries give other parts of
' the class direct access to user32 and winmm.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ReadForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the component container throws,
        ' so the window handle is still released.
        Try
            ' When disposing is False the call comes from finalization, where other managed
            ' objects may already be gone, so only the base cleanup runs.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的


    Private WithEvents Panel_Menu As System.Windows.Forms.Panel
    ''' <summary>
    ''' The WithEvents fields let Handles clauses bind event handlers, and assigning a new control
    ''' to one of these fields moves its handlers to that control.
    ''' </summary>
    Private WithEvents Panel_Line6 As System.Windows.Forms.Panel
    Private WithEvents Panel_Line5 As System.Windows.Forms.Panel
    Private WithEvents Panel_Line4 As System.Windows.Forms.Panel
    Private WithEvents Panel_Line3 As System.Windows.Forms.Panel
    Private WithEvents Panel_Line2 As System.Windows.Forms.Panel
    Private WithEvents Panel_Line1 As System.Windows.Forms.Panel
    Private WithEvents Panel_Read As System.Windows.Forms.Panel
    Private WithEvents Label_Read As System.Windows.Forms.Label
    Private WithEvents Panel_ChangeColor As System.Windows.Forms.Panel
    Private WithEvents Label_ChangeColor As System.Windows.Forms.Label
    Private WithEvents Panel_MergeLight As System.Windows.Forms.Panel
    Private WithEvents Label_MergeLight As System.Windows.Forms.Label
    Private WithEvents Panel_Delect As System.Windows.Forms.Panel
    Private WithEvents Label_Delete As System.Windows.Forms.Label
    Private WithEvents Panel_Copy As System.Windows.Forms.Panel
    Private WithEvents Label_Copy As System.Windows.Forms.Label
    Private WithEvents Panel_Dictionary As System.Windows.Forms.Panel
    Private WithEvents Label_Dictionary As System.Windows.Forms.Label
    Private WithEvents Panel_BaiDu As System.Windows.Forms.Panel
    Private WithEvents Label_BaiDu As System.Windows.Forms.Label
    Private WithEvents Panel_MoreLight As System.Windows.Forms.Panel
    Private WithEvents Label_MoreLight As System.Windows.Forms.Label
    Private WithEvents Panel_Light As System.Windows.Forms.Panel
    Private WithEvents Label_Height As System.Windows.Forms.Label
    Private WithEvents Panel_Note As System.Windows.Forms.Panel
    Private WithEvents Label_Note As System.Windows.Forms.Label
    Private WithEvents PictureBox_Note As System.Windows.Forms.PictureBox
    Private WithEvents Panel_MarkColor As System.Windows.Forms.Panel
    Private WithEvents Panel_MarkColorLine1 As System.Windows.Forms.Panel
    Private WithEvents Panel_MarkColorLine2 As System.Windows.Forms.Panel
    Private WithEvents Panel_MarkColorLine3 As System.Windows.Forms.Panel
    Private WithEvents Panel_MarkColorLine4 As System.Windows.Forms.Panel
    Private WithEvents Panel_Porple As System.Windows.Forms.Panel
    Private WithEvents Lab_MarkColorPurple As System.Windows.Forms.Label
    Private WithEvents Panel_Red As System.Windows.Forms.Panel
    Private WithEvents Lab_MarkColorPink As System.Windows.Forms.Label
    Private WithEvents Panel_Bule As System.Windows.Forms.Panel
    Private WithEvents Lab_MarkColorBlue As System.Windows.Forms.Label
    Private WithEvents Panel_Green As System.Windows.Forms.Panel
    Private WithEvents Lab_MarkColorGreen As System.Windows.Forms.Label
    Private WithEvents Panel_Yellow As System.Windows.Forms.Panel
    Private WithEvents Lab_MarkColorYellow As System.Windows.Forms.Label
    Private WithEvents PictureBox_Light As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_MoreLight As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_DIctionary As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_BaiKe As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_Delete As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_Copy As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_Read As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_ChangeColor As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_MergeLight As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_Blue As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_Green As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_Yellow As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_Purple As System.Windows.Forms.PictureBox
    Private WithEvents PictureBox_Red As System.Windows.Forms.PictureBox
    Private WithEvents Panel_OpenNote As System.Windows.Forms.Panel
    ''' <summary>
    ''' DoWork runs on a thread-pool thread, so controls may only be touched from ProgressChanged or
    ''' RunWorkerCompleted, which are raised back on the UI thread.
    ''' </summary>
    Private WithEvents BackgroundWorker_LoadFormUrl As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' These two fields are Friend, unlike the Private controls above, so other code in the same
    ''' assembly can reach them.
    ''' </summary>
    Friend WithEvents DiscussBtn As System.Windows.Forms.Label
    Friend WithEvents RichTextBoxChapter As System.Windows.Forms.RichTextBox

    Public currentBook As Book
    ''' <summary>
    ''' Holds the same Chapter type as chaptersMap, but as an ordered list, while the map finds a
    ''' chapter by string key.
    ''' </summary>
    Private chapters As IList(Of Chapter)
    Private chaptersMap As IDictionary(Of String, Chapter)
    Public currentNote As Note
    Private currentVideo As VideoRecord
    Private Anchor As String
    Private pageValues As Integer
    Private zoomValue As Integer
    ''' <summary>
    ''' JSValue is a variant that may hold a number, string, object or undefined, so it has to be
    ''' type-checked before it is converted.
    ''' </summary>
    Private scrollTop As Awesomium.Core.JSValue
    Public startReadTime As String
    Public clientHeight As Awesomium.Core.JSValue
    ''' <summary>
    ''' These twelve fields share the MIBActionDelegate type. Being Public, any class can assign or
    ''' invoke them, and a field that was never assigned is Nothing.
    ''' </summary>
    Public MIBActionGalleryDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionAudioDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionVideoDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionDummyDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionJumpDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionLocationDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionMarkDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionSpeechDeletgate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionAudioRecordDeletgate As MyResourceInterceptor.MIBActionDelegate
    Public MIBJSObjectReadyDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionNoteAudioDelegate As MyResourceInterceptor.MIBActionDelegate
    Public MIBActionNoteImageDelegate As MyResourceInterceptor.MIBActionDelegate
    ''' <summary>
    ''' This slot uses MIBDelegate rather than MIBActionDelegate, so it has a different signature
    ''' from the slots above.
    ''' </summary>
    Public MIBActionActivityDelegate As MyResourceInterceptor.MIBDelegate
    ''' <summary>
    ''' SpeechVoiceSpeakFlags chooses how SpVoice.Speak behaves, for example whether it returns at
    ''' once (asynchronous) or waits until the text has been spoken.
    ''' </summary>
    Private SpFlags As DotNetSpeech.SpeechVoiceSpeakFlags
    Private voice As DotNetSpeech.SpVoice
    ''' <summary>
    ''' WM_SYSCOMMAND is the Win32 message id, SC_MOVE is the system-menu move command, and
    ''' HTCAPTION is the title-bar hit-test code. &amp;HF010 plus &amp;H2 gives &amp;HF012.
    ''' </summary>
    Public Const WM_SYSCOMMAND As Integer = &H112
    Public Const SC_MOVE As Integer = &HF010
    Public Const HTCAPTION As Integer = &H2
    Private minTime As Integer
    Private sedTime As Integer
    Private _note As Note
    Private minuteStart As Integer
    Private secondStart As Integer
    Private mouseX As Integer
    Private mouseY As Integer

    ''' <summary>
    ''' The id must be unique for this hWnd. Once registered, the key combination arrives as a
    ''' WM_HOTKEY message until UnregisterHotKey is called with the same hWnd and id.
    ''' </summary>
    Public Declare Function RegisterHotKey Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal id As Integer, ByVal fsModifiers As Integer, ByVal virtualKey As Keys) As Boolean

    Public Declare Function UnregisterHotKey Lib "user32.dll" (ByVal hWnd As IntPtr, ByVal id As Integer) As Boolean

    ''' <summary>
    ''' ReleaseCapture ends this thread's mouse capture. Calling it before sending a system move
    ''' command lets Windows take over the drag.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="ReleaseCapture")> _
    Public Shared Function ReleaseCapture() As Boolean
    End Function

    ''' <summary>
    ''' SendMessage is synchronous: it returns only after the target window procedure has handled
    ''' the message.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage")> _
    Public Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean
    End Function

    ''' <summary>
    ''' nBar selects the bar, with 0 for horizontal, 1 for vertical and 2 for a scroll-bar control.
    ''' </summary>
    Public Declare Function GetScrollPos Lib "user32" (ByVal hwnd As IntPtr, ByVal nBar As Integer) As Integer

    ''' <summary>
    ''' The ANSI entry point is bound here. When a reply is wanted, the caller passes a string at
    ''' least uReturnLength characters long as lpstrReturnString, and a non-zero return value is an
    ''' MCI error code.
    ''' </summary>
    Private Declare Function mciSendString Lib "winmm.dll" Alias "mciSendStringA" (ByVal lpstrCommand As String, ByVal lpstrReturnString As String, ByVal uReturnLength As Integer, ByVal hwndCallback As Integer) As Integer

End Class
