Imports C1.WPF.C1Chart

Public Class ChartTypeTests

    <Fact>
    Public Sub EveryChartTypeHasOneNameThatTranslatesBackToItsNumber()
        ' Enum.GetValues returns the members sorted by value, and the loop below pairs names(i)
        ' with types(i), so GetChartTypeNames must keep that order.
        Dim types = CType([Enum].GetValues(GetType(ChartTypeEnum)), ChartTypeEnum())
        Dim charts As New NetChartCollection()
        charts.SetChartTypes(types)

        Dim names = charts.GetChartTypeNames()

        ' The distinct count equals the type count only if no two types share one name.
        Assert.Equal(types.Length, names.Distinct().Count())
        For i As Integer = 0 To types.Length - 1
            ' Comparing as Integer checks the numbers, whatever enum type TranslateChartType
            ' returns.
            Assert.Equal(CInt(types(i)), CInt(NetChartCollection.TranslateChartType(names(i))))
        Next
    End Sub

    <Fact>
    Public Sub UnknownNameThrows()
        ' A name with no entry must raise KeyNotFoundException rather than fall back to some
        ' default type.
        Assert.Throws(Of KeyNotFoundException)(Function() NetChartCollection.TranslateChartType("Barra"))
    End Sub

    <Fact>
    Public Sub PaletteListHasEveryNameInNumberOrder()
        ' The expected list is every value sorted ascending and mapped back to its name.
        Dim expected = [Enum].GetValues(GetType(ColorGeneration)).Cast(Of Integer)().OrderBy(Function(n) n) _
            .Select(Function(n) [Enum].GetName(GetType(ColorGeneration), n)).ToArray()

        Assert.Equal(expected, Utils.GetEnumValues(GetType(ColorGeneration)).Cast(Of String)())
    End Sub
End Class
