' Keeps an in-memory list of expenses that AddExpense appends to, and GetTotal sums their prices
' on demand.
Imports System.Collections.ObjectModel

Public Class ApplicationPresenter

    Private ReadOnly model As Expense
    Dim ListOfExpense As New ObservableCollection(Of Expense)

    Public Sub New()
    End Sub

    Public Sub AddExpense(expense As Expense)
        ListOfExpense.Add(expense)
    End Sub

    ''' <summary>
    ''' Adds up Price over every expense in list order; an empty list gives 0.0.
    ''' </summary>
    Public Function GetTotal() As Double

        Dim Total As Double
        Dim index As Integer
        Total = 0.0
        index = 0
        Do While index < ListOfExpense.Count
            Total += ListOfExpense(index).Price
            index += 1
        Loop
        Return Total
    End Function

End Class
