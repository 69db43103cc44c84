''' <summary>
''' Shows the images of a note one at a time, with paging, zooming and drag panning. LoadGallery
''' reads a list of image ids and a start index from a URL query string, and it must run after
''' currentBook is set because each image file is found under that book's folder. The current index
''' lives in pictureBox.Tag, the unscaled image in img_ori and the zoom step in zoomtime.
''' ZoomPicture rebuilds the box size from these on load, on each zoom click and on each page
''' change. Mouse-move picks a pan cursor that the click handler reads to choose a direction, and
''' the close button leaves the shown image's id in currentImageId.
''' </summary>
Public Class NoteImageForm
    Declare Function ReleaseCapture Lib "user32.dll" () As Boolean '取得鼠标捕获
    Declare Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Boolean '对按在标题上的鼠标进行处理
    Public Const WM_SYSCOMMAND As Integer = &H112
    Public Const SC_MOVE As Integer = &HF010
    Public Const HTCAPTION As Integer = 2

    ''' <summary>
    ''' Screen position of the cursor at the previous drag step; each move updates it, so panning
    ''' adds only the change since the last event.
    ''' </summary>
    Private mouseDownPoint As New Point
    Private pictureBoxPoint As New Point
    ''' <summary>
    ''' True between a left press and the release on the picture; only then does mouse-move pan it.
    ''' </summary>
    Private isSelected As Boolean = False
    ''' <summary>
    ''' Number of zoom steps above the base size; CheckZoomBtn keeps it between 0 and 15 by
    ''' disabling the buttons at the ends.
    ''' </summary>
    Dim zoomtime As Integer = 0
    ''' <summary>
    ''' Unscaled source image that ZoomPicture restores before every resize; this form disposes it
    ''' on page change and on close.
    ''' </summary>
    Private img_ori As Image
    Public currentBook As Book = Nothing

    ''' <summary>
    ''' Image ids from the query, in page order; pictureBox.Tag indexes into it.
    ''' </summary>
    Private uuidArray As String()
    Public currentImageId As String

    Public Sub New()
        InitializeComponent()
        ' These handlers have no Handles clause, so they are wired here once, after the controls
        ' exist.
        AddHandler ZoomOutBtn.Click, AddressOf ZoomOutBtn_Click
        AddHandler ZoomInBtn.Click, AddressOf ZoomInBtn_Click
        AddHandler pictureBox.Click, AddressOf pictureBox_Click
        AddHandler pictureBox.MouseUp, AddressOf pictureBox_MouseUp
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        ' Callers see OK and can read currentImageId, the id at the index now shown, which after
        ' paging can differ from the one the form opened with.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        currentImageId = uuidArray(Me.pictureBox.Tag)
        Me.Close()
    End Sub

    Private Sub CloseButton_MouseLeave(sender As Object, e As EventArgs) Handles CloseButton.MouseLeave
        Me.CloseButton.Image = My.Resources.ReadGalleryClose
    End Sub

    Private Sub CloseButton_MouseMove(sender As Object, e As MouseEventArgs) Handles CloseButton.MouseMove
        Me.CloseButton.Image = My.Resources.ReadGalleryCloseHover
    End Sub

    Private Sub ZoomOutBtn_MouseLeave(sender As Object, e As EventArgs) Handles ZoomOutBtn.MouseLeave
        ' Restores the active image only when enabled, so a greyed-out button set by CheckZoomBtn
        ' keeps its grey image.
        If (ZoomOutBtn.Enabled) Then
            ZoomOutBtn.Image = My.Resources.zoom_out_active
        End If
    End Sub

    Private Sub ZoomOutBtn_MouseMove(sender As Object, e As MouseEventArgs) Handles ZoomOutBtn.MouseMove
        ZoomOutBtn.Image = My.Resources.zoom_out_hover
    End Sub

    Private Sub ZoomInBtn_MouseLeave(sender As Object, e As EventArgs) Handles ZoomInBtn.MouseLeave
        If (ZoomInBtn.Enabled) Then
            ZoomInBtn.Image = My.Resources.zoom_in_active
        End If
    End Sub

    Private Sub ZoomInBtn_MouseMove(sender As Object, e As MouseEventArgs) Handles ZoomInBtn.MouseMove
        ZoomInBtn.Image = My.Resources.zoom_in_hover
    End Sub

    Private Sub pictureBox_MouseDown(sender As Object, e As MouseEventArgs) Handles pictureBox.MouseDown
        If (e.Button = MouseButtons.Left) Then
            mouseDownPoint.X = Cursor.Position.X
            mouseDownPoint.Y = Cursor.Position.Y
            isSelected = True
        End If
    End Sub

    Private Sub pictureBox_MouseMove(sender As Object, e As MouseEventArgs) Handles pictureBox.MouseMove
        ' Moves the box by the cursor's change since the last event: a move from (100,100) to
        ' (110,95) shifts it 10 right and 5 up, then stores (110,95) as the new base.
        If (isSelected AndAlso Me.IsMouseInPanel) Then
            pictureBox.Left = pictureBox.Left + Cursor.Position.X - mouseDownPoint.X
            pictureBox.Top = pictureBox.Top + Cursor.Position.Y - mouseDownPoint.Y
            mouseDownPoint.X = Cursor.Position.X
            mouseDownPoint.Y = Cursor.Position.Y
        End If

        ' Splits the box into halves in its own coordinates; for a 400-wide box the left half
        ' covers x 0 to 199 and the right starts at 200. The cursor set here is what
        ' pictureBox_Click reads, and no west cursor is shown at index 0 nor an east one at the
        ' last index, so paging stops at both ends.
        Dim leftRect As New Rectangle(0, 0, pictureBox.Width / 2, pictureBox.Height)
        Dim rightRect As New Rectangle(pictureBox.Width / 2, 0, pictureBox.Width / 2, pictureBox.Height)

        If leftRect.Contains(e.X, e.Y) AndAlso pictureBox.Tag <> 0 Then
            pictureBox.Cursor = Cursors.PanWest
        ElseIf rightRect.Contains(e.X, e.Y) AndAlso (pictureBox.Tag + 1) <> uuidArray.Count Then
            pictureBox.Cursor = Cursors.PanEast
        Else
            pictureBox.Cursor = Cursors.Default
        End If
    End Sub

    Private Function IsMouseInPanel() As Boolean
        ' Converts the screen cursor to form coordinates and tests it against the panel's bounds
        ' with strict comparisons, so a point on the edge counts as outside.
        If picturePanel.Left < Me.PointToClient(Cursor.Position).X Then
            If Me.PointToClient(Cursor.Position).X < picturePanel.Left + picturePanel.Width Then
                If picturePanel.Top < Me.PointToClient(Cursor.Position).Y Then
                    If Me.PointToClient(Cursor.Position).Y < picturePanel.Top + picturePanel.Height Then
                        Return True
                    End If
                End If
            End If
        End If

        Return False
    End Function

#Region "加载备注页面图片"
    Public Sub LoadGallery(ByVal urlstring As String)
        ' Expects a query with uuids (comma-separated ids), uuid (the image to open) and img_index
        ' (its zero-based page); with an empty query nothing is loaded.
        Dim sCurrentUri As New System.Uri(urlstring)

        Dim coll = System.Web.HttpUtility.ParseQueryString(sCurrentUri.Query) '取相应的参数

        If coll Is Nothing OrElse coll.Count = 0 Then '参数为空的话
            Return
        End If
        Dim uuids As String = coll("uuids")

        uuidArray = uuids.Split(",")

        Dim imageId As String = coll.Item("uuid")

        ' Image files live under the user data folder, in the book's imagefile\IMAGE folder, named
        ' by id with a .jpg extension.
        pictureBox.Image = Image.FromFile(IO.Path.Combine(GM.userDataPath, Me.currentBook.BookId, "imagefile", "IMAGE", imageId + ".jpg"))
        OperateClass.SetSuitPictureBox(pictureBox, picturePanel)

        img_ori = pictureBox.Image
        pictureBox.Tag = coll.Item("img_index")
        ' The label is one-based: img_index 0 with five ids reads 1/5.
        Me.pageLabel.Text = (CDbl(coll.Item("img_index")) + 1) & "/" & uuidArray.Count

        Me.MinimumSize = New Size(420, 370)
    End Sub

    Private Sub CheckZoomBtn()
        ' At 15 steps the picture is four times the base size and zoom-in stops; at 0 zoom-out
        ' stops, so the buttons never take zoomtime below zero.
        If (zoomtime >= 15) Then
            Me.ZoomInBtn.Enabled = False
            Me.ZoomInBtn.Image = My.Resources.zoom_in_grey
        ElseIf (zoomtime <> 15) Then
            Me.ZoomInBtn.Enabled = True
            Me.ZoomInBtn.Image = My.Resources.zoom_in_active
        End If

        If (zoomtime <= 0) Then
            Me.ZoomOutBtn.Enabled = False
            Me.ZoomOutBtn.Image = My.Resources.zoom_out_grey
        ElseIf (zoomtime <> 0) Then
            Me.ZoomOutBtn.Enabled = True
            Me.ZoomOutBtn.Image = My.Resources.zoom_out_active
        End If
    End Sub

#End Region

    Private Sub NoteImageForm_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        CloseButton.top = 0
        ' Keeps the close button in the top-right corner, 30 pixels from the right of the client
        ' area, and the zoom bar centred along the bottom of the form.
        CloseButton.left = ClientSize.Width - 30
        Me.zoomPanel.Location = New Point((Width - zoomPanel.Width) / 2, Height - zoomPanel.Height)

    End Sub

    Private Sub NoteImageForm_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        ' Releasing capture and sending a system move command (&HF012 is SC_MOVE plus HTCAPTION)
        ' lets the user drag the window from any bare spot on the form; this is skipped when
        ' maximized.
        If (Me.WindowState <> FormWindowState.Maximized) Then
            ReleaseCapture()
            '给系统发送移动窗口的消息
            SendMessage(Me.Handle, WM_SYSCOMMAND, &HF012, 0)
        End If
    End Sub

    Private Sub NoteImageForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The picture area fills the form, under the close button and the zoom bar.
        picturePanel.Dock = DockStyle.Fill
        zoomPanel.BringToFront()
        CloseButton.BringToFront()
        ' Starting at step 0 shows the base size and greys out zoom-out.
        zoomtime = 0
        ZoomPicture()
    End Sub

    Private Sub ZoomInBtn_Click(sender As Object, e As EventArgs)
        zoomtime += 1
        ZoomPicture()
    End Sub

    Private Sub ZoomOutBtn_Click(sender As Object, e As EventArgs)
        zoomtime -= 1
        ZoomPicture()
    End Sub

    ''' <summary>
    ''' Each zoom step adds a fifth of the fitted size, kept centred in the panel.
    ''' </summary>
    Private Sub ZoomPicture()
        If img_ori IsNot Nothing Then
            pictureBox.Image = img_ori
            ' The size starts again from img_ori as SetSuitPictureBox sizes it, so steps do not
            ' compound: at step 3 a 500×300 box becomes 800×480, and in a 600×400 panel it is
            ' placed at (-100,-40).
            OperateClass.SetSuitPictureBox(pictureBox, picturePanel)
            Dim w As Integer = CInt(pictureBox.Width * (1 + zoomtime * 0.2))
            Dim h As Integer = CInt(pictureBox.Height * (1 + zoomtime * 0.2))
            pictureBox.Bounds = New Rectangle((picturePanel.Width - w) \ 2, (picturePanel.Height - h) \ 2, w, h)
        End If
        CheckZoomBtn()
    End Sub

    ''' <summary>
    ''' A click on the left half (PanWest cursor) shows the previous image, on the right half
    ''' (PanEast) the next one.
    ''' </summary>
    Private Sub pictureBox_Click(sender As Object, e As EventArgs)
        Dim index As Integer = CInt(pictureBox.Tag)
        If pictureBox.Cursor = Cursors.PanWest Then
            index -= 1
        ElseIf pictureBox.Cursor = Cursors.PanEast Then
            index += 1
        Else
            Return
        End If
        ' The new image is loaded and shown through ZoomPicture before the old one is disposed, so
        ' the box never paints a disposed image; zoom resets to step 0 for each page.
        Dim oldImage As Image = img_ori
        img_ori = Image.FromFile(IO.Path.Combine(GM.userDataPath, Me.currentBook.BookId, "imagefile", "IMAGE", uuidArray(index) + ".jpg"))
        pictureBox.Tag = index.ToString()
        Me.pageLabel.Text = (index + 1) & "/" & uuidArray.Count
        zoomtime = 0
        ZoomPicture()
        If oldImage IsNot Nothing Then oldImage.Dispose()
    End Sub

    Private Sub pictureBox_MouseUp(sender As Object, e As MouseEventArgs)
        ' Ends the drag started in pictureBox_MouseDown.
        isSelected = False
    End Sub

    Private Sub pictureBox_MouseEnter(sender As Object, e As EventArgs) Handles pictureBox.MouseEnter
        pictureBox.Focus()
        OperateClass.resetPic(pictureBox)
    End Sub

    Private Sub NoteImageForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' Detaches the image from the box before disposing it, so nothing paints it afterwards.
        pictureBox.Image = Nothing
        If img_ori IsNot Nothing Then
            img_ori.Dispose()
            img_ori = Nothing
        End If
    End Sub
End Class
