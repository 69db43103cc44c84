' Builds a side panel with a search box and three stacked label buttons for notes, resources and
' search, and reports user actions through events rather than acting on them itself. The search
' box is a borderless single-line RichTextBox placed over a stretched PictureBox, and either Enter
' in the box or a click on the picture raises SearchButtonOnClick with the typed text.
' NoteResourceStatus is the shared state that decides which button shows its selected image, both
' when leftRight positions the buttons and when a hover ends. Callers are expected to call
' leftRight to supply the side, the mode and the URL, because the resource and search buttons
' ignore clicks while that URL is empty.
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Public Class MySearchHeadPanel

    Private NoteListBtn As New Label
    Private ResourcesBtn As New Label
    Private SearchBtn As New Label
    ''' <summary>
    ''' Stays empty until leftRight supplies a URL, and while it is empty the resource and search
    ''' clicks return without changing state or raising events.
    ''' </summary>
    Private currentUrl As String = ""

    '设置状态
    Enum LeftAndRignt
        left
        right
    End Enum
    ''' <summary>
    ''' Chooses the buttons' X position in leftRight: 320 for right and 0 for left.
    ''' </summary>
    Public Status As LeftAndRignt = LeftAndRignt.left
    Enum NoteAndResource
        notes
        Resource
        search
    End Enum
    ''' <summary>
    ''' The single source for which button looks selected; click handlers set it before raising
    ''' their event, so listeners read the new mode.
    ''' </summary>
    Public NoteResourceStatus As NoteAndResource = NoteAndResource.notes

    '事件
    Event NoteOnClick(ByVal sender As Object)
    Event ResourceOnClick(ByVal sender As Object)
    Event SearchOnClick(ByVal sender As Object)
    ''' <summary>
    ''' Carries the raw search box text, which may be empty; the panel does no trimming or
    ''' validation.
    ''' </summary>
    Event SearchButtonOnClick(ByVal sender As Object, ByVal searchString As String)

    Private SearchLabel As New PictureBox

    Private SearchText As New RichTextBox


    '加载
    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()


        ' The picture is the visible search field and its click is the search trigger; the text
        ' box added afterwards sits on top of it.
        Me.SearchLabel.Size = New Size(320, 35)
        Me.SearchLabel.Location = New Point(20, 185)
        Me.SearchLabel.BackgroundImage = My.Resources.ReadNoteSearch
        Me.SearchLabel.BackgroundImageLayout = ImageLayout.Stretch

        AddHandler SearchLabel.Click, AddressOf Search_Click
        Me.Controls.Add(SearchLabel)


        ' Borderless, single-line and without scroll bars so it blends into the picture behind it;
        ' leftRight later moves it from (30,183) to (27,190).
        Me.SearchText.BorderStyle = BorderStyle.None
        Me.SearchText.Multiline = False
        Me.SearchText.Size = New Size(265, 25)
        Me.SearchText.Location = New Point(30, 183)
        Me.SearchText.ForeColor = Color.FromArgb(150, 150, 150)
        Me.SearchText.Font = New Font("微软雅黑", 16, System.Drawing.FontStyle.Regular, GraphicsUnit.Pixel)
        Me.SearchText.ScrollBars = RichTextBoxScrollBars.None
        AddHandler SearchText.KeyDown, AddressOf SearchText_KeyDown
        Me.Controls.Add(Me.SearchText)
        SearchText.BringToFront()


    End Sub


    Private Sub SearchText_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        ' KeyData includes modifier keys, so only a bare Enter searches; Shift+Enter or Ctrl+Enter
        ' do not match.
        If e.KeyData = Keys.Enter Then
            RaiseEvent SearchButtonOnClick(Me, Me.SearchText.Text.ToString)
        End If
    End Sub

    ''' <summary>
    ''' Ending a hover restores the image that matches the current mode instead of a fixed default,
    ''' which is why all three leave handlers share AutoBtnImage.
    ''' </summary>
    Private Sub NoteListBtn_MouseLeave()
        AutoBtnImage()
    End Sub
    Private Sub NoteListBtn_MouseMove()
        NoteListBtn.Image = My.Resources.ReadNoteHover
    End Sub
    Private Sub NoteListBtn_Click()
        NoteResourceStatus = NoteAndResource.notes
        RaiseEvent NoteOnClick(Me)
    End Sub

    Private Sub ResourcesBtn_MouseLeave()
        AutoBtnImage()
    End Sub
    Private Sub ResourcesBtn_MouseMove()
        ResourcesBtn.Image = My.Resources.ReadResourceHover
    End Sub
    Private Sub ResourcesBtn_Click()
        ' The same empty-URL guard appears in SearchBtn_Click; the notes button has none and
        ' always switches.
        If currentUrl = "" Then Return
        NoteResourceStatus = NoteAndResource.Resource
        RaiseEvent ResourceOnClick(Me)
    End Sub

    Private Sub SearchBtn_MouseLeave()
        AutoBtnImage()
    End Sub
    Private Sub SearchBtn_MouseMove()
        SearchBtn.Image = My.Resources.ReadSearchHover
    End Sub
    Private Sub SearchBtn_Click()
        If currentUrl = "" Then Return
        NoteResourceStatus = NoteAndResource.search
        RaiseEvent SearchOnClick(Me)
    End Sub

    '绘制
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim gr As Graphics = e.Graphics
        ' The whole surface is cleared before the fixed heading, the separator from x 20 to 340 at
        ' y 160, and the full-height border line at x 0 are drawn.
        gr.Clear(Me.BackColor)
        Using a As New Pen(Color.FromArgb(222, 214, 195)), f As New Font("微软雅黑", 24, System.Drawing.FontStyle.Regular, GraphicsUnit.Pixel), b As New SolidBrush(Color.FromArgb(100, 100, 100)), p As New Pen(Color.FromArgb(209, 192, 165))
            '绘制文字
            gr.DrawString("查找", f, b, New Rectangle(150, 100, 150, 100))
            '绘制线条
            gr.DrawLine(a, 20, 160, 340, 160)
            gr.DrawLine(p, 0, 0, 0, Me.Height)
        End Using

    End Sub
    ''' <summary>
    ''' Fills a rectangle with rounded left corners of radius about 5: for x=0, y=0, width=100,
    ''' height=30 it fills (5,0,95,30), the strip (0,5,10,20), and quarter pies at (0,0) and (0,19)
    ''' of size 11.
    ''' </summary>
    Private Sub FileLeft(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal color As Color)
        Dim myColos As Brush = New SolidBrush(color)
        g.FillRectangle(myColos, x + 5, y, width - 5, height)
        g.FillRectangle(myColos, x, y + 5, 10, height - 10)
        g.FillPie(myColos, x, y, 11, 11, 180, 90) '填充左上角的圆弧  
        g.FillPie(myColos, x, y + height - 11, 11, 11, 90, 90) '填充左下角的圆弧   
    End Sub
    ''' <summary>
    ''' Mirror of FileLeft with rounded right corners: for x=0, width=100, height=30 it fills
    ''' (0,0,95,30), the strip (90,5,10,20), and pies at (89,19) and (89,0).
    ''' </summary>
    Private Sub FileRight(ByVal g As Graphics, ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal color As Color)
        Dim myColos As Brush = New SolidBrush(color)
        g.FillRectangle(myColos, x, y, width - 5, height)
        g.FillRectangle(myColos, x + width - 10, y + 5, 10, height - 10)
        g.FillPie(myColos, x + width - 11, y + height - 11, 11, 11, 360, 90) '填充右下角的圆弧   
        g.FillPie(myColos, x + width - 11, y, 11, 11, 270, 90) '填充右上角的圆弧    
    End Sub


    Public Sub leftRight(ByRef newNote As LeftAndRignt, ByRef newNoteResource As NoteAndResource, ByRef tmpUrl As String)
        '修改搜索框
        Me.SearchText.Text = ""
        ' The text is cleared before the new state is stored, so switching side or mode always
        ' starts with an empty query.
        Status = newNote
        currentUrl = tmpUrl
        NoteResourceStatus = newNoteResource
        ' Both branches place the search controls identically, so only the button column's X
        ' differs.
        If Status = LeftAndRignt.right Then
            Me.SearchLabel.Location = New Point(20, 185)
            Me.SearchText.Location = New Point(27, 190)
            AutoBtnLocation(320)
        ElseIf Status = LeftAndRignt.left Then
            Me.SearchLabel.Location = New Point(20, 185)
            Me.SearchText.Location = New Point(27, 190)
            AutoBtnLocation(0)
        End If
    End Sub

    ''' <summary>
    ''' Public and wired to the picture's Click, so a caller can also trigger a search
    ''' programmatically with the current text.
    ''' </summary>
    Public Sub Search_Click()
        RaiseEvent SearchButtonOnClick(Me, Me.SearchText.Text.ToString)
    End Sub

    '根据当前状态更改按钮的图片
    Private Sub AutoBtnImage()
        ' No image changes if the status matches none of the three values.
        If NoteResourceStatus = NoteAndResource.notes Then
            NoteListBtn.Image = My.Resources.ReadNoteSelected
            ResourcesBtn.Image = My.Resources.ReadResourceNotSelected
            SearchBtn.Image = My.Resources.ReadSearchNotSelected
        ElseIf NoteResourceStatus = NoteAndResource.Resource Then
            NoteListBtn.Image = My.Resources.ReadNoteNotSelected
            ResourcesBtn.Image = My.Resources.ReadResourceSelected
            SearchBtn.Image = My.Resources.ReadSearchNotSelected
        ElseIf NoteResourceStatus = NoteAndResource.search Then
            NoteListBtn.Image = My.Resources.ReadNoteNotSelected
            ResourcesBtn.Image = My.Resources.ReadResourceNotSelected
            SearchBtn.Image = My.Resources.ReadSearchSelected
        End If
    End Sub

    '根据当前状态更改按钮的位置
    Private Sub AutoBtnLocation(ByVal btnLeft As Integer)
        ' Buttons stack at Y 40, 81 and 122, 41 pixels apart; the images set here match
        ' AutoBtnImage, so moving also refreshes the selection look.
        If NoteResourceStatus = NoteAndResource.notes Then
            NoteListBtn.Location = New Point(btnLeft, 40)
            NoteListBtn.Image = My.Resources.ReadNoteSelected
            ResourcesBtn.Location = New Point(btnLeft, 81)
            ResourcesBtn.Image = My.Resources.ReadResourceNotSelected
            SearchBtn.Location = New Point(btnLeft, 122)
            SearchBtn.Image = My.Resources.ReadSearchNotSelected
        ElseIf NoteResourceStatus = NoteAndResource.Resource Then
            NoteListBtn.Location = New Point(btnLeft, 40)
            NoteListBtn.Image = My.Resources.ReadNoteNotSelected
            ResourcesBtn.Location = New Point(btnLeft, 81)
            ResourcesBtn.Image = My.Resources.ReadResourceSelected
            SearchBtn.Location = New Point(btnLeft, 122)
            SearchBtn.Image = My.Resources.ReadSearchNotSelected
        ElseIf NoteResourceStatus = NoteAndResource.search Then
            NoteListBtn.Location = New Point(btnLeft, 40)
            NoteListBtn.Image = My.Resources.ReadNoteNotSelected
            ResourcesBtn.Location = New Point(btnLeft, 81)
            ResourcesBtn.Image = My.Resources.ReadResourceNotSelected
            SearchBtn.Location = New Point(btnLeft, 122)
            SearchBtn.Image = My.Resources.ReadSearchSelected

        End If
    End Sub

    '自动填充文字
    Public Sub AutoSearchText(ByRef tmpText As String)
        ' Setting the text raises no search event; a caller must still call Search_Click or wait
        ' for the user.
        Me.SearchText.Text = tmpText
    End Sub


End Class
