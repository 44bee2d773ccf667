Imports C1.WPF
Imports System.Windows.Documents
Imports System.Windows.Media
Imports System.Windows
Imports System.Windows.Markup

''' <summary>
''' A helper class for printing
''' </summary>
Public NotInheritable Class PrintHelper

    Private Sub New()
        ' nothing to do here as this class will never be instantiated
    End Sub

    '''<summary> Get a FixedDocument (perfect for printing) </summary>
    '''<param name="toPrint"> The actual Element that I want to print</param>
    '''<param name="Offsets"> An array describing the different slices that I will print to different Pages</param>
    '''<param name="printDialog"> The Print Dialog inside which I will print</param>
    '''<returns> a FixedDocument (send it as a parameter to your DocumentPaginatorSource) </returns>
    Public Shared Function GetFixedDocument(Caption As FrameworkElement, Offsets As Rect(), toPrint As FrameworkElement, LeftAlignment As AlignmentX, printDialog As System.Windows.Controls.PrintDialog) As FixedDocument
        ' The imageable area's origin is used to offset the caption and the chart, so neither
        ' starts inside the printer's unprintable margin.
        Dim capabilities As System.Printing.PrintCapabilities = printDialog.PrintQueue.GetPrintCapabilities(printDialog.PrintTicket)
        Dim scale As New System.Windows.Size(printDialog.PrintableAreaWidth, printDialog.PrintableAreaHeight)
        Dim scaleGraph As New System.Windows.Size(capabilities.PageImageableArea.ExtentWidth, capabilities.PageImageableArea.ExtentHeight)
        Dim fixedDoc As New FixedDocument()

        ' Measuring against infinite space makes the element report its full natural size, so the
        ' Offsets can reach parts that lie beyond the visible window.
        toPrint.Measure(New System.Windows.Size(Double.PositiveInfinity, Double.PositiveInfinity))
        toPrint.Arrange(New Rect(New System.Windows.Point(0, 0), toPrint.DesiredSize))


        ' We'll create as many pages as we have sections defined in the Offsets
        For i As Long = 0 To Offsets.Length - 1
            ' Now create a VisualBrush for the Chart
            Dim vb As New VisualBrush(toPrint)
            ' With no stretch and an absolute Viewbox, each slice maps one to one. A Viewbox of
            ' (0, 800, 700, 800) shows chart units 800 to 1600 vertically, unscaled.
            vb.Stretch = Stretch.None
            vb.AlignmentX = LeftAlignment
            vb.AlignmentY = AlignmentY.Top
            vb.ViewboxUnits = BrushMappingMode.Absolute
            vb.TileMode = TileMode.None
            vb.Viewbox = New Rect(Offsets(i).X, Offsets(i).Y, Offsets(i).Width, Offsets(i).Height)

            ' Add a PageContent element
            Dim pc As New PageContent()
            Dim newPage As New FixedPage()
            CType(pc, IAddChild).AddChild(newPage)
            fixedDoc.Pages.Add(pc)

            ' The page takes the dialog's printable area, while the canvases on it are sized to
            ' the imageable extent.
            newPage.Width = scale.Width
            newPage.Height = scale.Height

            ' Create a VisualBrush for the Caption
            Dim vbCaption As New VisualBrush(Caption)
            vbCaption.Stretch = Stretch.None
            vbCaption.AlignmentX = LeftAlignment
            vbCaption.AlignmentY = AlignmentY.Top
            vbCaption.ViewboxUnits = BrushMappingMode.Absolute
            vbCaption.TileMode = TileMode.None
            ' The caption's ActualHeight is used, so the caption must already be laid out. Before
            ' layout its height is zero and nothing is shown.
            vbCaption.Viewbox = New Rect(0, 0, scaleGraph.Width, Caption.ActualHeight)

            ' On each page, I will show the Caption
            Dim canvCaption As New System.Windows.Controls.Canvas()
            FixedPage.SetLeft(canvCaption, capabilities.PageImageableArea.OriginWidth)
            FixedPage.SetTop(canvCaption, capabilities.PageImageableArea.OriginHeight)
            canvCaption.Width = scaleGraph.Width
            canvCaption.Height = vbCaption.Viewbox.Height
            canvCaption.Background = vbCaption
            newPage.Children.Add(canvCaption)

            ' On each page, I will show the corresponding portion of the Chart
            Dim canvChart As New System.Windows.Controls.Canvas()
            FixedPage.SetLeft(canvChart, capabilities.PageImageableArea.OriginWidth)
            ' The chart canvas starts right below the caption. A slice taller than the imageable
            ' height minus the caption height runs past the page.
            FixedPage.SetTop(canvChart, capabilities.PageImageableArea.OriginHeight + canvCaption.Height)
            canvChart.Width = scaleGraph.Width
            canvChart.Height = vb.Viewbox.Height
            canvChart.Background = vb
            newPage.Children.Add(canvChart)


        Next i

        ' There is one page per entry in Offsets, so an empty array gives a document with no
        ' pages.
        Return fixedDoc
    End Function

    ''' <summary>
    ''' The dialog is handed to the viewer so that printing from the preview reuses the printer and
    ''' ticket already chosen.
    ''' </summary>
    Public Shared Sub ShowPrintPreview(Title As String, ByVal PD As System.Windows.Controls.PrintDialog, ByVal fixedDoc As FixedDocument)
        Dim win As New WinDocViewer()
        win.Viewer.Document = fixedDoc
        win.Viewer.PrintDialogObject = PD
        win.Title = Title
        win.ShowDialog()
    End Sub

End Class
