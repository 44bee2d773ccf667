Imports Microsoft.Data.Sqlite

Public Class LoadDataTests
    Implements IDisposable

    ''' <summary>
    ''' A new file name for each test instance keeps tests from sharing one database; Dispose
    ''' deletes the file.
    ''' </summary>
    Private ReadOnly _File As String = IO.Path.Combine(IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".db")

    Public Sub New()
        Using conn As New SqliteConnection("Data Source=" & _File)
            conn.Open()
            Using cmd As SqliteCommand = conn.CreateCommand()
                cmd.CommandText = "CREATE TABLE Vendas (Produto TEXT, Qtd REAL, Valor REAL)"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "INSERT INTO Vendas VALUES ($p, $q, $v)"
                cmd.Parameters.Add("$p", SqliteType.Text)
                cmd.Parameters.Add("$q", SqliteType.Real)
                cmd.Parameters.Add("$v", SqliteType.Real)
                ' The three rows sort differently by Produto and by Valor (Arroz, Feijao, Milho
                ' against Milho, Feijao, Arroz), so the tests can check that each query's ORDER BY
                ' is kept.
                For Each row In {({"Arroz", 3.0, 10.5}), ({"Feijao", 5.0, 7.25}), ({"Milho", 1.0, 2.0})}
                    cmd.Parameters("$p").Value = row(0)
                    cmd.Parameters("$q").Value = row(1)
                    cmd.Parameters("$v").Value = row(2)
                    cmd.ExecuteNonQuery()
                Next
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Pooled connections can keep the file open, so the pools are cleared before File.Delete.
        SqliteConnection.ClearAllPools()
        IO.File.Delete(_File)
    End Sub

    Private Function Load(ByVal nameField As String, ParamArray queries As String()) As NETChart
        Dim chart As New NETChart("Vendas", queries, nameField)
        ' The OleDbConnection shown drops the Provider key and opens the Data Source file with
        ' SQLite.
        chart.LoadData("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _File)
        Return chart
    End Function

    <Fact>
    Public Sub LoadsItemNamesAndOneSeriesPerQuery()
        ' Two queries must give two series in query order, both over the same item names.
        Dim chart = Load("Produto",
                         "SELECT Produto, Qtd FROM Vendas ORDER BY Produto",
                         "SELECT Produto, Valor FROM Vendas ORDER BY Produto")

        Assert.Equal({"Arroz", "Feijao", "Milho"}, chart.ItemNames)
        Assert.Equal(2, chart.DataSeriesValues.Count)
        Assert.Equal({3.0, 5.0, 1.0}, chart.DataSeriesValues(0))
        Assert.Equal({10.5, 7.25, 2.0}, chart.DataSeriesValues(1))
    End Sub

    <Fact>
    Public Sub ValueColumnIsTheFirstNotNamedAsTheNameField()
        ' Valor is the first column and is not the name field, so it supplies the values and Qtd
        ' is not used; ordering by Valor gives 2.0, 7.25, 10.5.
        Dim chart = Load("Produto", "SELECT Valor, Produto, Qtd FROM Vendas ORDER BY Valor")

        Assert.Equal({"Milho", "Feijao", "Arroz"}, chart.ItemNames)
        Assert.Equal({2.0, 7.25, 10.5}, chart.DataSeriesValues(0))
    End Sub

    <Fact>
    Public Sub EmptyResultGivesEmptySeries()
        ' No row has Qtd above 100, so the query returns its columns but no rows, and one empty
        ' series is still expected.
        Dim chart = Load("Produto", "SELECT Produto, Qtd FROM Vendas WHERE Qtd > 100")

        Assert.Empty(chart.ItemNames)
        Assert.Single(chart.DataSeriesValues)
        Assert.Empty(chart.DataSeriesValues(0))
    End Sub
End Class
