' Stand-in for the chart control, for running under Mono, whose own charting assembly does not work.
' Only what Form1 uses is here: the control, its collections, drawing and drag-to-zoom.

Namespace System.Windows.Forms.DataVisualization.Charting

    Public Class Chart
        Inherits Control
        Implements ISupportInitialize

        ' Bumped on every change, so that axes know when to fit their range again.
        Friend Version As Integer
        Private _initializing As Boolean
        Private _paintPending As Boolean
        ' The drag selection in progress, if any.
        Private _selArea As ChartArea
        Private _selFrom As Point, _selTo As Point

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw, True)
            ChartAreas = New ChartAreaCollection(Me)
            Legends = New LegendCollection(Me)
            Series = New SeriesCollection(Me)
        End Sub

        Public ReadOnly Property ChartAreas As ChartAreaCollection
        Public ReadOnly Property Legends As LegendCollection
        Public ReadOnly Property Series As SeriesCollection
        Public Property BorderlineColor As Color = Color.Black
        Public Property BorderlineDashStyle As ChartDashStyle = ChartDashStyle.NotSet
        Public Property BorderlineWidth As Integer = 1
        ' When set, an error while drawing is swallowed instead of thrown.
        Public Property SuppressExceptions As Boolean

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            _initializing = False
            Changed()
        End Sub

        Friend Sub Changed()
            Version += 1
            If _initializing OrElse Series.Suspended > 0 OrElse _paintPending OrElse Not IsHandleCreated Then Return
            _paintPending = True
            Invalidate()
        End Sub

        ' The area a series is drawn in: the one it names, else the first.
        Friend Function AreaOf(s As Series) As ChartArea
            Dim a As ChartArea = ChartAreas.Find(s.ChartArea)
            If a Is Nothing AndAlso ChartAreas.Count > 0 Then a = ChartAreas(0)
            Return a
        End Function

        ' The chart draws first; the Paint event (raised by MyBase.OnPaint) then lets the form draw on top.
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            _paintPending = False
            Dim state As Drawing2D.GraphicsState = e.Graphics.Save()
            Try
                DrawChart(e.Graphics)
            Catch ex As Exception
                If Not SuppressExceptions Then Throw
            Finally
                e.Graphics.Restore(state)
            End Try
            MyBase.OnPaint(e)
        End Sub

        Private Sub DrawChart(g As Graphics)
            For Each a As ChartArea In ChartAreas
                a.Draw(g)
            Next
            If _selArea IsNot Nothing Then
                Using b As New SolidBrush(Color.FromArgb(100, _selArea.CursorX.SelectionColor))
                    g.FillRectangle(b, _selArea.SelectionRect(_selFrom, _selTo))
                End Using
            End If
            If BorderlineDashStyle <> ChartDashStyle.NotSet AndAlso BorderlineWidth > 0 Then
                Using p As New Pen(BorderlineColor, BorderlineWidth)
                    Dim h As Single = BorderlineWidth / 2.0F
                    g.DrawRectangle(p, h, h, ClientSize.Width - BorderlineWidth, ClientSize.Height - BorderlineWidth)
                End Using
            End If
        End Sub

        ' A left-button drag in a plot area selects a range and zooms to it; a click on the
        ' small button shown in a zoomed area's corner resets the zoom.
        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then
                For Each a As ChartArea In ChartAreas
                    Dim r As RectangleF = a.PlotRect()
                    If a.IsZoomed AndAlso a.ZoomButton(r).Contains(e.Location) Then
                        a.AxisX.ScaleView.ZoomReset(Integer.MaxValue)
                        a.AxisY.ScaleView.ZoomReset(Integer.MaxValue)
                        Exit For
                    End If
                    If r.Contains(e.Location) AndAlso (a.CursorX.IsUserSelectionEnabled OrElse a.CursorY.IsUserSelectionEnabled) Then
                        _selArea = a
                        _selFrom = e.Location
                        _selTo = e.Location
                        Exit For
                    End If
                Next
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If _selArea IsNot Nothing Then
                _selTo = e.Location
                Invalidate()
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If _selArea IsNot Nothing Then
                Dim a As ChartArea = _selArea
                _selArea = Nothing
                a.ZoomToSelection(_selFrom, e.Location)
                Invalidate()
            End If
            MyBase.OnMouseUp(e)
        End Sub
    End Class

    Public Class ChartNamedElement
        Public Property Name As String = ""
        Friend Owner As Chart

        Friend Sub Changed()
            If Owner IsNot Nothing Then Owner.Changed()
        End Sub
    End Class

    ' A list of chart elements, indexable by position or by name.
    Public Class ChartNamedElementCollection(Of T As ChartNamedElement)
        Implements IEnumerable(Of T)

        Private ReadOnly _owner As Chart
        Private ReadOnly _items As New List(Of T)

        Friend Sub New(owner As Chart)
            _owner = owner
        End Sub

        ''' <summary>
        ''' Names are not checked here, so an element can be added under a name already in the
        ''' collection and lookups by name then find only the first one; the Chart control's own
        ''' collections throw an ArgumentException when a name is already taken.
        ''' </summary>
        Public Sub Add(item As T)
            item.Owner = _owner
            _items.Add(item)
            _owner.Changed()
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As T
            Get
                Return _items(index)
            End Get
        End Property

        Default Public ReadOnly Property Item(name As String) As T
            Get
                Dim found As T = Find(name)
                If found Is Nothing Then Throw New ArgumentException("No chart element is named '" & name & "'.")
                Return found
            End Get
        End Property

        Friend Function Find(name As String) As T
            For Each x As T In _items
                If x.Name = name Then Return x
            Next
            Return Nothing
        End Function

        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Return _items.GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class ChartAreaCollection
        Inherits ChartNamedElementCollection(Of ChartArea)
        Friend Sub New(owner As Chart)
            MyBase.New(owner)
        End Sub
    End Class

    Public Class LegendCollection
        Inherits ChartNamedElementCollection(Of Legend)
        Friend Sub New(owner As Chart)
            MyBase.New(owner)
        End Sub
    End Class

    Public Class SeriesCollection
        Inherits ChartNamedElementCollection(Of Series)

        Private ReadOnly _chart As Chart
        Friend Suspended As Integer

        Friend Sub New(owner As Chart)
            MyBase.New(owner)
            _chart = owner
        End Sub

        ' While suspended, changes to the data do not repaint the chart.
        Public Sub SuspendUpdates()
            Suspended += 1
        End Sub

        Public Sub ResumeUpdates()
            If Suspended > 0 Then Suspended -= 1
            If Suspended = 0 Then _chart.Changed()
        End Sub
    End Class

End Namespace
