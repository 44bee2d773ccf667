' Stand-in for the ComponentOne WPF chart control (C1.WPF.C1Chart). A chart is a renderer, which is
' not rebuilt here: these classes hold what RenneFen sets and reads, and draw nothing. Only the
' members RenneFen uses are here.
Imports System.Collections.ObjectModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Media.Media3D
Imports System.Windows.Shapes

Namespace C1.WPF.C1Chart

    ''' <summary>Numbers agree with RenneFen's ChartTypeEnum; the histograms take unused numbers.</summary>
    Public Enum ChartType
        Bar = 0
        Pie = 18
        PieExploded = 19
        Doughnut = 20
        DoughnutExploded = 21
        HistogramCylinder = 53
        HistogramCone = 54
        HistogramPyramid = 55
        HistogramRectangular = 56
    End Enum

    ''' <summary>Palettes; Default is the chart's starting palette.</summary>
    Public Enum ColorGeneration
        [Default] = 0
        Standard = 1
        Office = 2
        GrayScale = 3
        Apex = 4
        Aspect = 5
        Civic = 6
        Concourse = 7
    End Enum

    Public Class C1Chart
        Inherits Control

        Public Property View As New ChartView()
        Public ReadOnly Property Data As New ChartData()
        Public Property ChartType As ChartType
        Public Property Palette As ColorGeneration = ColorGeneration.Default
        Public Property Theme As ResourceDictionary

        ''' <summary>The series' labels, one legend entry each.</summary>
        Public ReadOnly Property LegendItems As IEnumerable
            Get
                Return Data.Children.Select(Function(s) s.Label).ToList()
            End Get
        End Property

        Public Sub BeginUpdate()
        End Sub

        Public Sub EndUpdate()
        End Sub
    End Class

    Public Class ChartData
        Public Property ItemNames As IEnumerable
        Public ReadOnly Property Children As New ObservableCollection(Of DataSeries)
    End Class

    Public Class DataSeries
        Public Property Label As String
        Public Property ValuesSource As IEnumerable
        Public Property PointTooltipTemplate As DataTemplate

        ''' <summary>Raised by a renderer for each drawn point; this stand-in draws none.</summary>
        Public Event PlotElementLoaded As EventHandler
    End Class

    Public Class ChartView
        Inherits Control

        Public ReadOnly Property Layers As New ObservableCollection(Of UIElement)
        Public ReadOnly Property AxisX As New Axis()
        Public ReadOnly Property AxisY As New Axis()
        Public ReadOnly Property Camera As Camera = New PerspectiveCamera()
    End Class

    Public Class Axis
        Public Property AnnoAngle As Double
        Public Property AnnoFormat As String
        Public Property AutoMin As Boolean
        Public Property Reversed As Boolean
    End Class

    Public Class ChartPanel
        Inherits Panel
    End Class

    Public Class ChartPanelObject
        Inherits ContentControl
    End Class

    Public Class C1ChartLegend
        Inherits ItemsControl

        Public Property Orientation As Orientation
    End Class

    Public Class DataPoint
        Public Property PointIndex As Integer
    End Class

    Public Class PlotElement
        Inherits Shape

        Public Property DataPoint As DataPoint

        Protected Overrides ReadOnly Property DefiningGeometry As Geometry
            Get
                Return Geometry.Empty
            End Get
        End Property
    End Class

    Public Class ColormapBrush
    End Class

End Namespace
