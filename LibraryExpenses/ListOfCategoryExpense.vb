' Supplies a fixed set of expense category names in alphabetical order, building the list again on
' each call to its one method.
Imports System.Collections.Generic

#Region "LibrariesExpenses"
Public NotInheritable Class ListOfCategoryExpense
    Private CategoryList As List(Of String)
    Public Function ExpenseCategory() As List(Of String)
        ' A new list replaces the field on every call, so a list handed out earlier is not changed
        ' by later calls and never gathers duplicate names.
        CategoryList = New List(Of String)
        CategoryList.Add("Fuel")
        CategoryList.Add("Leasing")
        CategoryList.Add("Maintenance")
        CategoryList.Add("Transit")
        CategoryList.Add("Electricity")
        CategoryList.Add("Trash")
        CategoryList.Add("Cable")
        CategoryList.Add("Gas")
        CategoryList.Add("Water")
        CategoryList.Add("Dining out")
        CategoryList.Add("Movies")
        CategoryList.Add("Recreation")
        CategoryList.Add("Rent")
        CategoryList.Add("Groceries")
        CategoryList.Add("Home Phone")
        CategoryList.Add("Cellphone")
        CategoryList.Add("Internet")
        CategoryList.Add("Clothings")
        CategoryList.Add("Shoes")
        CategoryList.Add("Mortgage")
        CategoryList.Add("Health Costs")
        CategoryList.Add("Tax Property")
        CategoryList.Add("Charity")
        CategoryList.Add("Saving Contribution")
        CategoryList.Add("Home Improvement")
        CategoryList.Add("Sport Membership")
        CategoryList.Add("Group Membership")
        CategoryList.Add("Auto Insurance")
        CategoryList.Add("Home Insurance")
        CategoryList.Add("Health Insurance")
        CategoryList.Add("Life Insurance")
        CategoryList.Add("Personal Loans")
        CategoryList.Add("Student Loans")
        ' Sorts the 33 names with the default string comparer, so the returned list starts with
        ' Auto Insurance and ends with Water.
        CategoryList.Sort()
        Return CategoryList

    End Function

End Class
#End Region
