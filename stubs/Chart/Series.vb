' Stand-in for the chart control, for running under Mono, whose own charting assembly does not work.
' Series and their points, the legend, and the enumerations the designer uses.

Namespace System.Windows.Forms.DataVisualization.Charting

    ' Every series is drawn as a line, whatever its ChartType.
    Public Class Series
        Inherits ChartNamedElement

        Private _color As Color = Color.Empty

        Public Sub New()
            Points = New DataPointCollection(Me)
        End Sub

        Public ReadOnly Property Points As DataPointCollection
        ' Names of the area and legend the series belongs to.
        Public Property ChartArea As String = ""
        Public Property Legend As String = ""
        Public Property ChartType As SeriesChartType
        Public Property BorderColor As Color = Color.Empty
        ' Line width in pixels.
        Public Property BorderWidth As Integer = 1
        Public Property IsVisibleInLegend As Boolean = True

        ' The line colour; left empty, the area picks one.
        Public Property Color As Color
            Get
                Return _color
            End Get
            Set(value As Color)
                _color = value
                Changed()
            End Set
        End Property
    End Class

    Public Class DataPointCollection
        Private ReadOnly _series As Series
        Friend ReadOnly XValues As New List(Of Double)
        Friend ReadOnly YValues As New List(Of Double)

        Friend Sub New(owner As Series)
            _series = owner
        End Sub

        Public Function AddXY(xValue As Double, yValue As Double) As Integer
            XValues.Add(xValue)
            YValues.Add(yValue)
            _series.Changed()
            Return XValues.Count - 1
        End Function

        Public Sub Clear()
            XValues.Clear()
            YValues.Clear()
            _series.Changed()
        End Sub
    End Class

    ' Not drawn: none of Form1's series is shown in the legend.
    Public Class Legend
        Inherits ChartNamedElement
        Public Property ForeColor As Color = Color.Black
    End Class

    Public Enum SeriesChartType
        FastLine
    End Enum

    Public Enum ChartDashStyle
        NotSet
        Solid
    End Enum

    Public Enum TextOrientation
        Auto
        Rotated270
    End Enum

    Public Enum AreaAlignmentOrientations
        None
        All
    End Enum

End Namespace
