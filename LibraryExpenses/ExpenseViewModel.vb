' Drives an expense-entry screen. Bound properties write through to one Expense model. AddExpense
' copies that model's price and category into ListofExpense, then updates the running total, the
' balance against monthly income, the red or green balance brush and the pie chart data.
' RemoveExpense reverses those updates for the row at ItemIndex. Each setter or action that
' changes state read by a command's CanExecute re-raises that command, so button enablement
' follows edits. Monthly income is checked by IsMonthlyIncomeValid, which keeps per-property error
' lists exposed through INotifyDataErrorInfo, and DisplayReport publishes the expense list as a
' ReportClickEvent through the event aggregator.
Imports System.ComponentModel
Imports Infrastructure
Imports Microsoft.Practices.Prism.Commands
Imports Microsoft.Practices.Prism.Events
Imports Microsoft.Practices.Prism.ViewModel
Imports System.Collections.ObjectModel
Imports System.Windows.Media
Imports System.Collections.Generic
Imports System.Resources
Imports System.Windows
Imports System.Windows.Documents


Public NotInheritable Class ExpenseViewModel
    Inherits ViewModelBase
    Implements IDataErrorInfo
    Implements INotifyDataErrorInfo

    ''' <summary>
    ''' Backing fields for the three commands, created once in the constructor with their execute
    ''' and CanExecute delegates.
    ''' </summary>
    Private m_AddCommand As DelegateCommand(Of Object)
    Private m_ReportCommand As DelegateCommand(Of Object)
    Private m_ContextMenuRemove As DelegateCommand(Of Object)

    ''' <summary>
    ''' Running sum of listed prices. Methods write this field and then assign it back through
    ''' TotalExpense so the view is notified.
    ''' </summary>
    Private _totalExpense As Double
    Private _CategoryList As List(Of String)
    Private _colorExpense As SolidColorBrush
    ''' <summary>
    ''' Exposed as ListofExpense. AddExpense and RemoveExpense change it in place, so the view sees
    ''' those edits through collection notifications, not a property change.
    ''' </summary>
    Private _listofExpenses As ObservableCollection(Of Expense)
    ''' <summary>
    ''' Pie chart entries. Each add or remove replaces this with the collection PieChart returns,
    ''' then republishes it through ExpensePieChartKeyValue.
    ''' </summary>
    Private _valuelist As ObservableCollection(Of KeyValuePair(Of String, Single))
    Private _currentdate As String
    Private _remainingBalance As Double
    Private _reportExpense As FlowDocument
    Private _itemindex As Integer

    ''' <summary>
    ''' The single Expense being edited. AddExpense builds a new list entry from its Price and
    ''' Category, so later edits to this model don't change entries already added.
    ''' </summary>
    Private model As Expense
    Private pieChartData As PieChart
    Public report As Report
    Private calExpense As CalculateTotalExp
    Private catgListOfExpense As ListOfCategoryExpense
    Private iniLanguage As CultureLanguage
    Private ReadOnly eventaggregator As IEventAggregator

    ''' <summary>
    ''' Messages per property name. A key exists only while its list has messages, which HasErrors
    ''' relies on.
    ''' </summary>
    Private errors As Dictionary(Of String, List(Of String)) = New Dictionary(Of String, List(Of String))
    ''' <summary>
    ''' Texts passed to AddError and RemoveError. RemoveError matches by string content, so clearing
    ''' an entry needs the same text that added it.
    ''' </summary>
    Private ReadOnly Negamount_ERROR As Object = "The income cannot be less than 0."
    Private ReadOnly Negamount_WARNING As Object = "Value should not be less than 10."
    Private ReadOnly Numamount_ERROR As Object = "This field accepts only numeric values."
    Private ReadOnly Nullamount_ERROR As Object = "This field cannot be null."


    ''' <summary>
    ''' Helpers and commands are built before the collections, and the category list comes from
    ''' ListOfCategoryExpense. The aggregator check runs last, so a Nothing argument throws only
    ''' after the rest of the setup.
    ''' </summary>
    Public Sub New(eventaggregator As IEventAggregator)
        iniLanguage = New CultureLanguage()
        model = New Expense()
        pieChartData = New PieChart()
        calExpense = New CalculateTotalExp()
        report = New Report()
        AddCommand = New DelegateCommand(Of Object)(AddressOf AddExpense, AddressOf CanSubmit)
        ReportCommand = New DelegateCommand(Of Object)(AddressOf DisplayReport, AddressOf CanViewReport)
        ContextMenuRemove = New DelegateCommand(Of Object)(AddressOf RemoveExpense, AddressOf CanRemoveExp)

        catgListOfExpense = New ListOfCategoryExpense()
        _listofExpenses = New ObservableCollection(Of Expense)()
        _valuelist = New ObservableCollection(Of KeyValuePair(Of String, Single))()
        ' Assigned through the setter so the view gets an initial TotalExpense notification.
        TotalExpense = 0.0
        _CategoryList = catgListOfExpense.ExpenseCategory()
        If IsNothing(eventaggregator) Then Throw New ArgumentNullException("eventAggregator")
        Me.eventaggregator = eventaggregator
    End Sub

#Region "Model Binding Property "
    Public ReadOnly Property ExpenseModel As Expense
        Get
            Return model
        End Get
    End Property

    ''' <summary>Binding monthly property text property </summary>
    Public Property MonthlyAmount As Double
        Get
            Return ExpenseModel.MontlyAmount
        End Get
        Set(value As Double)
            ' A negative value is rejected and the previous income stays. The error entries are
            ' updated either way. AddCommand is re-evaluated because CanSubmit needs an income of
            ' at least 1. The balance follows the new income at once.
            If IsMonthlyIncomeValid(value) Then
                ExpenseModel.MontlyAmount = value
                RaisePropertyChanged("MonthlyAmount")
                RaiseErrorsChanged("MonthlyAmount")
                AddCommand.RaiseCanExecuteChanged()
                GetRemainingBalance()
            End If
        End Set
    End Property

    ''' <summary>Binding Item Property</summary>
    Public Property Item As String
        Get
            Return ExpenseModel.Item
        End Get
        Set(value As String)
            ' Nothing is ignored and the previous item text stays.
            If Not IsNothing(value) Then
                ExpenseModel.Item = value
                RaisePropertyChanged("Item")
            End If
        End Set
    End Property


    ''' <summary>Binding Price property text value</summary>
    Public Property Price As Double
        Get
            Return ExpenseModel.Price
        End Get
        Set(value As Double)
            If Not IsNothing(value) Then
                ExpenseModel.Price = value
                RaisePropertyChanged("Price")
                ' Re-evaluated because CanSubmit needs a price of at least 1.
                AddCommand.RaiseCanExecuteChanged()
            End If
        End Set
    End Property


    ''' <summary>Binding Category combo box </summary>
    Public Property Category As String
        Get
            Return ExpenseModel.Category
        End Get
        Set(value As String)
            ' Any value is stored, including Nothing. CanSubmit keeps AddCommand disabled while
            ' Category is Nothing.
            ExpenseModel.Category = value
            RaisePropertyChanged("Category")
            AddCommand.RaiseCanExecuteChanged()
        End Set
    End Property

#End Region

#Region " Other Binding property "
    Public Property TotalExpense As Double
        Get
            Return _totalExpense
        End Get
        Set(value As Double)
            If Not IsNothing(value) Then
                _totalExpense = value
                RaisePropertyChanged("TotalExpense")
            End If
        End Set
    End Property

    ''' <summary>
    ''' Set by GetRemainingBalance and RemoveExpense. The setter does not recolor, so those callers
    ''' set ColorExpense afterwards.
    ''' </summary>
    Public Property RemainingBalance As Double
        Get
            Return _remainingBalance
        End Get
        Set(value As Double)
            _remainingBalance = value
            RaisePropertyChanged("RemainingBalance")
        End Set
    End Property

    Public Property ExpenseCategory As List(Of String)
        Get
            Return _CategoryList
        End Get
        Set(value As List(Of String))
            _CategoryList = value
            RaisePropertyChanged("ExpenseCategory")
        End Set
    End Property

    ''' <summary>
    ''' Replacing the whole collection re-raises Remove's CanExecute, because CanRemoveExp depends
    ''' on the list count.
    ''' </summary>
    Public Property ListofExpense As ObservableCollection(Of Expense)
        Get
            Return _listofExpenses
        End Get
        Set(value As ObservableCollection(Of Expense))
            _listofExpenses = value
            RaisePropertyChanged("ListofExpense")
            ContextMenuRemove.RaiseCanExecuteChanged()
        End Set
    End Property

    ''' <summary>
    ''' Selected row bound from the view. RemoveExpense uses this one index for both the expense
    ''' list and the pie data, so the two must stay in the same order.
    ''' </summary>
    Public Property ItemIndex As Integer
        Get
            Return _itemindex
        End Get
        Set(value As Integer)
            _itemindex = value
            RaiseErrorsChanged("ItemIndex")
        End Set
    End Property

#End Region

#Region " Context Menu Remove called in Xaml "
    Public Property ContextMenuRemove As DelegateCommand(Of Object)
        Get
            Return m_ContextMenuRemove
        End Get
        Set(value As DelegateCommand(Of Object))
            m_ContextMenuRemove = value
        End Set
    End Property

    ''' <summary>
    ''' Does nothing on an empty list, or with no row selected (ItemIndex -1, as after a removal).
    ''' The price is read from the selected entry before RemoveAt, so
    ''' moving the removal earlier would read the next entry's price. Example: income 1000 with
    ''' expenses 300 and 200 gives a total of 500 and a balance of 500. Removing the 200 entry gives
    ''' a total of 300 and a balance of 700, shown in green.
    ''' </summary>
    Private Sub RemoveExpense()
        If ListofExpense.Count.Equals(0) OrElse ItemIndex < 0 Then

        Else
            'Remove Pie chart Value 
            _valuelist = pieChartData.RemovePieValue(ItemIndex)
            ExpensePieChartKeyValue = _valuelist
            ' remove amount from total expense 
            _totalExpense = TotalExpense - ListofExpense(ItemIndex).Price
            TotalExpense = _totalExpense
            'Add expense to remainingbalance
            _remainingBalance = RemainingBalance + ListofExpense(ItemIndex).Price
            RemainingBalance = _remainingBalance
            'Change Remainingcolor
            If RemainingBalance < 0.0 Then
                _colorExpense = Brushes.Red
            ElseIf RemainingBalance >= 0.0 Then
                _colorExpense = Brushes.Green
            End If
            ' Clearing Price goes through its setter, so AddCommand is re-evaluated and stays
            ' disabled until a price of at least 1 is entered.
            Price = 0.0
            ColorExpense = _colorExpense

            ListofExpense.RemoveAt(ItemIndex)
            ' The report and Remove are enabled only while the list has entries.
            m_ReportCommand.RaiseCanExecuteChanged()
            m_ContextMenuRemove.RaiseCanExecuteChanged()

        End If

    End Sub

    Private Sub DeleteEntry()

    End Sub

    ''' <summary>
    ''' Only the count matters here. The selection is checked inside RemoveExpense.
    ''' </summary>
    Private Function CanRemoveExp() As Boolean
        If ListofExpense.Count.Equals(0) Then
            Return False
        Else
            Return True
        End If
    End Function

#End Region

#Region " Expense Pie Chart "
    ''' <summary> Expense Pie chart key value pair value</summary>
    Public Property ExpensePieChartKeyValue As ObservableCollection(Of KeyValuePair(Of String, Single))
        Get
            Return _valuelist
        End Get
        Set(value As ObservableCollection(Of KeyValuePair(Of String, Single)))
            _valuelist = value
            RaisePropertyChanged("ExpensePieChartKeyValue")
        End Set
    End Property

#End Region

#Region " Set Date "
    ''' <summary> Property for hold current date in string formate </summary>
    ''' <remarks> _currentdate string variable holds the value of the current date</remarks>
    Public Property CurrentDate As String
        Get
            Return _currentdate
        End Get
        Set(value As String)
            _currentdate = value
            RaisePropertyChanged("CurrentDate")
        End Set
    End Property
#End Region

#Region " Remaining Balance "
    ''' <summary>Brush color based on remaining balance on the rectangle</summary>
    Public Property ColorExpense As SolidColorBrush
        Get
            Return _colorExpense
        End Get
        Set(value As SolidColorBrush)
            _colorExpense = value
            RaisePropertyChanged("ColorExpense")
        End Set
    End Property

#End Region

    ''' <summary>Calculate total expense </summary>
    ''' <returns>total expense</returns>
    Private Function GetTotalExpense() As Double
        ' Combines the running total with the model's current price via CalculateTotalExp. This
        ' must run before GetRemainingBalance, which reads TotalExpense.
        _totalExpense = calExpense.TotalExpense(TotalExpense, ExpenseModel.Price)
        TotalExpense = _totalExpense
        Return _totalExpense
    End Function

    ''' <summary> Calculate Remaining Balance </summary>
    Private Function GetRemainingBalance() As Double
        ' Balance.RemaingBalance takes income and the current total. The result then sets the
        ' brush: red below 0, green at 0 or above, so a balance of exactly 0 shows green.
        Dim check As Balance = New Balance()
        If Not (IsNothing(MonthlyAmount)) And IsNumeric(MonthlyAmount) Then
            _remainingBalance = check.RemaingBalance(MonthlyAmount, TotalExpense)
            RemainingBalance = _remainingBalance
            If RemainingBalance < 0.0 Then
                _colorExpense = Brushes.Red
            ElseIf RemainingBalance >= 0.0 Then
                _colorExpense = Brushes.Green
            End If
            ColorExpense = _colorExpense
            Return _remainingBalance
        Else
            ' This path returns 0 without touching RemainingBalance or the brush.
            Return 0.0
        End If
    End Function


#Region " View Report Command "
    Public Property ReportCommand As DelegateCommand(Of Object)
        Get
            Return m_ReportCommand
        End Get
        Set(value As DelegateCommand(Of Object))
            m_ReportCommand = value
        End Set
    End Property


    Public Sub DisplayReport()
        ' The collection object itself is published, so a subscriber holding it sees later adds
        ' and removes.
        eventaggregator.GetEvent(Of ReportClickEvent).Publish(ListofExpense)
    End Sub

    Private Function CanViewReport() As Boolean
        ' Example: after the first successful add the count is 1, and AddExpense's
        ' RaiseCanExecuteChanged enables the report.
        If ListofExpense.Count > 0 Then
            Return True

        Else
            Return False

        End If

    End Function

#End Region

#Region "Add Expense"
    Public Property AddCommand As DelegateCommand(Of Object)
        Get
            Return m_AddCommand
        End Get
        Private Set(value As DelegateCommand(Of Object))
            m_AddCommand = value
        End Set
    End Property

    Private Sub AddExpense()
        ' A price of 0 or less does nothing. CanSubmit already keeps the command disabled below 1.
        If Price > 0.00 Then
            ' Add Category if not presented in the list
            If IsNewCategory(Category) Then
                ListofExpense.Add(New Expense With {
                                  .Price = ExpenseModel.Price,
                                  .Category = ExpenseModel.Category})

                ' The total is updated before the balance, because GetRemainingBalance reads
                ' TotalExpense.
                GetTotalExpense()
                GetRemainingBalance()
                ' The pie entry uses the same category and price as the new list entry, keeping
                ' the list and pie indexes aligned for RemoveExpense.
                _valuelist = pieChartData.PieChartExpenseKeyValuePair(Category, Price)
                ExpensePieChartKeyValue = _valuelist
                ReportCommand.RaiseCanExecuteChanged()
                ContextMenuRemove.RaiseCanExecuteChanged()
            Else
                MessageBox.Show(Category & " already exits in your expense list.", "Duplicate value", MessageBoxButton.OK, MessageBoxImage.Exclamation)
            End If
        End If
    End Sub

    Private Function CanSubmit() As Boolean
        ' Example: income 1000, category Food and price 0.5 fail, because price must be at least
        ' 1. Income 1000, Food and 25 pass.
        If Not IsNothing(MonthlyAmount) And MonthlyAmount >= 1.0 And
           Not IsNothing(Category) And
           Not IsNothing(Price) And Price >= 1.0 And
           IsNumeric(MonthlyAmount) And IsNumeric(Price) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Stops at the first entry whose category is equal to value under case-sensitive
    ''' String.Equals, so Food and food count as different. An empty list returns True.
    ''' </summary>
    Public Function IsNewCategory(value As String) As Boolean
        Dim isNew As Boolean = True
        Dim index As Integer = 0
        While index < ListofExpense.Count
            If ListofExpense(index).Category.Equals(value) Then
                isNew = False
                Exit While
            End If
            index += 1
        End While
        Return isNew
    End Function
#End Region

#Region " Expenses Error information validation "

    Public ReadOnly Property [Error] As String Implements IDataErrorInfo.Error
        Get
            ' No object-level error is reported. Validation is per property only.
            Return Nothing
        End Get
    End Property

    ''' <summary>
    ''' WPF asks this for each bound property name. Only MonthlyAmount is checked, and every other
    ''' name gives Nothing, meaning no error.
    ''' </summary>
    Private ReadOnly Property Item1(columnName As String) As String Implements IDataErrorInfo.Item
        Get
            Dim result As String = Nothing

            Select Case columnName
                Case "MonthlyAmount"
                    result = ValidateMonthlyAmount()
            End Select

            Return result
        End Get
    End Property

    Private Function ValidateMonthlyAmount() As String
        If MonthlyAmount <= 0.0 Then
            ' Zero is flagged here, while IsMonthlyIncomeValid accepts 0. A 0 income is therefore
            ' stored, but shown as an error by this check.
            Return "Monthly income cannot be equal or less than zero"
        Else
            Return String.Empty
        End If
    End Function

    ''' <summary>
    ''' Each check adds its error when it fails and removes it when it passes. Errors from an
    ''' earlier rejected value clear once a later value passes. Example: -5 adds the negative-income
    ''' error and returns False, and a later 200 removes it and returns True.
    ''' </summary>
    Function IsMonthlyIncomeValid(value As Double) As Boolean
        Dim valid As Boolean = True

        If IsNothing(value) Then
            AddError("MonthlyAmount", Nullamount_ERROR, False)
            valid = False
        Else
            RemoveError("MonthlyAmount", Numamount_ERROR)
        End If

        If Not IsNumeric(value) Then
            AddError("MonthlyAmount", Numamount_ERROR, False)
            valid = False
        Else
            RemoveError("MonthlyAmount", Numamount_ERROR)
        End If

        If value < 0.0 Then
            AddError("MonthlyAmount", Negamount_ERROR, False)
            valid = False
        Else
            RemoveError("MonthlyAmount", Negamount_ERROR)
        End If

        Return valid

    End Function

    ''' <summary>
    ''' A message already present is ignored and raises nothing. Errors go to the front and warnings
    ''' to the back, so GetErrors lists errors first.
    ''' </summary>
    Public Sub AddError(ByVal propertyName As String, ByVal [error] As String, ByVal isWarning As Boolean)
        If Not errors.ContainsKey(propertyName) Then errors(propertyName) = New List(Of String)()

        If Not errors(propertyName).Contains([error]) Then
            If isWarning Then
                errors(propertyName).Add([error])
            Else
                errors(propertyName).Insert(0, [error])
            End If
            RaiseErrorsChanged(propertyName)
        End If
    End Sub

    ''' <summary>
    ''' Removing the last message drops the key, so HasErrors turns False once every property is
    ''' clear. A message that isn't present raises no event.
    ''' </summary>
    Public Sub RemoveError(ByVal propertyName As String, ByVal [error] As String)
        Dim propertyErrors As Boolean =
            errors.ContainsKey(propertyName) AndAlso errors(propertyName).Contains([error])
        If propertyErrors Then
            errors(propertyName).Remove([error])

            If errors(propertyName).Count = 0 Then
                errors.Remove(propertyName)
            End If

            RaiseErrorsChanged(propertyName)
        End If
    End Sub

    Public Event ErrorsChanged As EventHandler(Of DataErrorsChangedEventArgs) Implements INotifyDataErrorInfo.ErrorsChanged

    Public Sub RaiseErrorsChanged(ByVal propertyName As String)
        RaiseEvent ErrorsChanged(Me, New DataErrorsChangedEventArgs(propertyName))
    End Sub

    Public Function GetErrors(ByVal propertyName As String) As IEnumerable Implements INotifyDataErrorInfo.GetErrors
        ' Returns Nothing for an empty or unknown name. Otherwise it returns the stored list
        ' itself.
        If Not String.IsNullOrEmpty(propertyName) AndAlso errors.ContainsKey(propertyName) = True Then Return errors(propertyName)
        Return Nothing
    End Function

    Public ReadOnly Property HasErrors As Boolean Implements INotifyDataErrorInfo.HasErrors
        Get
            Return (errors.Count > 0)
        End Get
    End Property
#End Region


End Class
