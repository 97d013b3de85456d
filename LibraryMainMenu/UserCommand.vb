Imports Microsoft.Practices.Prism.Modularity
Imports Microsoft.Practices.Prism.Regions
Imports Microsoft.Practices.Unity
Imports LibraryExpenses

''' <summary>
''' Prism module that registers the menu and expense views as named navigation targets and puts the
''' menu view in the "UserCommandRegion" when the module is initialized.
''' </summary>
Public Class UserCommand
    Implements IModule

    Private ReadOnly regionManager As IRegionManager
    Private ReadOnly container As IUnityContainer


    ''' <summary>
    ''' Both dependencies are checked before being stored, so a missing container or region manager
    ''' fails here rather than later in Initialize.
    ''' </summary>
    Sub New(ByVal container As IUnityContainer, ByVal regionManager As IRegionManager)

        If (IsNothing(container)) Then
            Throw New ArgumentNullException("container")
        End If

        If (IsNothing(regionManager)) Then
            Throw New ArgumentNullException("regionManager")
        End If
        Me.container = container
        Me.regionManager = regionManager
    End Sub

    Public Sub Initialize() Implements IModule.Initialize
        RegisterWithView()
    End Sub

    Public Sub RegisterWithView()
        ' Navigation resolves its target as Object under the URI name, so these names must match
        ' those passed to RequestNavigate.
        container.RegisterType(Of Object, MenuView)("MenuView")
        container.RegisterType(Of Object, ExpenseView)("ExpenseView")

        ' The view is given by type, so Prism resolves a MenuView through the container only when
        ' the region is created.
        regionManager.RegisterViewWithRegion("UserCommandRegion", GetType(MenuView))
    End Sub

End Class
