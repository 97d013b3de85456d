Imports System.Windows.Controls

''' <summary>
''' Applies the same parsing and sign checks as the amount-spent rule to the monthly amount, with
''' its own message for negative values.
''' </summary>
Public Class MonthlyAmoutValidationRule
    Inherits System.Windows.Controls.ValidationRule
    Public Overrides Function Validate(ByVal value As Object, ByVal cultureInfo As System.Globalization.CultureInfo) As System.Windows.Controls.ValidationResult
        ' The text is read with the binding's culture. Empty or non-numeric text fails; zero passes.
        Dim Value_Amount As Double
        ' NumberStyles.Any allows a leading currency symbol and thousands separators, so "$1,200"
        ' under en-US passes as 1200.
        If Not Double.TryParse(CStr(value), Globalization.NumberStyles.Any, cultureInfo, Value_Amount) Then
            Return New ValidationResult(False, "This field accepts only numeric values.")
        ElseIf Value_Amount < 0 Then
            Return New ValidationResult(False, " Your monthly amount cannot be a negative amount.")
        Else
            Return New ValidationResult(True, Nothing)
        End If
    End Function
End Class
