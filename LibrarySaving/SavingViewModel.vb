' Backs a compound-interest savings calculator: user inputs are stored on a Saving model, and a
' command computes the balance for each year of the period under the chosen compounding term.
' Input setters raise change notification and ask the command to re-check whether it can run, so
' the calculate action stays disabled until the inputs pass validation. When run, the calculation
' fills ListOfSaving with one rounded row per year and refreshes the chart series, total and
' future value. Period and InitialYear read and write the same model field, so setting either
' changes both.
Imports System.Collections.ObjectModel
Imports Infrastructure
Imports Microsoft.Practices.Prism.Commands
Imports Microsoft.Practices.Prism.Interactivity.InteractionRequest

Public NotInheritable Class SavingViewModel
    Inherits ViewModelBase

#Region "Private"

    ''' <summary>
    ''' Holds the current input values; Principal, Interest, Period, InitialYear, FutureValue and
    ''' TermName all read and write through this object rather than through their own fields.
    ''' </summary>
    Private _saving As New Saving

    ''' <summary>
    ''' Runs SavingBalance when executed and asks CanCalculate whether it may run; the Double that
    ''' SavingBalance returns is discarded when it is invoked as this command.
    ''' </summary>
    Private Calculate As New DelegateCommand(Of Object)(AddressOf SavingBalance, AddressOf CanCalculate)

    Private CompoundList As New CompoundList

    Private _compoundSaving As CompoundSaving

    ''' <summary>
    ''' Updated on each loop pass without notification; it reaches the view only through the
    ''' TotalBalance and FutureValue setters at the end of SavingBalance.
    ''' </summary>
    Private _totalBalance As Double

    Private _initialyear As Integer

    Private _linechart As New LineChart

    Private _listofSaving As New ObservableCollection(Of Saving)

    Private _linevalue As New ObservableCollection(Of KeyValuePair(Of Integer, Double))

    Private _termList As List(Of String)

    ''' <summary>
    ''' Chooses the compounding branch in SavingBalance: 0 annually, 1 monthly, 2 quarterly, 3
    ''' semi-annually; any other value matches no branch.
    ''' </summary>
    Private _termselected As Integer

#End Region

#Region "Constructor"

    Public Sub New()
        _compoundSaving = New CompoundSaving

        ' The term names come from CompoundList; TermSelected is an index that selects the
        ' SavingBalance branch, not a lookup into this list.
        _termList = CompoundList.GetListofCompondInterest()
    End Sub

#End Region

#Region "Model Properties"

    Public Property SavingModel As Saving
        Get
            Return _saving
        End Get
        Set(value As Saving)
            _saving = value
            RaisePropertyChanged("SavingModel")
        End Set
    End Property

    Public Property Principal As Double
        Get
            Return SavingModel.SavingPrincipal
        End Get
        Set(value As Double)
            SavingModel.SavingPrincipal = value
            RaisePropertyChanged("Principal")
            CalculateCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    Public Property Interest As Double
        Get
            Return SavingModel.SavingInterest
        End Get
        Set(value As Double)
            SavingModel.SavingInterest = value
            RaisePropertyChanged("Interest")
            CalculateCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    ''' <summary>
    ''' Shares SavingYear with InitialYear, so a change here also changes the value that
    ''' CanCalculate checks through InitialYear.
    ''' </summary>
    Public Property Period As Integer
        Get
            Return SavingModel.SavingYear
        End Get
        Set(value As Integer)
            SavingModel.SavingYear = value
            RaisePropertyChanged("Period")
            CalculateCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    Public Property FutureValue As Double
        Get
            Return SavingModel.SavingFutureValue
        End Get
        Set(value As Double)
            SavingModel.SavingFutureValue = value
            RaisePropertyChanged("FutureValue")
        End Set
    End Property

    Public Property TermName As String
        Get
            Return SavingModel.SavingTermName
        End Get
        Set(value As String)
            SavingModel.SavingTermName = value
            RaisePropertyChanged("TermName")
        End Set
    End Property

    Public Property CompoundTerm As List(Of String)
        Get
            Return _termList
        End Get
        Set(value As List(Of String))
            _termList = value
            RaisePropertyChanged("CompoundTerm")
            CalculateCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    Public Property TotalBalance As Double
        Get
            Return _totalBalance
        End Get
        Set(value As Double)
            _totalBalance = value
            RaisePropertyChanged("TotalBalance")
        End Set
    End Property

    Public Property InitialYear As Integer
        Get
            Return SavingModel.SavingYear
        End Get
        Set(value As Integer)
            SavingModel.SavingYear = value
            RaisePropertyChanged("InitialYear")
            CalculateCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    Public Property TermSelected As Integer
        Get
            Return _termselected
        End Get
        Set(value As Integer)
            _termselected = value
            RaisePropertyChanged("TermSelected")
        End Set
    End Property

    Public Property ListOfSaving As ObservableCollection(Of Saving)
        Get
            Return _listofSaving
        End Get
        Set(value As ObservableCollection(Of Saving))
            _listofSaving = value
            RaisePropertyChanged("ListOfSaving")
        End Set
    End Property

    Public Property LineValue As ObservableCollection(Of KeyValuePair(Of Integer, Double))
        Get
            Return _linevalue
        End Get
        Set(value As ObservableCollection(Of KeyValuePair(Of Integer, Double)))
            _linevalue = value
            RaisePropertyChanged("LineValue")
        End Set
    End Property

#End Region

#Region "Commands"

    Public Property CalculateCommand As DelegateCommand(Of Object)
        Get
            Return Calculate
        End Get
        Set(value As DelegateCommand(Of Object))
            Calculate = value
        End Set
    End Property

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Enables calculation only when Principal is at least 5, Interest is at least 1 and the year
    ''' count is at least 1. For example, a principal of 4.99 with 5% over 3 years keeps the command
    ''' disabled.
    ''' </summary>
    Private Function CanCalculate() As Boolean
        If Not IsNothing(Principal) And IsNumeric(Principal) And Principal >= 5 _
            And Not IsNothing(Interest) And IsNumeric(Interest) And Interest >= 1 _
            And Not IsNothing(InitialYear) And InitialYear >= 1 And IsNumeric(InitialYear) Then
            Return True
        Else
            Return False
        End If
    End Function

    Private Function SavingBalance() As Double
        ' Clears earlier results so that repeated runs replace the table instead of appending to
        ' it.
        If Not ListOfSaving.Count.Equals(0) Then
            ListOfSaving.Clear()
        End If
        Dim i As Integer
        ' If TermSelected is outside 0 to 3, no rows are added and _totalBalance keeps its value
        ' from the previous run. A Period of 0 also leaves the table empty.
        Select Case TermSelected
            Case 0  'annually
                SavingModel.SavingTermName = "Annually"
                For i = 1 To Period
                    ' Each pass asks for the balance after i years, not a running update, so every
                    ' row stands on its own. For example, Period 3 gives rows for years 1, 2 and
                    ' 3.
                    _totalBalance = _compoundSaving.GetAnnualTotalSaving(Principal, Interest, i)
                    ListOfSaving.Add(New Saving With {.SavingYear = i, .SavingFutureValue = Math.Round(_totalBalance, 2)})
                    ' Replaces the series with whatever LineChartSaving returns for this point, so
                    ' only the value returned after the last year is published through LineValue.
                    _linevalue = _linechart.LineChartSaving(i, Math.Round(_totalBalance, 2))
                Next
            Case 1  'Monthly
                SavingModel.SavingTermName = "Monthly"
                For i = 1 To Period
                    _totalBalance = _compoundSaving.GetMonthlyTotalSaving(Principal, Interest, i)
                    ListOfSaving.Add(New Saving With {.SavingYear = i, .SavingFutureValue = Math.Round(_totalBalance, 2)})
                    _linevalue = _linechart.LineChartSaving(i, Math.Round(_totalBalance, 2))
                Next
            Case 2  'Quartely
                SavingModel.SavingTermName = "Quartely"
                For i = 1 To Period
                    _totalBalance = _compoundSaving.GetQuartelyTotalSaving(Principal, Interest, i)
                    ListOfSaving.Add(New Saving With {.SavingYear = i, .SavingFutureValue = Math.Round(_totalBalance, 2)})
                    _linevalue = _linechart.LineChartSaving(i, Math.Round(_totalBalance, 2))
                Next
            Case 3  'Semi - Annually
                SavingModel.SavingTermName = "Semi-annually"
                For i = 1 To Period
                    _totalBalance = _compoundSaving.GetSemiAnnuallyTotalSaving(Principal, Interest, i)
                    ListOfSaving.Add(New Saving With {.SavingYear = i, .SavingFutureValue = Math.Round(_totalBalance, 2)})
                    _linevalue = _linechart.LineChartSaving(i, Math.Round(_totalBalance, 2))
                Next
        End Select
        ' Passes the branch's term name through the notifying property so that the view updates.
        TermName = SavingModel.SavingTermName
        ' Math.Round rounds midpoints to even by default. 1000 at 5% for three years computes as
        ' 1157.6250000000002, just above the midpoint, so it becomes 1157.63.
        TotalBalance = Math.Round(_totalBalance, 2)
        FutureValue = Math.Round(_totalBalance, 2)
        ' Assigning through the property raises LineValue's change notification, so a chart bound
        ' to it rebinds to the final series.
        LineValue = _linevalue
        Return FutureValue
    End Function

#End Region

End Class
