' Stand-in for Prism 4's module contract (Microsoft.Practices.Prism.Modularity), which no registry serves here.

Namespace Modularity

    Public Interface IModule
        Sub Initialize()
    End Interface

End Namespace
