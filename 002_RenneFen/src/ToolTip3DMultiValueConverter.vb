Imports C1.WPF.C1Chart
Imports System.Windows
Imports System.Windows.Data
Imports System.Windows.Controls
Imports System.Globalization


''' <summary>
''' A ToolTip that follows directly from this sample: http://www.grapecity.com/developer/support/forums/thread/24310.aspx
''' </summary>
Public Class ToolTip3DMultiValueConverter
    Implements IMultiValueConverter

    ''' <summary>
    ''' values(0) must be a C1Chart, because its Data is read. values(1) is the point index.
    ''' </summary>
    Public Function Convert(values() As Object, targetType As Type, parameter As Object, culture As CultureInfo) As Object Implements System.Windows.Data.IMultiValueConverter.Convert
        Dim chart As C1Chart = TryCast(values(0), C1Chart)
        Dim key As String = values(1).ToString()
        ' A non-numeric index gives an empty tooltip.
        If Not (IsNumeric(key)) Then Return ""

        ' An index past the end yields Nothing. CInt rounds fractional text to even, so "2.5"
        ' becomes 2 and "3.5" becomes 4.
        Return CStr(chart.Data.ItemNames.Cast(Of Object)().ElementAtOrDefault(CInt(key)))
    End Function

    Public Function ConvertBack(value As Object, targetTypes() As Type, parameter As Object, culture As CultureInfo) As Object() Implements System.Windows.Data.IMultiValueConverter.ConvertBack
        Throw New NotImplementedException("ConvertBack not implemented for ToolTip3DMultiValueConverter.")
    End Function
End Class
