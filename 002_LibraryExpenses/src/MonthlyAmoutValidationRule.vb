Imports System.Windows.Controls

Public Class MonthlyAmoutValidationRule
    Inherits System.Windows.Controls.ValidationRule
    Public Overrides Function Validate(ByVal value As Object, ByVal cultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult
        ' CDbl throws on non-numeric text and turns Nothing into 0; zero passes.
        Dim Value_Amount As Double = CDbl(value)
        If Value_Amount < 0 Then
            Return New ValidationResult(False, " Your monthly amount cannot be a negative amount.")
        Else
            Return New ValidationResult(True, Nothing)
        End If
    End Function
End Class
