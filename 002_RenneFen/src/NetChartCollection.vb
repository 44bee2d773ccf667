' Holds a list of NETChart objects together with a caption, connection string and chosen chart
' types, and shows them in a MainWindow. A shared constructor reads an embedded text resource of
' name=number lines once into two dictionaries, mapping localized names to chart types and back.
' Show loads every chart's data on its first call, then creates the window and listens to its
' chart type combo. Later calls only make the same window visible again. ChartTypes must be set
' before GetChartTypeNames is used.
Imports C1.WPF.C1Chart
Imports System.IO
Imports EnumsMng
Imports System.Windows

Public Class NetChartCollection
    Inherits List(Of NETChart)
    Implements INetChartCollection


#Region "Concrete Implementation"
    Private _DisplayABC As Boolean
    Private _Caption As String
    Private _ConString As String

    Private _ChartTypes As ChartTypeEnum()
    Private Shared _ChartTypeValues As New Dictionary(Of String, ChartType)
    Private Shared _ChartTypeNames As New Dictionary(Of ChartType, String)

    Shared Sub New()
        ' Load the values for the ChartTypes
        Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()

        Dim stream As System.IO.Stream = asm.GetManifestResourceStream("RenneFen.ChartTypesPT.txt")
        Dim sr As New System.IO.StreamReader(stream)
        Dim content As String = ""
        While Not sr.EndOfStream
            ' Lines are joined with '|' and the trailing one trimmed, so Split yields one record
            ' per line; each line must hold a name, '=', and a number, or tmp(1) is out of range.
            content = content & sr.ReadLine & "|"
        End While
        content = content.TrimEnd("|"c)
        sr.Close()
        stream.Close()
        sr.Dispose()
        stream.Dispose()

        Dim records() As String = content.Split("|"c)
        Dim tmp() As String
        For i As Integer = 0 To records.Length - 1
            tmp = records(i).Split("="c)

            ' Dictionary.Add throws on a repeated key, so every name and every number must appear
            ' only once in the resource; the number text is converted to ChartType for both maps.
            _ChartTypeValues.Add(tmp(0), CInt(tmp(1)))
            _ChartTypeNames.Add(tmp(1), tmp(0))
        Next

    End Sub

    Public Sub New()

    End Sub

    Public Sub AddItem(ByVal item As NETChart) Implements INetChartCollection.AddItem
        Me.Add(item)
    End Sub

    Public Property DisplayABC() As Boolean
        Get
            Return _DisplayABC
        End Get
        Set(ByVal value As Boolean)
            _DisplayABC = value
        End Set
    End Property

    Public Property Caption() As String Implements INetChartCollection.Caption
        Get
            Return _Caption
        End Get
        Set(ByVal value As String)
            _Caption = value
        End Set
    End Property

    Public Property ConString() As String Implements INetChartCollection.ConString
        Get
            Return _ConString
        End Get
        Set(ByVal value As String)
            _ConString = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the Names of the specified chart types we have defined in "NetChartCollection.ChartTypes"
    ''' </summary>
    Friend Function GetChartTypeNames() As String()
        ' Needs ChartTypes or SetChartTypes to have been called first, and each chosen type must
        ' exist in the resource or Item throws.
        Dim types(Me._ChartTypes.Length - 1) As String
        For i As Integer = 0 To Me._ChartTypes.Length - 1
            types(i) = _ChartTypeNames.Item(Me._ChartTypes(i))
        Next
        Return types
    End Function

    ''' <summary> 
    ''' Method declared shared to translate from the Localized Name to the Chart Type itself 
    ''' </summary>
    Public Shared Function TranslateChartType(ByVal LocalizedName As String) As ChartType
        ' Throws KeyNotFoundException when the name is not one of the resource names.
        Return _ChartTypeValues.Item(LocalizedName)
    End Function

    ''' <summary>
    ''' An array with the ChartTypes that I will show in my Chart Visualizer, as defined by the user
    ''' </summary>
    Friend Property ChartTypes() As ChartTypeEnum()
        Get
            Return Me._ChartTypes
        End Get
        Set(ByVal value As ChartTypeEnum())
            Me._ChartTypes = value
        End Set
    End Property

    Public Sub SetChartTypes(ByRef arg() As ChartTypeEnum) Implements INetChartCollection.SetChartTypes
        ' Keeps the caller's array reference, so later edits to that array show up in
        ' GetChartTypeNames.
        Me._ChartTypes = arg
    End Sub

    Private _Window As MainWindow
    Private _SelectedChartType As ChartTypeEnum
    Public Sub Show() Implements INetChartCollection.Show
        ' Data loading and window creation run only once; a second Show does not reload data from
        ' the database.
        If IsNothing(Me._Window) Then
            ' Load data for each chart
            For Each nc As NETChart In Me
                ' Each chart opens its own connection with ConString, so ConString must be set
                ' before Show.
                nc.LoadData(Me.ConString)
            Next


            Me._Window = New MainWindow(Me)
            AddHandler Me._Window.cbChartType.SelectedIndexChanged, AddressOf Me.ChartTypeSelectionChanged
            Me._Window.Show()
        Else
            Me._Window.Visibility = Visibility.Visible
        End If


    End Sub

    Private Sub ChartTypeSelectionChanged(ByVal sender As Object, ByVal e As C1.WPF.PropertyChangedEventArgs(Of Integer))
        ' The combo's new index is taken as the chart type and only stored here.
        Me._SelectedChartType = e.NewValue
    End Sub

#End Region

End Class
