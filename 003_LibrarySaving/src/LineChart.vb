Public NotInheritable Class LineChart
    ''' <summary>
    ''' One collection per instance is returned by every call, so a bound chart sees each point
    ''' added through its change notifications.
    ''' </summary>
    Private valuelist As New ObservableCollection(Of KeyValuePair(Of Integer, Double))
    Public Function LineChartSaving(ByVal year As Integer, ByVal value As Double) As ObservableCollection(Of KeyValuePair(Of Integer, Double))
        valuelist.Add(New KeyValuePair(Of Integer, Double)(year, value))
        Return valuelist
    End Function
End Class
