''' <summary>
''' A header panel for a reading view that holds a search box and a row of four clickable filter
''' labels it paints itself. The search box raises SearchButtonOnClick with its text, either when
''' Enter is pressed or when the search label is clicked. A click on one of the filter labels writes
''' the chosen flag into ReadForm.nQuery.MineOrOurs and raises NoteMineOrOursOnClick. OnPaint reads
''' that same flag back to draw the chosen label in orange. leftRight is the entry point for the
''' owner: it sets which side the panel sits on, which tab is active and the current URL, and then
''' lays out the search controls and tab buttons to match.
''' </summary>
Public Class MyNoteHeadPanel
    Private NoteListBtn As New Label
    Private ResourcesBtn As New Label
    Private SearchBtn As New Label
    ''' <summary>
    ''' Set only by leftRight; while it is empty, ResourcesBtn_Click and SearchBtn_Click return
    ''' without changing the active tab or raising an event.
    ''' </summary>
    Private currentUrl As String = ""
    ''' <summary>
    ''' Chooses the horizontal layout in leftRight, and is replaced on every call to it.
    ''' </summary>
    Public Status As LeftAndRignt = LeftAndRignt.left
    ''' <summary>
    ''' Decides which of the three tab images is shown as selected, in both AutoBtnImage and
    ''' AutoBtnLocation.
    ''' </summary>
    Public NoteResourceStatus As NoteAndResource = NoteAndResource.notes
    Public Event NoteTypeCheckOnClick(ByVal sender As Object)
    Public Event NoteOnClick(ByVal sender As Object)
    Public Event ResourceOnClick(ByVal sender As Object)
    Public Event SearchOnClick(ByVal sender As Object)
    Public Event NoteMineOrOursOnClick(ByVal sender As Object)

    Public Sub New()

        ' 此调用是设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        SearchLabel.AutoSize = False
        ' The label serves as the image frame and click target of the search box, and the
        ' borderless text box is placed inside it at a 10 px offset.
        SearchLabel.Size = New Size(289, 35)
        SearchLabel.Location = New Point(20, 40)
        SearchLabel.Image = My.Resources.ReadNoteSearch
        AddHandler SearchLabel.Click, AddressOf Search_Click

        Me.Controls.Add(SearchLabel)

        SearchText.BorderStyle = BorderStyle.None
        SearchText.Multiline = False
        SearchText.Size = New Size(240, 25)
        SearchText.Location = New Point(30, 43)
        SearchText.ForeColor = Color.FromArgb(150, 150, 150)
        SearchText.Font = New Font("微软雅黑", 16, FontStyle.Regular, GraphicsUnit.Pixel)
        SearchText.ScrollBars = RichTextBoxScrollBars.None
        AddHandler SearchText.KeyDown, AddressOf SearchText_KeyDown
        Me.Controls.Add(SearchText)
        ' Keeps the text box above the label added earlier, so the label image does not cover the
        ' typed text.
        SearchText.BringToFront()

    End Sub

    ''' <summary>
    ''' Leaving a button drops its hover image and restores the selected or unselected images from
    ''' NoteResourceStatus.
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
        ' With no URL set, the click is ignored and the active tab stays as it was.
        If currentUrl = "" Then
            Return
        End If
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
        If currentUrl = "" Then
            Return
        End If
        NoteResourceStatus = NoteAndResource.search
        RaiseEvent SearchOnClick(Me)
    End Sub

    Private Sub SearchText_KeyDown(sender As Object, e As KeyEventArgs)
        ' KeyData includes modifier keys, so this matches a plain Enter only; Shift+Enter or
        ' Ctrl+Enter raise nothing.
        If e.KeyData = Keys.Enter Then
            ' Raises the same event as Search_Click, so pressing Enter and clicking the label
            ' reach handlers identically.
            RaiseEvent SearchButtonOnClick(Me, SearchText.Text.ToString)
        End If
    End Sub

    Public Enum LeftAndRignt
        left = 0
        right = 1
    End Enum

    Public Enum NoteAndResource
        notes = 0
        Resource = 1
        search = 2
    End Enum


    Private SearchLabel As New Label
    Private SearchText As New RichTextBox
    Public Event SearchButtonOnClick(ByVal sender As Object, ByVal searchString As String)
    ''' <summary>
    ''' The label rectangles drawn here must match the hit rectangles in MyNoetTypePanel_Click, or
    ''' clicks would land beside the text.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)

        Dim g As Graphics = e.Graphics
        g.Clear(BackColor)

        ' All pens, brushes and fonts are created per paint and released by the Using block when
        ' it ends.
        Using linePen As New Pen(Color.FromArgb(222, 214, 195)), titleFont As New Font("微软雅黑", 18, FontStyle.Regular, GraphicsUnit.Pixel), greyBrush As New SolidBrush(Color.FromArgb(100, 100, 100)), orangeBrush As New SolidBrush(Color.FromArgb(244, 125, 49)), afont As New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel), borderPen As New Pen(Color.FromArgb(209, 192, 165))
            g.DrawLine(linePen, 20, 219, 340, 219)
            g.DrawString("标注", titleFont, greyBrush, New Rectangle(155, 120, 50, 30))

            ' Exactly one label gets the orange brush; if the flag matches none of the four
            ' values, no filter labels are drawn at all.
            If ReadForm.nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.Mine Then
                g.DrawString("我的标注", afont, orangeBrush, New Rectangle(40, 180, 65, 20))
                g.DrawString("班课教师", afont, greyBrush, New Rectangle(120, 180, 65, 20))
                g.DrawString("班课学生", afont, greyBrush, New Rectangle(200, 180, 65, 20))
                g.DrawString("全部标注", afont, greyBrush, New Rectangle(280, 180, 65, 20))
            ElseIf ReadForm.nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.Teacher Then
                g.DrawString("我的标注", afont, greyBrush, New Rectangle(40, 180, 65, 20))
                g.DrawString("班课教师", afont, orangeBrush, New Rectangle(120, 180, 65, 20))
                g.DrawString("班课学生", afont, greyBrush, New Rectangle(200, 180, 65, 20))
                g.DrawString("全部标注", afont, greyBrush, New Rectangle(280, 180, 65, 20))
            ElseIf ReadForm.nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.Classmate Then
                g.DrawString("我的标注", afont, greyBrush, New Rectangle(40, 180, 65, 20))
                g.DrawString("班课教师", afont, greyBrush, New Rectangle(120, 180, 65, 20))
                g.DrawString("班课学生", afont, orangeBrush, New Rectangle(200, 180, 65, 20))
                g.DrawString("全部标注", afont, greyBrush, New Rectangle(280, 180, 65, 20))
            ElseIf ReadForm.nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.All Then
                g.DrawString("我的标注", afont, greyBrush, New Rectangle(40, 180, 65, 20))
                g.DrawString("班课教师", afont, greyBrush, New Rectangle(120, 180, 65, 20))
                g.DrawString("班课学生", afont, greyBrush, New Rectangle(200, 180, 65, 20))
                g.DrawString("全部标注", afont, orangeBrush, New Rectangle(280, 180, 65, 20))
            End If

            ' Draws a one-pixel border down the left edge at x = 0, over the full height of the
            ' panel.
            g.DrawLine(borderPen, 0, 0, 0, Height)
        End Using
    End Sub

    ''' <summary>
    ''' Hit-tests the click against the four painted label rectangles. Rectangle.Contains includes
    ''' the left and top edges but excludes the right and bottom ones: a click at (130, 190) falls
    ''' in 120–184 × 180–199 and selects Teacher, while a click at (110, 190) lies in the gap
    ''' between labels and changes nothing.
    ''' </summary>
    Private Sub MyNoetTypePanel_Click(sender As Object, e As MouseEventArgs) Handles Me.Click
        Dim mineArea As New Rectangle(40, 180, 65, 20)
        Dim teacher As New Rectangle(120, 180, 65, 20)
        Dim classmate As Rectangle = New Rectangle(200, 180, 65, 20)
        Dim all As New Rectangle(280, 180, 65, 20)
        If mineArea.Contains(e.X, e.Y) Then
            ' The flag is stored before the event is raised, so handlers already see the new
            ' selection.
            ReadForm.nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.Mine
            RaiseEvent NoteMineOrOursOnClick(Me)
        ElseIf teacher.Contains(e.X, e.Y) Then
            ReadForm.nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.Teacher
            RaiseEvent NoteMineOrOursOnClick(Me)
        ElseIf classmate.Contains(e.X, e.Y) Then
            ReadForm.nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.Classmate
            RaiseEvent NoteMineOrOursOnClick(Me)
        ElseIf all.Contains(e.X, e.Y) Then
            ReadForm.nQuery.MineOrOurs = NoteQuery.MineOrOursFlag.All
            RaiseEvent NoteMineOrOursOnClick(Me)
        End If
    End Sub


    ''' <summary>
    ''' Clears the search text and stores all three arguments, which are only read despite being
    ''' ByRef. On the right side the search box moves to x = 20 and the buttons to x = 320; on the
    ''' left side the search box moves to x = 50 and the buttons to x = 0.
    ''' </summary>
    Public Sub leftRight(ByRef newNote As MyNoteHeadPanel.LeftAndRignt, ByRef newNoteResource As MyNoteHeadPanel.NoteAndResource, ByRef tmpUrl As String)
        SearchText.Text = ""
        Me.Status = newNote
        currentUrl = tmpUrl
        Me.NoteResourceStatus = newNoteResource
        If Status = LeftAndRignt.right Then
            SearchLabel.Location = New Point(20, 40)
            ' The y of 46 here differs from the 43 set in the constructor, so the text box shifts
            ' 3 px after the first call.
            SearchText.Location = New Point(30, 46)
            AutoBtnLocation(320)
        ElseIf Status = LeftAndRignt.left Then
            SearchLabel.Location = New Point(50, 40)
            SearchText.Location = New Point(60, 46)
            AutoBtnLocation(0)
        End If
    End Sub

    ''' <summary>
    ''' Public so that other code can trigger a search with whatever text is currently typed.
    ''' </summary>
    Public Sub Search_Click()
        RaiseEvent SearchButtonOnClick(Me, SearchText.Text.ToString)
    End Sub

    ''' <summary>
    ''' Sets all three images on each call, so exactly one button appears selected for any of the
    ''' three enum values.
    ''' </summary>
    Private Sub AutoBtnImage()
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

    ''' <summary>
    ''' Stacks the three buttons in one column at x = btnLeft, 41 px apart at y = 40, 81 and 122,
    ''' and applies the same selected images as AutoBtnImage.
    ''' </summary>
    Private Sub AutoBtnLocation(btnLeft As Integer)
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
End Class
