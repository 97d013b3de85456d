''' <summary>
''' The names of the main window's two regions: the menu across the top and the section below it.
''' </summary>
Public Class RegionNames

    Public ReadOnly Property MainRegion As String
        Get
            Return "MainRegion"
        End Get
    End Property

    Public ReadOnly Property CommandRegion As String
        Get
            Return "CommandRegion"
        End Get
    End Property

End Class
