Imports System.Windows
Imports System.Windows.Documents
Imports System.Windows.Controls
Imports C1.WPF

''' <summary>
''' the Window that will host our DocViewer control
''' </summary>
Public Partial Class WinDocViewer
    Inherits System.Windows.Window

    Public Sub New()
        Me.InitializeComponent()

    End Sub

End Class


Public Class MyDocViewer
    Inherits DocumentViewer

    Private _PrintDialogObject As System.Windows.Controls.PrintDialog
    Public Property PrintDialogObject() As System.Windows.Controls.PrintDialog
        Get
            Return _PrintDialogObject
        End Get
        Set(ByVal value As System.Windows.Controls.PrintDialog)
            _PrintDialogObject = value
        End Set
    End Property

    '''<summary> Overriding the OnPrint event to perform MY custom printing </summary>
    Protected Overrides Sub OnPrintCommand()
        Dim m_Wait As WpfHourGlass = Nothing
        Try
            ' The viewer must be hosted in a WinDocViewer, because that window's Title is used as
            ' the print job description.
            Dim dad As WinDocViewer = CType(Window.GetWindow(Me), WinDocViewer)

            m_Wait = New WpfHourGlass()
            ' We want to PRINT WITHOUT SHOWING PAGE SETUP (obviously, we need to add our own page setup, in our DLL)
            Me._PrintDialogObject.PrintDocument(Me.Document.DocumentPaginator, dad.Title)

            MsgBox("Gráficos impressos com sucesso!")
        Catch ex As Exception
            MsgBox("Erro na impressão: " & ex.Message)
        Finally
            If m_Wait IsNot Nothing Then m_Wait.Dispose()
        End Try
    End Sub
End Class
