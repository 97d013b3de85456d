''' <summary>
''' Compound interest: principal × (1 + interest / 100 / n) ^ (n × years), with n compounding
''' periods a year.
''' </summary>
Public NotInheritable Class CompoundSaving

    ''' <summary>
    ''' With one period a year, the whole rate is applied once per year: 1000 at 5 for 2 years gives
    ''' 1000 × 1.05² = 1102.5.
    ''' </summary>
    Public Function GetAnnualTotalSaving(ByVal principal As Double, ByVal interest As Double, ByVal years As Integer) As Double
        Return Compound(principal, interest, 1, years)
    End Function

    Public Function GetMonthlyTotalSaving(ByVal principal As Double, ByVal interest As Double, ByVal years As Integer) As Double
        Return Compound(principal, interest, 12, years)
    End Function

    Public Function GetQuartelyTotalSaving(ByVal principal As Double, ByVal interest As Double, ByVal years As Integer) As Double
        Return Compound(principal, interest, 4, years)
    End Function

    Public Function GetSemiAnnuallyTotalSaving(ByVal principal As Double, ByVal interest As Double, ByVal years As Integer) As Double
        Return Compound(principal, interest, 2, years)
    End Function

    Private Function Compound(ByVal principal As Double, ByVal interest As Double, ByVal periodsPerYear As Integer, ByVal years As Integer) As Double
        ' Interest is a percentage, divided by 100 and split across the periods. For example, 1000
        ' at 12 compounded monthly for 1 year gives 1000 × 1.01¹² ≈ 1126.83. With zero years, the
        ' principal is returned unchanged.
        Return principal * Math.Pow(1 + interest / 100 / periodsPerYear, periodsPerYear * years)
    End Function

End Class
