''' <summary>
''' Gives each chart kind a fixed integer code, one per series in the array that
''' INetChartCollection.SetChartTypes takes. Codes are explicit and out of declaration order, so
''' renumbering a member changes what stored codes mean.
''' </summary>
Public Enum ChartTypeEnum As Integer
    Area = 14
    Area3D = 44
    Area3DSmoothed = 47
    Area3DStacked = 45
    Area3DStacked100pc = 46
    AreaSmoothed = 17
    AreaStacked = 15
    AreaStacked100pc = 16
    ''' <summary>
    ''' Zero is the default for an unset ChartTypeEnum, so unassigned entries read as Bar.
    ''' </summary>
    Bar = 0
    Bar3D = 38
    Bar3DStacked = 39
    Bar3DStacked100pc = 40
    BarStacked = 1
    BarStacked100pc = 2
    Bubble = 23
    Candle = 28
    Column = 3
    Column3D = 41
    Column3DStacked = 42
    Column3DStacked100pc = 43
    ColumnStacked = 4
    ColumnStacked100pc = 5
    Gantt = 29
    HighLowOpenClose = 27
    Line = 6
    LineSmoothed = 7
    LineStacked = 8
    LineStacked100pc = 9
    LineSymbols = 10
    LineSymbolsSmoothed = 13
    LineSymbolsStacked = 11
    LineSymbolsStacked100pc = 12
    Pie = 18
    PieExploded = 19
    PieDoughnut = 20
    PieExplodedDoughnut = 21
    Pie3D = 48
    Pie3DExploded = 49
    Pie3DDoughnut = 50
    Pie3DExplodedDoughnut = 51
    PolarLines = 33
    PolarLinesSymbols = 35
    PolarSymbols = 34
    Polygon = 36
    PolygonFilled = 37
    Radar = 24
    RadarFilled = 26
    RadarSymbols = 25
    Ribbon = 52
    ''' <summary>
    ''' Brackets are needed because Step is a Visual Basic keyword.
    ''' </summary>
    [Step] = 30
    StepArea = 32
    StepSymbols = 31
    XYPlot = 22
End Enum
