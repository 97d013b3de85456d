''' <summary>
''' Class that calculate remaining balance
''' </summary>
''' <remarks>Remaing balance updates in real time</remarks>
Public NotInheritable Class Balance

    Public Function RemaingBalance(montlyAmount As Double, TotalExpense As Double) As Double

        ' A Double is never Nothing and always numeric, so this always returns the difference. For
        ' example, 1500 - 1234.5 = 265.5, and the result is negative when overspent.
        If Not IsNothing(montlyAmount) And IsNumeric(montlyAmount) _
            OrElse Not IsNothing(TotalExpense) And IsNothing(TotalExpense) Then
            Return montlyAmount - TotalExpense
        Else
            Return Nothing
        End If

    End Function

End Class
