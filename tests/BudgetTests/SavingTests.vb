''' <summary>
''' Exercises the saving view model's compound-interest calculation through its command. A helper
''' fixes 5% interest over 3 years, runs CalculateCommand and returns the model so each test can
''' read the yearly rows, totals, term name and chart points. Other tests check that recalculating
''' replaces earlier results and that the command's enablement follows the principal.
''' </summary>
Public Class SavingTests

    Private Shared Function Calculated(ByVal principal As Double, ByVal term As Integer) As SavingViewModel
        ' Interest is given as a percentage, so with a principal of 1000 compounded annually, year
        ' one is 1000 × 1.05 = 1050.
        Dim vm As New SavingViewModel With {.Principal = principal, .Interest = 5, .Period = 3, .TermSelected = term}
        vm.CalculateCommand.Execute(Nothing)
        Return vm
    End Function

    <Fact>
    Public Sub CalculateFillsYearsTotalsAndChart()
        Dim vm = Calculated(1000, 0)

        Assert.Equal({1, 2, 3}, vm.ListOfSaving.Select(Function(s) s.SavingYear))
        ' The third year is 1157.625 unrounded, so the expected 1157.63 shows that values are
        ' rounded to two decimals.
        Assert.Equal({1050.0, 1102.5, 1157.63}, vm.ListOfSaving.Select(Function(s) s.SavingFutureValue))
        Assert.Equal(1157.63, vm.TotalBalance)
        Assert.Equal(1157.63, vm.FutureValue)
        Assert.Equal("Annually", vm.TermName)
        Assert.Equal({New KeyValuePair(Of Integer, Double)(1, 1050.0), New KeyValuePair(Of Integer, Double)(2, 1102.5), New KeyValuePair(Of Integer, Double)(3, 1157.63)}, vm.LineValue)
    End Sub

    <Fact>
    Public Sub SecondCalculationReplacesRows()
        Dim vm = Calculated(1000, 0)
        vm.Principal = 2000
        vm.CalculateCommand.Execute(Nothing)

        ' Exactly three rows of 2000 × 1.05^n mean the first run's rows were cleared, not appended
        ' to.
        Assert.Equal({2100.0, 2205.0, 2315.25}, vm.ListOfSaving.Select(Function(s) s.SavingFutureValue))
        Assert.Equal({New KeyValuePair(Of Integer, Double)(1, 2100.0), New KeyValuePair(Of Integer, Double)(2, 2205.0), New KeyValuePair(Of Integer, Double)(3, 2315.25)}, vm.LineValue)
    End Sub

    ''' <summary>
    ''' The term index picks the compounding frequency; monthly, for example, gives 1000 × (1 +
    ''' 0.05/12)^36 ≈ 1161.47, and quarterly gives 1000 × 1.0125^12 ≈ 1160.75.
    ''' </summary>
    <Theory>
    <InlineData(0, "Annually", 1157.63)>
    <InlineData(1, "Monthly", 1161.47)>
    <InlineData(2, "Quartely", 1160.75)>
    <InlineData(3, "Semi-annually", 1159.69)>
    Public Sub EachTermCompoundsAsOften(ByVal term As Integer, ByVal name As String, ByVal balance As Double)
        Dim vm = Calculated(1000, term)

        Assert.Equal(name, vm.TermName)
        Assert.Equal(balance, vm.TotalBalance)
        Assert.Equal(name, vm.CompoundTerm(term))
    End Sub

    <Fact>
    Public Sub CalculateIsDisabledUnderFive()
        Dim vm As New SavingViewModel With {.Interest = 5, .Period = 3, .Principal = 4.99}
        Dim raised As Boolean = False
        AddHandler vm.CalculateCommand.CanExecuteChanged, Sub(s, e) raised = True

        Assert.False(vm.CalculateCommand.CanExecute(Nothing))
        ' 4.99 is refused while 5 is accepted, so the threshold is inclusive, and changing
        ' Principal must raise CanExecuteChanged.
        vm.Principal = 5
        Assert.True(raised)
        Assert.True(vm.CalculateCommand.CanExecute(Nothing))
    End Sub

End Class
