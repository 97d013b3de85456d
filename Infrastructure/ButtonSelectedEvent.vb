''' <summary>
''' Published by the menu with the chosen section's name: "Expense", "Saving" or "Debt".
''' </summary>
Public Class ButtonSelectedEvent
    Inherits CompositePresentationEvent(Of String)
End Class
