Public Class MenuTests

    <Fact>
    Public Sub BudgetAndDebtAnnounceTheirSection()
        Dim aggregator As New EventAggregator()
        Dim published As New List(Of String)
        aggregator.GetEvent(Of ButtonSelectedEvent)().Subscribe(AddressOf published.Add, ThreadOption.UIThread, True)
        Dim menu As New MenuViewModel(aggregator, Nothing, Nothing, New RegionNames)

        menu.DisplayExpenseView.Execute(Nothing)
        menu.DisplayDebtView.Execute(Nothing)

        Assert.Equal({"Expense", "Debt"}, published)
    End Sub

    <Fact>
    Public Sub BudgetShowsTheExpenseViewInTheMainRegion()
        Dim container As New UnityContainer()
        container.RegisterType(Of IEventAggregator, EventAggregator)(New ContainerControlledLifetimeManager())
        Dim regionManager As New RegionManager(New UnityServiceLocator(container))
        container.RegisterInstance(Of IRegionManager)(regionManager)
        Dim main As New Region(New RegionNames().MainRegion)
        regionManager.Regions.Add(main)
        main.Add("first view", Nothing)
        Dim expenseView As New Object()
        container.RegisterInstance(Of Object)("ExpenseView", expenseView)
        Dim controller = container.Resolve(Of ViewController)()

        container.Resolve(Of MenuViewModel)().DisplayExpenseView.Execute(Nothing)

        Assert.Same(expenseView, main.ActiveView)
        GC.KeepAlive(controller)
    End Sub

End Class
