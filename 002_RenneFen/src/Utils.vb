Imports System.Windows.Media
Imports System.Windows.Media.Imaging
Imports System.Windows
Imports System.Windows.Documents
Imports C1.WPF
Imports System.Windows.Controls

Friend Class Utils
    ''' <summary>
    ''' Names are gathered for the values 0, 1, 2 and onward until the first number with no name.
    ''' For example, an enum whose values start at 1 returns an empty array. The array holds name
    ''' strings, not enum values.
    ''' </summary>
    Shared Function GetEnumValues(ByVal type As System.Type) As Object()
        Dim list As New List(Of Object)
        Dim i As Integer = 0
        While True
            Dim name As String = System.Enum.GetName(type, i)
            If String.IsNullOrEmpty(name) Then
                Exit While
            End If

            list.Add(name)
            i = i + 1
        End While

        Return list.ToArray()
    End Function

    Public Shared Sub PrintCapturedVisualToFit(vis As Visual)
        ' Create the print dialog object and set options.
        Dim pDialog As New System.Windows.Controls.PrintDialog()
        Dim scaleFactor As System.Windows.Rect

        ' Display the dialog. This displays the current printer.
        If pDialog.ShowDialog() = False Then
            Return
        End If

        ' The imageable area depends on the ticket the user chose, so it is read only after the
        ' dialog is confirmed. Cancelling returns before the printer is queried.
        Dim pCap As System.Printing.PrintCapabilities = pDialog.PrintQueue.GetPrintCapabilities(pDialog.PrintTicket)

        If pDialog.PrintTicket.PageOrientation = System.Printing.PageOrientation.Landscape Then
            Dim size As New System.Windows.Size(pCap.PageImageableArea.ExtentWidth, pCap.PageImageableArea.ExtentHeight)

            Dim position As New System.Windows.Point(pCap.PageImageableArea.OriginWidth, pCap.PageImageableArea.OriginHeight)
            scaleFactor = New System.Windows.Rect(position, size)
        Else
            Dim size As New System.Windows.Size(pCap.PageImageableArea.ExtentWidth, pCap.PageImageableArea.ExtentHeight)
            Dim position As New System.Windows.Point(pCap.PageImageableArea.OriginWidth, pCap.PageImageableArea.OriginHeight)
            scaleFactor = New System.Windows.Rect(position, size)
        End If

    End Sub

    Public Shared Function CaptureVisual(target As Visual) As Visual
        If target Is Nothing Then
            Return Nothing
        End If


        ' The content bounds cover the visual and all its descendants. The brush draws them into a
        ' rectangle at the origin, so the copy keeps the visual's size wherever it sits.
        Dim bounds As Rect = VisualTreeHelper.GetDescendantBounds(target)
        Dim v As New DrawingVisual()

        Using ctx As DrawingContext = v.RenderOpen()
            Dim vb As New VisualBrush(target)
            ctx.DrawRectangle(vb, Nothing, New Rect(New Point(), bounds.Size))
        End Using

        Return v
    End Function

    ''' <summary>
    ''' Pixel size is the bounds times dpi / 96, truncated. For example, 300 x 200 units at 192 dpi
    ''' give a 600 x 400 bitmap, and at 96 dpi pixels equal units.
    ''' </summary>
    Public Shared Function CaptureBitmap(target As Visual, ClipRect As Rect, ByVal dpiX As Double, ByVal dpiY As Double) As BitmapSource
        If target Is Nothing Then
            Return Nothing
        End If
        ' Requires a bitmap source as print input for a page. Use the capture visual to get a
        ' bitmap and then render the bitmap to a drawing visual to fit the page size. 
        ' To get the highest quality (and largest) bitmap, set the max dpi to the dpi setting
        ' in the video on the computer. 
        '
        ' Another way to get the highest quality image for printing (other than using
        ' maxDpi) is to render the original visual to a higher resolution bitmap that 
        ' is larger than the page. Then set the pageSize to the visual size and override
        ' the ScaleVisualToFit function to output a scale that maps to the higher resolution
        ' bitmap (if only directional)... 2x for width/height for doubling size, for example.
        ' If the image is too large for printing at size it will print scaled to fit the page.
        ' If too small, it could print at a pixelated resolution.

        Dim bounds As Rect = VisualTreeHelper.GetDescendantBounds(target)

        ' Calculate the dangerous one that takes the dpiY also into account
        Dim rtb As New RenderTargetBitmap(CInt(Math.Truncate(bounds.Width * dpiX / 96)), CInt(Math.Truncate(bounds.Height * dpiY / 96)), dpiX, dpiY, PixelFormats.Pbgra32)

        Dim v As New DrawingVisual()

        Using ctx As DrawingContext = v.RenderOpen()
            Dim vb As New VisualBrush(target)
            ctx.DrawRectangle(vb, Nothing, New Rect(New Point(), bounds.Size))
        End Using

        ' ClipRect is measured from the visual's top-left. Only that region is rendered, and the
        ' bitmap keeps the full bounds size with transparent pixels outside the clip.
        v.Clip = New RectangleGeometry(ClipRect)
        rtb.Render(v)

        Return rtb
    End Function


End Class
