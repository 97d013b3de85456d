''' <summary>
''' xUnit facts check the expense side's arithmetic and outputs: totals, the remaining balance, the
''' percentage string, the presenter's running total, the category list, the pie chart's shared
''' collection and the budget.xml export. Most facts feed in collections built by the Expenses
''' helper, which names categories by position. The export fact writes budget.xml to the current
''' directory and reads it back with LINQ to XML. It therefore needs a writable working directory,
''' and its second export must fully replace the first.
''' </summary>
Public Class ExpenseTests

    Private Shared Function Expenses(ParamArray prices As Double()) As ObservableCollection(Of Expense)
        ' Select's index overload names each expense "Category 0", "Category 1" and so on in price
        ' order, and the export fact expects those names back in the Category elements.
        Return New ObservableCollection(Of Expense)(prices.Select(Function(p, i) New Expense With {.Category = "Category " & i, .Price = p}))
    End Function

    <Fact>
    Public Sub TotalAddsThePrice()
        Assert.Equal(125.5, New CalculateTotalExp().TotalExpense(100, 25.5))
    End Sub

    <Fact>
    Public Sub BalanceIsIncomeLessExpensesAndNegativeWhenOverspent()
        Dim balance As New Balance()
        Assert.Equal(265.5, balance.RemaingBalance(1500, 1234.5))
        ' 1000 − 1234.5 = −234.5, so an overspend gives a negative balance, not zero and not an
        ' error.
        Assert.Equal(-234.5, balance.RemaingBalance(1000, 1234.5))
    End Sub

    <Fact>
    Public Sub PercentageIsWholeForNoneOrOneAndTheLastShareForSeveral()
        Dim percentage As New CalculatePercentage()
        Assert.Equal("100.00 %", percentage.Percentage(Expenses()))
        Assert.Equal("100.00 %", percentage.Percentage(Expenses(45)))
        ' Prices 30 and 70 total 100, and only the last share, 70/100, comes back, formatted with
        ' the invariant culture as "70.00 %".
        Assert.Equal("70.00 %", percentage.Percentage(Expenses(30, 70)))
    End Sub

    <Fact>
    Public Sub PresenterTotalsTheAddedExpenses()
        Dim presenter As New ApplicationPresenter()
        Assert.Equal(0.0, presenter.GetTotal())
        presenter.AddExpense(New Expense With {.Price = 30})
        presenter.AddExpense(New Expense With {.Price = 12.25})
        Assert.Equal(42.25, presenter.GetTotal())
    End Sub

    <Fact>
    Public Sub CategoriesAreTheSortedThirtyThree()
        Dim categories = New ListOfCategoryExpense().ExpenseCategory()
        Assert.Equal(33, categories.Count)
        Assert.Equal("Auto Insurance", categories(0))
        Assert.Equal(categories.OrderBy(Function(c) c, StringComparer.CurrentCulture), categories)
    End Sub

    <Fact>
    Public Sub PieChartAddsAndRemovesInOneCollection()
        Dim chart As New PieChart()
        Dim values = chart.PieChartExpenseKeyValuePair("Rent", 800)
        ' Assert.Same requires every call to return the one collection, so a chart binding keeps
        ' seeing later additions.
        Assert.Same(values, chart.PieChartExpenseKeyValuePair("Fuel", 60))

        Assert.Same(values, chart.RemovePieValue(0))
        ' Removing index 0 drops Rent from that same collection, which leaves only Fuel at 60,
        ' stored as a Single.
        Assert.Equal({New KeyValuePair(Of String, Single)("Fuel", 60)}, values)
    End Sub

    <Fact>
    Public Sub ExportWritesEachExpenseWithItsId()
        Dim export As New CreateXML()
        export.ReportXML(Expenses(40, 60))

        Dim budgets = XDocument.Load("budget.xml").Root.Elements("Budget").ToList()
        Assert.Equal({"1", "2"}, budgets.Select(Function(b) b.Attribute("ID").Value))
        Assert.Equal({"Category 0", "Category 1"}, budgets.Select(Function(b) b.Element("Category").Value))
        ' Prices that start as the Doubles 40 and 60 read back as "40" and "60", with no decimals
        ' added.
        Assert.Equal({"40", "60"}, budgets.Select(Function(b) b.Element("Price").Value))

        export.ReportXML(Expenses())
        Dim root = XDocument.Load("budget.xml").Root
        Assert.Equal("BudgetList", root.Name.LocalName)
        ' The empty export still writes a BudgetList root with no children, so nothing from the
        ' first export remains.
        Assert.Empty(root.Elements())
    End Sub

End Class
