Imports System.Windows.Input

''' <summary>
''' Shows the wait cursor while it lives; Dispose puts the earlier cursor back.
''' </summary>
Public Class WpfHourGlass
    Implements IDisposable

    Private ReadOnly _PreviousCursor As Cursor

    Public Sub New()
        Me._PreviousCursor = Mouse.OverrideCursor
        Mouse.OverrideCursor = Cursors.Wait
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Mouse.OverrideCursor = Me._PreviousCursor
    End Sub
End Class
