' Routes menu events into the main region. The constructor subscribes to two aggregator events.
' Button names navigate the region to a view by name. Report requests find or create a report view
' there and hand it the expense list. Both handlers run on the UI thread. The instance must stay
' referenced because the report subscription holds it only weakly.
Imports Infrastructure
Imports Microsoft.Practices.Prism.Regions
Imports Microsoft.Practices.Prism.Events
Imports System.Collections.ObjectModel
Imports Microsoft.Practices.Unity
Imports LibraryExpenses

Public Class ViewController
    Implements INavigationAware

#Region "Variables"
    Private ReadOnly container As IUnityContainer
    Private ReadOnly regionManager As IRegionManager
    Private ReadOnly eventAggregator As IEventAggregator
    Private RegionNames As New RegionNames
#End Region

    Sub New(ByVal container As IUnityContainer, ByVal regionManager As IRegionManager, ByVal eventAggregator As IEventAggregator)
        If (IsNothing(container)) Then
            Throw New ArgumentNullException("container")
        End If
        If (IsNothing(regionManager)) Then
            Throw New ArgumentNullException("regionManager")
        End If
        If (IsNothing(eventAggregator)) Then
            Throw New ArgumentNullException("eventAggregator")
        End If

        Me.container = container
        Me.regionManager = regionManager
        Me.eventAggregator = eventAggregator

        ' The button handler is held strongly, while the report handler (False) is held weakly, so
        ' report events stop arriving once nothing else references this object.
        eventAggregator.GetEvent(Of ButtonSelectedEvent)().Subscribe(AddressOf ButtonSelected, ThreadOption.UIThread, True)
        eventAggregator.GetEvent(Of ReportClickEvent)().Subscribe(AddressOf DisplayExpenseReport, ThreadOption.UIThread, False)
    End Sub

    ''' <summary>
    ''' Matching is exact and case-sensitive, so any other name does nothing, and a Nothing name
    ''' throws on Equals.
    ''' </summary>
    Private Sub ButtonSelected(ByVal buttonName As String)
        If buttonName.Equals("Expense") Then
            regionManager.RequestNavigate(RegionNames.MainRegion, New Uri("ExpenseView", UriKind.Relative))
        End If
        If buttonName.Equals("Saving") Then
            regionManager.RequestNavigate(RegionNames.MainRegion, New Uri("SavingView", UriKind.Relative))
        End If
    End Sub

    Private Sub DisplayExpenseReport(ByVal listOfExpense As ObservableCollection(Of Expense))
        Dim region As IRegion = Nothing

        region = Me.regionManager.Regions(RegionNames.MainRegion)
        ' Reuses the region's report view, named or not (ModuleInit adds one without a name), so
        ' requests never stack duplicate views.
        Dim view As ReportView = region.Views.OfType(Of ReportView)().FirstOrDefault()
        If IsNothing(view) Then
            view = container.Resolve(Of ReportView)()
            ' A newly resolved view is added under the name ReportView, so later calls find it
            ' through the OfType search.
            region.Add(view, "ReportView")
        End If
        region.Activate(view)

        ' If the view's DataContext is not a ReportViewModel, the list is dropped without error.
        Dim Vm = TryCast(view.DataContext(), ReportViewModel)
        If Vm IsNot Nothing Then
            Vm.DisplayRTFReport(listOfExpense)
        End If

    End Sub

    Private Sub NavigationCompleted(ByVal result As NavigationResult)

    End Sub

#Region "Implementation of InavigationAware"

    ''' <summary>
    ''' Returning True for every context lets Prism reuse this instance instead of creating a new
    ''' one.
    ''' </summary>
    Public Function IsNavigationTarget(ByVal navigationContext As NavigationContext) As Boolean Implements INavigationAware.IsNavigationTarget
        Return True
    End Function

    Public Sub OnNavigatedFrom(ByVal navigationContext As NavigationContext) Implements INavigationAware.OnNavigatedFrom

    End Sub

    Public Sub OnNavigatedTo(ByVal navigationContext As NavigationContext) Implements INavigationAware.OnNavigatedTo

    End Sub

#End Region

End Class
