' Holds one growing collection of label and value pairs; each add or remove call changes it and
' returns that same collection, so a bound chart sees every change.
#Region "libraries"
Imports System.Collections.Generic
Imports System.Collections.ObjectModel
#End Region
Public NotInheritable Class PieChart
        Private valuelist As New ObservableCollection(Of KeyValuePair(Of String, Single))
        Public Function PieChartExpenseKeyValuePair(ByVal key As String, ByVal value As Single) As ObservableCollection(Of KeyValuePair(Of String, Single))
            valuelist.Add(New KeyValuePair(Of String, Single)(key, value))
            Return valuelist
        End Function
        Public Function RemovePieValue(ByVal index As Integer) As ObservableCollection(Of KeyValuePair(Of String, Single))
            ' An index below zero or not below the current count throws.
            valuelist.RemoveAt(index)
            Return valuelist
        End Function
    End Class
