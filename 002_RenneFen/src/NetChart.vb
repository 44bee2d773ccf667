Imports C1.WPF.C1Chart
Imports System.Data.OleDb

Public Class NETChart
    Implements INetChart

    Private _Title As String
    Private _SQLQueries As String()
    Private _Data As New List(Of DataTable)
    Private _ItemNames As String() = Nothing
    Private _DataSeriesValues As New List(Of Double())
    Private _SQLNameField As String
    Private ds As DataSet

    Public Sub New()

    End Sub

    Public Sub New(ByVal Title As String, ByVal SQLQueries As String(), ByVal SQLNameField As String)
        Me._Title = Title
        Me._SQLQueries = SQLQueries
        Me._SQLNameField = SQLNameField
    End Sub

    ''' <summary>
    ''' Readonly property with all the Strings used for each Series
    ''' </summary>
    Friend ReadOnly Property ItemNames() As String()
        Get
            Return Me._ItemNames
        End Get
    End Property

    ''' <summary>
    ''' Readonly property for the number of DataSeries that we have analyzed (original SQLQueries array)
    ''' </summary>
    Friend ReadOnly Property DataSeriesValues() As List(Of Double())
        Get
            Return Me._DataSeriesValues
        End Get
    End Property

    ''' <summary>
    ''' Implementation of INetChart.Title
    ''' </summary>
    Public Property Title() As String Implements INetChart.Title
        Get
            Return Me._Title
        End Get
        Set(ByVal value As String)
            Me._Title = value
        End Set
    End Property

    ''' <summary>
    ''' Implementation of INetChart.SQLQueries
    ''' </summary>
    Public Property SQLQueries() As String() Implements INetChart.SQLQueries
        Get
            Return Me._SQLQueries
        End Get
        Set(ByVal value As String())
            Me._SQLQueries = value
        End Set
    End Property

    Public Property SQLNameField() As String Implements INetChart.SQLNameField
        Get
            Return Me._SQLNameField
        End Get
        Set(ByVal value As String)
            Me._SQLNameField = value
        End Set
    End Property

    ''' <summary>
    ''' Loads the Data (we expect to have two columns here)
    ''' </summary>
    Friend Sub LoadData(ByVal ConnectionString As String)
        ' The connection is not opened here. Fill opens and closes it for each query when it is
        ' closed.
        Using conn As New OleDbConnection(ConnectionString)

            For i As Integer = 0 To Me.SQLQueries.Length - 1
                ' 0) Declare the variables that will read my data from SQL
                Using dta As New OleDbDataAdapter(Me.SQLQueries(i), conn)
                    ' A fresh DataSet per query guarantees that Tables(0) is the table of this query.
                    Me.ds = New DataSet()

                    ' 1) Fill the DataSet with the table created by sqlQueries(i)
                    dta.Fill(ds, "DataSerie" + i.ToString())
                End Using

                ' 2) Add this Table to my Collection
                Me._Data.Add(ds.Tables(0))

            Next
        End Using

        Dim dt As DataTable
        Dim dc As DataColumn
        Dim dataColumnName As String
        Dim values As Double()
        Dim HasTitulos As Boolean = False
        ' Each call appends to _Data and _DataSeriesValues and clears neither.
        For Each dt In _Data
            dataColumnName = Nothing

            ' Identify the first column which is not "Titulo" (so I may retrieve the values of this column to use as Data)
            For Each dc In dt.Columns
                If dc.ColumnName <> _SQLNameField Then
                    dataColumnName = dc.ColumnName
                    Exit For
                End If
            Next

            ' An empty result gives a zero-length array, which is still added as a series.
            ReDim values(dt.Rows.Count - 1)
            ' Item names come only from the first table. Later series are expected to have the
            ' same rows in the same order.
            If HasTitulos = False Then ReDim Preserve Me._ItemNames(dt.Rows.Count - 1)

            For i As Integer = 0 To values.Length - 1
                ' A NULL value makes CDbl throw InvalidCastException, and the same happens with
                ' CStr on a NULL name.
                values(i) = CDbl(dt.Rows(i).Item(dataColumnName))
                If HasTitulos = False Then Me._ItemNames(i) = CStr(dt.Rows(i).Item(Me._SQLNameField))
            Next
            HasTitulos = True

            Me._DataSeriesValues.Add(values)
        Next

    End Sub

End Class
