''' <summary>
''' The savings inputs and, for one row of the per-year table, its year and future value.
''' </summary>
Public Class Saving
    Public Property SavingPrincipal As Double
    Public Property SavingInterest As Double
    Public Property SavingYear As Integer
    Public Property SavingFutureValue As Double
    Public Property SavingTermName As String
End Class
