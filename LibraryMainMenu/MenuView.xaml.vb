' Code-behind that sets the injected menu view model as DataContext.
Imports System.Windows.Controls
Public Class MenuView

    Public Sub New(ByVal vm As MenuViewModel)
        InitializeComponent()
        Me.DataContext = vm
    End Sub

End Class
