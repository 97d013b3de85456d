' Stand-in for the WPF chart toolkit (System.Windows.Controls.DataVisualization.Toolkit), which no
' registry serves here. It stands in for a renderer: it draws no chart, it lists each series'
' points plainly as "independent: dependent" lines.

''' <summary>
''' Holds its series and shows them one under the other.
''' </summary>
Public Class Chart
    Inherits ItemsControl
End Class

''' <summary>
''' A series bound to ItemsSource, reading each point's two values through the given property paths.
''' </summary>
Public MustInherit Class DataPointSeries
    Inherits ItemsControl

    Public Property IndependentValuePath As String
    Public Property DependentValuePath As String

    Protected Overrides Sub PrepareContainerForItemOverride(ByVal element As DependencyObject, ByVal item As Object)
        MyBase.PrepareContainerForItemOverride(element, item)
        CType(element, ContentPresenter).Content = String.Format("{0}: {1}", ValueAt(item, IndependentValuePath), ValueAt(item, DependentValuePath))
    End Sub

    Private Shared Function ValueAt(ByVal item As Object, ByVal path As String) As Object
        If String.IsNullOrEmpty(path) Then Return item
        Return item.GetType().GetProperty(path).GetValue(item, Nothing)
    End Function

End Class

Public Class LineSeries
    Inherits DataPointSeries
End Class

Public Class PieSeries
    Inherits DataPointSeries
End Class
