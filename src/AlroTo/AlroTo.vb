Imports GalroVio
Imports System.Windows.Forms


Namespace Global.AlroTo

Public Enum AlroToOrientation
    Horizontal
    Vertical
End Enum


''' <summary>
''' The up states (0 to 4) list their states in the same order as AlroToState, so DrawArrow can turn
''' any arrow state into an AlroToState directly or by subtracting DownNormal.
''' </summary>
Friend Enum AlroToArrowButtonState
    UpNormal
    UpHot
    UpActive
    UpPressed

    UpDisabled

    ''' <summary>
    ''' Down states take values 5 to 9, up states 0 to 4.
    ''' </summary>
    DownNormal
    DownHot
    DownActive
    DownPressed

    DownDisabled
End Enum

''' <summary>
''' Shared by the thumb and by the arrow states after mapping, so its order must stay in step with
''' both halves of AlroToArrowButtonState.
''' </summary>
Friend Enum AlroToState
    Normal
    Hot
    Active
    Pressed

    Disabled

End Enum

''' <summary>
''' Owner-drawn scroll bar used as a channel slider. The track is filled with BackColor, the
''' thumb is drawn with GripNormal and the arrow buttons with ScrollBarArrowDown (turned for the
''' other directions). Value runs from 0 to Maximum. User actions raise Scroll (only when Value
''' changes); setting Value from code raises no Scroll, as with a standard ScrollBar.
''' </summary>
Public Class AlroTo
    Inherits Control

    ''' <summary>
    ''' Raised only through UserSet, and only after Value has actually changed.
    ''' </summary>
    Public Event Scroll As ScrollEventHandler

    ''' <summary>
    ''' Regions along the bar as returned by HitTest: TrackUp lies between the up arrow and the
    ''' thumb, and TrackDown lies between the thumb and the down arrow.
    ''' </summary>
    Private Enum HitPart
        None
        ArrowUp
        ArrowDown
        TrackUp
        TrackDown
        Thumb
    End Enum

    Private _orientation As AlroToOrientation = AlroToOrientation.Vertical
    Private _maximum As Integer = 100
    Private _value As Integer = 0
    Private Const _smallChange As Integer = 1
    Private Const _largeChange As Integer = 10

    ''' <summary>
    ''' The three visual states are written only by UpdateStates and read by OnPaint.
    ''' </summary>
    Private upState As AlroToArrowButtonState = AlroToArrowButtonState.UpNormal
    Private downState As AlroToArrowButtonState = AlroToArrowButtonState.DownNormal
    Private thumbState As AlroToState = AlroToState.Normal

    ''' <summary>
    ''' Set on a left press and cleared by EndPress; while set it drives dragging, repeat stepping,
    ''' track shading and the pressed look.
    ''' </summary>
    Private pressedPart As HitPart = HitPart.None
    Private dragOffset As Integer             'Mouse position inside the thumb when the drag began
    Private lastMouse As Point
    Private WithEvents RepeatTimer As New System.Windows.Forms.Timer

    ' Images are loaded once and shared by all bars. A missing resource leaves them Nothing.
    Private Shared imgGrip, imgUp, imgDown, imgLeft, imgRight As Bitmap
    ''' <summary>
    ''' Set before the load is attempted, so a failed load is not retried for each new bar.
    ''' </summary>
    Private Shared imagesLoaded As Boolean

    Public Sub New()
        SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                 ControlStyles.ResizeRedraw Or ControlStyles.Selectable, True)
        TabStop = False
        LoadImages()
    End Sub

    Private Shared Sub LoadImages()
        If imagesLoaded Then Exit Sub
        imagesLoaded = True
        Try
            imgGrip = My.Resources.GripNormal
            imgDown = My.Resources.ScrollBarArrowDown
        Catch ex As Exception
            Console.WriteLine("AlroTo: scroll bar images not found: " & ex.Message)
        End Try
        ' The other three arrows are rotated copies of the down arrow, so without it none can be
        ' drawn and the buttons show only their faces.
        If imgDown Is Nothing Then Exit Sub
        imgUp = CType(imgDown.Clone(), Bitmap) : imgUp.RotateFlip(RotateFlipType.Rotate180FlipNone)
        imgLeft = CType(imgDown.Clone(), Bitmap) : imgLeft.RotateFlip(RotateFlipType.Rotate90FlipNone)
        imgRight = CType(imgDown.Clone(), Bitmap) : imgRight.RotateFlip(RotateFlipType.Rotate270FlipNone)
    End Sub

    Protected Overrides ReadOnly Property DefaultSize As Size
        Get
            ' Width follows the system scroll bar width, so a vertical bar looks like a standard
            ' one.
            Return New Size(SystemInformation.VerticalScrollBarWidth, 80)
        End Get
    End Property

    Public Property Orientation As AlroToOrientation
        Get
            Return _orientation
        End Get
        Set(value As AlroToOrientation)
            _orientation = value
            Invalidate()
        End Set
    End Property

    Public Property Maximum As Integer
        Get
            Return _maximum
        End Get
        Set(value As Integer)
            ' Lowering Maximum below the current Value pulls Value down through its setter, which
            ' raises no Scroll.
            _maximum = Math.Max(0, value)
            If _value > _maximum Then Me.Value = _maximum
            Invalidate()
        End Set
    End Property

    ' Out of range values are clamped instead of throwing. No Scroll event is raised.
    Public Property Value As Integer
        Get
            Return _value
        End Get
        Set(value As Integer)
            ' With Maximum 100, setting 150 stores 100, and setting the current value again
            ' returns without repainting.
            value = Math.Max(0, Math.Min(_maximum, value))
            If value = _value Then Exit Property
            _value = value
            Invalidate()
        End Set
    End Property

    '---- Geometry. Positions are along the bar: Y when vertical, X when horizontal.
    Private ReadOnly Property Vertical As Boolean
        Get
            Return _orientation = AlroToOrientation.Vertical
        End Get
    End Property

    Private ReadOnly Property BarLength As Integer
        Get
            If Vertical Then Return ClientSize.Height Else Return ClientSize.Width
        End Get
    End Property

    Private ReadOnly Property ArrowLength As Integer
        Get
            Dim A As Integer = If(Vertical, SystemInformation.VerticalScrollBarArrowHeight, SystemInformation.HorizontalScrollBarArrowWidth)
            ' The arrows are capped at a third of the bar, so the track keeps at least a third: on
            ' a 30 pixel bar, a 17 pixel system arrow becomes 10.
            Return Math.Max(0, Math.Min(A, BarLength \ 3))
        End Get
    End Property

    Private ReadOnly Property TrackLength As Integer
        Get
            Return Math.Max(0, BarLength - 2 * ArrowLength)
        End Get
    End Property

    Private ReadOnly Property ThumbLength As Integer
        Get
            ' The thumb is sized like one page of the range plus a page: with a track of 200 and
            ' Maximum 100, 200*10/110 gives 18; it is at least 12 but never longer than the track.
            Dim T As Integer = CInt(TrackLength * _largeChange / (_maximum + _largeChange))
            Return Math.Min(TrackLength, Math.Max(T, 12))
        End Get
    End Property

    Private ReadOnly Property ThumbPos As Integer
        Get
            If _maximum = 0 Then Return ArrowLength
            ' The position is linear in Value: with track 200 and thumb 18, Value 50 of 100 puts
            ' the thumb 182*0.5 = 91 pixels past the up arrow, and Maximum 0 keeps it at the track
            ' start.
            Return ArrowLength + CInt((TrackLength - ThumbLength) * CDbl(_value) / _maximum)
        End Get
    End Property

    ''' <summary>
    ''' Builds a rectangle that covers the full thickness of the bar, from Pos along the bar for Len
    ''' pixels.
    ''' </summary>
    Private Function Span(Pos As Integer, Len As Integer) As Rectangle
        If Vertical Then Return New Rectangle(0, Pos, ClientSize.Width, Len)
        Return New Rectangle(Pos, 0, Len, ClientSize.Height)
    End Function

    Private Function Along(P As Point) As Integer
        If Vertical Then Return P.Y Else Return P.X
    End Function

    ''' <summary>
    ''' The arrows are tested first, so they win where they overlap the track; each boundary is
    ''' half-open, so a pixel belongs to exactly one part.
    ''' </summary>
    Private Function HitTest(P As Point) As HitPart
        If Not ClientRectangle.Contains(P) Then Return HitPart.None
        Dim A As Integer = Along(P)
        If A < ArrowLength Then Return HitPart.ArrowUp
        If A >= BarLength - ArrowLength Then Return HitPart.ArrowDown
        If A < ThumbPos Then Return HitPart.TrackUp
        If A >= ThumbPos + ThumbLength Then Return HitPart.TrackDown
        Return HitPart.Thumb
    End Function

    '---- Drawing
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        ' Layers are painted back to front (track, paging shade, arrows, thumb), so the thumb
        ' always ends up on top; when disabled, the stored states are replaced by the disabled
        ' ones.
        Dim G As Graphics = e.Graphics
        Using B As New SolidBrush(BackColor)
            G.FillRectangle(B, ClientRectangle)
        End Using
        Dim ThumbRect As Rectangle = Span(ThumbPos, ThumbLength)
        If pressedPart = HitPart.TrackUp Or pressedPart = HitPart.TrackDown Then
            ' Darken the part of the track being paged through
            Dim R As Rectangle = If(pressedPart = HitPart.TrackUp, Span(ArrowLength, ThumbPos - ArrowLength),
                                    Span(ThumbPos + ThumbLength, BarLength - ArrowLength - ThumbPos - ThumbLength))
            Using B As New SolidBrush(Color.FromArgb(60, Color.Black))
                G.FillRectangle(B, R)
            End Using
        End If
        DrawArrow(G, Span(0, ArrowLength), If(Enabled, upState, AlroToArrowButtonState.UpDisabled))
        DrawArrow(G, Span(BarLength - ArrowLength, ArrowLength), If(Enabled, downState, AlroToArrowButtonState.DownDisabled))
        If TrackLength > 0 Then DrawThumb(G, ThumbRect, If(Enabled, thumbState, AlroToState.Disabled))
    End Sub

    Private Sub DrawArrow(G As Graphics, R As Rectangle, State As AlroToArrowButtonState)
        If R.Width <= 0 Or R.Height <= 0 Then Exit Sub
        ' Down states are shifted back by DownNormal (5), so DownPressed (8) becomes Pressed (3).
        Dim IsUp As Boolean = State <= AlroToArrowButtonState.UpDisabled
        Dim S As AlroToState = CType(If(IsUp, State, State - AlroToArrowButtonState.DownNormal), AlroToState)
        ControlPaint.DrawButton(G, R, If(S = AlroToState.Pressed, ButtonState.Pushed, ButtonState.Normal))
        Dim Img As Bitmap
        If Vertical Then Img = If(IsUp, imgUp, imgDown) Else Img = If(IsUp, imgLeft, imgRight)
        Dim Inner As Rectangle = Rectangle.Inflate(R, -2, -2)
        If Img IsNot Nothing AndAlso Inner.Width > 0 AndAlso Inner.Height > 0 Then
            ' Centered in the face, shrunk to fit but never enlarged
            Dim Sc As Double = Math.Min(1.0, Math.Min(Inner.Width / Img.Width, Inner.Height / Img.Height))
            Dim W As Integer = CInt(Img.Width * Sc), H As Integer = CInt(Img.Height * Sc)
            Dim D As New Rectangle(Inner.X + (Inner.Width - W) \ 2, Inner.Y + (Inner.Height - H) \ 2, W, H)
            ' Shifting the image by one pixel matches the pushed button face.
            If S = AlroToState.Pressed Then D.Offset(1, 1)
            G.DrawImage(Img, D)
        End If
        Overlay(G, R, S)
    End Sub

    Private Sub DrawThumb(G As Graphics, R As Rectangle, State As AlroToState)
        If R.Width <= 0 Or R.Height <= 0 Then Exit Sub
        ' The grip image is stretched to the whole thumb; without it the thumb falls back to the
        ' control colour.
        If imgGrip IsNot Nothing Then
            G.DrawImage(imgGrip, R)
        Else
            G.FillRectangle(SystemBrushes.Control, R)
        End If
        ControlPaint.DrawBorder3D(G, R, Border3DStyle.Raised)
        Overlay(G, R, State)
    End Sub

    ' Hot lightens, pressed darkens, disabled greys out.
    Private Sub Overlay(G As Graphics, R As Rectangle, State As AlroToState)
        Dim C As Color
        Select Case State
            Case AlroToState.Hot : C = Color.FromArgb(40, SystemColors.Highlight)
            Case AlroToState.Pressed : C = Color.FromArgb(50, Color.Black)
            Case AlroToState.Disabled : C = Color.FromArgb(100, SystemColors.Control)
            Case Else : Exit Sub
        End Select
        Using B As New SolidBrush(C)
            G.FillRectangle(B, R)
        End Using
    End Sub

    Private Sub UpdateStates(P As Point)
        ' While any part is pressed, hot tracking is suppressed, so only the pressed part looks
        ' pressed and the others show Active while the mouse is over the bar.
        Dim Hit As HitPart = If(pressedPart = HitPart.None, HitTest(P), HitPart.None)
        Dim Over As Boolean = ClientRectangle.Contains(P)
        Dim NewUp As AlroToArrowButtonState = AlroToArrowButtonState.UpNormal
        Dim NewDown As AlroToArrowButtonState = AlroToArrowButtonState.DownNormal
        Dim NewThumb As AlroToState = AlroToState.Normal
        If pressedPart = HitPart.ArrowUp Then
            NewUp = AlroToArrowButtonState.UpPressed
        ElseIf Hit = HitPart.ArrowUp Then
            NewUp = AlroToArrowButtonState.UpHot
        ElseIf Over Then
            NewUp = AlroToArrowButtonState.UpActive
        End If
        If pressedPart = HitPart.ArrowDown Then
            NewDown = AlroToArrowButtonState.DownPressed
        ElseIf Hit = HitPart.ArrowDown Then
            NewDown = AlroToArrowButtonState.DownHot
        ElseIf Over Then
            NewDown = AlroToArrowButtonState.DownActive
        End If
        If pressedPart = HitPart.Thumb Then
            NewThumb = AlroToState.Pressed
        ElseIf Hit = HitPart.Thumb Then
            NewThumb = AlroToState.Hot
        ElseIf Over Then
            NewThumb = AlroToState.Active
        End If
        ' Repaints only when a state actually changes, not on every mouse move.
        If NewUp <> upState Or NewDown <> downState Or NewThumb <> thumbState Then
            upState = NewUp : downState = NewDown : thumbState = NewThumb
            Invalidate()
        End If
    End Sub

    '---- User input
    ' Sets Value and raises Scroll when it changed.
    Private Sub UserSet(NewValue As Integer, T As ScrollEventType)
        ' Change is judged after the setter clamps, so clicking the up arrow at Value 0 raises no
        ' Scroll.
        Dim Old As Integer = _value
        Me.Value = NewValue
        If _value <> Old Then
            RaiseEvent Scroll(Me, New ScrollEventArgs(T, Old, _value, If(Vertical, ScrollOrientation.VerticalScroll, ScrollOrientation.HorizontalScroll)))
        End If
    End Sub

    ' One step of the pressed arrow or page. Paging stops once the thumb reaches the mouse.
    Private Sub StepPressed()
        Select Case pressedPart
            Case HitPart.ArrowUp : UserSet(_value - _smallChange, ScrollEventType.SmallDecrement)
            Case HitPart.ArrowDown : UserSet(_value + _smallChange, ScrollEventType.SmallIncrement)
            Case HitPart.TrackUp
                ' Paging repeats only while the mouse is still on the same side of the thumb; once
                ' the thumb passes it, ticks do nothing until release.
                If HitTest(lastMouse) = HitPart.TrackUp Then UserSet(_value - _largeChange, ScrollEventType.LargeDecrement)
            Case HitPart.TrackDown
                If HitTest(lastMouse) = HitPart.TrackDown Then UserSet(_value + _largeChange, ScrollEventType.LargeIncrement)
        End Select
    End Sub

    Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
        MyBase.OnMouseDown(e)   'Raise MouseDown first, so the owner knows a drag is under way during Scroll
        ' Other buttons, or a disabled bar, still raise MouseDown but start no press.
        If e.Button <> MouseButtons.Left Or Not Enabled Then Exit Sub
        If CanFocus Then Focus()
        ' Capture keeps moves and the release flowing to this control after the mouse leaves it.
        Capture = True
        lastMouse = e.Location
        pressedPart = HitTest(e.Location)
        If pressedPart = HitPart.Thumb Then
            ' The grab offset keeps the same point of the thumb under the mouse while dragging.
            dragOffset = Along(e.Location) - ThumbPos
        ElseIf pressedPart <> HitPart.None Then
            ' The first step happens at once; the timer repeats it after a 400 ms delay.
            StepPressed()
            RepeatTimer.Interval = 400
            If pressedPart <> HitPart.None Then RepeatTimer.Start() 'A Scroll handler may have ended the press
        End If
        UpdateStates(e.Location)
        Invalidate()
    End Sub

    Private Sub RepeatTimer_Tick(sender As Object, e As EventArgs) Handles RepeatTimer.Tick
        ' After the first delayed tick, steps come every 50 ms, about twenty per second.
        RepeatTimer.Interval = 50
        If pressedPart = HitPart.None Then RepeatTimer.Stop() Else StepPressed()
    End Sub

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        MyBase.OnMouseMove(e)
        lastMouse = e.Location
        If pressedPart = HitPart.Thumb Then
            ' Room is how far the thumb can travel: with track 200 and thumb 18, moving the thumb
            ' 91 pixels into the 182 of room gives 91/182*100 = 50, and positions past either end
            ' are clamped by the Value setter.
            Dim Room As Integer = TrackLength - ThumbLength
            ' When the thumb fills the whole track there is no room, so dragging leaves Value
            ' unchanged.
            If Room > 0 Then
                UserSet(CInt((Along(e.Location) - dragOffset - ArrowLength) / Room * _maximum), ScrollEventType.ThumbTrack)
            End If
        End If
        UpdateStates(e.Location)
    End Sub

    Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
        ' The press is ended before the base MouseUp, so the owner's handler sees no press still
        ' running.
        EndPress()
        Capture = False
        UpdateStates(e.Location)
        MyBase.OnMouseUp(e)     'The owner may set Value again from its MouseUp handler
    End Sub

    Protected Overrides Sub OnMouseLeave(e As EventArgs)
        MyBase.OnMouseLeave(e)
        ' (-1,-1) lies outside the client area, so the parts drop to Normal unless one is still
        ' pressed.
        UpdateStates(New Point(-1, -1))
    End Sub

    Protected Overrides Sub OnMouseCaptureChanged(e As EventArgs)
        MyBase.OnMouseCaptureChanged(e)
        ' Losing capture in any way ends the press, which also stops the repeat timer.
        If Not Capture Then EndPress()  'E.g. a message box popped up from a Scroll handler
    End Sub

    Protected Overrides Sub OnEnabledChanged(e As EventArgs)
        MyBase.OnEnabledChanged(e)
        ' Disabling the bar mid-press cancels the press and stops repeating.
        EndPress()
    End Sub

    Private Sub EndPress()
        RepeatTimer.Stop()
        ' A repaint is needed to clear the paging shade and the pressed look.
        If pressedPart <> HitPart.None Then pressedPart = HitPart.None : Invalidate()
    End Sub

    Protected Overrides Sub Dispose(disposing As Boolean)
        ' Only the timer belongs to this instance; the shared images stay loaded for the other
        ' bars.
        If disposing Then RepeatTimer.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class

End Namespace
