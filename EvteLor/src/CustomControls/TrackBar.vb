' Implements a horizontal slider drawn as a 10-pixel gray strip, a teal fill up to the thumb, and
' a 30-pixel thumb image. The thumb length is LargeChange divided by Maximum times Width, capped
' at Width and then raised to at least 30, and several methods recompute it the same way. Setting
' Value scales it into the thumb's left offset. Pressing on the thumb stores a grab offset; moving
' while pressed calls MoveThumb, which scales the offset back into Value and raises
' TrackBarUpdateValue; releasing clears the flags and raises TrackBarOnClick. ClickMoveThumb sets
' the position and value from an x coordinate without raising an event.
Imports System.ComponentModel
Imports System.Windows.Forms.Design

Namespace CustomControls
<Designer(GetType(TrackBarControlDesigner))> _
    Partial Public Class TrackBar
        Inherits UserControl

        ''' <summary>
        ''' With LargeChange 0 the thumb is always the 30-pixel minimum, and dragging maps onto Minimum
        ''' to Maximum.
        ''' </summary>
        Protected moLargeChange As Integer = 0
        Protected moSmallChange As Integer = 1
        Protected moMinimum As Integer = 0
        Protected moMaximum As Integer = 100
        Public moValue As Integer = 0
        ''' <summary>
        ''' Distance in pixels from the thumb's left edge to where the press landed; MoveThumb and
        ''' ClickMoveThumb subtract it from x so the thumb does not jump under the cursor.
        ''' </summary>
        Dim nClickPoint As Integer
        ''' <summary>
        ''' Horizontal pixel offset of the thumb's left edge, despite its name; written by Value,
        ''' MoveThumb and ClickMoveThumb, and read by OnPaint and the press hit test.
        ''' </summary>
        Protected moThumbTop As Integer = 0
        ''' <summary>
        ''' Set only by a press inside the thumb rectangle and cleared on release; MouseMove turns
        ''' it into moThumbDragging, which is what actually drives MoveThumb.
        ''' </summary>
        Dim moThumbDown As Boolean = False
        Dim moThumbDragging As Boolean = False
        ''' <summary>
        ''' Both events pass the integer value, converted implicitly to a String.
        ''' </summary>
        Public Event TrackBarOnClick(sender As Object, Value As String)
        Public Event TrackBarUpdateValue(sender As Object, Value As String)

        ''' <summary>
        ''' Example: Width 300, LargeChange 20 and Maximum 100 give 0.2 * 300 = 60; with the default
        ''' LargeChange of 0 the result is 0, which is raised to 30.
        ''' </summary>
        Private Function GetThumbHeight() As Integer
            Dim track As Single
            Dim len As Integer
            Dim lenf As Single
            len = Me.Width
            lenf = Me.Width
            track = (CType(Me.LargeChange, Single) / CType(Me.Maximum, Single)) * lenf
            len = track
            If len > lenf Then
                len = lenf
                track = lenf
            End If
            If len < 30 Then
                len = 30
                track = 30
            End If
            Return len
        End Function

        Public Sub New()
            'This call is required by the designer.
            DoubleBuffered = True
            InitializeComponent()
            Me.SetStyle(ControlStyles.ResizeRedraw, True)
            Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
            Me.SetStyle(ControlStyles.DoubleBuffer, True)
            ' With the default LargeChange of 0 the thumb length is 30, so the control can be no
            ' narrower than one thumb and no shorter than the 10-pixel strip.
            Me.MinimumSize = New Size(GetThumbHeight, 10)
        End Sub

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("Behavior"), DefaultValue(0), Description("LargeChange")> _
        Public Property LargeChange() As Integer
            Get
                Return moLargeChange
            End Get
            Set(ByVal Value As Integer)
                moLargeChange = Value
                Me.Invalidate()
            End Set
        End Property

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("Behavior"), DefaultValue(1), Description("SmallChange")> _
        Public Property SmallChange() As Integer
            Get
                Return moSmallChange
            End Get
            Set(ByVal Value As Integer)
                moSmallChange = Value
                Me.Invalidate()
            End Set
        End Property

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("Behavior"), DefaultValue(0), Description("Minimum")> _
        Public Property Minimum() As Integer
            Get
                Return moMinimum
            End Get
            Set(ByVal Value As Integer)
                moMinimum = Value
                Me.Invalidate()
            End Set
        End Property

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("Behavior"), DefaultValue(100), Description("Maximum")> _
        Public Property Maximum() As Integer
            Get
                Return moMaximum
            End Get
            Set(ByVal Value As Integer)
                moMaximum = Value
                Me.Invalidate()
            End Set
        End Property

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), Category("Behavior"), DefaultValue(0), Description("Value")> _
        Public Property Value() As Integer
            Get
                Return moValue
            End Get
            Set(ByVal Value As Integer)
                ' The value is stored as given, before the thumb offset is derived from it.
                moValue = Value
                Dim t As Single
                Dim len As Integer
                Dim cRange As Integer
                Dim pRange As Integer
                Dim track As Single
                len = Me.Width
                track = (CType(Me.LargeChange, Single) / CType(Me.Maximum, Single)) * len
                len = track
                If len > Me.Width Then
                    len = Me.Width
                    track = Me.Width
                End If
                If len < 30 Then
                    len = 30
                    track = 30
                End If

                ' pRange is how far the thumb's left edge can travel; cRange is the value span
                ' that maps onto it, the same formula MoveThumb applies in reverse.
                pRange = Me.Width - len
                cRange = Me.Maximum - Me.Minimum - Me.LargeChange
                t = 0 'calculated as a percentage so we can use scale it later

                ' Example: Width 330 with a 30-pixel thumb gives pRange 300; with Minimum 0,
                ' Maximum 100 and LargeChange 0, Value 50 gives t 0.5 and a thumb offset of 150.
                ' When cRange is 0, t stays 0 and the thumb sits at the left end.
                If cRange <> 0 Then t = CSng(moValue - Me.Minimum) / cRange
                track = t * pRange
                moThumbTop = track
                Me.Invalidate()
            End Set
        End Property

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.InterpolationMode = Drawing2D.InterpolationMode.NearestNeighbor
            Using backBrush As New SolidBrush(Color.FromArgb(150, 150, 150))
                ' The background strip is 10 pixels high whatever the control's Height is.
                e.Graphics.FillRectangle(backBrush, New Rectangle(0, 0, Me.Width, 10))
            End Using
            Dim s As Integer = 0
            s = moThumbTop
            s = s + 0
            Using fillBrush As New SolidBrush(Color.FromArgb(0, 120, 133))
                ' The fill runs 7 pixels past the thumb's left edge, so it reaches under the thumb
                ' image instead of stopping at its edge.
                e.Graphics.FillRectangle(fillBrush, New Rectangle(0, 0, s + 7, 10))
            End Using
            Using thumbImage As Image = My.Resources.ReadSlipe
                ' The image is always drawn 30 pixels wide, even when the thumb length used for
                ' hit testing is larger.
                e.Graphics.DrawImage(thumbImage, New Rectangle(s, 0, 30, 10))
            End Using
        End Sub

        Private Sub CustomScrollbar_MouseDown(sender As Object, e As MouseEventArgs)
            ' Uses the current cursor position converted to client coordinates, not the event's
            ' own location.
            Dim p As Point = Me.PointToClient(Cursor.Position)
            Dim len As Integer
            Dim lenf As Single
            len = Me.Width
            lenf = Me.Width
            Dim track As Single = (CType(Me.LargeChange, Single) / CType(Me.Maximum, Single)) * lenf
            len = Fix(track)
            If len > lenf Then
                len = lenf
                track = lenf
            End If
            If len < 30 Then
                len = 30
                track = 30
            End If
            Dim s As Integer = 0
            s = moThumbTop
            s = s + 0
            ' The hit rectangle starts 3 pixels down and spans the computed thumb length; a press
            ' outside it leaves moThumbDown false, so later moves do nothing.
            Dim r As New Rectangle(New Point(s, 3), New Size(len, Me.Height))

            If r.Contains(p) Then
                ' Example: with the thumb at 150, a press at x 160 stores 10, so a later move to x
                ' 200 puts the thumb at 190.
                nClickPoint = p.X - s
                moThumbDown = True
            End If
        End Sub
        Private Sub CustomScrollbar_MouseUp(sender As Object, e As MouseEventArgs)
            moThumbDown = False
            moThumbDragging = False
            ' Raised on every release, whether or not the thumb was pressed, and carries the
            ' current value.
            RaiseEvent TrackBarOnClick(Me, moValue)
        End Sub

        ''' <summary>
        ''' The new left edge is x minus the grab offset, clamped to 0..pRange; the value is Minimum
        ''' plus that fraction of Maximum - Minimum - LargeChange, truncated. Example: left 150 of
        ''' pRange 300 with Minimum 0 and Maximum 100 gives 50.
        ''' </summary>
        Private Sub MoveThumb(x As Integer)
            Dim cRange As Integer = Me.Maximum - Me.Minimum
            Dim len As Integer
            Dim lenf As Single
            len = Me.Width
            lenf = Me.Width
            Dim track As Single = (CType(Me.LargeChange, Single) / CType(Me.Maximum, Single)) * lenf
            len = Fix(track)
            If len > lenf Then
                len = lenf
                track = lenf
            End If
            If len < 30 Then
                len = 30
                track = 30
            End If

            Dim pClickPoint As Integer = nClickPoint
            Dim pRange As Integer = Me.Width - len
            ' Nothing changes unless the thumb is pressed, the value span is positive and the
            ' track is longer than the thumb; this also keeps pRange nonzero for the division
            ' below.
            If moThumbDown And cRange > 0 AndAlso pRange > 0 Then
                Dim clickOffset As Integer = x - pClickPoint
                If clickOffset < 0 Then
                    clickOffset = 0
                    moThumbTop = clickOffset
                ElseIf clickOffset > pRange Then
                    clickOffset = pRange
                    moThumbTop = clickOffset
                Else
                    moThumbTop = x - pClickPoint
                End If
                Dim t As Single
                t = CSng(moThumbTop) / pRange 'calculated as a percentage so we can use scale it later

                Dim f As Single
                f = Me.Minimum + t * ((Me.Maximum - Me.Minimum - Me.LargeChange))
                moValue = Fix(f)
                RaiseEvent TrackBarUpdateValue(Me, moValue)
                ' Processes pending window messages before the repaint is queued.
                Application.DoEvents()
                Me.Invalidate()
            End If
        End Sub

        ''' <summary>
        ''' Like MoveThumb but without Minimum (a fraction of Maximum - LargeChange); it needs no
        ''' pressed thumb, raises no event and reuses the last grab offset.
        ''' </summary>
        Public Sub ClickMoveThumb(x As Integer)
            Dim cRange As Integer = Me.Maximum - Me.Minimum
            Dim len As Integer
            Dim lenf As Single
            len = Me.Width
            lenf = Me.Width
            Dim track As Single = (CType(Me.LargeChange, Single) / CType(Me.Maximum, Single)) * lenf
            len = Fix(track)
            If len > lenf Then
                len = lenf
                track = lenf
            End If
            If len < 30 Then
                len = 30
                track = 30
            End If

            Dim pClickPoint As Integer = nClickPoint
            Dim pRange As Integer = Me.Width - len
            ' Unlike MoveThumb there is no moThumbDown check, so any caller can move the thumb as
            ' long as both spans are positive.
            If cRange > 0 AndAlso pRange > 0 Then
                Dim clickOffset As Integer = x - pClickPoint
                If clickOffset < 0 Then
                    clickOffset = 0
                    moThumbTop = clickOffset
                ElseIf clickOffset > pRange Then
                    clickOffset = pRange
                    moThumbTop = clickOffset
                Else
                    moThumbTop = x - pClickPoint
                End If
                Dim t As Single
                t = CSng(moThumbTop) / pRange 'calculated as a percentage so we can use scale it later

                Dim f As Single
                f = t * ((Me.Maximum - Me.LargeChange))
                ' A position just past the left end gives a fraction below 1, which truncation
                ' would turn into 0, so it is raised to 1. Example: Maximum 100 and t 0.005 give f
                ' 0.5, stored as 1.
                If f > 0 AndAlso f < 1 Then
                    f = 1
                End If
                moValue = Fix(f)
                Application.DoEvents()
                Me.Invalidate()
            End If
        End Sub


        Private Sub CustomScrollbar_MouseMove(sender As Object, e As MouseEventArgs)
            ' Dragging begins on the first move after a press on the thumb and lasts until MouseUp
            ' clears both flags.
            If moThumbDown = True Then
                moThumbDragging = True
            End If
            If moThumbDragging Then
                MoveThumb(e.X)
            End If
        End Sub
    End Class
End Namespace
