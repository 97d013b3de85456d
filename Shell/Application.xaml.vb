Class Application

    ''' <summary>
    ''' Creates the container with one event aggregator and one region manager, makes the main
    ''' window's two regions, loads the menu module and shows the window.
    ''' </summary>
    Protected Overrides Sub OnStartup(ByVal e As StartupEventArgs)
        MyBase.OnStartup(e)
        Dim container As New UnityContainer()
        container.RegisterType(Of IEventAggregator, EventAggregator)(New ContainerControlledLifetimeManager())
        Dim regionManager As New RegionManager(New UnityServiceLocator(container))
        container.RegisterInstance(Of IRegionManager)(regionManager)

        Dim names As New RegionNames
        Dim window As New MainWindow()
        Dim commandRegion As New Region(names.CommandRegion)
        Dim mainRegion As New Region(names.MainRegion)
        regionManager.Regions.Add(commandRegion)
        regionManager.Regions.Add(mainRegion)
        window.CommandRegion.DataContext = commandRegion
        window.MainRegion.DataContext = mainRegion

        container.Resolve(Of ModuleInit)().Initialize()
        window.Show()
    End Sub

End Class
