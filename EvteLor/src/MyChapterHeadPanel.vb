' Draws the header of a book's chapter list. For an open book whose PayFlag is "N", it paints the
' cover, a shortened title, a divider line and the get-full-edition picture. It always paints a
' heading and a right edge line. The side button and two click zones all raise ChapterOnClick, and
' leftRight moves the button between the left and right edges. Book data is read from
' GM.theMainFormBeautiful.OpenBook on each paint, so a change to that book appears only after a
' repaint.
Imports System
Imports System.Linq
Imports System.Windows.Forms
Imports System.Drawing
Imports EvteLor.evtsRest

Public Class MyChapterHeadPanel
    Inherits UserControl

    Dim ChapterBtn As New Label
    Event ChapterOnClick(ByVal sender As Object)
    Public Enum LeftAndRignt
        left
        right
    End Enum
    Public Status As LeftAndRignt = LeftAndRignt.left
    Dim WithEvents _imageCacheCenter As ImageCacheCenter = ImageCacheCenter.Instance
    Sub New()
        ' At (0,40) or (320,40), set by leftRight, this 40x80 button lies inside the 40x100 click
        ' zones tested in MyChapterHeadPanel_Click.
        ChapterBtn.Size = New Size(40, 80)
        ChapterBtn.BackColor = Color.FromArgb(80, 80, 80)
        ChapterBtn.Image = My.Resources.ReadIndexSelected
        ChapterBtn.BorderStyle = BorderStyle.None

        ' Moving over the button shows the hover image, and leaving it restores the normal image.
        AddHandler ChapterBtn.MouseMove, AddressOf ChapterBtn_MouseMove
        AddHandler ChapterBtn.MouseLeave, AddressOf ChapterBtn_MouseLeave
        AddHandler ChapterBtn.Click, AddressOf ChapterBtn_Click
        Me.Controls.Add(ChapterBtn)

        InitializeComponent()


    End Sub
    Private Sub ChapterBtn_MouseLeave()
        ChapterBtn.Image = My.Resources.ReadIndexSelected
    End Sub
    Private Sub ChapterBtn_MouseMove()
        ChapterBtn.Image = My.Resources.ReadIndexHover
    End Sub
    Private Sub ChapterBtn_Click()
        RaiseEvent ChapterOnClick(Me)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics


        If GM.theMainFormBeautiful.OpenBook IsNot Nothing Then

            If GM.theMainFormBeautiful.OpenBook.PayFlag = "N" Then
                Dim theBook As Book = Nothing
                theBook = GM.theMainFormBeautiful.OpenBook
                Dim NewCoverImage As String = theBook.NewCoverImage
                Dim thePhoto As Image = Nothing
                Dim thePhoto_new As Image = Nothing
                ' A local cover is tried only when MetaFlag is "Y". NewCoverImage 1 picks the
                ' local cover and 2 picks the local new cover.
                If theBook.MetaFlag = "Y" AndAlso NewCoverImage = 1 Then
                    thePhoto = theBook.GetLocalCoverImage
                ElseIf theBook.MetaFlag = "Y" AndAlso NewCoverImage = 2 Then
                    thePhoto = theBook.GetLocalNewCoverImage

                End If
                ' If no local image is found, the cached image for CoverImageURL is tried. If that
                ' is also missing, the loading placeholder is used, so DrawImage always gets an
                ' image.
                If thePhoto Is Nothing Then
                    thePhoto = _imageCacheCenter.GetImage(theBook.CoverImageURL)
                End If
                If thePhoto Is Nothing Then
                    thePhoto = My.Resources.coverLoading
                End If
                Dim DrawrRctangle As New Rectangle(50, 8, 78, 78)
                ' With NewCoverImage 1, the cover fills the 78x78 square and is overlaid with
                ' backgroud2. It is then drawn again at 58x78 with x at 60, which centres it
                ' because 50 + (78 - 58) / 2 = 60.
                If NewCoverImage = 1 Then
                    Dim DrawrRctangle_new As New Rectangle(60, 8, 58, 78)
                    g.DrawImage(thePhoto, DrawrRctangle)
                    g.DrawImage(My.Resources.backgroud2, DrawrRctangle)
                    g.DrawImage(thePhoto, DrawrRctangle_new)
                Else
                    g.DrawImage(thePhoto, DrawrRctangle)
                End If

                Using titleFont As New Font("微软雅黑", 15, FontStyle.Regular, GraphicsUnit.Pixel), titleBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
                    ' Long titles are cut to nine characters plus "...". For example, a
                    ' twelve-character title draws its first nine characters followed by the
                    ' ellipsis.
                    If theBook.Title.Length > 9 Then
                        g.DrawString(theBook.Title.Substring(0, 9) & "...", titleFont, titleBrush, New Rectangle(138, 18, 178, 20))
                    Else
                        g.DrawString(theBook.Title, titleFont, titleBrush, New Rectangle(138, 18, 178, 20))
                    End If
                End Using
            End If
        End If
        '判断是否免费用户就显示“获取完整版”
        If GM.theMainFormBeautiful.OpenBook IsNot Nothing AndAlso GM.theMainFormBeautiful.OpenBook.PayFlag = "N" Then
            ' The picture's visibility is decided during painting, so it follows the open book's
            ' PayFlag only after a repaint.
            Pic_GetBook.Visible = True
            Pic_GetBook.Location = New Point(138, 52)
            Using linePen As New Pen(Color.FromArgb(209, 192, 165))
                g.DrawLine(linePen, 20, 95, Me.Width - 20, 95)
            End Using
        Else
            Pic_GetBook.Visible = False
        End If

        Using headFont As New Font("微软雅黑", 18, FontStyle.Regular, GraphicsUnit.Pixel), headBrush As New SolidBrush(Color.FromArgb(100, 100, 100))
            g.DrawString("本书目录", headFont, headBrush, New Rectangle(140, 115, 150, 100))
        End Using

        Using edgePen As New Pen(Color.FromArgb(209, 192, 165))
            g.DrawLine(edgePen, Me.Width - 1, 0, Me.Width - 1, Me.Height)
        End Using
    End Sub

    Private Sub MyChapterHeadPanel_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.Click
        ' These 40x100 zones cover the left and right edge positions of the button. A click in
        ' either zone raises the same event, and clicks elsewhere do nothing.
        Dim LeftArrowPos As New Rectangle(0, 40, 40, 100)
        Dim rightArrowPos As New Rectangle(320, 40, 40, 100)
        If LeftArrowPos.Contains(e.X, e.Y) Then
            RaiseEvent ChapterOnClick(Me)
        ElseIf rightArrowPos.Contains(e.X, e.Y) Then
            RaiseEvent ChapterOnClick(Me)
        End If
    End Sub

    ''' <summary>
    ''' Stores the side, moves the button to the matching edge, and invalidates the control so the
    ''' header is painted again.
    ''' </summary>
    Public Sub leftRight(ByRef newNote As LeftAndRignt)
        Status = newNote
        If Status = LeftAndRignt.left Then
            ChapterBtn.Location = New Point(0, 40)
        ElseIf Status = LeftAndRignt.right Then
            ChapterBtn.Location = New Point(320, 40)
        End If
        Me.Invalidate()

    End Sub

    Private Sub MyChapterHeadPanel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load


    End Sub

    Private Sub Pic_GetBook_MouseEnter(sender As Object, e As EventArgs) Handles Pic_GetBook.MouseEnter
        Me.Pic_GetBook.Image = My.Resources.acquire_full_edition_hover
    End Sub

    Private Sub Pic_GetBook_MouseLeave(sender As Object, e As EventArgs) Handles Pic_GetBook.MouseLeave
        Me.Pic_GetBook.Image = My.Resources.acquire_full_edition_click
    End Sub

    ''' <summary>
    ''' When no network is available, an error message is shown and the method returns without
    ''' opening the purchase dialog. Otherwise FrmBuyBook is shown modally.
    ''' </summary>
    Private Sub Pic_GetBook_Click(sender As Object, e As EventArgs) Handles Pic_GetBook.Click
        ' 获取完整版时，当网络不可用时，进行提示
        If Not My.Computer.Network.IsAvailable Then
            Dim thisMessage = "获取完整版需要具备网络环境，请检查你的网络，确保网络通畅后再次运行"
            MessageBox.Show(thisMessage, "网络不可用", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End If
        Dim buyFrm As New FrmBuyBook
        buyFrm.ShowDialog()


    End Sub
End Class
