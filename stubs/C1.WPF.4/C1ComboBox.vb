' Stand-in for the ComponentOne WPF combo box (C1.WPF.4): a plain WPF ComboBox that raises
' SelectedIndexChanged with the old and new index. Only the members RenneFen uses are here.
Imports System.Windows.Controls

Namespace C1.WPF

    Public Class PropertyChangedEventArgs(Of T)
        Inherits EventArgs

        Public Sub New(ByVal oldValue As T, ByVal newValue As T)
            Me.OldValue = oldValue
            Me.NewValue = newValue
        End Sub

        Public ReadOnly Property OldValue As T
        Public ReadOnly Property NewValue As T
    End Class

    Public Class C1ComboBox
        Inherits ComboBox

        Private _LastIndex As Integer = -1

        Public Event SelectedIndexChanged As EventHandler(Of PropertyChangedEventArgs(Of Integer))

        Protected Overrides Sub OnSelectionChanged(ByVal e As SelectionChangedEventArgs)
            MyBase.OnSelectionChanged(e)
            If SelectedIndex = _LastIndex Then Return
            Dim args As New PropertyChangedEventArgs(Of Integer)(_LastIndex, SelectedIndex)
            _LastIndex = SelectedIndex
            RaiseEvent SelectedIndexChanged(Me, args)
        End Sub
    End Class

    Public Class C1ComboBoxItem
        Inherits ComboBoxItem
    End Class

End Namespace
