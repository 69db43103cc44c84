' Draws and drives a horizontal slider: a grey 4-pixel track, an orange fill up to the thumb and a
' 10-pixel thumb image, with Value mapped to and from the thumb's X offset held in moThumbTop. The
' Value setter and ClickMoveThumb place the thumb from outside. A press over the thumb, then mouse
' moves, then a release drive MoveThumb through the shared moThumbDown, moThumbDragging and
' nClickPoint state. The Value setter, the mouse paths and ClickMoveThumb each compute the thumb
' length as LargeChange / Maximum of the width, held between 10 and the width. Dragging raises
' TrackBarUpdateValue on each step, and a release raises TrackBarOnClick with the value passed as
' text.
Option Strict Off
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.ComponentModel
Namespace CustomControls
<Designer(GetType(TrackBarControlDesigner))> _
Public Class NoteTrackBar

    ''' <summary>
    ''' Read only to size the thumb and to shorten the value span (Maximum - Minimum - LargeChange);
    ''' the default 0 drops the thumb length to its 10-pixel floor.
    ''' </summary>
    Protected moLargeChange As Integer = 0
    Protected moSmallChange As Integer = 1
    Protected moMinimum As Integer = 0
    Protected moMaximum As Integer = 100
    ''' <summary>
    ''' Public field: writing it directly skips the Value setter, so moThumbTop and the painted
    ''' thumb stay where they were.
    ''' </summary>
    Public moValue As Integer = 0
    ''' <summary>
    ''' Offset of the press inside the thumb, set on a press over the thumb and subtracted in
    ''' MoveThumb and ClickMoveThumb so the grabbed point stays under the pointer; for example, a
    ''' thumb at 95 pressed at X 100 gives 5.
    ''' </summary>
    Private nClickPoint As Integer
    ''' <summary>
    ''' Despite its name, this is the thumb's left edge in pixels along X, from 0 to the width less
    ''' the thumb length; OnPaint draws both the thumb and the end of the fill from it.
    ''' </summary>
    Protected moThumbTop As Integer = 0

    ''' <summary>
    ''' moThumbDown marks a press that landed on the thumb, moThumbDragging is set by the first move
    ''' after it, and a release clears both.
    ''' </summary>
    Private moThumbDown As Boolean = False
    Private moThumbDragging As Boolean = False
    Public Event TrackBarOnClick(ByVal sender As Object, ByVal Value As String)
    Public Event TrackBarUpdateValue(ByVal sender As Object, ByVal Value As String)

    ''' <summary>
    ''' Thumb length is LargeChange / Maximum times the width, capped at the width and then raised
    ''' to at least 10, so with LargeChange 0 it is 10 even on a control narrower than 10 pixels.
    ''' </summary>
    Private Function GetThumbHeight() As Integer
        Dim iHeight As Integer = Me.Width
        Dim scrollHeight As Single
        Dim thumbHeight As Integer
        scrollHeight = CType(LargeChange / Maximum, Single) * iHeight

        thumbHeight = CInt(scrollHeight)
        If thumbHeight > iHeight Then
            thumbHeight = iHeight
            scrollHeight = iHeight
        End If
        If thumbHeight < 10 Then
            thumbHeight = 10
            scrollHeight = 10
        End If

        Return thumbHeight
    End Function

    Public Sub New()
        MyBase.New()

        Me.DoubleBuffered = True
        InitializeComponent()

        SetStyle(ControlStyles.ResizeRedraw, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(ControlStyles.DoubleBuffer, True)
        ' With the field defaults (LargeChange 0), GetThumbHeight returns 10, so the minimum size
        ' is 10 wide by 4 high.
        MyBase.MinimumSize = New System.Drawing.Size(GetThumbHeight(), 4)
    End Sub

    <Category("Behavior"), Browsable(True), Description("LargeChange"), EditorBrowsable(EditorBrowsableState.Always), DefaultValue(0)> _
    Public Property LargeChange() As Integer
        Get
            Return moLargeChange
        End Get
        Set(ByVal value As Integer)
            moLargeChange = value
            ' Only repaints; moThumbTop is not recomputed here or in the Minimum and Maximum
            ' setters, so the thumb keeps its old spot until Value is set again.
            Invalidate()
        End Set
    End Property

    <Category("Behavior"), Browsable(True), Description("SmallChange"), EditorBrowsable(EditorBrowsableState.Always), DefaultValue(1)> _
    Public Property SmallChange() As Integer
        Get
            Return moSmallChange
        End Get
        Set(ByVal value As Integer)
            moSmallChange = value
            Invalidate()
        End Set
    End Property

    <Category("Behavior"), Browsable(True), Description("Minimum"), EditorBrowsable(EditorBrowsableState.Always), DefaultValue(0)> _
    Public Property Minimum() As Integer
        Get
            Return moMinimum
        End Get
        Set(ByVal value As Integer)
            moMinimum = value
            Invalidate()
        End Set
    End Property

    <Category("Behavior"), Browsable(True), Description("Maximum"), EditorBrowsable(EditorBrowsableState.Always), DefaultValue(100)> _
    Public Property Maximum() As Integer
        Get
            Return moMaximum
        End Get
        Set(ByVal value As Integer)
            moMaximum = value
            Invalidate()
        End Set
    End Property
    <Category("Behavior"), Browsable(True), Description("Value"), EditorBrowsable(EditorBrowsableState.Always), DefaultValue(0)> _
    Public Property Value() As Integer
        Get
            Return moValue
        End Get
        Set(ByVal value As Integer)
            ' Stored as given, with no clamping to Minimum..Maximum and no event raised; only the
            ' thumb position is derived from it.
            Me.moValue = value
            Dim scrollHeight As Single
            Dim iHeight As Integer = Me.Width
            Dim thumbHeight As Integer

            scrollHeight = CType(LargeChange / Maximum, Single) * iHeight

            thumbHeight = CInt(scrollHeight)
            If thumbHeight > iHeight Then
                thumbHeight = iHeight
                scrollHeight = iHeight
            End If
            If thumbHeight < 10 Then
                thumbHeight = 10
                scrollHeight = 10
            End If


            Dim maxWidth As Integer
            ' Pixels the thumb's left edge can travel.
            maxWidth = iHeight - thumbHeight


            Dim maxValue As Integer
            ' The value span is shortened by LargeChange, as in the inverse formula in MoveThumb.
            maxValue = Maximum - Minimum - LargeChange

            Dim thumbPercent As Single
            thumbPercent = 0

            ' A zero span leaves the thumb at the left edge. Example: width 200, LargeChange 0,
            ' Minimum 0, Maximum 100 and value 50 give thumb length 10, maxWidth 190 and
            ' moThumbTop 95.
            If maxValue <> 0 Then thumbPercent = (moValue - Minimum) / maxValue

            Dim thumbPos As Single
            thumbPos = thumbPercent * maxWidth
            ' CInt rounds to the nearest whole pixel with halves to even, so 94.5 becomes 94,
            ' while the mouse paths truncate.
            moThumbTop = CInt(thumbPos)
            Invalidate()
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' Nearest-neighbor interpolation keeps the thumb image unsmoothed when it is drawn into
        ' its 10 by 10 box.
        e.Graphics.InterpolationMode = InterpolationMode.NearestNeighbor
        Using trackBrush As New SolidBrush(Color.FromArgb(200, 200, 200))
            e.Graphics.FillRectangle(trackBrush, New Rectangle(0, 3, Width, 4))
        End Using
        Dim tempTop As Int32 = moThumbTop
        tempTop += 0
        Using fillBrush As New SolidBrush(Color.FromArgb(244, 125, 49))
            ' The fill runs 7 pixels past the thumb's left edge, so it ends under the thumb image
            ' drawn next.
            e.Graphics.FillRectangle(fillBrush, New Rectangle(0, 3, tempTop + 7, 4))
        End Using
        Using thumbImage As Image = My.Resources.ReadNoteCreateSlipe
            ' The thumb image is drawn 10 by 10 whatever thumb length the hit test computes.
            e.Graphics.DrawImage(thumbImage, New Rectangle(tempTop, 0, 10, 10))
        End Using
    End Sub

    Private Sub CustomScrollbar_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim iCursorPos As Point = New Point()
        ' The pointer is read from Cursor.Position and converted to client coordinates rather than
        ' taken from the event arguments.
        iCursorPos = PointToClient(Cursor.Position)

        Dim oThumbRect As Rectangle
        Dim oThumbPt As Point
        Dim oThumbSize As Size

        Dim scrollHeight As Single
        Dim iHeight As Integer = Width
        Dim thumbHeight As Integer

        scrollHeight = CType(LargeChange / Maximum, Single) * iHeight

        thumbHeight = CInt(Math.Truncate(scrollHeight))
        If thumbHeight > iHeight Then
            thumbHeight = iHeight
            scrollHeight = iHeight
        End If
        If thumbHeight < 10 Then
            thumbHeight = 10
            scrollHeight = 10
        End If


        Dim localThumbTop As Int32 = moThumbTop
        localThumbTop += 0

        oThumbPt = New Point(localThumbTop, 3)
        ' The hit box starts at y 3 and spans the thumb length along X and the full control
        ' height, so a press in the top 3 pixel rows misses the thumb.
        oThumbSize = New Size(thumbHeight, Height)
        oThumbRect = New Rectangle(oThumbPt, oThumbSize)

        ' A press off the thumb leaves moThumbDown False, so later moves do nothing.
        If (oThumbRect.Contains(iCursorPos)) Then
            nClickPoint = iCursorPos.X - localThumbTop

            moThumbDown = True
        End If
    End Sub
    Private Sub CustomScrollbar_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        moThumbDown = False
        moThumbDragging = False
        ' Runs on any release, dragged or not; Option Strict Off lets the Integer pass as the
        ' String argument, so 50 arrives as "50".
        RaiseEvent TrackBarOnClick(Me, moValue)
    End Sub

    ''' <summary>
    ''' The inverse of the Value setter: x 95 of maxWidth 190 with Maximum 100 and Minimum 0
    ''' gives 50, truncated toward zero. Application.DoEvents runs queued messages, including
    ''' further mouse moves, before Invalidate.
    ''' </summary>
    Private Sub MoveThumb(ByVal x As Integer)
        Dim clickPoint As Integer
        Dim whereToMove As Integer
        Dim maxValue As Integer
        Dim maxWidth As Integer
        Dim scrollHeight As Single
        Dim iHieght As Integer
        Dim thumbHeight As Integer


        maxValue = Maximum - Minimum

        iHieght = Width
        scrollHeight = CType(LargeChange / Maximum, Single) * iHieght

        thumbHeight = CInt(Math.Truncate(scrollHeight))
        If thumbHeight > iHieght Then
            thumbHeight = iHieght
            scrollHeight = iHieght
        End If
        If thumbHeight < 10 Then
            thumbHeight = 10
            scrollHeight = 10
        End If


        clickPoint = nClickPoint
        maxWidth = iHieght - thumbHeight

        ' The guard keeps maxWidth nonzero for the division below and ignores moves unless a press
        ' landed on the thumb.
        If (moThumbDown And maxValue > 0 And maxWidth > 0) = True Then
            whereToMove = x - clickPoint
            ' Clamp the left edge to 0..maxWidth. Example: clickPoint 5, x 300 and maxWidth 190
            ' give whereToMove 295, clamped to 190.
            If whereToMove < 0 Then
                whereToMove = 0
                moThumbTop = whereToMove
            ElseIf whereToMove > maxWidth Then
                whereToMove = maxWidth
                moThumbTop = whereToMove
            Else
                moThumbTop = x - clickPoint
            End If

            Dim thumbPercent As Single
            thumbPercent = moThumbTop / maxWidth

            Dim newValue As Single
            ' At maxWidth the value reaches Maximum - LargeChange, which equals Maximum only when
            ' LargeChange is 0.
            newValue = Minimum + thumbPercent * (Maximum - Minimum - LargeChange)

            moValue = CInt(Math.Truncate(newValue))
            ' Raised on every move step, before the repaint.
            RaiseEvent TrackBarUpdateValue(Me, moValue)
            Application.DoEvents()
            Invalidate()
        End If
    End Sub
    ''' <summary>
    ''' Places the thumb from a caller's X without needing a press: it does not check moThumbDown,
    ''' it reuses the offset from the last press on the thumb (0 before any press), and it raises no
    ''' event.
    ''' </summary>
    Public Sub ClickMoveThumb(ByVal x As Integer)
        Dim clickPoint As Integer
        Dim whereToMove As Integer
        Dim maxValue As Integer
        Dim maxWidth As Integer
        Dim scrollHeight As Single
        Dim iHeight As Integer
        Dim thumbHeight As Integer


        maxValue = Maximum - Minimum

        iHeight = Width
        scrollHeight = CType(LargeChange / Maximum, Single) * iHeight

        thumbHeight = CInt(Math.Truncate(scrollHeight))
        If thumbHeight > iHeight Then
            thumbHeight = iHeight
            scrollHeight = iHeight
        End If
        If thumbHeight < 10 Then
            thumbHeight = 10
            scrollHeight = 10
        End If


        clickPoint = nClickPoint
        maxWidth = iHeight - thumbHeight

        If (maxValue > 0 And maxWidth > 0) = True Then
            whereToMove = x - clickPoint
            If whereToMove < 0 Then
                whereToMove = 0
                moThumbTop = whereToMove
            ElseIf whereToMove > maxWidth Then
                whereToMove = maxWidth
                moThumbTop = whereToMove
            Else
                moThumbTop = x - clickPoint
            End If

            Dim thumbPercent As Single
            thumbPercent = moThumbTop / maxWidth

            Dim newValue As Single
            ' The value is thumbPercent times (Maximum - LargeChange), with no Minimum term,
            ' unlike MoveThumb.
            newValue = thumbPercent * (Maximum - LargeChange)

            ' Any position just past 0 counts as 1, so a thumb moved off the left edge never
            ' truncates to 0. Example: maxWidth 190, Maximum 100 and moThumbTop 1 give 0.53,
            ' raised to 1.
            If (newValue > 0 And newValue < 1) = True Then
                newValue = 1
            End If

            moValue = CInt(Math.Truncate(newValue))

            Application.DoEvents()
            Invalidate()
        End If
    End Sub
    Private Sub CustomScrollbar_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Dragging starts with the first move after a press on the thumb; MoveThumb also checks
        ' moThumbDown, which a release clears.
        If moThumbDown Then moThumbDragging = True
        If moThumbDragging Then MoveThumb(e.X)
    End Sub
End Class
End Namespace
