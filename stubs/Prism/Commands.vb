' Stand-in for Prism 4's commands (Microsoft.Practices.Prism.Commands), which no registry serves here.
' Only the members that the program calls are written.

Namespace Commands

    ''' <summary>
    ''' An ICommand that runs a delegate, enabled while its can-execute delegate says so.
    ''' </summary>
    Public Class DelegateCommand(Of T)
        Implements ICommand

        Private ReadOnly executeMethod As Action(Of T)
        Private ReadOnly canExecuteMethod As Func(Of T, Boolean)

        Public Sub New(ByVal executeMethod As Action(Of T), ByVal canExecuteMethod As Func(Of T, Boolean))
            If executeMethod Is Nothing Then Throw New ArgumentNullException("executeMethod")
            Me.executeMethod = executeMethod
            Me.canExecuteMethod = canExecuteMethod
        End Sub

        Public Event CanExecuteChanged As EventHandler Implements ICommand.CanExecuteChanged

        ''' <summary>Tells bound controls to ask CanExecute again.</summary>
        Public Sub RaiseCanExecuteChanged()
            RaiseEvent CanExecuteChanged(Me, EventArgs.Empty)
        End Sub

        Public Function CanExecute(ByVal parameter As Object) As Boolean Implements ICommand.CanExecute
            Return canExecuteMethod Is Nothing OrElse canExecuteMethod(CType(parameter, T))
        End Function

        Public Sub Execute(ByVal parameter As Object) Implements ICommand.Execute
            executeMethod(CType(parameter, T))
        End Sub

    End Class

    ''' <summary>
    ''' A command without a parameter, always enabled.
    ''' </summary>
    Public Class DelegateCommand
        Inherits DelegateCommand(Of Object)

        Public Sub New(ByVal executeMethod As Action)
            MyBase.New(Sub(o) executeMethod(), Nothing)
        End Sub

    End Class

End Namespace
