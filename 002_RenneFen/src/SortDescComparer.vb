''' <summary>
''' A utility class that sorts the objects in descending order
''' </summary>
Friend Class SortDescComparer(Of T As IComparable(Of T))
    Implements IComparer(Of T)

    Public Function Compare(x As T, y As T) As Integer Implements System.Collections.Generic.IComparer(Of T).Compare
        ' Negating CompareTo reverses the natural order. CompareTo is called on x, so x must not
        ' be Nothing.
        Return -1 * x.CompareTo(y)
    End Function
End Class
