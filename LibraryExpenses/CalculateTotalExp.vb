''' <summary>
''' Class that calculates the Total Expense
''' </summary>
''' <remarks>Total is dynamically updated</remarks>
Public NotInheritable Class CalculateTotalExp

    Public Function TotalExpense(initialTotal As Double, price As Double) As Double


        ' A Double is never Nothing and always numeric, so this always adds. For example, 100 +
        ' 25.5 = 125.5.
        If Not IsNothing(initialTotal) And IsNumeric(initialTotal) _
            OrElse Not IsNothing(price) And IsNothing(price) Then

            Return initialTotal + price

        Else
            Return Nothing
        End If

    End Function

End Class
