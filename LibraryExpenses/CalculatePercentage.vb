Imports System.Globalization

''' <summary>
''' Class that calculates the percentage
''' </summary>
''' <remarks>Key is that all categories need to be present as additive percent matrix</remarks>
Public NotInheritable Class CalculatePercentage

    ''' <summary>
    ''' Method that calculates the pct for a category
    ''' </summary>
    ''' <param name="listOfExpense">Observable Collection of Expenses</param>
    ''' <returns>Updated value of each category percentage (if any</returns>
    Public Function Percentage(ByVal listOfExpense As ObjectModel.ObservableCollection(Of Expense)) As String

        Dim itemPerCategoryPercent As Double = 0
        Dim total As Double = 0
        Dim i As Integer
        ' With zero or one expense the result is 100% by definition, formatted as "100.00 %".
        If listOfExpense.Count.Equals(0) Or listOfExpense.Count.Equals(1) Then
            itemPerCategoryPercent = 1
            Return ((itemPerCategoryPercent).ToString("P", CultureInfo.InvariantCulture))
        Else

            If listOfExpense.Count >= 2 Then
                i = 0
                While i < listOfExpense.Count
                    total += listOfExpense(i).Price
                    i += 1
                End While
                i = 0
                ' Each expense keeps its own share in Percentage; the last expense's share is
                ' returned. For prices 30 and 70 these are "30.00 %" and "70.00 %", and the result
                ' is "70.00 %".
                Do
                    ' If all prices are zero, total is 0 and 0/0 gives NaN.
                    itemPerCategoryPercent = ((listOfExpense(i).Price / total))
                    listOfExpense(i).Percentage = itemPerCategoryPercent.ToString("P", CultureInfo.InvariantCulture)
                    i += 1
                Loop While i < listOfExpense.Count
            End If

        End If

        Return (itemPerCategoryPercent.ToString("P", CultureInfo.InvariantCulture))
    End Function

End Class
