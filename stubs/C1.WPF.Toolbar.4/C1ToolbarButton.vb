' Stand-in for the ComponentOne WPF toolbar button (C1.WPF.Toolbar.4): a plain WPF Button whose
' LabelTitle is its caption.
Imports System.Windows.Controls

Namespace C1.WPF.Toolbar

    Public Class C1ToolbarButton
        Inherits Button

        Public Property LabelTitle As Object
            Get
                Return Content
            End Get
            Set(ByVal value As Object)
                Content = value
            End Set
        End Property
    End Class

End Namespace
