''' <summary>
''' One ABC band of a chart: its name (A, B or C) and the first and last item index it covers.
''' </summary>
Friend Class ABCInterval
    Private ReadOnly _Name As String
    Private ReadOnly _InitialIndex As Integer
    Private ReadOnly _FinalIndex As Integer

    Public Sub New(ByVal Name As String, ByVal InitialIndex As Integer, ByVal FinalIndex As Integer)
        Me._Name = Name
        Me._InitialIndex = InitialIndex
        Me._FinalIndex = FinalIndex
    End Sub

    Public ReadOnly Property InitialIndex() As Integer
        Get
            Return Me._InitialIndex
        End Get
    End Property

    Public ReadOnly Property FinalIndex() As Integer
        Get
            Return Me._FinalIndex
        End Get
    End Property
End Class
