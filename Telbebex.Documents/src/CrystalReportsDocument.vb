Imports System.IO
Imports Telbebex.Common
Imports Telbebex.Setup
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' One Crystal Reports layout loaded from its file, with the data it prints.
''' </summary>
Public Class CrystalReportsDocument : Implements IDisposable

    Private m_filePath As String
    Private m_reportDocument As New ReportDocument

    Public Sub New(ByVal filePath As String)
        m_filePath = filePath
        m_reportDocument.Load(filePath)
    End Sub

    Public Sub New(ByVal filePath As String, ByVal sourceDataSet As DataSet, ByVal config As Configuration)
        Me.New(filePath)
        m_reportDocument.SetDataSource(sourceDataSet)
    End Sub

    Public ReadOnly Property ReportDocument() As ReportDocument
        Get
            Return m_reportDocument
        End Get
    End Property

    Public Function GetFullFilePath() As String
        Return m_filePath
    End Function

    ''' <summary>
    ''' printerPath is the printer's name; the copies go out collated, all pages.
    ''' </summary>
    Public Sub PrintDocument(ByVal printerPath As String, ByVal copies As Integer)
        m_reportDocument.PrintOptions.PrinterName = printerPath
        m_reportDocument.PrintToPrinter(copies, True, 0, 0)
    End Sub

    ''' <summary>
    ''' The document exported as PDF.
    ''' </summary>
    Public Function ToStream() As MemoryStream
        Return CommonModule.ExportCrystalReport(m_reportDocument, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)
    End Function

    ''' <summary>
    ''' Caption, type, description and author come from the report's summary; its keywords hold
    ''' the country.
    ''' </summary>
    Public Function GetCrystalDocumentDetails() As CrystalDocumentsDetails
        Dim details As New CrystalDocumentsDetails
        With m_reportDocument.SummaryInfo
            details.Caption = .ReportTitle
            details.Type = .ReportSubject
            details.Description = .ReportComments
            details.Author = .ReportAuthor
            details.Country = .KeywordsInReport
        End With
        details.FilePath = Path.GetFileName(m_filePath)
        details.VisualStyle = CommonModule.TDocStyles.Standart
        Return details
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_reportDocument.Close()
        m_reportDocument.Dispose()
    End Sub

    Public Structure CrystalDocumentsDetails
        Dim Caption As String
        Dim Description As String
        Dim Type As String
        Dim FilePath As String
        Dim Country As String
        Dim VisualStyle As CommonModule.TDocStyles
        Dim Author As String
    End Structure

End Class
