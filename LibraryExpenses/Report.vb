#Region "libraries"
Imports System.Collections.ObjectModel
Imports System.Printing
Imports System.IO
Imports System.Windows
Imports System.Windows.Media
Imports Microsoft.Win32
Imports System.Windows.Documents
Imports System.Windows.Xps
Imports System.Windows.Xps.Packaging
#End Region

#Region "Namespace LibraryExpenses"
Public NotInheritable Class Report
Inherits MarshalByRefObject

#Region "Table Report"
    Private flowDoc As FlowDocument

    ''' <summary>
    ''' Generates current date
    ''' </summary>
    ''' <returns> Current date in the expected format, for example: October 10, 2010 </returns> 
    Private Function GetCurrentDate() As String

        ' The month name comes from the current culture; under English, 10 October 2010 gives
        ' "October 10, 2010".
        Return String.Format("{0:MMMM dd, yyyy}", DateTime.Now)

    End Function

    ''' <summary>
    ''' Generates FlowDocument
    ''' </summary>
    ''' <returns> Table report</returns> 
    Public Function FinanceReport(ByVal ListofExpense As ObservableCollection(Of Expense)) As FlowDocument
        ' Rows 0 and 1 are the title and column header rows, so the first expense row goes at
        ' index 2.
        Dim Counter As Integer = 2
        Dim Total As Double = 0
        ' SaveReport writes this field, so FinanceReport must run before a report can be saved.
        flowDoc = New FlowDocument
        Dim TitleReport As New Paragraph
        Dim DateReport As New Paragraph

        Dim titleTable As New Table
        TitleReport.Inlines.Add(New Bold(New Run("Budget report")))
        DateReport.Inlines.Add(New Run("Generated on: " & GetCurrentDate()))

        'Adding the information
        flowDoc.Blocks.Add(TitleReport)
        flowDoc.Blocks.Add(DateReport)
        ' The table is added before it is filled; because the document holds the same object, rows
        ' added later still appear.
        flowDoc.Blocks.Add(titleTable)

        titleTable.CellSpacing = 10
        titleTable.Background = Brushes.Gray

        'Adding a RowGroup to hold a Header and a Body
        titleTable.RowGroups.Add(New TableRowGroup)

        'Add a row to the body
        titleTable.RowGroups(0).Rows.Add(New TableRow)

        'Assign the new row to a variable to simplify the code
        Dim currentRow As TableRow = titleTable.RowGroups(0).Rows(0)
        currentRow.Background = Brushes.DarkBlue
        currentRow.Foreground = Brushes.White
        currentRow.FontSize = 12
        currentRow.FontWeight = FontWeights.Bold

        currentRow.Cells.Add(New TableCell(New Paragraph(New Run("Table view"))))
        ' The title cell spans both the Category and Price columns.
        currentRow.Cells(0).ColumnSpan = 2

        'Add a second data row with 2 cells
        titleTable.RowGroups(0).Rows.Add(New TableRow)
        currentRow = titleTable.RowGroups(0).Rows(1)
        currentRow.FontSize = 14
        currentRow.FontWeight = FontWeights.Bold
        currentRow.Cells.Add(New TableCell(New Paragraph(New Run("Category"))))
        currentRow.Cells.Add(New TableCell(New Paragraph(New Run("Price"))))
        Dim Index As Integer = 0
        'Adding rows and columns
        While Index < ListofExpense.Count
            titleTable.RowGroups(0).Rows.Add(New TableRow)

            currentRow = titleTable.RowGroups(0).Rows(Counter)
            currentRow.Background = Brushes.White
            currentRow.Foreground = Brushes.Black
            currentRow.FontSize = 12
            currentRow.FontWeight = FontWeights.Normal

            currentRow.Cells.Add(New TableCell(New Paragraph(New Run(ListofExpense(Index).Category))))
            ' "C" formats with the current culture's currency symbol and decimals, while Total
            ' adds up the unformatted prices.
            currentRow.Cells.Add(New TableCell(New Paragraph(New Run(ListofExpense(Index).Price.ToString("C")))))
            Total += ListofExpense(Index).Price
            Counter += 1
            Index += 1
        End While

        ' Counter now equals ListofExpense.Count + 2, the index of this total row; an empty list
        ' puts the total right after the header and shows zero.
        titleTable.RowGroups(0).Rows.Add(New TableRow)

        currentRow = titleTable.RowGroups(0).Rows(Counter)
        currentRow.Background = Brushes.LightGray

        ' Sets font styles applied to all the text in our row.
        currentRow.FontSize = 18
        currentRow.FontWeight = FontWeights.Normal

        currentRow.Cells.Add(New TableCell(New Paragraph(New Run("Total: " & Total.ToString("C")))))

        Return flowDoc

    End Function
#End Region

#Region "Save Report"
    ''' <summary>
    ''' Generates FlowDocument view to Fixed document
    ''' </summary>
    ''' <returns> FixedDocument report </returns> 
    Public Function FlowDocumentToXPS(flowDocument As FlowDocument) As FixedDocumentSequence

        ' GetTempFileName creates an empty file, which is deleted so XpsDocument can create the
        ' package at that path itself.
        Dim filename As String = System.IO.Path.GetTempFileName()

        If System.IO.File.Exists(filename) Then
            System.IO.File.Delete(filename)
        End If
        Dim xpsd As New XpsDocument(filename, FileAccess.ReadWrite)
        Try

            Dim xw As XpsDocumentWriter = XpsDocument.CreateXpsDocumentWriter(xpsd)
            xw.Write(CType(flowDocument, IDocumentPaginatorSource).DocumentPaginator)
            Return xpsd.GetFixedDocumentSequence()
        Catch exc As Exception
            ' On any failure the message is shown and Nothing is returned, so callers must handle
            ' Nothing. The unused package is closed and its temp file deleted. On success it stays
            ' open, as the returned document reads its pages from it.
            MsgBox(exc.Message)
            xpsd.Close()
            System.IO.File.Delete(filename)
        End Try

        Return Nothing

    End Function

    ''' <summary>
    ''' It creates an expense report xml file for future reference.
    ''' </summary>
    ''' <param name="ListofExpense"> It contains the information the client requested to save.</param> 

    Public Sub BudgetXML(ByVal ListofExpense As ObservableCollection(Of Expense))

        Dim CreateXmlReport As New CreateXML

        ' The XML is written on a thread pool thread, so this returns before the file is written.
        System.Threading.ThreadPool.QueueUserWorkItem(Sub() CreateXmlReport.ReportXML(ListofExpense))

    End Sub
#End Region

#Region "Email"

    ''' <summary>
    ''' It responsible to email the client. it call EmailXML class which contained the body of the msg and  the attachment.
    ''' </summary>
    ''' <param name="recepient">Client</param> 
    ''' <returns> The method returns the status message to inform the client if the email msg was sent or not </returns> 

    Public Function EmailReport(recepient As String) As String

        Dim EmailContent As New EmailXML

        ' The send runs here, not on the thread pool, so statusmsg is read only after it ends.
        EmailContent.EmailXMLToUser(recepient)
        Return EmailContent.statusmsg

    End Function

#End Region

    Public Sub SaveReport(expenseReport As String)

        Dim DialogSave As New SaveFileDialog
        DialogSave.Filter = "rft file (*.rtf)|*.rtf"
        DialogSave.FilterIndex = 2
        DialogSave.RestoreDirectory = True
        ' This only suggests a file name; the path picked in the dialog is what gets written.
        DialogSave.FileName = expenseReport & ".rtf"
        ' ShowDialog returns a nullable Boolean; cancelling or closing the dialog writes nothing.
        If DialogSave.ShowDialog() = True Then

            ' Create truncates an existing file, so no bytes of a longer earlier report remain.
            Using fStream As New FileStream(DialogSave.FileName, FileMode.Create, FileAccess.ReadWrite)
                Dim texrange As New TextRange(flowDoc.ContentStart, flowDoc.ContentEnd)
                texrange.Save(fStream, DataFormats.Rtf)
            End Using

        End If
    End Sub

    End Class
#End Region
