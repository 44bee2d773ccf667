''' <summary>
''' Interface для элемента диаграммы
''' </summary>
Public Interface INetChart
    Property Title() As String
    ''' <summary>
    ''' Array of query texts; the interface fixes no count or order.
    ''' </summary>
    Property SQLQueries() As String()
    Property SQLNameField As String
End Interface
