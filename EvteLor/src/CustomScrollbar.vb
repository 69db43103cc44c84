Imports System.ComponentModel
Imports System.Windows.Forms

Namespace CustomControls
''' <summary>
''' A vertical scroll bar drawn with the images it is given: the channel in BackColor, the thumb in
''' ChannelColor with ThumbTop, ThumbTopSpan, ThumbMiddle, ThumbBottomSpan and ThumbBottom images
''' over it, and DownArrowImage (if any) at the bottom. Value runs from Minimum to Maximum minus
''' LargeChange. Scroll is raised when the user moves it, not when code sets Value.
''' </summary>
<Designer(GetType(ScrollbarControlDesigner))> _
Partial Class CustomScrollbar
    Inherits UserControl

    ''' <summary>
    ''' The number of positions Value moves when the track above or below the thumb is clicked. The
    ''' setter re-clamps Value.
    ''' </summary>
    Private moLargeChange As Integer = 10
    Private moSmallChange As Integer = 1
    Private moMinimum As Integer = 0
    Private moMaximum As Integer = 100
    Private moValue As Integer = 0
    ''' <summary>
    ''' This is true from a mouse-down on the thumb until the next mouse-up, and only then does
    ''' OnMouseMove drag.
    ''' </summary>
    Private moThumbDown As Boolean = False
    ''' <summary>
    ''' This is the distance from the thumb's top to the pointer at mouse-down. Subtracting it while
    ''' dragging keeps the thumb from jumping so that its top sits under the pointer.
    ''' </summary>
    Private nClickPoint As Integer

    ''' <summary>
    ''' Shadows the inherited Scroll event. It is raised only from ScrollTo.
    ''' </summary>
    Public Shadows Event Scroll(sender As Object, e As EventArgs)

    Public Property ChannelColor As Color = Color.Gray
    Public Property DownArrowImage As Image
    Public Property ThumbTopImage As Image
    Public Property ThumbTopSpanImage As Image
    Public Property ThumbMiddleImage As Image
    Public Property ThumbBottomSpanImage As Image
    Public Property ThumbBottomImage As Image

    Public Sub New()
        InitializeComponent()
        ' ResizeRedraw is needed because ThumbRect depends on Height, so a resize must repaint.
        SetStyle(ControlStyles.ResizeRedraw Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
    End Sub

    Public Property LargeChange As Integer
        Get
            Return moLargeChange
        End Get
        Set(value As Integer)
            moLargeChange = value
            ' Assigning Value again re-clamps it to the new limit. For example, with Maximum 100
            ' and Value 90, setting LargeChange to 30 moves Value to 70.
            Me.Value = moValue
        End Set
    End Property

    Public Property SmallChange As Integer
        Get
            Return moSmallChange
        End Get
        Set(value As Integer)
            moSmallChange = value
        End Set
    End Property

    Public Property Minimum As Integer
        Get
            Return moMinimum
        End Get
        Set(value As Integer)
            moMinimum = value
            Me.Value = moValue
        End Set
    End Property

    Public Property Maximum As Integer
        Get
            Return moMaximum
        End Get
        Set(value As Integer)
            moMaximum = value
            Me.Value = moValue
        End Set
    End Property

    ''' <summary>
    ''' Kept between Minimum and Maximum - LargeChange.
    ''' </summary>
    Public Property Value As Integer
        Get
            Return moValue
        End Get
        Set(value As Integer)
            ' Min is applied before Max, so when Maximum - LargeChange is below Minimum, Value
            ' becomes Minimum. For example, with Minimum 0, Maximum 5 and LargeChange 10, Value is
            ' 0.
            moValue = Math.Max(moMinimum, Math.Min(value, moMaximum - moLargeChange))
            Invalidate()
        End Set
    End Property

    Private ReadOnly Property ArrowHeight As Integer
        Get
            Return If(DownArrowImage Is Nothing, 0, DownArrowImage.Height)
        End Get
    End Property

    ''' <summary>
    ''' The thumb's share of the track is LargeChange out of the whole range, at least 20 pixels.
    ''' </summary>
    Private Function ThumbRect() As Rectangle
        Dim track As Integer = Height - ArrowHeight
        Dim range As Integer = Math.Max(1, moMaximum - moMinimum)
        ' Example: Height 220 with a 20-pixel arrow gives a track of 200. A range of 100 and a
        ' LargeChange of 10 give a length of 20.
        Dim len As Integer = Math.Min(track, Math.Max(20, CInt(track * CDbl(moLargeChange) / range)))
        Dim free As Integer = Math.Max(0, moMaximum - moMinimum - moLargeChange)
        ' Continuing the example, free is 90, so Value 45 gives a top of (200 - 20) * 45 / 90 =
        ' 90. When free is 0, the thumb stays at the top.
        Dim top As Integer = If(free = 0, 0, CInt((track - len) * CDbl(moValue - moMinimum) / free))
        Return New Rectangle(0, top, Width, len)
    End Function

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        If DownArrowImage IsNot Nothing Then
            g.DrawImage(DownArrowImage, New Rectangle(0, Height - ArrowHeight, Width, ArrowHeight))
        End If
        Dim r As Rectangle = ThumbRect()
        Using b As New SolidBrush(ChannelColor)
            g.FillRectangle(b, r)
        End Using
        Dim topH As Integer = If(ThumbTopImage Is Nothing, 0, ThumbTopImage.Height)
        Dim bottomH As Integer = If(ThumbBottomImage Is Nothing, 0, ThumbBottomImage.Height)
        Dim middleH As Integer = If(ThumbMiddleImage Is Nothing, 0, ThumbMiddleImage.Height)
        ' The middle image is centred in the thumb. The two spans stretch to fill the gaps above
        ' and below it.
        Dim middleTop As Integer = r.Top + (r.Height - middleH) \ 2
        DrawPart(g, ThumbTopImage, r.Top, topH)
        DrawPart(g, ThumbTopSpanImage, r.Top + topH, middleTop - r.Top - topH)
        DrawPart(g, ThumbMiddleImage, middleTop, middleH)
        ' When the thumb is shorter than its fixed images, these heights go to zero or below, and
        ' DrawPart skips those parts.
        DrawPart(g, ThumbBottomSpanImage, middleTop + middleH, r.Bottom - bottomH - middleTop - middleH)
        DrawPart(g, ThumbBottomImage, r.Bottom - bottomH, bottomH)
    End Sub

    Private Sub DrawPart(g As Graphics, img As Image, top As Integer, h As Integer)
        If img IsNot Nothing AndAlso h > 0 Then
            g.DrawImage(img, New Rectangle(0, top, Width, h))
        End If
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)
        Dim r As Rectangle = ThumbRect()
        ' The arrow is tested first. Because the thumb ends at the track's bottom, it never
        ' overlaps the arrow area.
        If e.Y >= Height - ArrowHeight Then
            ScrollTo(moValue + moSmallChange)
        ElseIf r.Contains(e.X, e.Y) Then
            moThumbDown = True
            nClickPoint = e.Y - r.Top
        ElseIf e.Y < r.Top Then
            ' Clicks on the track above the thumb page up. Clicks below it page down.
            ScrollTo(moValue - moLargeChange)
        Else
            ScrollTo(moValue + moLargeChange)
        End If
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        If moThumbDown Then
            Dim r As Rectangle = ThumbRect()
            Dim pRange As Integer = Height - ArrowHeight - r.Height
            If pRange > 0 Then
                Dim top As Integer = Math.Max(0, Math.Min(pRange, e.Y - nClickPoint))
                ' This inverts ThumbRect's top formula. With pRange 180 and top 90 over a free
                ' range of 90, Value becomes Minimum + 45. When the thumb fills the track, pRange
                ' is 0 and dragging does nothing.
                ScrollTo(moMinimum + CInt(CDbl(top) / pRange * (moMaximum - moMinimum - moLargeChange)))
            End If
        End If
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        MyBase.OnMouseUp(e)
        moThumbDown = False
    End Sub

    Private Sub ScrollTo(newValue As Integer)
        Dim old As Integer = moValue
        ' Value clamps newValue, so the change is judged after clamping. Paging past either end
        ' raises no event.
        Value = newValue
        If moValue <> old Then
            RaiseEvent Scroll(Me, EventArgs.Empty)
        End If
    End Sub
End Class
End Namespace
