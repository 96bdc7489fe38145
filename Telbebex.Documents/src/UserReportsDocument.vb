' Runs a user-defined report whose settings live in an .xml or .mur file, paired with a Crystal
' Reports .rpt file of the same base name. The constructor works out the .rpt path and checks that
' both files exist. Print and Preview share one flow: read a MetaDocument, set up a filter form,
' run the SQL the form produces, and bind the first result table as "SourceTable" into a
' CrystalReportsDocument. Each then prints, shows, or exports the report as PDF and queues an
' email. GetUserDocumentsDetails merges header data from both files, and each method disposes the
' forms and report documents it creates in its Finally block.
Option Strict On
Option Explicit On

Imports System.IO

Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls.ErrorReport
Imports Telbebex.Data
Imports Telbebex.Reports.UsersReports
Imports Telbebex.Reports.BaseClasses
Imports Telbebex.Resources
Imports Telbebex.Setup

Public Class UserReportsDocument : Implements IDisposable

    'The path of the file where the document settings are stored
    Private reportFilePath As String

    'The path of the file to load the document
    Private documentFilePath As String

    ''' <summary>
    ''' Optional in the constructor, so it stays Nothing when the caller passes no database; Print
    ''' and Preview use it both for the filter form and for running the query.
    ''' </summary>
    Private m_database As Database
    Private m_config As Configuration

#Region "New"
    Public Sub New(ByVal filePath As String, ByVal config As Configuration,
                   Optional ByVal dbApp As Database = Nothing)

        m_config = config
        m_database = dbApp
        reportFilePath = filePath

        ' Only the last three characters are swapped, so "C:\r\sales.xml" becomes
        ' "C:\r\sales.rpt"; ToLower lets "SALES.XML" match as well. Any other ending leaves
        ' documentFilePath as Nothing, and File.Exists then returns False, so the second check
        ' throws.
        If reportFilePath.ToLower.EndsWith("xml") Or reportFilePath.ToLower.EndsWith("mur") Then
            documentFilePath = reportFilePath.Substring(0, reportFilePath.Length - 3) & "rpt"
        End If

        ' The settings file is checked first, so when both files are missing the error names the
        ' settings file.
        If Not File.Exists(reportFilePath) Then
            Throw New Exception("File " & reportFilePath & " not found.")
        End If
        If Not File.Exists(documentFilePath) Then
            Throw New Exception("File " & documentFilePath & " not found.")
        End If
    End Sub
#End Region

#Region "Methods"
    'IDisposable
    Private disposedValue As Boolean = False       ' To detect redundant calls
    ''' <summary>
    ''' The class holds no unmanaged resources, so this only records that disposal has happened; the
    ''' flag is set even on repeated calls.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' The report is printed with the chosen mode. The query runs with the SQL the filter form
    ''' holds after its dialog closes with OK; a cancelled dialog prints nothing.
    ''' </summary>
    Public Sub Print(ByVal printerName As String, ByVal copies As Integer, _
                        Optional ByVal exportPDFFilePath As String = "", _
                        Optional ByRef printAndSendEmail As PrintAndSendEmail = Common.CommonModule.PrintAndSendEmail.Print)

        Dim _reportDocument As CrystalReportsDocument = Nothing
        Dim filterForm As UsersReportsFilterForm = Nothing
        Try
            ' Returns before Busy is set or any form is created, so this mode has no side effects.
            If printAndSendEmail = PrintAndSendEmail.DontPrintAndDontSendEmail Then
                Exit Sub
            End If

            Common.CommonModule.Busy(True)
            Dim metaDocument As New Reports.UsersReports.MetaDocument(reportFilePath, m_config)
            ' A settings file that yields an empty caption is treated as unreadable; the
            ' IOException is caught below and reported through ShowError.
            If metaDocument Is Nothing Or String.IsNullOrEmpty(metaDocument.Caption) Then
                Throw New System.IO.IOException("I/O error occurred while attempting to read " & _
                  reportFilePath & ".")
            End If

            ' The same Database instance is passed for both database parameters of the filter
            ' form.
            filterForm = New UsersReportsFilterForm(m_database, m_database, m_config)
            With filterForm
                .ReportID = reportFilePath
                .MetaDocument = metaDocument
                .TaskPaneResultCommands = metaDocument.DinamicCommands
                .DinamicColumns = metaDocument.Columns
                ' A cancelled dialog leaves the Try early, but the Finally block still disposes
                ' the filter form.
                If .ShowDialog() <> DialogResult.OK Then Exit Sub
            End With

            Common.CommonModule.Busy(True)

            Dim sourceDataSet As New DataSet("ReportsResult")

            ' The DataSet created above is replaced by the one ExecuteDataset returns, so its
            ' "ReportsResult" name does not carry over.
            sourceDataSet = m_database.ExecuteDataset(filterForm.ExecutedSQL)
            ' Only the first table is renamed and handed to the report. A result with no tables
            ' throws here and ends in the Catch block.
            sourceDataSet.Tables(0).TableName = "SourceTable"

            _reportDocument = New CrystalReportsDocument(documentFilePath, sourceDataSet, m_config)

            ' SendEmail alone skips the printer; Print and PrintAndSendEmail both print before any
            ' email step.
            If printAndSendEmail = PrintAndSendEmail.PrintAndSendEmail _
                OrElse printAndSendEmail = PrintAndSendEmail.Print Then
                _reportDocument.PrintDocument(printerName, copies)
            End If

            If printAndSendEmail = PrintAndSendEmail.PrintAndSendEmail _
                                   OrElse printAndSendEmail = PrintAndSendEmail.SendEmail Then
                ' The viewer is shown modally only when the report defines parameter fields, and
                ' this happens before the PDF export.
                If _reportDocument.ReportDocument.ParameterFields.Count > 0 Then
                    Dim crystalReportsForm As New CrystalReportsForm(_reportDocument, "")
                    crystalReportsForm.ShowDialog()
                    crystalReportsForm.Dispose()
                End If

                ' The PDF is exported into the shared EmailProperties, which the caller is
                ' expected to have filled with the other mail fields.
                EmailProperties.AttachmentStream = ExportCrystalReport(_reportDocument.ReportDocument, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)

                ' A clone is queued and EmailProperties is then reset. The queued copy keeps this
                ' attachment, and the next document starts from empty fields.
                EmailQueue.Enqueue(EmailProperties.Clone)
                EmailProperties = New Common.EmailFields

                ' SendMailTask runs on a thread-pool thread, so Print returns without waiting for
                ' the mail to go out.
                Threading.ThreadPool.QueueUserWorkItem(AddressOf Email.SendMailTask)

                EmailHasBeenSent(printAndSendEmail)
            End If
        Catch ex As Exception
            If printAndSendEmail = PrintAndSendEmail.PrintAndSendEmail _
                                   OrElse printAndSendEmail = PrintAndSendEmail.SendEmail Then
                ' For the email modes, a red status message naming the attachment file is shown in
                ' addition to the general error report.
                SetMDITempStatusWithColor.Invoke(String.Format(Dictionary.GetResource("strErrorEmailSend"), EmailProperties.AttachmentFileName), Drawing.Color.Red)
            End If
            ShowError(ex, "Documents.UserReportsDocument.Print()", "")
        Finally
            ' The report document is disposed before the filter form; both may still be Nothing if
            ' the failure came early.
            If _reportDocument IsNot Nothing Then _reportDocument.Dispose()
            If filterForm IsNot Nothing Then filterForm.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' printTable chooses which viewer constructor is used, and noFilters runs the filter form's
    ''' query without showing its dialog.
    ''' </summary>
    Public Sub Preview(Optional ByVal printTable As DataTable = Nothing, _
                       Optional ByRef printAndSendEmail As PrintAndSendEmail = Common.CommonModule.PrintAndSendEmail.Print, _
                       Optional ByVal noFilters As Boolean = False)

        'Fix CrystalDecisions.CrystalReports.Engine.ReportDocument RptDoc objects
        'are not properly disposed when converted to disposable CrystalReportsDocument objects

        Dim filterForm As UsersReportsFilterForm = Nothing
        Dim crystalReportsForm As CrystalReportsForm = Nothing
        Dim _reportDocument As CrystalReportsDocument = Nothing
        Dim filterFormResult As DialogResult

        Try
            If printAndSendEmail = PrintAndSendEmail.DontPrintAndDontSendEmail Then
                Exit Sub
            End If

            Common.CommonModule.Busy(True)
            Dim metaDocument As New Reports.UsersReports.MetaDocument(reportFilePath, m_config)
            If metaDocument Is Nothing Or String.IsNullOrEmpty(metaDocument.Caption) Then
                Throw New System.IO.IOException("I/O error occurred while attempting to read " & _
                  reportFilePath & ".")
            End If

            ' Starts as Cancel, so a failure before the form sets a result never counts as
            ' accepted.
            filterFormResult = DialogResult.Cancel

            filterForm = New UsersReportsFilterForm(m_database, m_database, m_config)
            With filterForm
                .ReportID = reportFilePath
                .MetaDocument = metaDocument
                .TaskPaneResultCommands = metaDocument.DinamicCommands
                .DinamicColumns = metaDocument.Columns
                ' Controls must be loaded before DirectReportExecution can build the SQL; the
                ' result is then treated as if OK had been pressed.
                If noFilters Then
                    filterForm.LoadControls()
                    filterForm.DirectReportExecution()
                    filterFormResult = DialogResult.OK
                Else
                    filterFormResult = .ShowDialog()
                End If
            End With

            Common.CommonModule.Busy(True)

            ' Unlike Print, an OK result with an empty ExecutedSQL also skips the query, so
            ' nothing is shown or sent.
            If filterFormResult = DialogResult.OK _
               AndAlso filterForm.ExecutedSQL <> String.Empty Then

                Dim sourceDataSet As New DataSet("ReportsResult")
                sourceDataSet = m_database.ExecuteDataset(filterForm.ExecutedSQL)
                sourceDataSet.Tables(0).TableName = "SourceTable"

                _reportDocument = New CrystalReportsDocument(documentFilePath, sourceDataSet, m_config)

                ' Without printTable the viewer gets the report caption from the settings file;
                ' with it, the viewer receives the table instead.
                If printTable Is Nothing Then
                    crystalReportsForm = New CrystalReportsForm(_reportDocument, metaDocument.Caption)
                Else
                    crystalReportsForm = New CrystalReportsForm(_reportDocument, printTable)
                End If

                ' The viewer is shown for Print and PrintAndSendEmail; SendEmail alone skips it
                ' unless parameters are needed.
                If printAndSendEmail = PrintAndSendEmail.Print _
                    OrElse printAndSendEmail = PrintAndSendEmail.PrintAndSendEmail Then
                    crystalReportsForm.ShowDialog()
                End If

                If printAndSendEmail = PrintAndSendEmail.PrintAndSendEmail _
                                       OrElse printAndSendEmail = PrintAndSendEmail.SendEmail Then
                    ' For PrintAndSendEmail the viewer was already shown above, so only SendEmail
                    ' with parameter fields opens it here.
                    If printAndSendEmail = PrintAndSendEmail.SendEmail AndAlso _
                       _reportDocument.ReportDocument.ParameterFields.Count > 0 Then
                        crystalReportsForm.ShowDialog()
                    End If

                    EmailProperties.AttachmentStream = ExportCrystalReport(_reportDocument.ReportDocument, CrystalDecisions.Shared.ExportFormatType.PortableDocFormat)

                    EmailQueue.Enqueue(EmailProperties.Clone)
                    EmailProperties = New Common.EmailFields

                    Threading.ThreadPool.QueueUserWorkItem(AddressOf Email.SendMailTask)

                    EmailHasBeenSent(printAndSendEmail)
                End If

            End If
        Catch ex As Exception
            If printAndSendEmail = PrintAndSendEmail.PrintAndSendEmail _
                OrElse printAndSendEmail = PrintAndSendEmail.SendEmail Then
                SetMDITempStatusWithColor.Invoke(String.Format(Dictionary.GetResource("strErrorEmailSend"), EmailProperties.AttachmentFileName), Drawing.Color.Red)
            End If
            ShowError(ex, "Documents.UserReportsDocument.Preview(printTable)", "")
        Finally
            ' Disposed in reverse order of creation: viewer, report document, then filter form.
            If crystalReportsForm IsNot Nothing Then crystalReportsForm.Dispose()
            If _reportDocument IsNot Nothing Then _reportDocument.Dispose()
            If filterForm IsNot Nothing Then filterForm.Dispose()
        End Try

    End Sub
#End Region

#Region "Functions"
    ''' <summary>
    ''' Combines details read from the settings file through UserReport with those read from the
    ''' .rpt file, without running the report.
    ''' </summary>
    Public Function GetUserDocumentsDetails() As UserDocumentDetails

        Dim userDocumentDetails As New UserDocumentDetails

        Dim userReport As New UserReport(reportFilePath)
        Dim userReportDetails As UserReport.UserReportDetails = userReport.GetUserReportDetails()

        ' Created outside the Try block; once it exists, the Finally block disposes it even if
        ' reading its details fails.
        Dim crystalReportsDocument As New CrystalReportsDocument(documentFilePath)
        Try
            Dim crystalDocumentDetails As CrystalReportsDocument.CrystalDocumentsDetails = crystalReportsDocument.GetCrystalDocumentDetails()

            Dim tempCountry As String = crystalDocumentDetails.Country
            ' The country stored in the .rpt takes precedence. For example, an empty .rpt country
            ' with "DE" in the settings file yields "DE".
            If tempCountry = String.Empty Then
                tempCountry = userReportDetails.Country
            End If

            ' Only the file name is kept; the directory part of the path is dropped.
            userDocumentDetails.FilePath = Path.GetFileName(reportFilePath)
            ' Fixed to DataAndChart for every user report, whatever the files contain.
            userDocumentDetails.ViewType = Common.CommonModule.ReportResultViewType.DataAndChart
            userDocumentDetails.Caption = userReportDetails.Caption
            userDocumentDetails.Type = userReportDetails.Type
            userDocumentDetails.Description = userReportDetails.Description
            userDocumentDetails.UserLevel = userReportDetails.UserLevel
            userDocumentDetails.DatabaseType = userReportDetails.DatabaseType
            userDocumentDetails.Country = tempCountry
            userDocumentDetails.VisualStyle = crystalDocumentDetails.VisualStyle
            userDocumentDetails.NoFilters = userReportDetails.NoFilters
        Finally
            crystalReportsDocument.Dispose()
        End Try
        Return userDocumentDetails
    End Function
#End Region

#Region "Types"
    ''' <summary>
    ''' Value type filled field by field by GetUserDocumentsDetails; fields it does not set keep
    ''' their default values.
    ''' </summary>
    Public Structure UserDocumentDetails

        Dim Caption As String
        Dim Description As String
        Dim Type As String
        Dim FilePath As String
        Dim Country As String
        Dim VisualStyle As TDocStyles
        Dim DatabaseType As DatabaseType
        Dim UserLevel As Integer
        Dim ViewType As ReportResultViewType
        Dim NoFilters As Boolean

    End Structure
#End Region

End Class
