Imports System.Windows.Controls

Partial Public Class ExpenseView

    ''' <summary>
    ''' The given view model becomes the DataContext, the source for this view's bindings.
    ''' </summary>
    Public Sub New(vm As ExpenseViewModel)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.DataContext = vm
    End Sub

End Class
