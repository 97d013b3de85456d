' Registers the expense and report views with Prism and Unity, and defines the Expense record that
' the other classes read and write. The constructor maps both view types in the container under
' their own names. Initialize then attaches each type to the "ViewRegion" region, so both views
' appear there once the module is loaded. Expense is a plain property bag: Price feeds the totals,
' the percentages and the XML report, and Percentage holds formatted text written back by
' CalculatePercentage.
Imports Microsoft.Practices.Unity
Imports Microsoft.Practices.Prism.Regions

Public Class ExpenseModule
    Implements Microsoft.Practices.Prism.Modularity.IModule
    Private regionManager As Microsoft.Practices.Prism.Regions.IRegionManager
    Private container As Microsoft.Practices.Unity.IUnityContainer

    Public Sub New(ByVal container As Microsoft.Practices.Unity.IUnityContainer, ByVal regionManager As Microsoft.Practices.Prism.Regions.IRegionManager)
        Me.regionManager = regionManager
        ' RegisterType returns a container, which is kept in the field. Each view type is
        ' registered as Object under its own name string.
        Me.container = container.RegisterType(Of Object, ExpenseView)("ExpenseView")
        Me.container = container.RegisterType(Of Object, ReportView)("ReportView")

    End Sub


    Public Sub Initialize() Implements Microsoft.Practices.Prism.Modularity.IModule.Initialize
        RegisterWithView()
    End Sub
#Region "HelperMethods"

    Public Sub RegisterWithView()
        regionManager.RegisterViewWithRegion("ViewRegion", GetType(ExpenseView))
        regionManager.RegisterViewWithRegion("ViewRegion", GetType(ReportView))
    End Sub
#End Region
End Class
Public Class Expense
    Dim _Category As String
    Dim _Item As String
    Dim _Price As Double
    Dim _MonthlyAmount As Double
    Dim _Percentage As String
    Public Property MontlyAmount() As Double
        Get
            Return _MonthlyAmount
        End Get
        Set(ByVal value As Double)
            _MonthlyAmount = value
        End Set
    End Property
    Public Property Category() As String
        Get
            Return _Category
        End Get
        Set(ByVal value As String)
            _Category = value
        End Set
    End Property
    Public Property Item() As String
        Get
            Return _Item
        End Get
        Set(ByVal value As String)
            _Item = value
        End Set
    End Property
    Public Property Price() As Double
        Get
            Return _Price
        End Get
        Set(value As Double)
            _Price = value
        End Set
    End Property
    ''' <summary>
    ''' Holds display text such as "30.00 %" rather than a number, so it can't be summed or compared
    ''' numerically.
    ''' </summary>
    Public Property Percentage() As String
        Get
            Return _Percentage
        End Get
        Set(value As String)
            _Percentage = value
        End Set
    End Property
End Class
