' Backs the main menu with three commands, each built in the constructor, that publish a
' ButtonSelectedEvent carrying "Expense", "Saving" or "Debt" through the shared event aggregator,
' leaving subscribers to react to the choice. The saving command also registers SavingView with
' the main region on its first run, so that registration is deferred until the user first picks
' Saving.
Imports System.Windows.Input
Imports Infrastructure
Imports Microsoft.Practices.Prism.Commands
Imports Microsoft.Practices.Prism.Events
Imports Microsoft.Practices.Prism.Regions
Imports Microsoft.Practices.Unity
Imports LibrarySaving


Public Class MenuViewModel : Inherits ViewModelBase

    Private buttonSelectedName As String
    Private displayExpense As ICommand
    Private displaySaving As ICommand
    Private displayDebt As ICommand
    ''' <summary>
    ''' Set once SavingView has been registered with the main region; because it belongs to this
    ''' instance, the once-only guard holds per view model.
    ''' </summary>
    Private savingViewRegistered As Boolean


    Private ReadOnly eventaggregator As IEventAggregator
    Private ReadOnly container As IUnityContainer
    Private ReadOnly regionManager As IRegionManager
    Private ReadOnly RegionNames As RegionNames

#Region "Constructor"
    Public Sub New(ByVal eventaggregator As IEventAggregator, ByVal container As IUnityContainer, ByVal regionManager As IRegionManager, ByVal RegionNames As RegionNames)
        ' Only the event aggregator is checked here, since every command publishes through it; the
        ' container, region manager and region names are stored as passed.
        If IsNothing(eventaggregator) Then
            Throw New ArgumentNullException("eventAggregator")
        End If
        Me.eventaggregator = eventaggregator
        Me.container = container
        Me.regionManager = regionManager
        Me.RegionNames = RegionNames

        ' Commands go straight into the backing fields, so no change notification is raised during
        ' construction.
        displayExpense = New DelegateCommand(AddressOf ExpDisplay)
        displaySaving = New DelegateCommand(AddressOf SavDisplay)
        displayDebt = New DelegateCommand(AddressOf DbtDisplay)

    End Sub
#End Region 'Constructor

#Region "Properties"

    Public Property DisplayExpenseView() As ICommand
        Get
            Return displayExpense
        End Get
        Set(ByVal value As ICommand)
            displayExpense = value
            ' Raising the notification lets bound controls pick up a command replaced after
            ' construction; the other two setters behave the same way.
            MyBase.RaisePropertyChanged("DisplayExpenseView")
        End Set
    End Property

    Public Property DisplaySavingView() As ICommand
        Get
            Return displaySaving
        End Get
        Set(ByVal value As ICommand)
            displaySaving = value
            MyBase.RaisePropertyChanged("DisplaySavingView")
        End Set
    End Property

    Public Property DisplayDebtView() As ICommand
        Get
            Return displayDebt
        End Get
        Set(ByVal value As ICommand)
            displayDebt = value
            MyBase.RaisePropertyChanged("DisplayDebtView")
        End Set
    End Property

#End Region 'Properties

#Region "Command manager"
    Private Sub ExpDisplay()

        eventaggregator.GetEvent(Of ButtonSelectedEvent)().Publish("Expense")

    End Sub
    Private Sub SavDisplay()
        ' The factory defers resolving SavingView from the container until the region asks for
        ' it. Only the first click registers it, so later clicks show that same view.
        If Not savingViewRegistered Then
            regionManager.RegisterViewWithRegion(RegionNames.MainRegion, Function() container.Resolve(Of SavingView)())
            savingViewRegistered = True
        End If
        ' Publishing follows the registration, so the view is registered before any subscriber
        ' learns of the Saving selection.
        eventaggregator.GetEvent(Of ButtonSelectedEvent)().Publish("Saving")

    End Sub
    Private Sub DbtDisplay()
        eventaggregator.GetEvent(Of ButtonSelectedEvent)().Publish("Debt")
    End Sub

#End Region 'Command manager

End Class
