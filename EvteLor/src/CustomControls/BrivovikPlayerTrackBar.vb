' Draws a horizontal slider as a black track, a teal fill up to the thumb and a 14-pixel thumb
' image, and converts mouse drags into an integer value. A press inside the thumb's hit box stores
' the grab offset and arms dragging. Each following mouse move clamps the thumb's left edge,
' derives the value, raises TrackBarUpdateValue and repaints, and the release raises
' TrackBarOnClick. The Value setter converts a value back into a thumb position. All these
' calculations use one thumb width, LargeChange/Maximum of the width with a floor of 30 pixels.
Imports System.ComponentModel
Imports System.Design
Imports System.Windows.Forms.Design

Namespace CustomControls
<Designer(GetType(TrackBarControlDesigners))> _
Public Class BrivovikPlayerTrackBar
    Inherits UserControl

    ''' <summary>
    ''' Raised on every mouse release, with the current value converted to a string.
    ''' </summary>
    Public Event TrackBarOnClick(ByVal sender As Object, ByVal Value As String)
    ''' <summary>
    ''' Raised only from MoveThumb, on each mouse move while the thumb is held.
    ''' </summary>
    Public Event TrackBarUpdateValue(ByVal sender As Object, ByVal Value As String)
    '''Helpers'''

    'get thumb height
    Private Function GetThumbHeight() As Integer
        ' Example: width 300, LargeChange 30 and Maximum 100 give 0.3*300 = 90; with LargeChange 0
        ' the result would be 0, raised to 30.
        Dim nWidth As Integer = Me.Width
        Dim nThumbHeight As Single = LargeChange / Maximum * nWidth
        Dim ThumbHeight As Integer = CInt(nThumbHeight)
        If ThumbHeight > nWidth Then ThumbHeight = nWidth : nThumbHeight = nWidth
        If ThumbHeight < 30 Then ThumbHeight = 30 : nThumbHeight = 30
        Return ThumbHeight
    End Function

    '''Constructor'''
    Sub New()
        Me.DoubleBuffered = True
        InitializeComponent()

        ' The thumb range depends on Width, so every resize must repaint.
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.SetStyle(ControlStyles.DoubleBuffer, True)

        'set control's minumum size
        Dim newsize As Size = New Size(GetThumbHeight(), 10)
        ' The control cannot get narrower than the thumb width computed from its width after
        ' InitializeComponent.
        Me.MinimumSize = newsize
    End Sub

    <System.ComponentModel.EditorBrowsable(EditorBrowsableState.Always), Browsable(True), Description("LargeChange")> _
    <Category("Behavior")> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property LargeChange() As Integer
        Get
            Return moLargeChange
        End Get
        Set(ByVal Value As Integer)
            ' Only a repaint follows; the thumb stays at its pixel position until Value is set or
            ' a drag occurs. Minimum and Maximum behave alike.
            moLargeChange = Value
            Me.Invalidate()
        End Set
    End Property
    Protected moLargeChange As Integer = 0

    <System.ComponentModel.EditorBrowsable(EditorBrowsableState.Always), Browsable(True), Description("SmallChange")> _
    <Category("Behavior")> _
    <System.ComponentModel.DefaultValue(1)> _
    Public Property SmallChange() As Integer
        Get
            Return moSmallChange
        End Get
        Set(ByVal Value As Integer)
            moSmallChange = Value
            Me.Invalidate()
        End Set
    End Property
    Protected moSmallChange As Integer = 1

    <System.ComponentModel.EditorBrowsable(EditorBrowsableState.Always), Browsable(True), Description("Minimum")> _
    <Category("Behavior")> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Minimum() As Integer
        Get
            Return moMinimum
        End Get
        Set(ByVal Value As Integer)
            moMinimum = Value
            Me.Invalidate()
        End Set
    End Property
    Protected moMinimum As Integer = 0

    <System.ComponentModel.EditorBrowsable(EditorBrowsableState.Always), Browsable(True), Description("Maximum")> _
    <Category("Behavior")> _
    <System.ComponentModel.DefaultValue(100)> _
    Public Property Maximum() As Integer
        Get
            Return moMaximum
        End Get
        Set(ByVal Value As Integer)
            moMaximum = Value
            Me.Invalidate()
        End Set
    End Property
    Protected moMaximum As Integer = 100

    <System.ComponentModel.EditorBrowsable(EditorBrowsableState.Always), Browsable(True), Description("Value")> _
    <Category("Behavior")> _
    <System.ComponentModel.DefaultValue(0)> _
    Public Property Value() As Integer
        Get
            Return moValue
        End Get
        Set(ByVal value As Integer)
            ' Stored unclamped, and no event is raised.
            moValue = value
            Dim Temp As Single
            Dim intScrollbarWidth As Integer = Me.Width
            Dim nThumbHeight As Single = LargeChange / Maximum * intScrollbarWidth
            Dim ThumbHeight As Integer = CInt(nThumbHeight)
            If ThumbHeight > intScrollbarWidth Then ThumbHeight = intScrollbarWidth : nThumbHeight = intScrollbarWidth
            If ThumbHeight < 30 Then ThumbHeight = 30 : nThumbHeight = 30
            Dim intMaxThumbTop As Integer = intScrollbarWidth - ThumbHeight
            ' A zero span leaves Temp at 0, placing the thumb at the left end.
            Dim intThumbSize As Integer = Maximum - Minimum - LargeChange
            Temp = 0
            If intThumbSize <> 0 Then Temp = (moValue - Minimum) / intThumbSize
            Dim MultByHeight As Single = Temp * intMaxThumbTop
            ' Example: width 300, thumb 30, Min 0, Max 100, LargeChange 0 and value 25 give
            ' 0.25*270 = 67.5, which CInt rounds to 68; MoveThumb truncates instead.
            moThumbTop = CInt(MultByHeight)
            Me.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' Assigning this public field directly does not move the thumb.
    ''' </summary>
    Public moValue As Integer = 0

    ''' <summary>
    ''' Offset of the press inside the thumb, kept from MouseDown so later moves shift the thumb by
    ''' the cursor's travel.
    ''' </summary>
    Dim nClickPoint As Integer
    ''' <summary>
    ''' Thumb left edge in pixels, between 0 and Width minus the thumb width.
    ''' </summary>
    Protected moThumbTop As Integer = 0
    Private moThumbDown As Boolean = False
    Private moThumbDragging As Boolean = False


    ''' <summary>
    ''' Process the controls painting.
    ''' </summary>
    ''' <param name="e">The drawing parameters.</param>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
        Using trackBrush As New SolidBrush(Color.FromArgb(0, 0, 0))
            ' Track, 6 pixels tall at y 4, ending 16 pixels before the right edge.
            e.Graphics.FillRectangle(trackBrush, New Rectangle(0, 4, Me.Width - 16, 6))
        End Using
        Dim intThumbTop As Integer = moThumbTop
        'Draw Custom Scrollbar Top
        Dim Thumbtop As Integer = intThumbTop + 0
        Using fillBrush As New SolidBrush(Color.FromArgb(0, 120, 133))
            ' Fill ends 7 pixels past the thumb's left edge, about the middle of the 14-pixel
            ' image.
            e.Graphics.FillRectangle(fillBrush, New Rectangle(0, 4, intThumbTop + 7, 6))
        End Using
        Using imgThumb As Image = My.Resources.movie_spot_link
            ' The drag range reserves at least 30 pixels, so at the right end the 14-pixel image
            ' does not reach the control's edge.
            e.Graphics.DrawImage(imgThumb, New Rectangle(intThumbTop, 0, 14, 14))
        End Using
    End Sub

    Private Sub CustomScrollbar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        Dim ptMouseClick As System.Drawing.Point = Me.PointToClient(Cursor.Position)
        Dim intScrollbarWidth As Integer = Me.Width
        Dim nThumbHeight As Single = LargeChange / Maximum * intScrollbarWidth
        Dim ThumbHeight As Integer = CInt(Math.Truncate(nThumbHeight))
        If ThumbHeight > intScrollbarWidth Then ThumbHeight = intScrollbarWidth : nThumbHeight = intScrollbarWidth
        If ThumbHeight < 30 Then ThumbHeight = 30 : nThumbHeight = 30
        Dim intThumbTop As Integer = moThumbTop
        Dim Thumbtop As Integer = intThumbTop + 0
        ' Hit box width is the computed thumb width, wider than the drawn image; a press outside
        ' it leaves the thumb unarmed.
        Dim rectScrollThumb As New Rectangle(New Point(intThumbTop, 3), New Size(ThumbHeight, Me.Height))
        If rectScrollThumb.Contains(ptMouseClick) Then
            nClickPoint = ptMouseClick.X - intThumbTop
            moThumbDown = True
        End If
    End Sub

    Private Sub CustomScrollbar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        moThumbDown = False
        moThumbDragging = False
        ' Reports the last computed value on any release, including clicks that missed the thumb.
        RaiseEvent TrackBarOnClick(Me, moValue)
    End Sub

    Private Sub MoveThumb(ByVal x As Integer)

        Dim intThumbSize As Integer = Maximum - Minimum
        Dim nClickPoint As Integer
        Dim intScrollbarWidth As Integer = Me.Width
        Dim nThumbHeight As Single = LargeChange / Maximum * intScrollbarWidth
        Dim ThumbHeight As Integer = CInt(Math.Truncate(nThumbHeight))
        If ThumbHeight > intScrollbarWidth Then ThumbHeight = intScrollbarWidth : nThumbHeight = intScrollbarWidth
        If ThumbHeight < 30 Then ThumbHeight = 30 : nThumbHeight = 30
        nClickPoint = Me.nClickPoint
        Dim intMaxThumbTop As Integer = intScrollbarWidth - ThumbHeight
        ' Requires a press on the thumb, Maximum above Minimum, and a control wider than the
        ' thumb.
        If moThumbDown = True And intThumbSize > 0 AndAlso intMaxThumbTop > 0 Then
            Dim zThumbTop As Integer = x - nClickPoint
            If zThumbTop < 0 Then
                zThumbTop = 0
                moThumbTop = zThumbTop
            ElseIf zThumbTop > intMaxThumbTop Then
                zThumbTop = intMaxThumbTop
                moThumbTop = zThumbTop
            Else
                moThumbTop = x - nClickPoint
            End If

            ' Example: width 300, max top 270, offset 7, cursor x 150 give top 143; 143/270*100 =
            ' 52.96, so the value becomes 52.
            Dim Temp As Single = moThumbTop / intMaxThumbTop
            Dim MultByHeight As Single = Temp * (Maximum - Minimum - LargeChange)
            moValue = Minimum + CInt(Math.Truncate(MultByHeight))

            RaiseEvent TrackBarUpdateValue(Me, moValue)
            ' Handles queued messages so the event's effects appear during the drag.
            Application.DoEvents()
            Me.Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Moves the thumb with no press check and raises no event; the value scales by Maximum minus
    ''' LargeChange and does not add Minimum.
    ''' </summary>
    Public Sub ClickMoveThumb(ByVal x As Integer)
        Dim intThumbSize As Integer = Maximum - Minimum
        Dim nClickPoint As Integer
        Dim intScrollbarWidth As Integer = Me.Width
        Dim nThumbHeight As Single = LargeChange / Maximum * intScrollbarWidth
        Dim ThumbHeight As Integer = CInt(Math.Truncate(nThumbHeight))
        If ThumbHeight > intScrollbarWidth Then ThumbHeight = intScrollbarWidth : nThumbHeight = intScrollbarWidth
        If ThumbHeight < 30 Then ThumbHeight = 30 : nThumbHeight = 30
        nClickPoint = Me.nClickPoint
        Dim intMaxThumbTop As Integer = intScrollbarWidth - ThumbHeight
        If intThumbSize > 0 AndAlso intMaxThumbTop > 0 Then

            Dim zThumbTop As Integer = x - nClickPoint
            If zThumbTop < 0 Then
                zThumbTop = 0
                moThumbTop = zThumbTop
            ElseIf zThumbTop > intMaxThumbTop Then
                zThumbTop = intMaxThumbTop
                moThumbTop = zThumbTop
            Else
                moThumbTop = x - nClickPoint
            End If

            Dim Temp As Single = moThumbTop / intMaxThumbTop
            Dim MultByHeight As Single = Temp * (Maximum - LargeChange)
            ' Nonzero positions give at least 1: top 1 of 270 gives 0.37, which is raised to 1.
            If MultByHeight > 0 AndAlso MultByHeight < 1 Then
                MultByHeight = 1
            End If
            moValue = CInt(Math.Truncate(MultByHeight))

            Application.DoEvents()
            Me.Invalidate()
        End If
    End Sub
    Private Sub CustomScrollbar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        ' Only a held press on the thumb enables dragging and passes e.X to MoveThumb.
        If moThumbDown = True Then moThumbDragging = True
        If moThumbDragging = True Then MoveThumb(e.X)
    End Sub

End Class
End Namespace
