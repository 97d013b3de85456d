''' <summary>
''' Declares a sealed class whose only member is an empty public constructor.
''' </summary>
Public NotInheritable Class CultureLanguage

    Public Sub New()
    End Sub

End Class
