''' <summary>
''' Published with the expense list when the user asks for the report.
''' </summary>
Public Class ReportClickEvent
    Inherits Microsoft.Practices.Prism.Events.CompositePresentationEvent(Of System.Collections.ObjectModel.ObservableCollection(Of Expense))
End Class
