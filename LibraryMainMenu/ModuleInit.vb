' Wires the library module into the Prism shell when Initialize is called: it maps IRepository to
' the infrastructure repository, places the menu view in the command region and the expense and
' report views in the main region, and creates the view controller.
Imports Microsoft.Practices.Prism.Modularity
Imports Microsoft.Practices.Prism.Regions
Imports Microsoft.Practices.Unity
Imports Infrastructure
Imports LibraryExpenses

Public Class ModuleInit
    Implements IModule

    Private ReadOnly regionManager As IRegionManager
    Private ReadOnly container As IUnityContainer
    Private ReadOnly RegionNames As RegionNames
    Private viewController As ViewController

    Sub New(ByVal regionManager As IRegionManager, ByVal container As IUnityContainer)
        Me.regionManager = regionManager
        Me.container = container
        RegionNames = New RegionNames
    End Sub

    Public Sub Initialize() Implements IModule.Initialize
        container.RegisterType(Of IRepository, Infrastructure.Repository)()
        regionManager.RegisterViewWithRegion(RegionNames.CommandRegion, Function() container.Resolve(Of MenuView)())
        ' The controller is kept in a field because its report-event subscription is weak and
        ' would otherwise lapse.
        viewController = container.Resolve(Of ViewController)()
        regionManager.RegisterViewWithRegion(RegionNames.MainRegion, Function() container.Resolve(Of ExpenseView)())
        regionManager.RegisterViewWithRegion(RegionNames.MainRegion, Function() container.Resolve(Of ReportView)())
    End Sub

End Class
