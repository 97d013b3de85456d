' Writes the expense list to budget.xml in the working directory. The root is BudgetList, with one
' indented Budget element per expense carrying an ID attribute plus Category and Price children.
' Each call overwrites the file.
Imports System.Xml
Imports System.Xml.XPath
Imports System.IO

Public NotInheritable Class CreateXML

    Public Sub ReportXML(ByVal ListofExpense As ObjectModel.ObservableCollection(Of Expense))
        Dim i As Integer = 0
        Dim id As Integer = 1
        Dim doc As XmlWriter = Nothing
        Dim setting As New XmlWriterSettings
        setting.Indent = True
        setting.NewLineOnAttributes = True
        doc = XmlWriter.Create("budget.xml", setting)

        doc.WriteStartDocument()
        doc.WriteStartElement("BudgetList")
        While i < ListofExpense.Count
            doc.WriteStartElement("Budget")
            ' id runs one ahead of i, so IDs are 1, 2, 3… in list order.
            doc.WriteAttributeString("ID", id)
            doc.WriteElementString("Category", ListofExpense(i).Category)
            ' Price is a Double passed where text is expected, so Visual Basic converts it with
            ' the current culture.
            doc.WriteElementString("Price", ListofExpense(i).Price)
            doc.WriteEndElement()
            i += 1
            id += 1
        End While
        doc.WriteEndElement()

        doc.WriteEndDocument()
        doc.Flush()
        doc.Close()

    End Sub

End Class
