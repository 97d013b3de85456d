Public NotInheritable Class LineChart
    ''' <summary>
    ''' The call for year 1 starts a new collection, so each calculation's points stand alone and
    ''' the collection returned for its last year holds that calculation's years only.
    ''' </summary>
    Private valuelist As New ObservableCollection(Of KeyValuePair(Of Integer, Double))
    Public Function LineChartSaving(ByVal year As Integer, ByVal value As Double) As ObservableCollection(Of KeyValuePair(Of Integer, Double))
        If year = 1 Then valuelist = New ObservableCollection(Of KeyValuePair(Of Integer, Double))
        valuelist.Add(New KeyValuePair(Of Integer, Double)(year, value))
        Return valuelist
    End Function
End Class
