' Holds the report screen's state. DisplayRTFReport builds a FlowDocument from an expense list
' through Report, converts it into the XPS view, passes the list to BudgetXML, and publishes each
' result through bound properties. MailCommand sends the report to the address in EmailReportTo
' and shows the returned text as StatusMessage. ExportCommand saves the report under a fixed name.
' The XPS step reads ReportDocument, so the flow document must be set first, which the order
' inside DisplayRTFReport ensures.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Documents
Imports System.Windows.Xps.Packaging
Imports Infrastructure
Imports Microsoft.Practices.Prism.Commands
Imports System.Collections.ObjectModel

Public Class ReportViewModel
    Inherits ViewModelBase
    Private reportObject As Object
    Private XPSReport As Object
    Private m_MailCommand As DelegateCommand(Of Object)
    Private m_ExportCommand As DelegateCommand(Of Object)
    Private RFTReport As FlowDocument
    Private report As Report
    Private EmailFrom As String
    Private EmailTo As String
    Private VisibleBar As Boolean = False
    Private Message As String

    ''' <summary>
    ''' One Report instance serves building, converting, emailing and saving.
    ''' </summary>
    Public Sub New()
        report = New Report()
        MailCommand = New DelegateCommand(Of Object)(AddressOf SendEmail, AddressOf CanEmail)
        ExportCommand = New DelegateCommand(Of Object)(AddressOf ExportReport, AddressOf CanExport)
    End Sub

#Region " Email protocal "
    Public Property MailCommand As DelegateCommand(Of Object)
        Get
            Return m_MailCommand
        End Get
        Set(value As DelegateCommand(Of Object))
            m_MailCommand = value
        End Set
    End Property

    Public Property EmailReportTo As String
        Get
            Return EmailTo
        End Get
        Set(value As String)
            EmailTo = value
            RaisePropertyChanged("EmailReportTo")
            ' Mail enablement depends on this address, so CanEmail is re-evaluated on every
            ' change.
            MailCommand.RaiseCanExecuteChanged()
        End Set
    End Property

    ''' <summary>
    ''' Nothing or an empty address disables mailing; an empty recipient would make the send throw.
    ''' </summary>
    Public Function CanEmail() As Boolean
        If String.IsNullOrEmpty(EmailReportTo) Then Return False Else Return True
    End Function

    Public Property StatusMessage As String
        Get
            Return Message
        End Get
        Set(value As String)
            Message = value
            RaisePropertyChanged("StatusMessage")
        End Set
    End Property

    Public Sub SendEmail()
        ' The text returned by Report.EmailReport becomes the status shown in the view.
        Message = report.EmailReport(EmailTo)
        StatusMessage = Message
    End Sub
#End Region

#Region " Save Command "
    Public Property ExportCommand As DelegateCommand(Of Object)
        Get
            Return m_ExportCommand
        End Get
        Set(value As DelegateCommand(Of Object))
            m_ExportCommand = value
        End Set
    End Property
    Private Sub ExportReport()
        ' Saves under the same base name on every call. CanExport always returns True, so the
        ' command is always enabled.
        report.SaveReport("FinancialOutlook_ExpenseReport")

    End Sub
    Public Function CanExport()
        Return True
    End Function

#End Region

#Region " Report View XPS "
    Public Property ReportDocumentXPS As Object
        Get
            Return XPSReport
        End Get
        Set(value As Object)
            XPSReport = value
            RaisePropertyChanged("ReportDocumentXPS")
        End Set
    End Property
#End Region

#Region "Report View RTF"
    Public Property ReportDocument As FlowDocument
        Get
            Return RFTReport
        End Get
        Set(value As FlowDocument)
            RFTReport = value
            RaisePropertyChanged("ReportDocument")
        End Set
    End Property
#End Region

#Region " Report function call"
    ''' <summary> Display RTF Report</summary>
    ''' <returns>Report in Rich text format</returns>
    Public Function DisplayRTFReport(listOfExpense As System.Collections.ObjectModel.ObservableCollection(Of Expense))
        ' Order matters: the flow document must be stored in ReportDocument before
        ' DisplayXPSReport converts it.
        RFTReport = report.FinanceReport(listOfExpense)
        ReportDocument = RFTReport
        DisplayXPSReport()
        CreateXMLReport(listOfExpense)
        Return ReportDocument
    End Function

    ''' <summary> Display report in XPS format</summary>
    Public Function DisplayXPSReport()
        ' Converts whatever ReportDocument currently holds, so it reflects the most recent
        ' DisplayRTFReport call.
        XPSReport = report.FlowDocumentToXPS(ReportDocument)
        ReportDocumentXPS = XPSReport
        Return ReportDocumentXPS
    End Function

#End Region

#Region " Export Expense Data "
    ''' <summary>Export Expense Data</summary>
    ''' <param name="listOfExpense">Expense list for report</param>
    Public Sub CreateXMLReport(listOfExpense As System.Collections.ObjectModel.ObservableCollection(Of Expense))
        ' Hands the same expense list used for the displayed report to Report.BudgetXML.
        report.BudgetXML(listOfExpense)
    End Sub
#End Region

End Class
