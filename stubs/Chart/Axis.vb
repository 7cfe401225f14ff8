' Stand-in for the chart control, for running under Mono, whose own charting assembly does not work.
' An axis: its range (fitted to the data where Minimum or Maximum is NaN), zoom view, pixel
' mapping, and the drawing of its grid, ticks, labels and title.

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Axis
        ' Length of the tick marks outside the plot, in pixels.
        Friend Const TickSize As Single = 5

        Private Shared _measurer As Graphics
        Private ReadOnly _area As ChartArea
        Private ReadOnly _isX As Boolean
        Private _min As Double = Double.NaN, _max As Double = Double.NaN, _interval As Double = Double.NaN
        Private _log As Boolean
        Private _title As String = ""
        ' The fitted range, good while _fitVersion matches the chart's change count.
        Private _fitVersion As Integer = -1
        Private _fitMin, _fitMax As Double

        Friend Sub New(area As ChartArea, isX As Boolean)
            _area = area
            _isX = isX
            ScaleView = New AxisScaleView(Me)
        End Sub

        Public ReadOnly Property ScaleView As AxisScaleView
        Public ReadOnly Property LabelStyle As New LabelStyle
        Public ReadOnly Property MajorGrid As New Grid With {.Enabled = True}
        Public ReadOnly Property MinorGrid As New Grid
        Public ReadOnly Property MajorTickMark As New Grid With {.Enabled = True}
        Public Property LineColor As Color = Color.Black
        Public Property IsLabelAutoFit As Boolean = True
        Public Property TitleFont As New Font("Microsoft Sans Serif", 8)
        Public Property TitleForeColor As Color = Color.Black
        ' The vertical axis title is always drawn turned to read upwards.
        Public Property TextOrientation As TextOrientation

        ' Minimum and Maximum are NaN for "fit the data"; reading them gives the range in use.
        ' On a logarithmic axis they are data values, not exponents.
        Public Property Minimum As Double
            Get
                Fit()
                Return _fitMin
            End Get
            Set(value As Double)
                _min = value
                Changed()
            End Set
        End Property

        Public Property Maximum As Double
            Get
                Fit()
                Return _fitMax
            End Get
            Set(value As Double)
                _max = value
                Changed()
            End Set
        End Property

        ' Distance between labels; NaN picks one. A logarithmic axis labels each decade.
        Public Property Interval As Double
            Get
                Return _interval
            End Get
            Set(value As Double)
                _interval = value
                Changed()
            End Set
        End Property

        Public Property IsLogarithmic As Boolean
            Get
                Return _log
            End Get
            Set(value As Boolean)
                _log = value
                Changed()
            End Set
        End Property

        Public Property Title As String
            Get
                Return _title
            End Get
            Set(value As String)
                _title = value
                Changed()
            End Set
        End Property

        Friend Sub Changed()
            _fitVersion = -1
            _area.Changed()
        End Sub

        Public Function ValueToPixelPosition(axisValue As Double) As Double
            Dim lo, hi As Double
            GetView(lo, hi)
            Return ToPixel(axisValue, lo, hi, _area.PlotRect())
        End Function

        Public Function PixelPositionToValue(position As Double) As Double
            Dim lo, hi As Double
            GetView(lo, hi)
            Dim r As RectangleF = _area.PlotRect()
            Dim t As Double = If(_isX, (position - r.Left) / r.Width, (r.Bottom - position) / r.Height)
            If _log Then Return 10 ^ (Math.Log10(lo) + t * (Math.Log10(hi) - Math.Log10(lo)))
            Return lo + t * (hi - lo)
        End Function

        Friend Function ToPixel(v As Double, lo As Double, hi As Double, r As RectangleF) As Double
            Dim t As Double
            If _log Then
                t = (Math.Log10(v) - Math.Log10(lo)) / (Math.Log10(hi) - Math.Log10(lo))
            Else
                t = (v - lo) / (hi - lo)
            End If
            If _isX Then Return r.Left + t * r.Width
            Return r.Bottom - t * r.Height
        End Function

        ' The range shown: the zoomed view if there is one, else the whole axis.
        Friend Sub GetView(ByRef lo As Double, ByRef hi As Double)
            Fit()
            If ScaleView.IsZoomed Then
                lo = ScaleView.Position
                hi = lo + ScaleView.Size
            Else
                lo = _fitMin
                hi = _fitMax
            End If
        End Sub

        ' Works out the axis range from the set limits and, for limits left NaN, the data in the
        ' area's series, rounded out to whole label steps (decades on a logarithmic axis). A
        ' vertical axis fitted to data of one sign is started from zero.
        Private Sub Fit()
            Dim chart As Chart = _area.Owner
            If chart IsNot Nothing AndAlso _fitVersion = chart.Version Then Return
            Dim dataLo As Double = Double.PositiveInfinity, dataHi As Double = Double.NegativeInfinity
            If chart IsNot Nothing Then
                For Each s As Series In chart.Series
                    If chart.AreaOf(s) IsNot _area Then Continue For
                    For Each v As Double In If(_isX, s.Points.XValues, s.Points.YValues)
                        If Double.IsNaN(v) OrElse Double.IsInfinity(v) OrElse (_log AndAlso v <= 0) Then Continue For
                        If v < dataLo Then dataLo = v
                        If v > dataHi Then dataHi = v
                    Next
                Next
                _fitVersion = chart.Version
            End If
            If dataLo > dataHi Then
                dataLo = If(_log, 1, 0)
                dataHi = If(_log, 10, 1)
            End If

            Dim autoLo As Boolean = Double.IsNaN(_min), autoHi As Boolean = Double.IsNaN(_max)
            Dim lo As Double = If(autoLo, dataLo, _min), hi As Double = If(autoHi, dataHi, _max)
            If _log Then
                If hi <= 0 Then hi = 10 : autoHi = False
                If lo <= 0 Then lo = Math.Min(dataLo, hi / 10) : autoLo = True
                If autoLo Then lo = 10 ^ Math.Floor(Math.Log10(lo))
                If autoHi Then hi = 10 ^ Math.Ceiling(Math.Log10(hi))
                If hi <= lo Then hi = lo * 10
            Else
                If Not _isX AndAlso autoLo AndAlso lo > 0 Then lo = 0
                If Not _isX AndAlso autoHi AndAlso hi < 0 Then hi = 0
                If hi <= lo Then
                    If autoHi OrElse Not autoLo Then hi = lo + 1 Else lo = hi - 1
                End If
                Dim stp As Double = If(_interval > 0, _interval, NiceStep(hi - lo))
                If autoLo Then lo = Math.Floor(lo / stp + 0.000000001) * stp
                If autoHi Then hi = Math.Ceiling(hi / stp - 0.000000001) * stp
            End If
            _fitMin = lo
            _fitMax = hi
        End Sub

        ' A round step (1, 2 or 5 times a power of ten) giving about six steps over the range.
        Private Shared Function NiceStep(range As Double) As Double
            If Not (range > 0) OrElse Double.IsInfinity(range) Then Return 1
            Dim raw As Double = range / 6
            Dim mag As Double = 10 ^ Math.Floor(Math.Log10(raw))
            Dim f As Double = raw / mag
            If f < 1.5 Then Return mag
            If f < 3 Then Return 2 * mag
            If f < 7 Then Return 5 * mag
            Return 10 * mag
        End Function

        ' The values between lo and hi that get a label, or a grid line or tick mark when a step
        ' of their own is given.
        Private Function Marks(lo As Double, hi As Double, ownStep As Double) As List(Of Double)
            Dim list As New List(Of Double)
            If _log Then
                Dim a As Double = Math.Ceiling(Math.Log10(lo) - 0.000000001), b As Double = Math.Floor(Math.Log10(hi) + 0.000000001)
                Dim stp As Double = Math.Max(1, Math.Ceiling((b - a) / 10))
                For e As Double = a To b Step stp
                    list.Add(10 ^ e)
                Next
            Else
                Dim stp As Double = If(ownStep > 0, ownStep, If(_interval > 0, _interval, NiceStep(hi - lo)))
                Dim first As Double = Math.Ceiling(lo / stp - 0.000000001) * stp
                For k As Integer = 0 To 1000
                    Dim v As Double = first + k * stp
                    If v > hi + stp * 0.000000001 Then Exit For
                    ' Clears the rounding error that would show as 1E-14 instead of 0.
                    If Math.Abs(v) < stp * 0.000000001 Then v = 0
                    list.Add(v)
                Next
            End If
            Return list
        End Function

        Private Shared Function Measurer() As Graphics
            If _measurer Is Nothing Then _measurer = Graphics.FromImage(New Bitmap(1, 1))
            Return _measurer
        End Function

        ' Width of the widest label, for laying out an area whose plot position is automatic.
        Friend Function LabelWidth() As Single
            Dim lo, hi, w As Double
            GetView(lo, hi)
            For Each v As Double In Marks(lo, hi, Double.NaN)
                w = Math.Max(w, Measurer().MeasureString(v.ToString("G10"), LabelStyle.Font).Width)
            Next
            Return CSng(w)
        End Function

        Friend Function TitleHeight() As Single
            If String.IsNullOrEmpty(_title) Then Return 0
            Return Measurer().MeasureString(_title, TitleFont).Height
        End Function

        Friend Sub DrawGrid(g As Graphics, r As RectangleF)
            If Not MajorGrid.Enabled Then Return
            Dim lo, hi As Double
            GetView(lo, hi)
            Using p As New Pen(MajorGrid.LineColor)
                For Each v As Double In Marks(lo, hi, MajorGrid.Interval)
                    Dim px As Single = CSng(ToPixel(v, lo, hi, r))
                    If _isX Then g.DrawLine(p, px, r.Top, px, r.Bottom) Else g.DrawLine(p, r.Left, px, r.Right, px)
                Next
            End Using
        End Sub

        ' Axis line, ticks and labels outside the plot (a label that would overlap the one
        ' before it is left out), and the title beyond the labels.
        Friend Sub DrawAxis(g As Graphics, r As RectangleF)
            Dim lo, hi As Double
            GetView(lo, hi)
            Using p As New Pen(LineColor)
                If _isX Then g.DrawLine(p, r.Left, r.Bottom, r.Right, r.Bottom) Else g.DrawLine(p, r.Left, r.Top, r.Left, r.Bottom)
            End Using
            If MajorTickMark.Enabled Then
                Using p As New Pen(MajorTickMark.LineColor)
                    For Each v As Double In Marks(lo, hi, MajorTickMark.Interval)
                        Dim px As Single = CSng(ToPixel(v, lo, hi, r))
                        If _isX Then g.DrawLine(p, px, r.Bottom, px, r.Bottom + TickSize) Else g.DrawLine(p, r.Left - TickSize, px, r.Left, px)
                    Next
                End Using
            End If

            Dim widest As Single = 0, last As Single = Single.NaN
            Using b As New SolidBrush(LabelStyle.ForeColor)
                For Each v As Double In Marks(lo, hi, Double.NaN)
                    Dim text As String = v.ToString("G10")
                    Dim sz As SizeF = g.MeasureString(text, LabelStyle.Font)
                    Dim px As Single = CSng(ToPixel(v, lo, hi, r))
                    If _isX Then
                        Dim left As Single = px - sz.Width / 2
                        If left < last + 2 Then Continue For
                        g.DrawString(text, LabelStyle.Font, b, left, r.Bottom + TickSize + 1)
                        last = left + sz.Width
                    Else
                        Dim top As Single = px - sz.Height / 2
                        If top + sz.Height > last Then Continue For
                        g.DrawString(text, LabelStyle.Font, b, r.Left - TickSize - 1 - sz.Width, top)
                        widest = Math.Max(widest, sz.Width)
                        last = top
                    End If
                Next
            End Using

            If String.IsNullOrEmpty(_title) Then Return
            Dim th As Single = g.MeasureString(_title, TitleFont).Height
            Using b As New SolidBrush(TitleForeColor), fmt As New StringFormat
                fmt.Alignment = StringAlignment.Center
                fmt.LineAlignment = StringAlignment.Center
                If _isX Then
                    g.DrawString(_title, TitleFont, b, r.Left + r.Width / 2, r.Bottom + TickSize + LabelStyle.Font.GetHeight(g) + 2 + th / 2, fmt)
                Else
                    ' Kept inside the chart even when the labels leave too little room.
                    Dim cx As Single = Math.Max(th / 2, r.Left - TickSize - widest - 3 - th / 2)
                    Dim state As Drawing2D.GraphicsState = g.Save()
                    g.TranslateTransform(cx, r.Top + r.Height / 2)
                    g.RotateTransform(270)
                    g.DrawString(_title, TitleFont, b, 0, 0, fmt)
                    g.Restore(state)
                End If
            End Using
        End Sub

        ' Zooms to the range between two pixel positions, snapped to the cursor interval.
        Friend Sub ZoomPixels(p1 As Double, p2 As Double, snap As Double)
            Dim lo, hi As Double
            GetView(lo, hi)
            Dim v1 As Double = PixelPositionToValue(p1), v2 As Double = PixelPositionToValue(p2)
            If snap > 0 Then
                v1 = Math.Round(v1 / snap) * snap
                v2 = Math.Round(v2 / snap) * snap
            End If
            Dim a As Double = Math.Max(lo, Math.Min(v1, v2)), b As Double = Math.Min(hi, Math.Max(v1, v2))
            If b > a Then ScaleView.Zoom(a, b)
        End Sub
    End Class

    ' The zoomed part of an axis. Position and Size are NaN while the whole axis is shown.
    Public Class AxisScaleView
        Private ReadOnly _axis As Axis
        ' Earlier views, for ZoomReset to go back to.
        Private ReadOnly _history As New Stack(Of Double())

        Friend Sub New(axis As Axis)
            _axis = axis
        End Sub

        Public ReadOnly Property Position As Double = Double.NaN
        Public ReadOnly Property Size As Double = Double.NaN

        Friend ReadOnly Property IsZoomed As Boolean
            Get
                Return Not Double.IsNaN(_Position) AndAlso _Size > 0
            End Get
        End Property

        Friend Sub Zoom(viewStart As Double, viewEnd As Double)
            _history.Push({_Position, _Size})
            _Position = viewStart
            _Size = viewEnd - viewStart
            _axis.Changed()
        End Sub

        ' Goes back the given number of zoom steps; past the first, to the whole axis.
        Public Sub ZoomReset(Optional numberOfViews As Integer = 1)
            Dim view As Double() = {Double.NaN, Double.NaN}
            For i As Integer = 1 To numberOfViews
                If _history.Count = 0 Then Exit For
                view = _history.Pop()
            Next
            _Position = view(0)
            _Size = view(1)
            _axis.Changed()
        End Sub
    End Class

    Public Class LabelStyle
        Public Property Font As New Font("Microsoft Sans Serif", 8)
        Public Property ForeColor As Color = Color.Black
    End Class

    ' A grid or tick mark set. Interval NaN follows the axis labels. Only the major grid and
    ' tick marks are drawn.
    Public Class Grid
        Public Property Enabled As Boolean
        Public Property Interval As Double = Double.NaN
        Public Property LineColor As Color = Color.Black
    End Class

End Namespace
