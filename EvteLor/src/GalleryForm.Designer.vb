<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GalleryForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GalleryForm))
        Me.GalleryTitle = New System.Windows.Forms.Label()
        Me.GalleryThumbnailContainer = New System.Windows.Forms.Panel()
        Me.GalleryPicture = New System.Windows.Forms.PictureBox()
        Me.GalleryImageLoaderWorker = New System.ComponentModel.BackgroundWorker()
        Me.GalleryImageDescription = New System.Windows.Forms.RichTextBox()
        Me.DescriptionPanel = New System.Windows.Forms.Panel()
        Me.CloseButton = New System.Windows.Forms.Label()
        Me.RichTitle = New System.Windows.Forms.RichTextBox()
        Me.DescriptionScroll = New MyGalleryScroll()
        CType(Me.GalleryPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.DescriptionPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'GalleryTitle
        '
        Me.GalleryTitle.AutoEllipsis = True
        Me.GalleryTitle.BackColor = System.Drawing.Color.FromArgb(51, 51, 51)
        Me.GalleryTitle.Font = New System.Drawing.Font("微软雅黑", 16.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.GalleryTitle.ForeColor = System.Drawing.Color.White
        Me.GalleryTitle.Location = New System.Drawing.Point(185, 8)
        Me.GalleryTitle.Name = "GalleryTitle"
        Me.GalleryTitle.Size = New System.Drawing.Size(317, 23)
        Me.GalleryTitle.TabIndex = 2
        Me.GalleryTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.GalleryTitle.UseMnemonic = False
        Me.GalleryTitle.Visible = False
        '
        'GalleryThumbnailContainer
        '
        Me.GalleryThumbnailContainer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GalleryThumbnailContainer.Location = New System.Drawing.Point(0, 537)
        Me.GalleryThumbnailContainer.Name = "GalleryThumbnailContainer"
        Me.GalleryThumbnailContainer.Size = New System.Drawing.Size(718, 70)
        Me.GalleryThumbnailContainer.TabIndex = 2
        '
        'GalleryPicture
        '
        Me.GalleryPicture.BackColor = System.Drawing.Color.WhiteSmoke
        Me.GalleryPicture.ImageLocation = ""
        Me.GalleryPicture.Location = New System.Drawing.Point(90, 103)
        Me.GalleryPicture.Name = "GalleryPicture"
        Me.GalleryPicture.Size = New System.Drawing.Size(519, 286)
        Me.GalleryPicture.TabIndex = 1
        Me.GalleryPicture.TabStop = False
        '
        'GalleryImageLoaderWorker
        '
        Me.GalleryImageLoaderWorker.WorkerSupportsCancellation = True
        '
        'GalleryImageDescription
        '
        Me.GalleryImageDescription.BackColor = System.Drawing.Color.FromArgb(51, 51, 51)
        Me.GalleryImageDescription.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.GalleryImageDescription.Font = New System.Drawing.Font("微软雅黑", 14.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel, CType(134, Byte))
        Me.GalleryImageDescription.ForeColor = System.Drawing.Color.White
        Me.GalleryImageDescription.Location = New System.Drawing.Point(15, 0)
        Me.GalleryImageDescription.Name = "GalleryImageDescription"
        Me.GalleryImageDescription.ReadOnly = True
        Me.GalleryImageDescription.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.GalleryImageDescription.Size = New System.Drawing.Size(686, 90)
        Me.GalleryImageDescription.TabIndex = 20
        Me.GalleryImageDescription.TabStop = False
        Me.GalleryImageDescription.Text = ""
        '
        'DescriptionPanel
        '
        Me.DescriptionPanel.AutoScroll = True
        Me.DescriptionPanel.BackColor = System.Drawing.Color.FromArgb(51, 51, 51)
        Me.DescriptionPanel.Controls.Add(Me.GalleryImageDescription)
        Me.DescriptionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DescriptionPanel.Location = New System.Drawing.Point(0, 447)
        Me.DescriptionPanel.Name = "DescriptionPanel"
        Me.DescriptionPanel.Size = New System.Drawing.Size(718, 90)
        Me.DescriptionPanel.TabIndex = 7
        '
        'CloseButton
        '
        Me.CloseButton.Image = My.Resources.ReadGalleryClose
        Me.CloseButton.Location = New System.Drawing.Point(686, 8)
        Me.CloseButton.Name = "CloseButton"
        Me.CloseButton.Size = New System.Drawing.Size(22, 22)
        Me.CloseButton.TabIndex = 8
        '
        'RichTitle
        '
        Me.RichTitle.BackColor = System.Drawing.Color.FromArgb(51, 51, 51)
        Me.RichTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTitle.Font = New System.Drawing.Font("微软雅黑", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.RichTitle.ForeColor = System.Drawing.Color.White
        Me.RichTitle.Location = New System.Drawing.Point(90, 0)
        Me.RichTitle.Name = "RichTitle"
        Me.RichTitle.ReadOnly = True
        Me.RichTitle.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.None
        Me.RichTitle.Size = New System.Drawing.Size(519, 36)
        Me.RichTitle.TabIndex = 9
        Me.RichTitle.Text = ""
        Me.RichTitle.WordWrap = False
        '
        'DescriptionScroll
        '
        Me.DescriptionScroll.ChannelColor = System.Drawing.Color.FromArgb(51, 166, 3)
        Me.DescriptionScroll.DownArrowImage = Nothing
        Me.DescriptionScroll.LargeChange = 10
        Me.DescriptionScroll.Location = New System.Drawing.Point(702, 355)
        Me.DescriptionScroll.Maximum = 100
        Me.DescriptionScroll.Minimum = 0
        Me.DescriptionScroll.MinimumSize = New System.Drawing.Size(12, 56)
        Me.DescriptionScroll.Name = "DescriptionScroll"
        Me.DescriptionScroll.Size = New System.Drawing.Size(17, 90)
        Me.DescriptionScroll.SmallChange = 1
        Me.DescriptionScroll.TabIndex = 6
        Me.DescriptionScroll.ThumbBottomImage = CType(resources.GetObject("DescriptionScroll.ThumbBottomImage"), System.Drawing.Image)
        Me.DescriptionScroll.ThumbBottomSpanImage = CType(resources.GetObject("DescriptionScroll.ThumbBottomSpanImage"), System.Drawing.Image)
        Me.DescriptionScroll.ThumbMiddleImage = CType(resources.GetObject("DescriptionScroll.ThumbMiddleImage"), System.Drawing.Image)
        Me.DescriptionScroll.ThumbTopImage = CType(resources.GetObject("DescriptionScroll.ThumbTopImage"), System.Drawing.Image)
        Me.DescriptionScroll.ThumbTopSpanImage = CType(resources.GetObject("DescriptionScroll.ThumbTopSpanImage"), System.Drawing.Image)
        Me.DescriptionScroll.Value = 0
        '
        'GalleryForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(51, 51, 51)
        Me.ClientSize = New System.Drawing.Size(718, 607)
        Me.Controls.Add(Me.RichTitle)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.DescriptionPanel)
        Me.Controls.Add(Me.DescriptionScroll)
        Me.Controls.Add(Me.GalleryThumbnailContainer)
        Me.Controls.Add(Me.GalleryPicture)
        Me.Controls.Add(Me.GalleryTitle)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "GalleryForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "画廊"
        CType(Me.GalleryPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.DescriptionPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GalleryTitle As System.Windows.Forms.Label
    Friend WithEvents GalleryThumbnailContainer As System.Windows.Forms.Panel
    Friend WithEvents GalleryImageLoaderWorker As System.ComponentModel.BackgroundWorker
    Friend WithEvents GalleryImageDescription As System.Windows.Forms.RichTextBox
    Friend WithEvents DescriptionScroll As MyGalleryScroll
    Friend WithEvents DescriptionPanel As System.Windows.Forms.Panel
    Private WithEvents GalleryPicture As System.Windows.Forms.PictureBox
    Friend WithEvents CloseButton As System.Windows.Forms.Label
    Friend WithEvents RichTitle As System.Windows.Forms.RichTextBox
End Class
