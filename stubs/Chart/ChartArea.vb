' Stand-in for the chart control, for running under Mono, whose own charting assembly does not work.
' The chart area: its layout, and the drawing of its background, grid, series and axes.

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class ChartArea
        Inherits ChartNamedElement

        ' Colours for series that have none of their own.
        Private Shared ReadOnly Palette As Color() = {Color.SteelBlue, Color.DarkOrange, Color.ForestGreen, Color.Crimson,
            Color.MediumPurple, Color.SaddleBrown, Color.HotPink, Color.Gray, Color.Olive, Color.Teal}

        Public Sub New()
            AxisX = New Axis(Me, True)
            AxisY = New Axis(Me, False)
        End Sub

        Public ReadOnly Property AxisX As Axis
        Public ReadOnly Property AxisY As Axis
        Public ReadOnly Property CursorX As New Cursor
        Public ReadOnly Property CursorY As New Cursor
        ' Position is in percent of the chart, InnerPlotPosition (the plot itself) in percent of Position.
        Public ReadOnly Property Position As New ElementPosition
        Public ReadOnly Property InnerPlotPosition As New ElementPosition
        Public ReadOnly Property Area3DStyle As New ChartArea3DStyle
        Public Property AlignmentOrientation As AreaAlignmentOrientations
        Public Property BackColor As Color = Color.Empty

        ' The plot rectangle in chart pixels.
        Friend Function PlotRect() As RectangleF
            Dim client As New RectangleF(0, 0, 100, 100)
            If Owner IsNot Nothing Then client = New RectangleF(0, 0, Owner.ClientSize.Width, Owner.ClientSize.Height)
            Dim outer As RectangleF
            If Position.Auto Then
                outer = RectangleF.Inflate(client, -client.Width * 0.01F, -client.Height * 0.01F)
            Else
                outer = Position.ToRect(client)
            End If
            If Not InnerPlotPosition.Auto Then Return InnerPlotPosition.ToRect(outer)
            ' Leave room for the labels and titles of both axes.
            Dim left As Single = AxisY.LabelWidth() + AxisY.TitleHeight() + Axis.TickSize + 6
            Dim bottom As Single = AxisX.LabelStyle.Font.Height + AxisX.TitleHeight() + Axis.TickSize + 6
            Return New RectangleF(outer.Left + left, outer.Top + 8, outer.Width - left - 16, outer.Height - bottom - 8)
        End Function

        Friend ReadOnly Property IsZoomed As Boolean
            Get
                Return AxisX.ScaleView.IsZoomed OrElse AxisY.ScaleView.IsZoomed
            End Get
        End Property

        Friend Function ZoomButton(r As RectangleF) As RectangleF
            Return New RectangleF(r.Left + 3, r.Top + 3, 15, 15)
        End Function

        ' The part of the plot a drag from p1 to p2 selects: the dragged span along each axis
        ' that allows selection, the whole plot along the other.
        Friend Function SelectionRect(p1 As Point, p2 As Point) As RectangleF
            Dim r As RectangleF = PlotRect()
            Dim x1 As Single = r.Left, x2 As Single = r.Right, y1 As Single = r.Top, y2 As Single = r.Bottom
            If CursorX.IsUserSelectionEnabled Then
                x1 = Math.Max(r.Left, Math.Min(p1.X, p2.X))
                x2 = Math.Min(r.Right, Math.Max(p1.X, p2.X))
            End If
            If CursorY.IsUserSelectionEnabled Then
                y1 = Math.Max(r.Top, Math.Min(p1.Y, p2.Y))
                y2 = Math.Min(r.Bottom, Math.Max(p1.Y, p2.Y))
            End If
            Return RectangleF.FromLTRB(x1, y1, Math.Max(x1, x2), Math.Max(y1, y2))
        End Function

        Friend Sub ZoomToSelection(p1 As Point, p2 As Point)
            If CursorX.IsUserSelectionEnabled AndAlso Math.Abs(p2.X - p1.X) >= 4 Then AxisX.ZoomPixels(p1.X, p2.X, CursorX.Interval)
            If CursorY.IsUserSelectionEnabled AndAlso Math.Abs(p2.Y - p1.Y) >= 4 Then AxisY.ZoomPixels(p1.Y, p2.Y, CursorY.Interval)
        End Sub

        Friend Sub Draw(g As Graphics)
            Dim r As RectangleF = PlotRect()
            If r.Width < 1 OrElse r.Height < 1 Then Return
            If BackColor.A > 0 Then
                Using b As New SolidBrush(BackColor)
                    g.FillRectangle(b, r)
                End Using
            End If
            AxisX.DrawGrid(g, r)
            AxisY.DrawGrid(g, r)

            Dim state As GraphicsState = g.Save()
            g.SetClip(r)
            g.SmoothingMode = SmoothingMode.AntiAlias
            For i As Integer = 0 To Owner.Series.Count - 1
                Dim s As Series = Owner.Series(i)
                If Owner.AreaOf(s) Is Me Then DrawSeries(g, r, s, i)
            Next
            g.Restore(state)

            AxisX.DrawAxis(g, r)
            AxisY.DrawAxis(g, r)

            If IsZoomed Then
                Dim zb As RectangleF = ZoomButton(r)
                g.FillRectangle(Brushes.White, zb)
                Using p As New Pen(AxisX.LineColor)
                    g.DrawRectangle(p, zb.X, zb.Y, zb.Width, zb.Height)
                    g.DrawLine(p, zb.Left + 4, zb.Top + zb.Height / 2, zb.Right - 4, zb.Top + zb.Height / 2)
                End Using
            End If
        End Sub

        ' A series is drawn as a line through its points in order. A point that cannot be placed
        ' (such as 0 on a logarithmic axis) breaks the line.
        Private Sub DrawSeries(g As Graphics, r As RectangleF, s As Series, index As Integer)
            Dim pts As DataPointCollection = s.Points
            If pts.XValues.Count = 0 Then Return
            Dim xlo, xhi, ylo, yhi As Double
            AxisX.GetView(xlo, xhi)
            AxisY.GetView(ylo, yhi)
            Dim c As Color = s.Color
            If c.IsEmpty Then c = Palette(index Mod Palette.Length)
            Using p As New Pen(c, Math.Max(1, s.BorderWidth))
                p.LineJoin = LineJoin.Round
                Dim run As New List(Of PointF)
                For i As Integer = 0 To pts.XValues.Count - 1
                    Dim px As Double = AxisX.ToPixel(pts.XValues(i), xlo, xhi, r)
                    Dim py As Double = AxisY.ToPixel(pts.YValues(i), ylo, yhi, r)
                    If Double.IsNaN(px) OrElse Double.IsNaN(py) OrElse Double.IsInfinity(px) OrElse Double.IsInfinity(py) Then
                        DrawRun(g, p, run)
                    Else
                        ' Far-off points are pulled in, as the drawing library cannot handle huge coordinates.
                        run.Add(New PointF(CSng(Math.Max(-100000, Math.Min(100000, px))), CSng(Math.Max(-100000, Math.Min(100000, py)))))
                    End If
                Next
                DrawRun(g, p, run)
            End Using
        End Sub

        Private Shared Sub DrawRun(g As Graphics, p As Pen, run As List(Of PointF))
            If run.Count >= 2 Then
                g.DrawLines(p, run.ToArray())
            ElseIf run.Count = 1 Then
                g.DrawLine(p, run(0).X - 0.5F, run(0).Y, run(0).X + 0.5F, run(0).Y)
            End If
            run.Clear()
        End Sub
    End Class

    ' Position and size in percent; while Auto is set the chart lays the element out itself.
    Public Class ElementPosition
        Public Property Auto As Boolean = True
        Public Property X As Single
        Public Property Y As Single
        Public Property Width As Single
        Public Property Height As Single

        Friend Function ToRect(outer As RectangleF) As RectangleF
            Return New RectangleF(outer.X + outer.Width * X / 100, outer.Y + outer.Height * Y / 100, outer.Width * Width / 100, outer.Height * Height / 100)
        End Function
    End Class

    ' Drag selection along one axis. Interval is the step the selected range snaps to.
    Public Class Cursor
        Public Property IsUserSelectionEnabled As Boolean
        Public Property SelectionColor As Color = Color.LightGray
        Public Property Interval As Double = 1
    End Class

    ' Kept for the designer only; the stand-in draws in 2D.
    Public Class ChartArea3DStyle
        Public Property Inclination As Integer
        Public Property IsClustered As Boolean
        Public Property IsRightAngleAxes As Boolean = True
        Public Property PointDepth As Integer = 100
    End Class

End Namespace
