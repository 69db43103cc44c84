' Sets up the reading window's state and its custom title-bar behaviour. The constructor binds
' each MyResourceInterceptor delegate slot to one of this form's callback methods, so actions
' raised from the page content are handled by this form. The fields hold the current chapter,
' section, file and URL, and whether the document and its script object are ready. Other fields
' hold mark, note and activity state, and the panels for chapters, notes, resources and search.
' The close, maximize/restore and minimize buttons each hide the menu and mark-color panels;
' closing also saves pending user activity and queues its upload.
Imports Newtonsoft.Json.Linq
Imports Awesomium.Windows.Forms
Imports Awesomium.Core
Imports System.ComponentModel
Imports Newtonsoft.Json

Partial Public Class ReadForm
    Inherits System.Windows.Forms.Form

    Public ViewStatus As ViewOnResult = ViewOnResult.ContentResult
    Dim currentChapter As Chapter = New Chapter
    Dim currentSection As Section = New Section
    Dim currentFileId As String = ""
    Dim currentUrl As String = ""
    Dim WithEvents myInterceptor As New MyResourceInterceptor

    Dim documentAndJSObjectReady As Integer = 2
    Dim JSObjectReady As Boolean = False
    Dim DocumentReady As Boolean = False

    Dim currentBlacks As New List(Of BlackInfo)
    Dim isBlackScrollTop As Boolean = False
    Dim blackScroll As Integer = 0
    Dim currentBlackInfo As New BlackInfo
    Private IsMaxMin As Boolean = False
    Dim checkFormWidth As Boolean = False
    Dim ShadeWidth As Integer = 50
    Dim readSection As New Section

#Region "与JSObject交互的Delagate"

#End Region

    ''' <summary>
    ''' These are shared singleton instances, and WithEvents lets this form handle their events.
    ''' </summary>
    WithEvents _downloadCenter As DownloadCenter = DownloadCenter.Instance
    Dim WithEvents _unzipCenter As UnzipCenter = UnzipCenter.Instance
    Dim t As New DownloadTaskInfo
    ''' <summary>
    ''' 装章节内容除章节头的panel
    ''' </summary>
    ''' <remarks></remarks>
    Dim ChapterFocusPanel As New PanelNoScrollOnFocus
    Public ChapterListFocusPanel As New PanelNoScrollOnFocus
    Public WithEvents _chapterPanel As New MyChapterPanel
    WithEvents _headChapterPanel As New MyChapterHeadPanel

    ''' <summary>
    ''' 装笔记内容除笔记头的panel
    ''' </summary>
    ''' <remarks></remarks>
    Dim NoteFocusPanel As New PanelNoScrollOnFocus
    Dim NoteListFocusPanel As New PanelNoScrollOnFocus
    Dim NoteInfoListFocusPanel As New PanelNoScrollOnFocus
    WithEvents _headNotePanel As New MyNoteHeadPanel
    WithEvents _notePanel As New MyNotePanel
    WithEvents _noteListPanel As New MyNoteListPanel
    WithEvents _noteCreatePanel As New MyRoundPanel

    ''' <summary>
    ''' 装资源内容的panel
    ''' </summary>
    ''' <remarks></remarks>
    WithEvents _ResourcesHeadPanel As New MyResourcesHeadPanel

    ''' <summary>
    ''' 装搜索内容的panel
    ''' </summary>
    ''' <remarks></remarks>
    Dim SearchFocusPanel As New PanelNoScrollOnFocus
    Dim SearchListFocusPanel As New PanelNoScrollOnFocus
    WithEvents _headSearchPanel As New MySearchHeadPanel
    WithEvents _SearchPanel As New MySearchPanel

    ''' <summary>
    ''' These are the Win32 hit-test codes. Answering WM_NCHITTEST with one of them makes Windows
    ''' treat the cursor point as that edge or corner of the window.
    ''' </summary>
    Dim WM_NCHITTEST As Integer = &H84 'Message which Called at Mouse Move.
    Dim HTLEFT As Integer = 10 'Left Border Position. Mouse Cursor Shape .. <-->
    Dim HTRIGHT As Integer = 11 'Right '' '' '' '' Curosr Shape .. <-->
    Dim HTTOP As Integer = 12 'Top '' '' '' '' Cursor Shape .. |\/|
    Dim HTTOPLEFT As Integer = 13 'Top+Left '' '' '' '' Cursor Shape .. \
    Dim HTTOPRIGHT As Integer = 14 'Top+Right '' '' '' '' Cursor Shape .. /
    Dim HTBOTTOM As Integer = 15 'Bottom ''  ''  '' '' Cursor Shape |/\|
    Dim HTBOTTOMLEFT As Integer = 16 ''At BottomLeft.  '' '' '' Cursor Shape .. / 
    Dim HTBOTTOMRIGHT As Integer = 17 'At BottomRight'' '' '' '' Cursor Shape .. \

    Private Sub ProcessHotkey()
    End Sub

    ''' <summary>
    ''' Exposes ContentBrowser to callers outside the form.
    ''' </summary>
    Public ReadOnly Property TheWebControl() As Awesomium.Windows.Forms.WebControl
        Get
            Return ContentBrowser
        End Get
    End Property

    ''' <summary>
    ''' Each delegate slot is filled once, after InitializeComponent. The speech slot reuses
    ''' OnMIBActionDummyCallback. The activity slot uses a different delegate type, MIBDelegate,
    ''' bound to cm.
    ''' </summary>
    Public Sub New()
        '  该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        MIBActionGalleryDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBActionGalleryCallback)
        MIBActionAudioDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBActionAudioCallback)
        MIBActionVideoDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBActionVideoCallback)
        MIBActionDummyDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBActionDummyCallback)
        MIBActionJumpDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBActionJumpCallback)
        MIBActionLocationDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBActionLocationCallback)
        MIBActionMarkDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBActionMarkCallback)
        MIBActionSpeechDeletgate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBActionDummyCallback)
        MIBJSObjectReadyDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBJSObjectReadyCallback)
        MIBActionNoteAudioDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBNoteAudioCallback)
        MIBActionNoteImageDelegate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBNoteImageCallback)
        MIBActionAudioRecordDeletgate = New MyResourceInterceptor.MIBActionDelegate(AddressOf OnMIBAudioRecordCallback)
        MIBActionActivityDelegate = New MyResourceInterceptor.MIBDelegate(AddressOf cm)
    End Sub

    Public Function GetCurrentBookId() As String
        ' When no book is open, the caller gets an empty string instead of an exception from
        ' reading Nothing.
        If currentBook Is Nothing Then
            Return ""
        End If
        Return currentBook.BookId
    End Function

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
        ' Activity is saved only when the sub-browser is showing and the flag reads YES. The flag
        ' is then cleared so the same activity is not saved a second time.
        If SubContentBrowser.Visible AndAlso isActivity = "YES" Then
            SaveUserActivity()
            isActivity = ""
            Try
                ' RunWorkerAsync throws if the worker is already running, so the upload starts
                ' only when the worker is idle and a user is signed in. Any exception here is
                ' dropped so the form still closes.
                If Not GM.theMainFormBeautiful.UploadUserActivityWorker.IsBusy AndAlso GM.currentUser IsNot Nothing Then
                    GM.theMainFormBeautiful.UploadUserActivityWorker.RunWorkerAsync()
                End If
            Catch ex As Exception
            End Try

        End If
        Me.Close()
    End Sub
    Private Sub ZoomInButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomInButton.Click
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
        If Me.WindowState = FormWindowState.Normal Then
            Me.WindowState = FormWindowState.Maximized
        ElseIf Me.WindowState = FormWindowState.Maximized Then
            ' Marks that this restore to normal size came from the maximize button.
            IsMaxMin = True
            Me.WindowState = FormWindowState.Normal
            ' After restoring, if the content browser is wider than 768 plus the scroll bar width,
            ' the client area is widened to 293 (453 - 160) more than the browser. For example,
            ' with a browser 900 wide and a client 1000 wide, 1000 < 1193, so the client becomes
            ' 1193 wide and keeps its height.
            If ContentBrowser.Width > 768 + SystemInformation.VerticalScrollBarWidth Then
                If Me.ClientSize.Width < 453 - 160 + ContentBrowser.Width Then
                    Me.ClientSize = New Size(453 - 160 + ContentBrowser.Width, Me.ClientSize.Height)
                End If
            End If
        End If
    End Sub
    Private Sub ZoomOutButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZoomOutButton.Click
        Me.WindowState = FormWindowState.Minimized
        Panel_Menu.Visible = False
        Panel_MarkColor.Visible = False
    End Sub

    Dim vPoint As New Point
    Dim userActivity As New UserActivity
    Dim WithEvents _discusslist As New MyReadDiscuss
    Public picSaveBox As New PictureBox

    ''' <summary>
    ''' Declared as Object but compared with the string YES in CloseButton_Click, and reset to an
    ''' empty string after the activity is saved.
    ''' </summary>
    Public isActivity As Object = ""

    ''' <summary>
    ''' The default mark color, as a #rrggbb hex string.
    ''' </summary>
    Dim markColor As String = "#feeb6b"
    Dim _VoiceIndex As Integer = -1
    Dim contentid As Object = ""
    Dim recodefiledid As Object = ""
    Dim panelDis As New Panel
    Dim noteClick As Boolean = False
    Dim resClick As Boolean = False
    Dim searchClick As Boolean = False
    Dim discussClick As Boolean = False

End Class
