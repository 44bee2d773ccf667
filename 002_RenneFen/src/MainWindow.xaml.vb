' Shows up to two C1 charts built from a NetChartCollection and lets the user switch chart type,
' palette and theme for both at once. On column charts it colours the bars into A, B and C bands,
' and it prints the charts across several pages. The constructor fills the series and computes the
' ABC index ranges and column widths. Each bar's PlotElementLoaded handler then records the bar in
' PlotElements1 or PlotElements2, colours it and, on the last bar, sizes the ABC labels. Printing
' reads those lists, or the legend items for other chart types, to cut GridCharts into page
' rectangles, so the charts must be laid out before printing.
Imports System.ComponentModel
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Controls.Primitives
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows.Media.Animation
Imports C1.WPF.C1Chart

Partial Public Class MainWindow
    Inherits Window
    ''' <summary>
    ''' Chart definitions passed to the constructor: item 0 feeds c1Chart1 and item 1 feeds
    ''' c1Chart2, and both plot-element handlers read its DisplayABC flag again.
    ''' </summary>
    Friend ChartDefs As NetChartCollection
    Dim cb As New ColormapBrush
    ''' <summary>
    ''' Canvas and chart widths for column-type layouts: 18 per item plus 250, where 150 and 100 are
    ''' the left and right view margins set in cbChartType_SelectionChanged.
    ''' </summary>
    Dim ColumnChart1Width, ColumnChart2Width As Double

    'tupla de PlotElements e coordenada X do primeiro elemento do eixo vertical
    Friend PlotElements1 As New List(Of PlotElement)
    ''' <summary>
    ''' Bars of c1Chart2 in load order, filled by PlotElementLoaded2 the same way PlotElements1 is
    ''' filled for chart 1.
    ''' </summary>
    Friend PlotElements2 As New List(Of PlotElement)
    ''' <summary>
    ''' A, B and C index ranges of chart 1; they stay unset when DisplayABC is off or the chart has
    ''' fewer than 10 items.
    ''' </summary>
    Friend ABCIntervals1(2) As ABCInterval
    ''' <summary>
    ''' A, B and C index ranges of chart 2, built under the same rules as chart 1's.
    ''' </summary>
    Friend ABCIntervals2(2) As ABCInterval
    ''' <summary>
    ''' X of the first bar's left edge, written at point 0 by both plot-element handlers, so the
    ''' handler that runs last decides the value MakeColumnChartRts reads for first pages.
    ''' </summary>
    Friend XVerticalAxe As Double
    ''' <summary>
    ''' Builds both charts from colCharts; the ABC ranges and widths computed here are read later by
    ''' the plot-element handlers, UpdateABCLabels and cbChartType_SelectionChanged.
    ''' </summary>
    Public Sub New(colCharts As NetChartCollection)
        ' This call is required by the designer.
        InitializeComponent()
        ChartDefs = colCharts
        Me.Title = colCharts.Caption
        ' Panel1 and Panel2 get no background brush, so whatever lies behind them shows through.
        Panel1.Background = Nothing
        Panel2.Background = Nothing

        'Coloca SerieCharts no Primeiro Painel
        Dim nSerie As Long
        Dim ds As DataSeries
        ' Category names of chart 1 come from the first definition; its ItemNames.Length also sets
        ' the ABC total and the column width further down.
        c1Chart1.Data.ItemNames = colCharts(0).ItemNames
        ' One DataSeries per value list, and every series uses the definition's Title as its
        ' label.
        For nSerie = 0 To colCharts(0).DataSeriesValues.Count - 1
            ds = New DataSeries()

            ' Each rendered element of the series raises PlotElementLoaded, which is where ABC
            ' colouring and the bar list used for printing are handled.
            AddHandler ds.PlotElementLoaded, AddressOf PlotElementLoaded1

            ds.Label = colCharts(0).Title

            ds.ValuesSource = colCharts(0).DataSeriesValues(nSerie)
            ds.PointTooltipTemplate = DirectCast(c1Chart1.FindResource("lbl"), DataTemplate)
            c1Chart1.Data.Children.Add(ds)
        Next
        Legend.Orientation = System.Windows.Controls.Orientation.Horizontal
        ' X-axis labels are turned upright, and the Y axis uses the currency format under the
        ' pt-BR culture, so values show as Brazilian currency.
        Me.c1Chart1.View.AxisX.AnnoAngle = 90
        Me.c1Chart1.Language = Markup.XmlLanguage.GetLanguage("pt-BR")
        Me.c1Chart1.View.AxisY.AnnoFormat = "c"

        c1Chart1.View.AxisX.AutoMin = False

        ' ABC needs at least 10 items; below that the flag is cleared on the whole collection,
        ' which turns ABC off for chart 2 as well.
        If colCharts.DisplayABC Then

            Dim total As Integer

            ' Example with total 10: A is 0..1 (0.2*10 = 2, minus 1), B is 2..4 (1 + 3) and C is
            ' 5..9, giving 2, 3 and 5 items; the \ 1 turns each product into a whole number before
            ' the indices are built.
            total = colCharts(0).ItemNames.Length
            If total < 10 Then
                colCharts.DisplayABC = False
            Else
                'divide itens por 20, 30 e 50% dos valores
                ABCIntervals1(0) = New ABCInterval("A", 0, 0.2 * total \ 1 - 1)
                'A
                ABCIntervals1(1) = New ABCInterval("B", ABCIntervals1(0).FinalIndex + 1, ABCIntervals1(0).FinalIndex + (0.3 * total \ 1))
                'B
                ABCIntervals1(2) = New ABCInterval("C", ABCIntervals1(1).FinalIndex + 1, total - 1)
                'c
            End If
        End If

        'dá para exibir nos segundo gráfico apenas se tiver 2 gráficos no modelo
        If colCharts.Count > 1 AndAlso colCharts(1).ItemNames.Count > 0 Then
            ' Chart 2 is filled only when a second definition with items exists; code elsewhere
            ' checks c1Chart2.Visibility before touching it.
            c1Chart2.Data.ItemNames = colCharts(1).ItemNames

            For nSerie = 0 To colCharts(1).DataSeriesValues.Count - 1
                ds = New DataSeries()

                AddHandler ds.PlotElementLoaded, AddressOf PlotElementLoaded2

                ds.Label = colCharts(1).Title
                ds.ValuesSource = colCharts(1).DataSeriesValues(nSerie)
                ds.PointTooltipTemplate = DirectCast(c1Chart2.FindResource("lbl2"), DataTemplate)

                c1Chart2.Data.Children.Add(ds)
            Next

            ' Making chart 2 visible is what enables its layout, ABC labels and print pages, since
            ' each of those tests this Visibility.
            Me.c1Chart2.Visibility = Visibility.Visible
            Legend2.Orientation = System.Windows.Controls.Orientation.Horizontal
            Me.c1Chart2.View.AxisX.AnnoAngle = 90
            Me.c1Chart2.View.AxisY.AnnoFormat = "c"
            Me.c1Chart2.Language = Markup.XmlLanguage.GetLanguage("pt-BR")
            ' A reversed Y axis makes chart 2's values grow downward from the top.
            Me.c1Chart2.View.AxisY.Reversed = True
            c1Chart2.View.AxisX.AutoMin = False

            If colCharts.DisplayABC Then

                Dim total As Integer

                ' Same split as for chart 1; fewer than 10 items here clears DisplayABC for both
                ' charts, including chart 1, whose ranges are already built.
                total = colCharts(1).ItemNames.Length
                If total < 10 Then
                    colCharts.DisplayABC = False
                Else

                    ABCIntervals2(0) = New ABCInterval("A", 0, 0.2 * total \ 1 - 1)
                    'A
                    ABCIntervals2(1) = New ABCInterval("B", ABCIntervals2(0).FinalIndex + 1, ABCIntervals2(0).FinalIndex + (0.3 * total \ 1))
                    'B
                    ABCIntervals2(2) = New ABCInterval("C", ABCIntervals2(1).FinalIndex + 1, total - 1)

                    'c
                End If

            End If

        End If

        'carrega combo de tipos de gráfico
        ColumnChart1Width = (18 * colCharts(0).ItemNames.Length) + 150 + 100 'lbl coluna com 150
        'exemplo largura padrão é ~118 para 5 elementos, ok
        If colCharts.Count > 1 Then
            ' Same formula as chart 1's width; for example, 20 items give 18*20 + 250 = 610
            ' pixels.
            ColumnChart2Width = (18 * colCharts(1).ItemNames.Length) + 150 + 100
        End If

        ' The combo lists chart-type names as strings, and cbChartType_SelectionChanged turns the
        ' selected name back into a ChartType through TranslateChartType.
        Me.cbChartType.ItemsSource = colCharts.GetChartTypeNames()
        cbChartType.SelectedIndex = 0

        Me.cbPalette.ItemsSource = Utils.GetEnumValues(GetType(ColorGeneration))

        Me.cbTheme.SelectedIndex = 0

        ' The palette combo shows chart 1's current palette by name, and its handler parses that
        ' name back into a ColorGeneration value.
        Me.cbPalette.SelectedItem = c1Chart1.Palette.ToString


        ' This caption text is also the title passed to the print preview.
        Me.Caption.Text = Me.Title

    End Sub

    ''' <summary>
    ''' Runs only InitializeComponent, so ChartDefs and the ABC ranges stay unset.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Applies the selected palette to both charts; non-string selections are ignored, and the name
    ''' is parsed case-sensitively back to ColorGeneration.
    ''' </summary>
    Private Sub cbPalette_SelectionChanged(sender As Object, e As C1.WPF.PropertyChangedEventArgs(Of Integer)) Handles cbPalette.SelectedIndexChanged
        If Not (TypeOf Me.cbPalette.SelectedItem Is [String]) Then
            Return
        End If

        ' Each BeginUpdate/EndUpdate pair batches the changes so each chart redraws once.
        c1Chart1.BeginUpdate()
        c1Chart2.BeginUpdate()
        ' Converting each item in the combo to a Palette
        Me.c1Chart1.Palette = CType([Enum].Parse(GetType(ColorGeneration), CStr(Me.cbPalette.SelectedItem), False), ColorGeneration)
        Me.c1Chart2.Palette = CType([Enum].Parse(GetType(ColorGeneration), CStr(Me.cbPalette.SelectedItem), False), ColorGeneration)
        c1Chart1.EndUpdate()
        c1Chart2.EndUpdate()
    End Sub

    Private Sub cbTheme_SelectionChanged(sender As Object, e As C1.WPF.PropertyChangedEventArgs(Of Integer)) Handles cbTheme.SelectedIndexChanged
        c1Chart1.BeginUpdate()
        c1Chart2.BeginUpdate()
        ' The theme is the ResourceDictionary kept in the combo item's Tag; TryCast yields Nothing
        ' when the Tag holds anything else.
        c1Chart1.Theme = TryCast(CType(Me.cbTheme.SelectedItem, C1.WPF.C1ComboBoxItem).Tag, ResourceDictionary)
        Me.c1Chart2.Theme = TryCast(CType(Me.cbTheme.SelectedItem, C1.WPF.C1ComboBoxItem).Tag, ResourceDictionary)
        'resource para as legendas pois o tema não vale para tais (picture por exemplo)
        Me.Legend.Background = c1Chart1.View.Background
        Me.Legend.Foreground = c1Chart1.Foreground
        Me.Legend2.Background = c1Chart2.View.Background
        Me.Legend2.Foreground = c1Chart2.Foreground

        ' The scroll area takes chart 1's background so the space around the charts matches the
        ' theme.
        Me.ScrollCharts.Background = Me.c1Chart1.Background

        ' One theme, matched by its item text, gets black ABC label text; every other theme uses
        ' each chart's own foreground.
        If CType(cbTheme.SelectedItem, C1.WPF.C1ComboBoxItem).Content = "Office 2003 Classic" Then
            TryCast(ABCLabelA1.Child, TextBlock).Foreground = Brushes.Black
            TryCast(ABCLabelA2.Child, TextBlock).Foreground = Brushes.Black

            TryCast(ABCLabelB1.Child, TextBlock).Foreground = Brushes.Black
            TryCast(ABCLabelB2.Child, TextBlock).Foreground = Brushes.Black

            TryCast(ABCLabelC1.Child, TextBlock).Foreground = Brushes.Black
            TryCast(ABCLabelC2.Child, TextBlock).Foreground = Brushes.Black

        Else
            TryCast(ABCLabelA1.Child, TextBlock).Foreground = c1Chart1.Foreground
            TryCast(ABCLabelA2.Child, TextBlock).Foreground = c1Chart2.Foreground

            TryCast(ABCLabelB1.Child, TextBlock).Foreground = c1Chart1.Foreground
            TryCast(ABCLabelB2.Child, TextBlock).Foreground = c1Chart2.Foreground

            TryCast(ABCLabelC1.Child, TextBlock).Foreground = c1Chart1.Foreground
            TryCast(ABCLabelC2.Child, TextBlock).Foreground = c1Chart2.Foreground
        End If

        c1Chart1.EndUpdate()
        c1Chart2.EndUpdate()
    End Sub

    ''' <summary>
    ''' Switches both charts to the selected type and resizes the canvases, grid rows and legends to
    ''' suit it; chart 2 is skipped while hidden.
    ''' </summary>
    Private Sub cbChartType_SelectionChanged(sender As Object, e As C1.WPF.PropertyChangedEventArgs(Of Integer)) Handles cbChartType.SelectedIndexChanged
        If Not TypeOf cbChartType.SelectedItem Is String Then Return
        Dim selectedChartType = NetChartCollection.TranslateChartType(CType(cbChartType.SelectedItem, String))
        c1Chart1.BeginUpdate()
        ' ABC labels are hidden on every type change; for column charts UpdateABCLabels shows them
        ' again once the last bar has loaded.
        ABCLabels1.Visibility = Visibility.Hidden
        c1Chart1.ChartType = selectedChartType
        Select Case selectedChartType
            'isometric
            Case C1.WPF.C1Chart.ChartType.HistogramCylinder, C1.WPF.C1Chart.ChartType.HistogramCone, C1.WPF.C1Chart.ChartType.HistogramPyramid, C1.WPF.C1Chart.ChartType.HistogramRectangular
                ' 3D histogram types get a camera rotated 35 degrees about the (1,1,0) axis, a 700
                ' by 500 centred layout and the 3D tooltip.
                c1Chart1.View.Camera.Transform = New System.Windows.Media.Media3D.RotateTransform3D(New System.Windows.Media.Media3D.AxisAngleRotation3D(New System.Windows.Media.Media3D.Vector3D(1, 1, 0), 35))
                c1Chart1.View.Margin = New Thickness(10, 10, 10, 10)

                c1Chart1.Data.Children(0).PointTooltipTemplate = DirectCast(c1Chart1.FindResource("lbl3D"), DataTemplate)
                GridCharts.RowDefinitions(0).Height = New GridLength(500)
                Cv1.Width = 700
                Cv1.Height = GridCharts.RowDefinitions(0).Height.Value
                Cv1.HorizontalAlignment = HorizontalAlignment.Center

                c1Chart1.Width = 700
                c1Chart1.Height = Cv1.Height

                Legend.Margin = New Thickness(10, 10, 10, 10)
                Legend.HorizontalAlignment = HorizontalAlignment.Center

            ' Pie and doughnut types share the 700 by 500 centred layout but keep the flat
            ' tooltip.
            Case ChartType.Pie, ChartType.PieExploded, ChartType.Doughnut, ChartType.DoughnutExploded
                c1Chart1.View.Margin = New Thickness(10, 10, 10, 10)
                c1Chart1.Data.Children(0).PointTooltipTemplate = DirectCast(c1Chart1.FindResource("lbl"), DataTemplate)
                GridCharts.RowDefinitions(0).Height = New GridLength(500)
                Cv1.Width = 700
                Cv1.Height = GridCharts.RowDefinitions(0).Height.Value
                Cv1.HorizontalAlignment = HorizontalAlignment.Center

                c1Chart1.Width = 700
                c1Chart1.Height = Cv1.Height

                Legend.Margin = New Thickness(10, 10, 10, 10)
                Legend.HorizontalAlignment = HorizontalAlignment.Center

            Case Else

                ' Every other type, Bar included, gets 150/10/100/350 view margins, a 650 row and
                ' the width from the constructor, aligned left.
                c1Chart1.View.Margin = New Thickness(150, 10, 100, 350)
                c1Chart1.Data.Children(0).PointTooltipTemplate = DirectCast(c1Chart1.FindResource("lbl"), DataTemplate)
                GridCharts.RowDefinitions(0).Height = New GridLength(650)
                Cv1.Width = ColumnChart1Width
                c1Chart1.Width = ColumnChart1Width
                Cv1.Height = GridCharts.RowDefinitions(0).Height.Value
                Cv1.HorizontalAlignment = HorizontalAlignment.Left
                c1Chart1.Height = Cv1.Height
                Legend.Margin = New Thickness(20, 10, 10, 10)
                Legend.HorizontalAlignment = HorizontalAlignment.Left

        End Select
        c1Chart1.EndUpdate()

        ' Chart 2 follows the same three layouts in grid row 2, using its own tooltip templates.
        If c1Chart2.Visibility = Visibility.Hidden Then Return
        c1Chart2.BeginUpdate()

        ABCLabels2.Visibility = Visibility.Hidden
        c1Chart2.ChartType = selectedChartType
        Select Case selectedChartType
            'isometric
            Case C1.WPF.C1Chart.ChartType.HistogramCylinder, C1.WPF.C1Chart.ChartType.HistogramCone, C1.WPF.C1Chart.ChartType.HistogramPyramid, C1.WPF.C1Chart.ChartType.HistogramRectangular
                c1Chart2.View.Camera.Transform = New System.Windows.Media.Media3D.RotateTransform3D(New System.Windows.Media.Media3D.AxisAngleRotation3D(New System.Windows.Media.Media3D.Vector3D(1, 1, 0), 35))
                c1Chart2.View.Margin = New Thickness(10, 10, 10, 10)

                c1Chart2.Data.Children(0).PointTooltipTemplate = DirectCast(c1Chart2.FindResource("lbl3D2"), DataTemplate)
                GridCharts.RowDefinitions(2).Height = New GridLength(500)
                Cv2.Width = 700

                Cv2.Height = GridCharts.RowDefinitions(2).Height.Value
                Cv2.HorizontalAlignment = HorizontalAlignment.Center

                c1Chart2.Width = 700
                c1Chart2.Height = Cv2.Height
                Legend2.Margin = New Thickness(10, 10, 10, 10)
                Legend2.HorizontalAlignment = HorizontalAlignment.Center

            Case ChartType.Pie, ChartType.PieExploded, ChartType.Doughnut, ChartType.DoughnutExploded
                c1Chart2.View.Margin = New Thickness(10, 10, 10, 10)
                c1Chart2.Data.Children(0).PointTooltipTemplate = DirectCast(c1Chart2.FindResource("lbl2"), DataTemplate)
                GridCharts.RowDefinitions(2).Height = New GridLength(500)
                Cv2.Width = 700
                Cv2.Height = GridCharts.RowDefinitions(2).Height.Value
                Cv2.HorizontalAlignment = HorizontalAlignment.Center
                c1Chart2.Width = 700
                c1Chart2.Height = Cv2.Height
                Legend2.Margin = New Thickness(10, 10, 10, 10)

                Legend2.HorizontalAlignment = HorizontalAlignment.Center

            Case Else

                c1Chart2.View.Margin = New Thickness(150, 10, 100, 350)
                c1Chart2.Data.Children(0).PointTooltipTemplate = DirectCast(c1Chart2.FindResource("lbl2"), DataTemplate)
                GridCharts.RowDefinitions(2).Height = New GridLength(650)
                Cv2.Width = ColumnChart2Width
                c1Chart2.Width = ColumnChart2Width
                Cv2.Height = GridCharts.RowDefinitions(2).Height.Value
                Cv2.HorizontalAlignment = HorizontalAlignment.Left
                c1Chart2.Height = Cv2.Height
                Legend2.Margin = New Thickness(20, 10, 10, 10) 'dá um espaço morto confiável para a label do eixo Y
                Legend2.HorizontalAlignment = HorizontalAlignment.Left

        End Select
        c1Chart2.EndUpdate()
    End Sub

    Private Sub JoinVisuals()
    End Sub

    ''' <summary>
    ''' Sets up A4 printing on the default queue, cuts GridCharts into page rectangles that fit the
    ''' printable area, and opens a print preview.
    ''' </summary>
    Private Sub Imprimir_Click(sender As Object, e As RoutedEventArgs) Handles Imprimir.Click
        Dim printDlg As New System.Windows.Controls.PrintDialog()
        Dim pc As System.Printing.PrintCapabilities
        Dim vsz As Size
        printDlg.PrintQueue = System.Printing.LocalPrintServer.GetDefaultPrintQueue()

        printDlg.PrintTicket = printDlg.PrintQueue.DefaultPrintTicket
        Dim selectedChartType = NetChartCollection.TranslateChartType(CType(cbChartType.SelectedItem, String))

        ' Bar charts are printed in landscape and all other types in portrait.
        If selectedChartType = C1.WPF.C1Chart.ChartType.Bar Then
            printDlg.PrintTicket.PageOrientation = System.Printing.PageOrientation.Landscape
        Else
            printDlg.PrintTicket.PageOrientation = System.Printing.PageOrientation.Portrait
        End If

        printDlg.PrintTicket.PageMediaSize = New System.Printing.PageMediaSize(System.Printing.PageMediaSizeName.ISOA4)

        If (printDlg.ShowDialog() = False) Then
            Return
        End If

        ' Orientation is set again after the dialog, so Bar stays landscape and other types
        ' portrait whatever the user chose.
        If selectedChartType = C1.WPF.C1Chart.ChartType.Bar Then
            printDlg.PrintTicket.PageOrientation = System.Printing.PageOrientation.Landscape
        Else
            printDlg.PrintTicket.PageOrientation = System.Printing.PageOrientation.Portrait
        End If
        ' The size used for cutting is the printer's imageable area for this ticket, not the full
        ' A4 sheet.
        pc = printDlg.PrintQueue.GetPrintCapabilities(printDlg.PrintTicket)
        vsz = New Size(pc.PageImageableArea.ExtentWidth, pc.PageImageableArea.ExtentHeight)

        Dim offsets() As Rect
        ' Only Bar is cut along X by bars; every other type, 3D histograms included, is cut along
        ' Y by legend items.
        If selectedChartType = C1.WPF.C1Chart.ChartType.Bar Then
            offsets = OffsetsForColumnChart(vsz)
        Else
            offsets = OffsetsForPizzaChart(vsz)
        End If

        ' The caption is widened to the page and laid out now, so the ActualHeight that
        ' MakePizzaChartRts subtracts matches the printed caption.
        LblCaption.Width = vsz.Width
        LblCaption.UpdateLayout()

        StackCaption.Width = vsz.Width
        StackCaption.UpdateLayout()

        ' Bar pages are aligned left and all other types are centred.
        PrintHelper.ShowPrintPreview(Caption.Text, printDlg, PrintHelper.GetFixedDocument(LblCaption, offsets, GridCharts, IIf(selectedChartType = C1.WPF.C1Chart.ChartType.Bar, AlignmentX.Left, AlignmentX.Center), printDlg))
    End Sub

    Private Sub c1Chart1_Loaded(sender As Object, e As RoutedEventArgs) Handles c1Chart1.Loaded
        ' Binds the legend to chart 1 once it has loaded.
        Legend.DataContext = c1Chart1
    End Sub
    Private Sub c1Chart2_Loaded(sender As Object, e As RoutedEventArgs) Handles c1Chart2.Loaded
        Legend2.DataContext = c1Chart2
    End Sub


    ''' <summary>
    ''' Handles each loaded element of chart 1 only while Bar is selected: it rebuilds
    ''' PlotElements1, colours bars by ABC band and sizes the labels after the last bar.
    ''' </summary>
    Private Sub PlotElementLoaded1(sender As Object, e As EventArgs)
        'só exibe ABC nos gráficos de colunas
        If NetChartCollection.TranslateChartType(cbChartType.SelectedItem.ToString) <> C1.WPF.C1Chart.ChartType.Bar Then Return

        Dim p As PlotElement = CType(sender, PlotElement)
        ' Point 0 starts a fresh pass, so a reload replaces the old list instead of appending to
        ' it; it also stores the first bar's left X less one pixel.
        If p.DataPoint.PointIndex = 0 Then
            PlotElements1.Clear()
            XVerticalAxe = p.TranslatePoint(p.RenderedGeometry.Bounds.Location, GridCharts).X - 1
            'constante
        End If
        ' UpdateABCLabels and MakeColumnChartRts index this list by point index, so they depend on
        ' elements loading in point order.
        PlotElements1.Add(p)
        If ChartDefs.DisplayABC Then
            ' The labels are sized at the last point, because only then does the list hold every
            ' bar the band ranges refer to.
            If p.DataPoint.PointIndex = ChartDefs(0).ItemNames.Length - 1 Then
                UpdateABCLabels(1)
            End If

            ' With 10 items, points 0-1 are red, 2-4 cadet blue and 5-9 yellow; point 0 gets only
            ' a red fill, and its stroke is left as the chart set it.
            If p.DataPoint.PointIndex <= ABCIntervals1(0).FinalIndex Then
                p.Fill = Brushes.Red
                If p.DataPoint.PointIndex > 0 Then
                    p.Stroke = Brushes.Red
                End If
            ElseIf p.DataPoint.PointIndex <= ABCIntervals1(1).FinalIndex Then
                p.Fill = Brushes.CadetBlue
                p.Stroke = Brushes.CadetBlue
            Else
                p.Fill = Brushes.Yellow
                p.Stroke = Brushes.Yellow
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chart 2's counterpart of PlotElementLoaded1, except that the axis X is taken relative to
    ''' c1Chart2 with no one-pixel shift, and it writes the same XVerticalAxe field.
    ''' </summary>
    Private Sub PlotElementLoaded2(sender As Object, e As EventArgs)
        'só exibe ABC nos gráficos de colunas
        If NetChartCollection.TranslateChartType(cbChartType.SelectedItem.ToString) <> C1.WPF.C1Chart.ChartType.Bar Then Return

        Dim p As PlotElement = CType(sender, PlotElement)
        If p.DataPoint.PointIndex = 0 Then
            PlotElements2.Clear()
            XVerticalAxe = p.TranslatePoint(p.RenderedGeometry.Bounds.Location, c1Chart2).X
            'constante
        End If
        PlotElements2.Add(p)
        If ChartDefs.DisplayABC Then
            If p.DataPoint.PointIndex = ChartDefs(1).ItemNames.Length - 1 Then
                UpdateABCLabels(2)
            End If

            If p.DataPoint.PointIndex <= ABCIntervals2(0).FinalIndex Then
                p.Fill = Brushes.Red
                If p.DataPoint.PointIndex > 0 Then p.Stroke = Brushes.Red
            ElseIf p.DataPoint.PointIndex <= ABCIntervals2(1).FinalIndex Then
                p.Fill = Brushes.CadetBlue
                p.Stroke = Brushes.CadetBlue
            Else
                p.Fill = Brushes.Yellow
                p.Stroke = Brushes.Yellow
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sizes the A, B and C label borders of one chart so each one spans from the left edge of its
    ''' band's first bar to the right edge of its last bar, in that chart's coordinates.
    ''' </summary>
    Private Sub UpdateABCLabels(chartnum As Integer)
        Dim x1, x2 As Point
        Dim pfirst, plast As PlotElement


        If chartnum = 1 AndAlso PlotElements1.Count > 0 Then

            ABCLabels1.Visibility = Visibility.Visible

            pfirst = PlotElements1(ABCIntervals1(0).InitialIndex)
            plast = PlotElements1(ABCIntervals1(0).FinalIndex)
            ' Example: if the first A bar's left edge is at 160 and the last A bar's right edge is
            ' at 196, the A label is 36 wide, with a right margin of half a bar width.
            x1 = pfirst.TranslatePoint(pfirst.RenderedGeometry.Bounds.Location, c1Chart1)
            x2 = plast.TranslatePoint(New Point(plast.RenderedGeometry.Bounds.Right, 0), c1Chart1)

            ABCLabelA1.Width = x2.X - x1.X
            ABCLabelA1.Margin = New Thickness(0, 0, pfirst.ActualWidth / 2, 0)


            pfirst = PlotElements1(ABCIntervals1(1).InitialIndex)
            plast = PlotElements1(ABCIntervals1(1).FinalIndex)
            x1 = pfirst.TranslatePoint(pfirst.RenderedGeometry.Bounds.Location, c1Chart1)
            x2 = plast.TranslatePoint(New Point(plast.RenderedGeometry.Bounds.Right, 0), c1Chart1)
            ABCLabelB1.Width = x2.X - x1.X
            ABCLabelB1.Margin = New Thickness(0, 0, pfirst.ActualWidth / 2, 0)


            pfirst = PlotElements1(ABCIntervals1(2).InitialIndex)
            plast = PlotElements1(ABCIntervals1(2).FinalIndex)
            x1 = pfirst.TranslatePoint(pfirst.RenderedGeometry.Bounds.Location, c1Chart1)
            x2 = plast.TranslatePoint(New Point(plast.RenderedGeometry.Bounds.Right, 0), c1Chart1)
            ' The C label is 2 pixels narrower than its band and gets no margin.
            ABCLabelC1.Width = x2.X - x1.X - 2
        End If
        ' Chart 2 labels are sized only while chart 2 is visible.
        If c1Chart2.Visibility = Visibility.Hidden Then Return
        If chartnum = 2 AndAlso PlotElements2.Count > 0 Then
            ABCLabels2.Visibility = Visibility.Visible

            pfirst = PlotElements2(ABCIntervals2(0).InitialIndex)
            plast = PlotElements2(ABCIntervals2(0).FinalIndex)
            x1 = pfirst.TranslatePoint(pfirst.RenderedGeometry.Bounds.Location, c1Chart2)
            x2 = plast.TranslatePoint(New Point(plast.RenderedGeometry.Bounds.Right, 0), c1Chart2)
            ABCLabelA2.Width = x2.X - x1.X
            ABCLabelA2.Margin = New Thickness(0, 0, pfirst.ActualWidth / 2, 0)

            pfirst = PlotElements2(ABCIntervals2(1).InitialIndex)
            plast = PlotElements2(ABCIntervals2(1).FinalIndex)
            x1 = pfirst.TranslatePoint(pfirst.RenderedGeometry.Bounds.Location, c1Chart2)
            x2 = plast.TranslatePoint(New Point(plast.RenderedGeometry.Bounds.Right, 0), c1Chart2)
            ABCLabelB2.Width = x2.X - x1.X
            ABCLabelB2.Margin = New Thickness(0, 0, pfirst.ActualWidth / 2, 0)

            pfirst = PlotElements2(ABCIntervals2(2).InitialIndex)
            plast = PlotElements2(ABCIntervals2(2).FinalIndex)
            x1 = pfirst.TranslatePoint(pfirst.RenderedGeometry.Bounds.Location, c1Chart2)
            x2 = plast.TranslatePoint(New Point(plast.RenderedGeometry.Bounds.Right, 0), c1Chart2)
            ABCLabelC2.Width = x2.X - x1.X - 2
        End If

    End Sub

#Region "Impressão"
    ''' <summary>
    ''' Collects the page rectangles for column charts: first all of chart 1's pages, then chart 2's
    ''' when it is visible.
    ''' </summary>
    Private Function OffsetsForColumnChart(VisibleSize As System.Windows.Size) As Rect()
        Dim i, nIndex As Long

        nIndex = 0

        i = 0
        Dim rtsList As New List(Of Rect)

        Do
            ' Each call adds one page and returns the bar that starts the next page, or -1 once
            ' the last bar is placed; i counts pages so page 0 can start at the left edge.
            nIndex = MakeColumnChartRts(rtsList, VisibleSize, i, nIndex, c1Chart1, Legend, PlotElements1)
            i += 1
        Loop Until nIndex = -1
        If c1Chart2.Visibility = Visibility.Visible Then
            nIndex = 0
            i = 0
            Do
                nIndex = MakeColumnChartRts(rtsList, VisibleSize, i, nIndex, c1Chart2, Legend2, PlotElements2)
                i += 1
            Loop Until nIndex = -1
        End If

        Return rtsList.ToArray
    End Function

    'A regra dessa rotina é cortar considerando que o gráfico foi feito com mesma
    'largura da coluna, que é o caso nosso
    'O corte é uma réplica do OffsetsForPizzaChart, ajeitando a legenda etc
    Private Function MakeColumnChartRts(ByVal offsets As List(Of Rect),
                       ByVal VisibleSize As System.Windows.Size,
                       ByVal numpage As Long,
                       ByVal firstIndex As Long, chart As C1Chart, legend As C1ChartLegend, PlotElements As List(Of PlotElement)) As Long
        ' Builds one page rectangle in GridCharts coordinates that holds as many whole bars as fit
        ' in the printable width, starting at bar firstIndex.
        Dim atPoint As New Point(0, 0)
        'cria o ret da pagina
        Dim pointRelOf1ST As Point = chart.TranslatePoint(atPoint, GridCharts) 'porque o offset é negativo pro coord do chart
        ' The page covers the chart's full height plus its legend, starting at the chart's top; a
        ' non-zero legend margin adds its top part.
        Dim rt As New Rect(0, pointRelOf1ST.Y, 0, chart.ActualHeight + legend.ActualHeight)
        If legend.Margin <> New Thickness Then rt.Height += legend.Margin.Top
        Dim bar As PlotElement

        bar = PlotElements(firstIndex)

        Dim barWidth = bar.ActualWidth 'já que vai juntar com ele na continua
        Dim pointRel As Point

        ' Page 0 starts at X 0 so the Y axis and its labels are included; later pages start at the
        ' left edge of their first bar.
        If numpage = 0 Then
            rt.Width = XVerticalAxe
        Else
            pointRel = bar.TranslatePoint(bar.RenderedGeometry.Bounds.Location, GridCharts)
            rt.X = pointRel.X
        End If

        Dim index As Long
        For index = firstIndex To PlotElements.Count - 1
            pointRel = PlotElements(index).TranslatePoint(PlotElements(index).RenderedGeometry.Bounds.Location, GridCharts)
            ' This reduces to the bar's right edge minus the page's left edge, because rt.Width
            ' cancels out. That is the width the page needs to reach the end of this bar. With
            ' rt.X = 0, a bar at X 700 and barWidth 14 it is 714, and the bar is kept only if the
            ' printable width is at least 714. Every bar is taken to be as wide as the page's
            ' first bar.
            Dim neededWidth = pointRel.X + barWidth - (rt.X + rt.Width) + rt.Width
            If neededWidth <= VisibleSize.Width Then
            Else
                Exit For
            End If
        Next
        ' The page ends at the last bar that fitted; the next page starts at the bar after it.
        bar = PlotElements(index - 1)
        pointRel = bar.TranslatePoint(bar.RenderedGeometry.Bounds.Location, GridCharts)
        ' The final width runs from rt.X to the right edge of the last bar that fitted; for
        ' example, a page with rt.X 714 ending at a bar at 1400 that is 14 wide gets width 700.
        rt.Width = pointRel.X + barWidth - (rt.X + rt.Width) + rt.Width
        offsets.Add(rt)

        ' When the loop ran past the last bar, -1 tells the caller this chart has no more pages.
        If index > PlotElements.Count - 1 Then
            firstIndex = -1
        Else
            firstIndex = index
        End If
        Return firstIndex
    End Function


    ''' <summary>
    ''' Collects the page rectangles for non-column types by cutting along legend items: first chart
    ''' 1's pages, then chart 2's when it is visible.
    ''' </summary>
    Private Function OffsetsForPizzaChart(VisibleSize As System.Windows.Size) As Rect()
        Dim i, nIndex As Long

        nIndex = 0

        i = 0
        Dim rtsList As New List(Of Rect)

        Do
            nIndex = MakePizzaChartRts(rtsList, VisibleSize, i, nIndex, c1Chart1, Legend)
            i += 1
        Loop Until nIndex = -1
        If c1Chart2.Visibility = Visibility.Visible Then
            nIndex = 0
            i = 0
            Do
                nIndex = MakePizzaChartRts(rtsList, VisibleSize, i, nIndex, c1Chart2, Legend2)
                i += 1
            Loop Until nIndex = -1
        End If

        Return rtsList.ToArray
    End Function

    ''' <summary>
    ''' Builds one page rectangle in GridCharts coordinates that holds as many legend items as fit
    ''' in the printable height, starting at item firstIndex, and returns the next item or -1.
    ''' </summary>
    Private Function MakePizzaChartRts(ByVal offsets As List(Of Rect),
                       ByVal VisibleSize As System.Windows.Size,
                       ByVal numpage As Long,
                       ByVal firstIndex As Long, chart As C1Chart, legend As C1ChartLegend) As Long

        ' The usable height is the imageable height less the caption height, so each page keeps
        ' room for the caption.
        Dim atPoint As New Point(0, 0)
        'cria o ret da pagina
        Dim VisibleSizeMinus As New Size(VisibleSize.Width, VisibleSize.Height - LblCaption.ActualHeight)

        Dim rt As Rect

        ' Page 0 starts at the chart's top and spans the full GridCharts width, so the whole chart
        ' lands on the first page with the legend items that fit below it.
        If numpage = 0 Then
            Dim pointRelOf1ST = chart.TranslatePoint(atPoint, GridCharts) 'porque o offset é negativo pro coord do chart
            rt = New Rect(0, pointRelOf1ST.Y, GridCharts.ActualWidth, chart.ActualHeight)
            If legend.Margin <> New Thickness Then rt.Height += legend.Margin.Top
        Else
            ' Later pages start at the top of legend item firstIndex, the first item that did not
            ' fit on the previous page.
            Dim ContainerItem As UIElement = CType(legend.ItemContainerGenerator.ContainerFromIndex(firstIndex), UIElement)
            Dim slot As Rect = LayoutInformation.GetLayoutSlot(ContainerItem)
            Dim Panel As System.Windows.Controls.WrapPanel = CType(VisualTreeHelper.GetParent(ContainerItem), System.Windows.Controls.WrapPanel)
            Dim result As GeneralTransform = Panel.TransformToAncestor(GridCharts)
            Dim itemPoint As Point = result.Transform(New Point(slot.X, slot.Y))
            rt = New Rect(0, itemPoint.Y, GridCharts.ActualWidth, 0)
        End If

        Dim index As Long
        ' Each legend item's layout slot inside its WrapPanel is mapped into GridCharts, so
        ' wrapped rows give their real Y positions.
        For index = firstIndex To legend.Items.Count - 1
            Dim ContainerItem As UIElement = CType(legend.ItemContainerGenerator.ContainerFromIndex(index), UIElement)
            Dim slot As Rect = LayoutInformation.GetLayoutSlot(ContainerItem)
            Dim Panel As System.Windows.Controls.WrapPanel = CType(VisualTreeHelper.GetParent(ContainerItem), System.Windows.Controls.WrapPanel)
            Dim result As GeneralTransform = Panel.TransformToAncestor(GridCharts)
            Dim itemPoint As Point = result.Transform(New Point(slot.X, slot.Y))
            ' Because rt.Height cancels, this is the item's bottom minus rt.Y; with 940 usable (a
            ' 1000 page less a 60 caption) and rt.Y 100, an item at Y 1000 that is 20 high needs
            ' 920 and fits, while one at 1030 needs 950 and ends the page.
            Dim neededHeight = itemPoint.Y + slot.Height - (rt.Y + rt.Height) + rt.Height
            If neededHeight <= VisibleSizeMinus.Height Then

            Else
                Exit For
            End If

        Next
        ' The page ends at the bottom of the last legend item that fitted.
        Dim lastItem As UIElement = CType(legend.ItemContainerGenerator.ContainerFromIndex(index - 1), UIElement)
        Dim lastSlot As Rect = LayoutInformation.GetLayoutSlot(lastItem)
        Dim lastPanel As System.Windows.Controls.WrapPanel = CType(VisualTreeHelper.GetParent(lastItem), System.Windows.Controls.WrapPanel)
        Dim lastTransform As GeneralTransform = lastPanel.TransformToAncestor(GridCharts)
        Dim lastItemPoint As Point = lastTransform.Transform(New Point(lastSlot.X, lastSlot.Y))
        rt.Height = lastItemPoint.Y + lastSlot.Height - (rt.Y + rt.Height) + rt.Height
        offsets.Add(rt)

        ' When every legend item has been placed, -1 tells the caller this chart has no more
        ' pages.
        If index > legend.Items.Count - 1 Then
            firstIndex = -1
        Else
            firstIndex = index
        End If
        Return firstIndex

    End Function
#End Region

End Class
