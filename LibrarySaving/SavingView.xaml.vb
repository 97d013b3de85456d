Public Class SavingView

    Public Sub New(vm As SavingViewModel)
        InitializeComponent()
        ' The bindings in the XAML resolve against the view model passed in here.
        DataContext = vm
        ' Add any initialization after the InitializeComponent() call.

    End Sub
End Class
