''' <summary>
''' Interface для коллекции элементов диаграммы
''' </summary>
Public Interface INetChartCollection

    ''' <summary>
    ''' Caption for the whole collection, separate from each item's own Title.
    ''' </summary>
    Property Caption As String
    ''' <summary>
    ''' Connection string for the database the charts are built from.
    ''' </summary>
    Property ConString As String

    ''' <summary>
    ''' Добавляет элемент
    ''' </summary>
    Sub AddItem(item As NETChart)

    ''' <summary>
    ''' Устанавливает тип для каждой серии
    ''' </summary>
    ''' <param name="arg">Массив типов серий</param>
    Sub SetChartTypes(ByRef arg() As ChartTypeEnum)

    ''' <summary>
    ''' Выводит графики
    ''' </summary>
    Sub Show()
End Interface
