' Stand-in for Prism 4's regions (Microsoft.Practices.Prism.Regions), which no registry serves here.
' Only the members that the program calls are written. A region knows nothing of WPF: the window
' shows a region by binding a ContentControl to its ActiveView.

Namespace Regions

    Public Interface IRegionManager
        ReadOnly Property Regions As IRegionCollection
        Function RegisterViewWithRegion(ByVal regionName As String, ByVal getContentDelegate As Func(Of Object)) As IRegionManager
        Function RegisterViewWithRegion(ByVal regionName As String, ByVal viewType As Type) As IRegionManager
        Sub RequestNavigate(ByVal regionName As String, ByVal source As Uri)
    End Interface

    Public Interface IRegionCollection
        Default ReadOnly Property Item(ByVal regionName As String) As IRegion
        Sub Add(ByVal region As IRegion)
    End Interface

    Public Interface IRegion
        ReadOnly Property Name As String
        ReadOnly Property Views As IEnumerable(Of Object)
        ReadOnly Property ActiveView As Object
        Function GetView(ByVal viewName As String) As Object
        Sub Add(ByVal view As Object, ByVal viewName As String)
        Sub Activate(ByVal view As Object)
    End Interface

    ''' <summary>
    ''' Implemented by a class that takes part in navigation.
    ''' </summary>
    Public Interface INavigationAware
        Function IsNavigationTarget(ByVal navigationContext As NavigationContext) As Boolean
        Sub OnNavigatedTo(ByVal navigationContext As NavigationContext)
        Sub OnNavigatedFrom(ByVal navigationContext As NavigationContext)
    End Interface

    ''' <summary>A navigation request, as INavigationAware's members receive it.</summary>
    Public Class NavigationContext
    End Class

    ''' <summary>The outcome of a navigation request.</summary>
    Public Class NavigationResult
    End Class

    ''' <summary>
    ''' A named place in the window that holds views and shows one active view at a time.
    ''' </summary>
    Public Class Region
        Implements IRegion, INotifyPropertyChanged

        Private ReadOnly _name As String
        Private ReadOnly namedViews As New List(Of KeyValuePair(Of String, Object))
        Private _activeView As Object

        Public Sub New(ByVal name As String)
            _name = name
        End Sub

        Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

        Public ReadOnly Property Name As String Implements IRegion.Name
            Get
                Return _name
            End Get
        End Property

        Public ReadOnly Property Views As IEnumerable(Of Object) Implements IRegion.Views
            Get
                Return namedViews.Select(Function(v) v.Value).ToList()
            End Get
        End Property

        Public ReadOnly Property ActiveView As Object Implements IRegion.ActiveView
            Get
                Return _activeView
            End Get
        End Property

        Public Function GetView(ByVal viewName As String) As Object Implements IRegion.GetView
            Return namedViews.FirstOrDefault(Function(v) v.Key IsNot Nothing AndAlso v.Key = viewName).Value
        End Function

        ''' <summary>The first view added becomes the active one.</summary>
        Public Sub Add(ByVal view As Object, ByVal viewName As String) Implements IRegion.Add
            namedViews.Add(New KeyValuePair(Of String, Object)(viewName, view))
            If _activeView Is Nothing Then Activate(view)
        End Sub

        Public Sub Activate(ByVal view As Object) Implements IRegion.Activate
            _activeView = view
            RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ActiveView"))
        End Sub

    End Class

    ''' <summary>
    ''' Holds the regions, fills them with the views registered for them, and navigates between
    ''' views. Views are resolved through the service locator.
    ''' </summary>
    Public Class RegionManager
        Implements IRegionManager

        Private ReadOnly locator As IServiceLocator
        Private ReadOnly registered As New Dictionary(Of String, List(Of Func(Of Object)))
        Private ReadOnly _regions As RegionCollection

        Public Sub New(ByVal locator As IServiceLocator)
            Me.locator = locator
            _regions = New RegionCollection(Me)
        End Sub

        Public ReadOnly Property Regions As IRegionCollection Implements IRegionManager.Regions
            Get
                Return _regions
            End Get
        End Property

        ''' <summary>
        ''' The view is added to the region now if the region exists, else when it is made.
        ''' </summary>
        Public Function RegisterViewWithRegion(ByVal regionName As String, ByVal getContentDelegate As Func(Of Object)) As IRegionManager Implements IRegionManager.RegisterViewWithRegion
            Dim factories As List(Of Func(Of Object)) = Nothing
            If Not registered.TryGetValue(regionName, factories) Then
                factories = New List(Of Func(Of Object))
                registered.Add(regionName, factories)
            End If
            factories.Add(getContentDelegate)
            If _regions.Contains(regionName) Then _regions(regionName).Add(getContentDelegate(), Nothing)
            Return Me
        End Function

        Public Function RegisterViewWithRegion(ByVal regionName As String, ByVal viewType As Type) As IRegionManager Implements IRegionManager.RegisterViewWithRegion
            Return RegisterViewWithRegion(regionName, Function() locator.GetInstance(viewType))
        End Function

        ''' <summary>
        ''' Activates the region's view with that name or type name; failing that, the Object
        ''' registered under that name is resolved, added and activated.
        ''' </summary>
        Public Sub RequestNavigate(ByVal regionName As String, ByVal source As Uri) Implements IRegionManager.RequestNavigate
            Dim region As IRegion = _regions(regionName)
            Dim target As String = source.OriginalString
            Dim view As Object = region.GetView(target)
            If view Is Nothing Then view = region.Views.FirstOrDefault(Function(v) v.GetType().Name = target)
            If view Is Nothing Then
                view = locator.GetInstance(Of Object)(target)
                region.Add(view, target)
            End If
            region.Activate(view)
        End Sub

        Private Sub Populate(ByVal region As IRegion)
            Dim factories As List(Of Func(Of Object)) = Nothing
            If registered.TryGetValue(region.Name, factories) Then
                For Each factory In factories
                    region.Add(factory(), Nothing)
                Next
            End If
        End Sub

        Private Class RegionCollection
            Implements IRegionCollection

            Private ReadOnly manager As RegionManager
            Private ReadOnly byName As New Dictionary(Of String, IRegion)

            Public Sub New(ByVal manager As RegionManager)
                Me.manager = manager
            End Sub

            Default Public ReadOnly Property Item(ByVal regionName As String) As IRegion Implements IRegionCollection.Item
                Get
                    Return byName(regionName)
                End Get
            End Property

            Public Function Contains(ByVal regionName As String) As Boolean
                Return byName.ContainsKey(regionName)
            End Function

            ''' <summary>A region made after views were registered for it receives them now.</summary>
            Public Sub Add(ByVal region As IRegion) Implements IRegionCollection.Add
                byName.Add(region.Name, region)
                manager.Populate(region)
            End Sub
        End Class

    End Class

End Namespace
