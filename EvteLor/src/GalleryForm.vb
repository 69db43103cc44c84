''' <summary>
''' Displays an image gallery described by a URL's query string. LoadGallery parses the title, the
''' image count, the start index and each item's title, source and description, then ShowGallery
''' builds a row of 50-pixel thumbnails and starts GalleryImageLoaderWorker. Each worker pass loads
''' one not-yet-loaded image from currentBook. The completion handler then sets that thumbnail,
''' draws the default image once and restarts the worker until every item is loaded. The
''' galleryCount field holds the gallery being shown, and GalleryTitle.Tag holds the displayed
''' item's index, offset by isGalleryThumbnailOnClicked; the thumbnail and picture click handlers
''' both read and update these. Dragging the form, the picture or the title moves the window.
''' </summary>
Public Class GalleryForm
    ''' <summary>
    ''' The gallery being shown, despite its name. ShowGallery sets it even when it only cancels a
    ''' running load, so the completion handler can compare it with the worker's result and lay out
    ''' the newer gallery.
    ''' </summary>
    Public galleryCount As GalleryInfo
    ''' <summary>
    ''' DoWork reads every image through this object, so it has to be assigned before a gallery is
    ''' shown. Any exception during the load is caught in DoWork and reported by a message box.
    ''' </summary>
    Public currentBook As Book = Nothing
    ''' <summary>
    ''' Form-drag state in screen coordinates. MouseDown sets it, MouseMove applies and refreshes
    ''' the deltas, and MouseUp or MouseLeave ends the drag.
    ''' </summary>
    Private beginMove As Boolean = False
    Private currentXPosition As Integer = 0
    Private currentYPosition As Integer = 0
    ''' <summary>
    ''' Press point in the picture's or title's own client coordinates. The matching MouseMove
    ''' handlers move the form by the pointer's offset from this point.
    ''' </summary>
    Private startX As Integer = 0
    Private startY As Integer = 0
    ''' <summary>
    ''' Declared without a type, so it holds an Object. When it is set, GalleryTitle.Tag holds the
    ''' shown index minus one, and navigation and ChangeShadow add one to compensate.
    ''' </summary>
    Private isGalleryThumbnailOnClicked = False


    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click
        Close()
    End Sub

    Private Sub CloseButton_MouseLeave(sender As Object, e As EventArgs) Handles CloseButton.MouseLeave
        CloseButton.Image = My.Resources.ReadGalleryClose
    End Sub

    ''' <summary>
    ''' MouseMove rather than MouseEnter applies the hover image, so it is reassigned on every
    ''' pointer move over the button.
    ''' </summary>
    Private Sub CloseButton_MouseMove(sender As Object, e As MouseEventArgs) Handles CloseButton.MouseMove
        CloseButton.Image = My.Resources.ReadGalleryCloseHover
    End Sub

    ''' <summary>
    ''' Expected keys are title, imgCount, index, and titleN, imgSrcN and descN for N from 0. For
    ''' example, ?title=A&amp;imgCount=2&amp;index=1&amp;imgSrc0=a.jpg&amp;imgSrc1=b.jpg gives two
    ''' items with default index 1. A string that System.Uri cannot parse throws out of this method.
    ''' </summary>
    Public Sub LoadGallery(urlstring As String)
        Dim uri As New System.Uri(urlstring)
        Dim collection As System.Collections.Specialized.NameValueCollection = System.Web.HttpUtility.ParseQueryString(uri.Query)
        If collection IsNot Nothing Then
            ' A URL without a query yields no keys, and the method returns without touching the
            ' form.
            If collection.Count = 0 Then
                Return
            End If
            Dim s As String = ""
            Dim gallery As New GalleryInfo
            ' This local Integer shadows the galleryCount field for the rest of the method; the
            ' field is only set later, in ShowGallery.
            Dim galleryCount As Integer = 0
            gallery.Title = collection.Item("title")
            s = collection.Item("imgCount")
            ' A missing imgCount gives Nothing, which IsNumeric rejects, so nothing is shown.
            If IsNumeric(s) = False Then
                Return
            End If
            galleryCount = CInt(s)

            s = collection.Item("index")
            ' A missing index key also matches here, because VB compares Nothing equal to an empty
            ' string; s then becomes "0".
            If s = "" Then
                'for backward compat.
                s = 0
            End If
            ' A non-numeric index gives 0, and so does one out of range; for example, imgCount=3
            ' with index=5 falls back to 0.
            If Not String.IsNullOrEmpty(s) AndAlso IsNumeric(s) Then
                gallery.DefaultIndex = s
                If gallery.DefaultIndex < 0 OrElse gallery.DefaultIndex >= galleryCount Then
                    gallery.DefaultIndex = 0
                End If
            Else
                gallery.DefaultIndex = 0
            End If

            Dim idx As Integer = 0
            ' An imgCount of 0 skips this loop and leaves an empty item list, so ShowGallery
            ' builds no thumbnails and draws no image. Missing per-item keys leave those fields
            ' Nothing.
            For idx = 0 To galleryCount - 1
                Dim img As New ImageInfo
                img.CurrentIndex = idx
                img.Title = collection.Item("title" & idx)
                img.FileUrl = collection.Item("imgSrc" & idx)
                img.Description = collection.Item("desc" & idx)
                gallery.Items.Add(img)
            Next

            ShowGallery(gallery, gallery.DefaultIndex)
        End If
    End Sub

    Private Sub ShowGallery(ByRef gallery As GalleryInfo, ByRef s As Integer)
        ' The height matches the fixed minimum and maximum set in GalleryForm_Load, so this
        ' assignment fits inside that range.
        Me.Height = SystemInformation.WorkingArea.Height - 100
        Me.Top = 30
        ' The gallery is stored before the busy check, so a cancelled run's completion handler
        ' finds it and calls back here to lay it out.
        galleryCount = gallery
        ' While a load is running this only requests cancellation and returns. The new gallery is
        ' stored and laid out once the running load completes.
        If GalleryImageLoaderWorker.IsBusy Then
            GalleryImageLoaderWorker.CancelAsync()
            Exit Sub
        Else
            '先清空背景图片
            Me.GalleryPicture.Tag = False
            ' GalleryPicture.Tag, just reset to False, marks the default image as not yet drawn;
            ' the completion handler draws it only while the Tag is False.
            Me.GalleryPicture.Image = Nothing
            Me.GalleryTitle.Text = gallery.Title
            Me.RichTitle.SelectionAlignment = HorizontalAlignment.Center
            Chapter.AddRbText(RichTitle, gallery.Title)
            ' Guarded because an empty gallery has no item at DefaultIndex.
            If gallery.Items.Count > 0 Then Chapter.AddRbText(GalleryImageDescription, gallery.Items(gallery.DefaultIndex).Description)

            '先清空底下图片列表
            Dim idx As Integer = 0
            ' Click handlers are detached so the old thumbnails stop calling into the navigation
            ' code before they are disposed.
            For idx = 0 To GalleryThumbnailContainer.Controls.Count - 1
                Dim pic As PictureBox = GalleryThumbnailContainer.Controls.Item(idx)
                RemoveHandler pic.Click, AddressOf GalleryThumbnailOnClick
            Next
            ' The controls are copied to an array first because Controls.Clear only removes them.
            ' Each one is then disposed once it has left the container. An empty container gives a
            ' zero-length array.
            Dim oldThumbnails(GalleryThumbnailContainer.Controls.Count - 1) As Control
            GalleryThumbnailContainer.Controls.CopyTo(oldThumbnails, 0)
            GalleryThumbnailContainer.Controls.Clear()
            For Each oldThumbnail As Control In oldThumbnails
                oldThumbnail.Dispose()
            Next

            '等图片的底下动态生成当前小说画廊图片，包括底下的图片列表
            Dim startLeft As Integer = 0
            Dim picWidth As Integer = 50
            Dim marginRight As Integer = 10
            ' The row width is 50-pixel tiles with 10-pixel gaps, without the trailing gap. For
            ' example, 5 items give 60*5-10 = 290, which in a 718-wide container starts at
            ' (718-290)/2 = 214. A row wider than the container starts at 20 and runs past its
            ' right edge.
            Dim listTotalWidth As Integer = (picWidth + marginRight) * gallery.Items.Count - marginRight
            If listTotalWidth > GalleryThumbnailContainer.Width Then
                startLeft = 20
            Else
                startLeft = (GalleryThumbnailContainer.Width - listTotalWidth) / 2
            End If
            For idx = 0 To gallery.Items.Count - 1
                ' Only item s is marked clear here; every other item keeps its current IsClear
                ' value and is shaded by the Paint handler while that value is False.
                If idx = s Then
                    gallery.Items(idx).IsClear = True
                End If

                Dim pic As New PictureBox
                pic.BackColor = Color.WhiteSmoke
                pic.Left = startLeft
                pic.Top = marginRight
                pic.Width = 50
                pic.Height = 50
                pic.SizeMode = PictureBoxSizeMode.StretchImage
                ' The Tag carries the ImageInfo for the Paint and Click handlers. Because controls
                ' are added in item order, control index equals item index, and ChangeShadow and
                ' the completion handler rely on that.
                pic.Tag = gallery.Items(idx)
                pic.BorderStyle = BorderStyle.FixedSingle
                AddHandler pic.Click, AddressOf GalleryThumbnailOnClick
                AddHandler pic.Paint, AddressOf GalleryThumbnailOn_Paint
                startLeft += (picWidth + marginRight)
                Me.GalleryThumbnailContainer.Controls.Add(pic)
            Next

            ' With several items, the strip is shown and the description gets 90 pixels. A single
            ' item hides the strip and gives the description 160 pixels.
            If gallery.Items.Count > 1 Then
                Me.GalleryThumbnailContainer.Visible = True
                Me.DescriptionPanel.Height = 90
                Me.GalleryImageDescription.Height = 90
                ' The picture gets what is left of the form height after the 40-pixel title band,
                ' the description and the thumbnail strip.
                Me.GalleryPicture.Height = Me.Height - 40 - Me.GalleryImageDescription.Height - Me.GalleryThumbnailContainer.Height
                AutoDescription()
            Else
                Me.GalleryThumbnailContainer.Visible = False
                Me.DescriptionPanel.Height = 160
                Me.GalleryImageDescription.Height = 160
                Me.GalleryPicture.Height = Me.Height - 40 - Me.GalleryImageDescription.Height
            End If

            Me.GalleryPicture.Top = 40
            Me.GalleryPicture.Left = 0
            Me.GalleryPicture.Width = 718

            ' The gallery travels as the worker argument. Each run loads one image, and the
            ' completion handler starts the next run.
            GalleryImageLoaderWorker.RunWorkerAsync(gallery)
        End If
    End Sub

    ''' <summary>
    ''' Sizes the description box from its character count, assuming 49 characters per line and 26
    ''' pixels per line. For example, 150 characters give 150\49 = 3 lines plus one for the
    ''' remainder of 3, so the height is 104. Text of 147 characters or fewer keeps 90 pixels and
    ''' hides the scrollbar.
    ''' </summary>
    Private Sub AutoDescription()
        If Me.GalleryImageDescription.Text.Length > 49 * 3 Then
            Dim len As Integer = Me.GalleryImageDescription.Text.Length \ 49
            If Me.GalleryImageDescription.Text.Length Mod 49 <> 0 Then
                len += 1
            End If
            Me.GalleryImageDescription.Height = len * 26
            ' The scrollbar is shown only in the multi-item layout, where the panel is 90 pixels
            ' high.
            If DescriptionPanel.Height = 90 Then
                Me.DescriptionScroll.Maximum = DescriptionPanel.DisplayRectangle.Height
                Me.DescriptionScroll.LargeChange = Me.DescriptionScroll.Maximum / Me.DescriptionScroll.Height + DescriptionPanel.Height
                Me.DescriptionScroll.Show()
            End If
        Else
            Me.GalleryImageDescription.Height = 90
            Me.DescriptionScroll.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Darkens each thumbnail whose IsClear is False with 40% black (alpha 102 of 255) over the
    ''' whole 50x50 tile; the selected one is left as drawn.
    ''' </summary>
    Private Sub GalleryThumbnailOn_Paint(sender As Object, e As PaintEventArgs)
        Dim current As ImageInfo = sender.tag
        Dim g As Graphics = e.Graphics
        If current.IsClear = False Then
            Using shade As New SolidBrush(Color.FromArgb(102, Color.Black))
                g.FillRectangle(shade, New Rectangle(0, 0, 50, 50))
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Clicking item 0 stores Tag 0 and clears the flag. Any other item stores its index minus one
    ''' and sets the flag; for example, clicking item 4 stores Tag 3, so a later right click shows
    ''' item Tag+2 = 5.
    ''' </summary>
    Private Sub GalleryThumbnailOnClick(sender As Object, e As EventArgs)
        Dim imgInfo As ImageInfo = sender.tag
        If Not String.IsNullOrEmpty(imgInfo.Title) Then
            GalleryTitle.Text = imgInfo.Title
            Me.RichTitle.SelectionAlignment = HorizontalAlignment.Center
            Chapter.AddRbText(Me.RichTitle, imgInfo.Title)
        End If
        ' Called before GalleryTitle.Tag changes, because ChangeShadow reads the old Tag to find
        ' the thumbnail it must shade again.
        ChangeShadow(imgInfo)
        If imgInfo.CurrentIndex <> 0 Then
            GalleryTitle.Tag = imgInfo.CurrentIndex - 1
            isGalleryThumbnailOnClicked = True
        Else
            GalleryTitle.Tag = imgInfo.CurrentIndex
            isGalleryThumbnailOnClicked = False
        End If
        Chapter.AddRbText(GalleryImageDescription, imgInfo.Description)
        AutoDescription()
        ' If this image has not loaded yet, the cast inside DrawImageOnGalleryPictureBox throws,
        ' is caught there, and the previous picture stays.
        DrawImageOnGalleryPictureBox(imgInfo.Image)
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and handles only the first item whose Loaded is False. It loads
    ''' the full image and the thumbnail, marks the item loaded and returns the gallery as Result.
    ''' When every item is already loaded, Result stays Nothing.
    ''' </summary>
    Private Sub GalleryImageLoaderWorker_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles GalleryImageLoaderWorker.DoWork
        Try
            Dim gallery As GalleryInfo = e.Argument
            ' Cancellation is checked once, before any loading, so a cancel requested after this
            ' point lets the current image finish.
            If GalleryImageLoaderWorker.CancellationPending Then
                e.Cancel = True
                Return
            End If
            Dim idx As Integer = 0
            For idx = 0 To gallery.Items.Count - 1
                Dim img = gallery.Items(idx)
                If img.Loaded = False Then
                    'Help the UI Thread a bit.
                    System.Threading.Thread.Sleep(10)
                    Dim bytes As Byte() = currentBook.GetFileAsByte(img.FileUrl)
                    ' When no bytes come back, the image stays unset, but the item is still marked
                    ' loaded below and is not retried.
                    If bytes IsNot Nothing Then
                        img.Image = Bitmap.FromStream(New System.IO.MemoryStream(bytes))
                    End If

                    bytes = currentBook.GetFileAsByte(img.ThumbnailFileUrl)
                    If bytes IsNot Nothing Then
                        img.ThumbnailImage = Bitmap.FromStream(New System.IO.MemoryStream(bytes))
                    End If

                    img.Loaded = True
                    e.Result = gallery
                    Exit For
                End If
            Next
        Catch ex As Exception
            ' Result stays Nothing after a failure, so the completion handler does nothing and no
            ' further pass starts.
            MessageBox.Show("加载画廊失败，请重新打开", "提示", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Try
    End Sub

    Private Sub GalleryImageLoaderWorker_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles GalleryImageLoaderWorker.RunWorkerCompleted
        ' Result is Nothing when a pass found nothing left to load or failed, and that case causes
        ' no relayout even if galleryCount has changed.
        If e.Cancelled OrElse (e.Result IsNot Nothing AndAlso e.Result IsNot galleryCount) Then
            ' A newer gallery was stored while this load ran, so lay it out now.
            ShowGallery(galleryCount, galleryCount.DefaultIndex)
            Return
        End If

        ' A Nothing result skips everything below, which ends the loading chain.
        Dim gallery As GalleryInfo = e.Result
        Dim allimagesLoaded = True
        If Not gallery Is Nothing AndAlso gallery.Items.Count > 0 Then
            ' Walks backward and stops at the first loaded item. Because DoWork loads in order,
            ' that item is the one just loaded. Any unloaded item after it clears allimagesLoaded.
            ' For example, with 4 items where 0 and 1 are loaded, indexes 3 and 2 clear the flag
            ' and index 1 gets its thumbnail.
            For idx As Integer = gallery.Items.Count - 1 To 0 Step -1
                Dim img = gallery.Items(idx)
                If img.Loaded = False Then
                    allimagesLoaded = False
                Else
                    ' Relies on thumbnail control index matching item index.
                    CType(GalleryThumbnailContainer.Controls(idx), PictureBox).Image = img.ThumbnailImage
                    ' The default image is drawn once, when its own pass completes; setting
                    ' GalleryPicture.Tag to True blocks any redraw from later passes.
                    If idx = gallery.DefaultIndex AndAlso CBool(GalleryPicture.Tag) = False Then
                        If Not String.IsNullOrEmpty(img.Title) Then
                            GalleryTitle.Text = img.Title
                            Me.RichTitle.SelectionAlignment = HorizontalAlignment.Center
                            Chapter.AddRbText(Me.RichTitle, img.Title)
                        End If
                        Chapter.AddRbText(GalleryImageDescription, img.Description)
                        AutoDescription()
                        DrawImageOnGalleryPictureBox(img.Image)
                        GalleryTitle.Tag = idx
                        GalleryPicture.Tag = True
                    End If
                    Exit For
                End If
            Next
            If allimagesLoaded = False Then
                ' Starts the next one-image pass. A cancelled or superseded run lays out the newer
                ' gallery above instead.
                GalleryImageLoaderWorker.RunWorkerAsync(gallery)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Renders img centered on a bitmap the size of GalleryPicture, scaling it down to fit and
    ''' never up. For example, 1436x500 into 718x600 gives scale = min(0.5, 1.2) = 0.5, a target of
    ''' 718x250, left 0 and top 175. A Nothing or non-bitmap img throws, and the empty Catch leaves
    ''' the picture unchanged.
    ''' </summary>
    Private Sub DrawImageOnGalleryPictureBox(ByRef img As Object)
        Try
            'Create the bitmap.
            Dim targetWidth As Integer = 0
            Dim targetHeight As Integer = 0
            Dim leftpos As Integer = 0
            Dim toppos As Integer = 0
            Dim maxWidth As Integer = GalleryPicture.Width
            Dim maxHeight As Integer = GalleryPicture.Height
            Dim srcWidth As Integer = CType(img, Bitmap).Width
            Dim srcHeight As Integer = CType(img, Bitmap).Height
            Dim scale As Double = 1
            ' Or evaluates both sides; either dimension being too large triggers scaling.
            If srcWidth > maxWidth Or srcHeight > maxHeight Then
                scale = Math.Min(maxWidth / srcWidth, maxHeight / srcHeight)
            End If
            ' Assigning the Double product to an Integer rounds it to the nearest pixel.
            targetWidth = srcWidth * scale
            targetHeight = srcHeight * scale
            leftpos = (maxWidth - targetWidth) / 2
            toppos = (maxHeight - targetHeight) / 2
            Dim bmp As New Bitmap(maxWidth, maxHeight)
            Dim g As Graphics = Graphics.FromImage(bmp)
            g.CompositingQuality = Drawing2D.CompositingQuality.HighQuality
            g.DrawImage(img, New Rectangle(leftpos, toppos, targetWidth, targetHeight), New Rectangle(0, 0, srcWidth, srcHeight), GraphicsUnit.Pixel)
            g.Dispose()

            'Show the picture on the picturebox.
            Dim oldImage As Image = GalleryPicture.Image
            ' The old bitmap is disposed only after the PictureBox has switched to the new one.
            GalleryPicture.Image = bmp
            If oldImage IsNot Nothing Then oldImage.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The picture is split into left and right halves, which set the west and east pan cursors
    ''' that Click reads to pick a direction. Both rectangles start at y = 40, so the top 40 pixels
    ''' keep whichever cursor was last set.
    ''' </summary>
    Private Sub GalleryPicture_MouseMove(sender As Object, e As MouseEventArgs) Handles GalleryPicture.MouseMove
        Dim left As New Rectangle(0, 40, GalleryPicture.Width / 2, GalleryPicture.Height)
        Dim right As New Rectangle(GalleryPicture.Width / 2, 40, GalleryPicture.Width / 2, GalleryPicture.Height)

        If left.Contains(e.X, e.Y) Then
            GalleryPicture.Cursor = Cursors.PanWest
        ElseIf right.Contains(e.X, e.Y) Then
            GalleryPicture.Cursor = Cursors.PanEast
        End If

        ' While the left button is held, the form moves by the pointer's offset from the press
        ' point. Because the picture moves with the form, that offset does not grow between
        ' events.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Left = Me.Left + (e.X - startX)
            Me.Top = Me.Top + (e.Y - startY)
        End If
    End Sub

    ''' <summary>
    ''' Steps one item back or forward. The shown item is at Tag, or at Tag+1 while the flag is set.
    ''' GalleryTitle.Tag is an Object, so the arithmetic on it is late-bound. Any exception, such as
    ''' an index past the thumbnail list, is caught and ignored.
    ''' </summary>
    Private Sub GalleryPicture_Click(sender As Object, e As EventArgs) Handles GalleryPicture.Click
        Try
            If GalleryPicture.Cursor = Cursors.PanWest Then
                ' At Tag 0 the method returns without moving.
                If GalleryTitle.Tag = 0 Then
                    Return
                End If
                Dim imgInfo As ImageInfo = galleryCount.Items(GalleryTitle.Tag - 1)
                If isGalleryThumbnailOnClicked = True Then
                    imgInfo = galleryCount.Items(GalleryTitle.Tag)
                End If
                ' Thumbnail paging: when Tag is a multiple of 11, such as 11 or 22, thumbnails
                ' from Tag onward are hidden and the eleven before it (Tag-11 to Tag-1) are shown
                ' again from startLeft.
                Dim b As Double = (GalleryTitle.Tag / 11)
                If Fix(b) = b Then
                    Dim startLeft As Integer = 0
                    Dim picWidth As Integer = 50
                    Dim marginRight As Integer = 10
                    Dim listTotalWidth As Integer = (picWidth + marginRight) * galleryCount.Items.Count - marginRight
                    If listTotalWidth > GalleryThumbnailContainer.Width Then
                        startLeft = 20
                    Else
                        startLeft = (GalleryThumbnailContainer.Width - listTotalWidth) / 2
                    End If
                    For idx = GalleryTitle.Tag To galleryCount.Items.Count - 1
                        Dim pic As PictureBox = GalleryThumbnailContainer.Controls.Item(idx)
                        pic.Hide()
                    Next
                    'generating the new thumbnails
                    For idx = GalleryTitle.Tag - 11 To GalleryTitle.Tag - 1
                        Dim pic As PictureBox = GalleryThumbnailContainer.Controls.Item(idx)
                        pic.Show()
                        pic.Left = startLeft
                        startLeft += (picWidth + marginRight)
                    Next
                End If
                If Not String.IsNullOrEmpty(imgInfo.Title) Then
                    Me.GalleryTitle.Text = imgInfo.Title
                    Me.RichTitle.SelectionAlignment = HorizontalAlignment.Center
                    Chapter.AddRbText(Me.RichTitle, imgInfo.Title)
                End If
                ChangeShadow(imgInfo)
                ' With the flag set, the item now shown is at the old Tag, so the Tag keeps its
                ' value and the flag is cleared; otherwise it drops by one.
                If isGalleryThumbnailOnClicked = True Then
                    GalleryTitle.Tag = GalleryTitle.Tag
                    isGalleryThumbnailOnClicked = False
                Else
                    GalleryTitle.Tag = GalleryTitle.Tag - 1
                End If
                Chapter.AddRbText(GalleryImageDescription, imgInfo.Description)
                AutoDescription()
                DrawImageOnGalleryPictureBox(imgInfo.Image)
            ElseIf GalleryPicture.Cursor = Cursors.PanEast Then
                ' Returns at the last item. With the flag set, the shown item is Tag+1, so Tag+2 =
                ' Count means the last one; otherwise the test is Tag+1 = Count.
                If isGalleryThumbnailOnClicked = True AndAlso GalleryTitle.Tag + 2 = galleryCount.Items.Count Then
                    Return
                ElseIf GalleryTitle.Tag + 1 = galleryCount.Items.Count Then
                    Return
                End If
                ' The next item is Tag+1, or Tag+2 while the flag is set, one past the clicked
                ' item at Tag+1.
                Dim imgInfo As ImageInfo = galleryCount.Items(GalleryTitle.Tag + 1)
                If isGalleryThumbnailOnClicked = True Then
                    imgInfo = galleryCount.Items(GalleryTitle.Tag + 2)
                End If
                ' When Tag+1 is a multiple of 11, items 0 to Tag are hidden and items from Tag+1
                ' onward are laid out from startLeft. For example, Tag 10 starts the visible row
                ' at item 11.
                Dim b As Double = ((GalleryTitle.Tag + 1) / 11)
                If Fix(b) = b Then
                    Dim startLeft As Integer = 0
                    Dim picWidth As Integer = 50
                    Dim marginRight As Integer = 10
                    Dim listTotalWidth As Integer = (picWidth + marginRight) * galleryCount.Items.Count - marginRight
                    If listTotalWidth > GalleryThumbnailContainer.Width Then
                        startLeft = 20
                    Else
                        startLeft = (GalleryThumbnailContainer.Width - listTotalWidth) / 2
                    End If
                    For idx = 0 To GalleryTitle.Tag
                        Dim pic As PictureBox = GalleryThumbnailContainer.Controls.Item(idx)
                        pic.Hide()
                    Next
                    'generating the new thumbnails
                    For idx = GalleryTitle.Tag + 1 To galleryCount.Items.Count - 1
                        Dim pic As PictureBox = GalleryThumbnailContainer.Controls.Item(idx)
                        pic.Show()
                        pic.Left = startLeft
                        startLeft += (picWidth + marginRight)
                    Next

                End If
                If Not String.IsNullOrEmpty(imgInfo.Title) Then
                    Me.GalleryTitle.Text = imgInfo.Title
                    Me.RichTitle.SelectionAlignment = HorizontalAlignment.Center
                    Chapter.AddRbText(Me.RichTitle, imgInfo.Title)
                End If
                ChangeShadow(imgInfo)
                ' With the flag set, the Tag jumps by two to the plain index of the item now
                ' shown, and the flag is cleared.
                If isGalleryThumbnailOnClicked = True Then
                    GalleryTitle.Tag = GalleryTitle.Tag + 2
                    isGalleryThumbnailOnClicked = False
                Else
                    GalleryTitle.Tag = GalleryTitle.Tag + 1
                End If
                Chapter.AddRbText(GalleryImageDescription, imgInfo.Description)
                AutoDescription()
                DrawImageOnGalleryPictureBox(imgInfo.Image)
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Unshades the thumbnail for imgInfo and reshades the current one (GalleryTitle.Tag, or Tag + 1
    ''' while isGalleryThumbnailOnClicked is set), so
    ''' GalleryTitle.Tag must still hold the old index here. Both click handlers call this before
    ''' updating Tag. An item that is already unshaded exits before anything changes.
    ''' </summary>
    Private Sub ChangeShadow(imgInfo As ImageInfo)
        Dim pic As PictureBox = GalleryThumbnailContainer.Controls(imgInfo.CurrentIndex)
        If imgInfo.IsClear = True Then
            Exit Sub
        End If
        imgInfo.IsClear = True
        pic.Invalidate()

        Dim prev As ImageInfo
        Dim prevPicBox As PictureBox
        ' CBool converts the untyped flag field before it chooses which index to read.
        prevPicBox = GalleryThumbnailContainer.Controls.Item(If(CBool(isGalleryThumbnailOnClicked), GalleryTitle.Tag + 1, GalleryTitle.Tag))
        prev = prevPicBox.Tag
        prev.IsClear = False
        prevPicBox.Invalidate()
    End Sub

    ''' <summary>
    ''' Draws a grey separator along the top of the strip, inset 5 pixels from each edge of the
    ''' 718-pixel width.
    ''' </summary>
    Private Sub GalleryThumbnailContainer_Paint(sender As Object, e As PaintEventArgs) Handles GalleryThumbnailContainer.Paint
        Dim g As Graphics = e.Graphics
        Using linePen As New Pen(Color.FromArgb(100, 100, 100))
            g.DrawLine(linePen, 5, 0, 713, 0)
        End Using
    End Sub

    ''' <summary>
    ''' Equal minimum and maximum sizes pin the form at 718 wide and at the working-area height
    ''' minus 100.
    ''' </summary>
    Private Sub GalleryForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.MinimumSize = New Point(718, SystemInformation.WorkingArea.Height - 100)
        Me.MaximumSize = New Point(718, SystemInformation.WorkingArea.Height - 100)
        ' The scrollbar sits along the form's right edge, 17 pixels in, level with the description
        ' panel.
        Me.DescriptionScroll.Location = New Point(Me.Width - 17, DescriptionPanel.Top)
        Me.DescriptionScroll.Minimum = 0
        Me.DescriptionScroll.Maximum = DescriptionPanel.DisplayRectangle.Height
        Me.DescriptionScroll.LargeChange = DescriptionScroll.Maximum / DescriptionScroll.Height + DescriptionPanel.Height
        Me.DescriptionScroll.SmallChange = 16
        ' AutoScrollPosition reads back negative offsets, so the absolute value gives the
        ' scrollbar position.
        Me.DescriptionScroll.Value = Math.Abs(DescriptionPanel.AutoScrollPosition.Y)
        Me.DescriptionScroll.BringToFront()
        Me.DescriptionScroll.Hide()
        RichTitle.SelectionAlignment = HorizontalAlignment.Center
    End Sub

    Private Sub GalleryForm_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown
        currentXPosition = MousePosition.X
        currentYPosition = MousePosition.Y
        beginMove = True
    End Sub

    Private Sub DescriptionScroll_Scroll(sender As Object, e As EventArgs) Handles DescriptionScroll.Scroll
        ' Setting AutoScrollPosition takes a positive offset, so the scrollbar value scrolls the
        ' panel down directly.
        DescriptionPanel.AutoScrollPosition = New Point(0, Me.DescriptionScroll.Value)
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' A description taller than 90 pixels is treated as the single-item layout, so the hidden
    ''' strip's height is not subtracted.
    ''' </summary>
    Private Sub GalleryForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Me.DescriptionScroll.Top = DescriptionPanel.Top
        If Me.GalleryImageDescription.Height > 90 Then
            Me.GalleryPicture.Height = Me.Height - 40 - Me.GalleryImageDescription.Height
        Else
            Me.GalleryPicture.Height = Me.Height - 40 - Me.GalleryImageDescription.Height - Me.GalleryThumbnailContainer.Height
        End If
    End Sub

    ''' <summary>
    ''' Leaving the form ends any drag, so a button released outside it cannot leave beginMove set.
    ''' </summary>
    Private Sub GalleryForm_MouseLeave(sender As Object, e As EventArgs) Handles Me.MouseLeave
        beginMove = False
        currentXPosition = 0
        currentYPosition = 0
    End Sub

    ''' <summary>
    ''' The deltas are taken in screen coordinates and the reference point is refreshed after every
    ''' move, so the form follows the pointer step by step.
    ''' </summary>
    Private Sub GalleryForm_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        If beginMove = True Then
            Me.Left = Me.Left + (MousePosition.X - currentXPosition)
            Me.Top = Me.Top + (MousePosition.Y - currentYPosition)
            currentXPosition = MousePosition.X
            currentYPosition = MousePosition.Y
        End If
    End Sub

    Private Sub GalleryForm_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        beginMove = False
    End Sub

    ''' <summary>
    ''' Records the press point that GalleryPicture_MouseMove uses to drag the form.
    ''' </summary>
    Private Sub GalleryPicture_MouseDown(sender As Object, e As MouseEventArgs) Handles GalleryPicture.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            startX = e.X
            startY = e.Y
        End If
    End Sub

    ''' <summary>
    ''' Moves focus off the description box whenever the pointer enters it; the click handler below
    ''' does the same.
    ''' </summary>
    Private Sub GalleryImageDescription_MouseEnter(sender As Object, e As EventArgs) Handles GalleryImageDescription.MouseEnter
        GalleryPicture.Focus()
    End Sub

    Private Sub GalleryImageDescription_Click(sender As Object, e As EventArgs) Handles GalleryImageDescription.Click
        GalleryPicture.Focus()
    End Sub

    Private Sub GalleryTitle_MouseDown(sender As Object, e As MouseEventArgs) Handles GalleryTitle.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            startX = e.X
            startY = e.Y
        End If
    End Sub

    ''' <summary>
    ''' Drags the form the same way as GalleryPicture_MouseMove, using the press point recorded in
    ''' GalleryTitle_MouseDown.
    ''' </summary>
    Private Sub GalleryTitle_MouseMove(sender As Object, e As MouseEventArgs) Handles GalleryTitle.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Me.Left = Me.Left + (e.X - startX)
            Me.Top = Me.Top + (e.Y - startY)
        End If
    End Sub

End Class
