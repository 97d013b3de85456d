''' <summary>
''' The data store that ModuleInit registers with the container. Nothing reads from it yet.
''' </summary>
Public Interface IRepository
End Interface

Public Class Repository
    Implements IRepository
End Class
