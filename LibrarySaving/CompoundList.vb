''' <summary>
''' The compounding terms offered to the user.
''' </summary>
Public NotInheritable Class CompoundList

    ''' <summary>
    ''' The order is the index that SavingViewModel.SavingBalance reads from TermSelected.
    ''' </summary>
    Public Function GetListofCompondInterest() As List(Of String)
        Return New List(Of String) From {"Annually", "Monthly", "Quartely", "Semi-annually"}
    End Function

End Class
