''' <summary>
''' Checks the menu view model's navigation commands against a real Prism event aggregator. Each
''' command must publish its section name as a ButtonSelectedEvent payload, and a subscribed list
''' records the payloads in order. A counting region manager shows that the saving command registers
''' its view once however often it runs. A Unity-wired test then drives the expense command end to
''' end to the view shown in the main region.
''' </summary>
Public Class MenuTests

    <Fact>
    Public Sub BudgetAndDebtAnnounceTheirSection()
        Dim aggregator As New EventAggregator()
        Dim published As New List(Of String)
        ' Passing True keeps a strong reference to the subscriber delegate, so the list's Add
        ' method stays subscribed for the whole test.
        aggregator.GetEvent(Of ButtonSelectedEvent)().Subscribe(AddressOf published.Add, ThreadOption.UIThread, True)
        ' Nothing is passed for the region manager, so the test also requires the expense and debt
        ' commands to publish without touching regions.
        Dim menu As New MenuViewModel(aggregator, Nothing, Nothing, New RegionNames)

        menu.DisplayExpenseView.Execute(Nothing)
        menu.DisplayDebtView.Execute(Nothing)

        Assert.Equal({"Expense", "Debt"}, published)
    End Sub

    <Fact>
    Public Sub SavingRegistersItsViewOnceAndAnnouncesEachClick()
        Dim aggregator As New EventAggregator()
        Dim published As New List(Of String)
        aggregator.GetEvent(Of ButtonSelectedEvent)().Subscribe(AddressOf published.Add, ThreadOption.UIThread, True)
        ' Only the registration count matters here, and the fake never builds the view, so the
        ' saving command can run without a container.
        Dim regions As New CountingRegionManager()
        Dim menu As New MenuViewModel(aggregator, Nothing, regions, New RegionNames)

        menu.DisplaySavingView.Execute(Nothing)
        menu.DisplaySavingView.Execute(Nothing)

        Assert.Equal(1, regions.Registrations)
        Assert.Equal({"Saving", "Saving"}, published)
    End Sub

    ''' <summary>Counts the views registered with it, without resolving them.</summary>
    Private Class CountingRegionManager
        Implements IRegionManager

        ''' <summary>
        ''' Incremented by both RegisterViewWithRegion overloads, so either style of registration is
        ''' counted.
        ''' </summary>
        Public Registrations As Integer

        Public ReadOnly Property Regions As IRegionCollection Implements IRegionManager.Regions
            Get
                Return Nothing
            End Get
        End Property

        Public Function RegisterViewWithRegion(ByVal regionName As String, ByVal getContentDelegate As Func(Of Object)) As IRegionManager Implements IRegionManager.RegisterViewWithRegion
            Registrations += 1
            Return Me
        End Function

        Public Function RegisterViewWithRegion(ByVal regionName As String, ByVal viewType As Type) As IRegionManager Implements IRegionManager.RegisterViewWithRegion
            Registrations += 1
            Return Me
        End Function

        Public Sub RequestNavigate(ByVal regionName As String, ByVal source As Uri) Implements IRegionManager.RequestNavigate
        End Sub
    End Class

    <Fact>
    Public Sub BudgetShowsTheExpenseViewInTheMainRegion()
        Dim container As New UnityContainer()
        ' The container-controlled lifetime makes the aggregator a singleton, so the controller
        ' and the menu view model resolved below share one event channel.
        container.RegisterType(Of IEventAggregator, EventAggregator)(New ContainerControlledLifetimeManager())
        Dim regionManager As New RegionManager(New UnityServiceLocator(container))
        container.RegisterInstance(Of IRegionManager)(regionManager)
        Dim main As New Region(New RegionNames().MainRegion)
        regionManager.Regions.Add(main)
        ' Seeds the region with another view first, so the assertion proves the expense view
        ' became active rather than merely being the only view present.
        main.Add("first view", Nothing)
        Dim expenseView As New Object()
        ' The assertion expects this exact instance, registered under the name "ExpenseView", to
        ' end up as the active view.
        container.RegisterInstance(Of Object)("ExpenseView", expenseView)
        Dim controller = container.Resolve(Of ViewController)()

        container.Resolve(Of MenuViewModel)().DisplayExpenseView.Execute(Nothing)

        Assert.Same(expenseView, main.ActiveView)
        ' Keeps the resolved controller reachable until the assertion has run, so garbage
        ' collection cannot remove it before the command fires.
        GC.KeepAlive(controller)
    End Sub

End Class
