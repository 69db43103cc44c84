' Paints a vertical strip of books, each a 134-pixel row with a cover image and the book name, and
' reports which book the user clicks. AddBooks loads the list and sizes the control. OnPaint draws
' the hover highlight from indexNew and the selection highlight from selectedBookId. MouseMove and
' MouseUp turn the cursor's Y into a row index by dividing by 134. A click raises ChangeDiscuss,
' then records the new selection and repaints.
Imports System.Drawing.Drawing2D
Public Class MyDiscussBookList

    Private bookList As List(Of BookListForum)
    Private selectedBookId As String = ""

    Public Event ChangeDiscuss(ByVal sender As Object, ByVal b As BookListForum)
    Private WithEvents _imageCacheCenter As ImageCacheCenter = ImageCacheCenter.Instance
    Public Sub New()

        ' 此调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        bookList = New List(Of BookListForum)
        Width = 120
    End Sub

    ''' <summary>
    ''' Replaces the current books rather than appending to them, and a Nothing list leaves the old
    ''' contents and selection untouched. Height is 134 pixels per book (39 + 95), matching the row
    ''' height used in painting and hit testing, so three books give 402.
    ''' </summary>
    Public Sub AddBooks(ByRef list As List(Of BookListForum), ByVal selectedBId As String)
        If list Is Nothing Then Return

        bookList.Clear()
        selectedBookId = selectedBId
        bookList.AddRange(list)
        Me.Height = list.Count() * (39 + 95)
        Invalidate()
    End Sub

    ''' <summary>
    ''' indexNew is the row under the mouse and indexOld the last row that triggered a repaint; -1
    ''' means no hover highlight.
    ''' </summary>
    Private indexNew As Integer = -1
    Private indexOld As Integer = -1
    Friend Shared ReadOnly coverLoadingImage As Image = My.Resources.coverLoading
    Protected Overrides Sub OnPaint(e As System.Windows.Forms.PaintEventArgs)
        MyBase.OnPaint(e)
        Dim g As Graphics = e.Graphics
        Dim font As Font = New Font("微软雅黑", 14, FontStyle.Regular, GraphicsUnit.Pixel)
        Dim textFomat As StringFormat = New StringFormat()
        textFomat.FormatFlags = StringFormatFlags.MeasureTrailingSpaces
        textFomat.Trimming = StringTrimming.EllipsisCharacter
        Dim rowPen As Pen = New Pen(Color.FromArgb(202, 205, 211))
        Dim rowBrush As SolidBrush = New SolidBrush(Color.FromArgb(202, 205, 211))
        Dim linePen As Pen = New Pen(Color.FromArgb(204, 204, 204))
        Dim textBrush As SolidBrush = New SolidBrush(Color.FromArgb(51, 51, 51))
        g.Clear(Color.FromArgb(234, 234, 234))
        If bookList.Count > 0 Then
            Dim mh = 134
            For ii = 0 To bookList.Count - 1
                ' indexNew can point past the last book when the mouse is below the rows; then no
                ' row matches and nothing is highlighted.
                If ii = indexNew Then
                    g.DrawRectangle(rowPen, New Rectangle(0, mh * ii, 120, 134))
                    g.FillRectangle(rowBrush, 0, mh * ii, 120, 134)
                End If
                If selectedBookId = bookList(ii).BookId Then
                    g.DrawRectangle(rowPen, New Rectangle(0, mh * ii, 120, 134))
                    g.FillRectangle(rowBrush, 0, mh * ii, 120, 134)
                End If
                g.DrawLine(linePen, 0, mh * ii, 120, mh * ii)

                Dim book As BookListForum
                book = bookList(ii)
                ' The cover comes from the shared cache by URL; while the cache returns Nothing,
                ' the loading placeholder is drawn instead.
                Dim image = _imageCacheCenter.GetImage(book.BookSmallImageUrl)
                If image Is Nothing Then image = coverLoadingImage
                Dim rect As Rectangle = New Rectangle(16, mh * ii + 12, 88, 88)
                g.DrawImage(image, rect)

                g.DrawString(bookList(ii).BookName, font, textBrush, New Rectangle(16, mh * ii + 12 + 88 + 7, 100, 20), textFomat)
            Next
        End If
        rowPen.Dispose()
        rowBrush.Dispose()
        linePen.Dispose()
        textBrush.Dispose()
        textFomat.Dispose()
        font.Dispose()
    End Sub

    Private Sub MyDiscussBookList_MouseMove(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        ' Repaints only when the pointer crosses into a different row; for e.Y = 300, Floor(300 /
        ' 134) = 2, the third row.
        indexNew = Math.Floor(e.Y / 134)
        If indexNew <> indexOld Then
            indexOld = indexNew
            Invalidate()
        End If
    End Sub

    Private Sub MyDiscussBookList_MouseUp(sender As Object, e As MouseEventArgs) Handles Me.MouseUp
        Dim index As Integer = Math.Floor(e.Y / 134)
        ' Clicks above the top or below the last row are ignored.
        If index < 0 OrElse index >= bookList.Count Then Return
        Dim dsafd As String = bookList(index).BookId
        ' Handlers receive the event while selectedBookId still holds the previously selected
        ' book.
        RaiseEvent ChangeDiscuss(Me, bookList(index))
        selectedBookId = bookList(index).BookId
        Invalidate()
    End Sub

    ''' <summary>
    ''' Clears the hover state so no row stays highlighted until the next MouseMove.
    ''' </summary>
    Public Sub ReInvalidate()
        indexNew = -1
        indexOld = -1
        Invalidate()
    End Sub
End Class
