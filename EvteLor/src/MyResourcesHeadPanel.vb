''' <summary>
''' A header panel that holds three image labels for notes, resources and search, tracks which of
''' the three modes is selected, and records which side the labels sit on. Clicking a label stores
''' its mode in NoteResourceStatus and then raises the matching event. leftRight stores the side and
''' the mode, stacks the labels at x 0 or at Width minus 40, sets their selected or unselected
''' images and repaints. checkEnabled either re-runs leftRight from the stored state or disables
''' every label and gives it its disabled image. Mouse moves show hover images, mouse-leave restores
''' the images from the stored mode, and OnPaint draws a caption and a divider line.
''' </summary>
Public Class MyResourcesHeadPanel
    ''' <summary>
    ''' Each event passes this panel as sender, and the clicked mode is already in
    ''' NoteResourceStatus when the event fires, so a handler can read it there.
    ''' </summary>
    Public Event NoteOnClick(ByVal sender As Object)
    Public Event ResourceOnClick(ByVal sender As Object)
    Public Event SearchOnClick(ByVal sender As Object)

    Public Enum LeftAndRignt
        left
        right
    End Enum
    Public Enum NoteAndResource
        notes
        Resource
        search
    End Enum

    Dim NoteListBtn As New Label
    Dim ResourcesBtn As New Label
    Dim SearchBtn As New Label

    ''' <summary>
    ''' The side the labels were last placed on; checkEnabled reads it when re-enabling so the same
    ''' layout comes back.
    ''' </summary>
    Public Status As LeftAndRignt = LeftAndRignt.left
    ''' <summary>
    ''' The selected mode; AutoBtnImage and AutoBtnLocation use it to choose which label gets its
    ''' Selected image.
    ''' </summary>
    Public NoteResourceStatus As NoteAndResource = NoteAndResource.notes
    Public Sub New()

        InitializeComponent()
    End Sub

    Private Sub NoteListBtn_MouseLeave()
        AutoBtnImage()
    End Sub

    Private Sub NoteListBtn_MouseMove()
        ' The hover image stays until MouseLeave calls AutoBtnImage, which puts back the image
        ' chosen from NoteResourceStatus.
        NoteListBtn.Image = My.Resources.ReadNoteHover
    End Sub

    Private Sub NoteListBtn_Click()
        ' The click only changes state and raises the event; the label's Selected image appears on
        ' the next MouseLeave or leftRight call.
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
        NoteResourceStatus = NoteAndResource.search
        RaiseEvent SearchOnClick(Me)
    End Sub


    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        '-----------------------------------------------------------------
        Using greyPen As New Pen(Color.FromArgb(&HDE, &HD6, &HC3)), captionFont As New Font("微软雅黑", 18, FontStyle.Regular, GraphicsUnit.Pixel), captionBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
            g.DrawString("本章资源", captionFont, captionBrush, New Rectangle(130, 100, 150, 100))
            g.DrawLine(greyPen, 20, 160, 300, 160)
        End Using
    End Sub

    '屏蔽
    Public Sub checkEnabled(ByRef isEnabled As Boolean)
        ' When enabling, positions and images are rebuilt from Status and NoteResourceStatus; when
        ' disabling, only the images change and the labels keep their places.
        If isEnabled Then
            '显示全景
            NoteListBtn.Enabled = True
            ResourcesBtn.Enabled = True
            SearchBtn.Enabled = True
            '显示列表信息，如果不是，更改为不是时的贴图
            leftRight(Status, NoteResourceStatus)

        Else
            NoteListBtn.Enabled = False
            '防止第一次Disable的时候出不来Disable的图片
            NoteListBtn.Image = My.Resources.ReadNoteDisable

            ResourcesBtn.Enabled = False
            ResourcesBtn.Image = My.Resources.ResourceDisable
            SearchBtn.Enabled = False
            SearchBtn.Image = My.Resources.ReadSearchDisable
        End If

    End Sub

    '左-右对齐
    Public Sub leftRight(ByRef newNote As LeftAndRignt, ByRef newNoteResource As NoteAndResource)
        ' The ByRef arguments are only read here, so the caller's variables are not changed.
        Status = newNote
        NoteResourceStatus = newNoteResource

        ' On the right, x is Width minus 40, so a width of 320 gives x 280; a Status that is
        ' neither left nor right moves nothing, but the panel is still repainted.
        If Status = LeftAndRignt.right Then
            'Label出现
            AutoBtnLocation(Me.Width - 40)
        ElseIf Status = LeftAndRignt.left Then
            AutoBtnLocation(0)
        End If
        ' Invalidate makes OnPaint redraw the caption and the divider line.
        Me.Invalidate()

    End Sub

    '自动调整SelectNOtSelect
    Private Sub AutoBtnImage()
        ' If the mode matches none of the three values, every image is left as it is.
        If NoteResourceStatus = NoteAndResource.notes Then '笔记
            NoteListBtn.Image = My.Resources.ReadNoteSelected
            ResourcesBtn.Image = My.Resources.ReadResourceNotSelected
            SearchBtn.Image = My.Resources.ReadSearchNotSelected
        ElseIf NoteResourceStatus = NoteAndResource.Resource Then '资源
            NoteListBtn.Image = My.Resources.ReadNoteNotSelected
            ResourcesBtn.Image = My.Resources.ReadResourceSelected
            SearchBtn.Image = My.Resources.ReadSearchNotSelected
        ElseIf NoteResourceStatus = NoteAndResource.search Then '搜索
            NoteListBtn.Image = My.Resources.ReadNoteNotSelected
            ResourcesBtn.Image = My.Resources.ReadResourceNotSelected
            SearchBtn.Image = My.Resources.ReadSearchSelected
        End If
    End Sub

    '自动调整BtnLocation
    Private Sub AutoBtnLocation(ByVal btnLeft As Integer)
        ' The labels go in one column at y 40, 81 and 122, which is 41 pixels apart, and get the
        ' same images AutoBtnImage would choose.
        If NoteResourceStatus = NoteAndResource.notes Then '笔记
            'note
            NoteListBtn.Location = New Point(btnLeft, 40)
            NoteListBtn.Image = My.Resources.ReadNoteSelected
            'resource
            ResourcesBtn.Location = New Point(btnLeft, 81)
            ResourcesBtn.Image = My.Resources.ReadResourceNotSelected
            'search
            SearchBtn.Location = New Point(btnLeft, 122)
            SearchBtn.Image = My.Resources.ReadSearchNotSelected

        ElseIf NoteResourceStatus = NoteAndResource.Resource Then  '资源
            'note
            NoteListBtn.Location = New Point(btnLeft, 40)
            NoteListBtn.Image = My.Resources.ReadNoteNotSelected
            'resource
            ResourcesBtn.Location = New Point(btnLeft, 81)
            ResourcesBtn.Image = My.Resources.ReadResourceSelected
            'search
            SearchBtn.Location = New Point(btnLeft, 122)
            SearchBtn.Image = My.Resources.ReadSearchNotSelected

        ElseIf NoteResourceStatus = NoteAndResource.search Then '搜索

            'note
            NoteListBtn.Location = New Point(btnLeft, 40)
            NoteListBtn.Image = My.Resources.ReadNoteNotSelected
            'resource
            ResourcesBtn.Location = New Point(btnLeft, 81)
            ResourcesBtn.Image = My.Resources.ReadResourceNotSelected
            'search
            SearchBtn.Location = New Point(btnLeft, 122)
            SearchBtn.Image = My.Resources.ReadSearchSelected
        End If
    End Sub

End Class
