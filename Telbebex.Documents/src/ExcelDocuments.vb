' Opens an Excel workbook through COM automation and hands it a parameter through its
' PassParameter macro. Depending on the PrintAndSendEmail mode, it then prints the workbook,
' exports it to PDF for a queued e-mail, or does both. The constructor attaches to a running Excel
' or starts one, and switches the thread culture to en-US. The print methods and Dispose restore
' that culture, and ReleaseExcel quits only an Excel this object started. The expected call order
' is New, then one print method, then Dispose. The shared helpers read catalogue details from .xls
' files with the xlsgen library, without starting Excel.
Imports Microsoft.Office.Interop.Excel
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports System.IO
Imports xlsgen
Imports System.Globalization
Imports System.Threading

Public Class ExcelDocument : Implements IDisposable
''' <summary>
''' Set once Dispose(Boolean) has run, so the culture restore and ReleaseExcel happen at most once
''' per object.
''' </summary>
Private disposedValue As Boolean
''' <summary>
''' Thread culture in effect before the constructor switched to en-US. It stays Nothing when the
''' file did not exist, and then nothing is restored.
''' </summary>
Private currentCulture As CultureInfo
Private m_xlsApp As Microsoft.Office.Interop.Excel.Application
Private m_xlsWbk As Workbook
''' <summary>
''' True only when the constructor created the Excel instance. It decides whether ReleaseExcel quits
''' Excel or only closes the workbook.
''' </summary>
Private m_startedApp As Boolean

Public Sub New(ByVal filePath As String, Optional ByVal printAndSendEmail As PrintAndSendEmail = PrintAndSendEmail.None)
    Try
        disposedValue = False
        If File.Exists(filePath) Then
            currentCulture = Thread.CurrentThread.CurrentCulture
            ' Every Excel call below runs under en-US. The previous culture was saved just above
            ' so it can be put back later.
            Thread.CurrentThread.CurrentCulture = CultureInfo.CreateSpecificCulture("en-US")
            Try
                ' GetActiveObject throws COMException when no Excel is running (Mono, which
                ' keeps no running objects, throws NotImplementedException), and a new
                ' instance is started instead. The instance found here may be one the user
                ' opened, so Dispose quits only an instance started here.
                m_xlsApp = CType(System.Runtime.InteropServices.Marshal.GetActiveObject("Excel.Application"), _
                    Microsoft.Office.Interop.Excel.Application)
            Catch ex As Exception When TypeOf ex Is System.Runtime.InteropServices.COMException OrElse TypeOf ex Is NotImplementedException
                m_xlsApp = New Microsoft.Office.Interop.Excel.Application
                m_startedApp = True
            End Try
            ' Preview hides Excel, since only the exported PDF is used afterwards. Print leaves
            ' visibility as it was, and every other mode, such as None or Email, shows the window.
            If printAndSendEmail = PrintAndSendEmail.Preview Then
                m_xlsApp.Visible = False
            ElseIf Not printAndSendEmail = PrintAndSendEmail.Print Then
                m_xlsApp.Visible = True
            End If
            ' If opening fails, m_xlsWbk stays Nothing. Both print methods check for that before
            ' touching Excel.
            m_xlsWbk = m_xlsApp.Workbooks.Open(filePath)
        Else
            ' A missing file is reported rather than thrown, and Dispose runs at once. With no
            ' workbook and no started instance, it has nothing to release.
            ErrorReport.ShowError(New FileNotFoundException("File not found.", filePath), _
            "Telbebex.Documents.Outputs.ExcelDocuments.New(" & filePath & ")", "")
            Dispose()
        End If
    Catch ex As ComponentModel.Win32Exception
        ' The constructor never throws, and the caller gets an object even when opening
        ' failed; the print methods then only dispose it.
        ErrorReport.ShowError(ex, "Telbebex.Documents.Outputs.ExcelDocuments.New(" & filePath & ")", "")
    Catch ex As Exception
        ErrorReport.ShowError(ex, "Telbebex.Documents.Outputs.ExcelDocuments.New(" & filePath & ")", "")
    End Try
End Sub
' IDisposable
Protected Overridable Sub Dispose(ByVal disposing As Boolean)
    If Not Me.disposedValue Then
        If disposing Then
        End If
        ' Restores the culture saved by the constructor unless it is already current, since a
        ' print method may have restored it earlier.
        If currentCulture IsNot Nothing AndAlso Thread.CurrentThread.CurrentCulture IsNot currentCulture Then
            Thread.CurrentThread.CurrentCulture = currentCulture
        End If
        ReleaseExcel()
    End If
    Me.disposedValue = True
End Sub

''' <summary>
''' Quits an Excel started here. In an instance the user opened, only this workbook is closed,
''' once.
''' </summary>
Private Sub ReleaseExcel()
    If m_startedApp Then
        m_xlsApp.Quit()
    ElseIf m_xlsWbk IsNot Nothing Then
        m_xlsWbk.Close(False)
        m_xlsWbk = Nothing
    End If
End Sub
#Region " IDisposable Support "
' Do not change or add Overridable to these methods.
' Put cleanup code in Dispose(ByVal disposing As Boolean).
Public Sub Dispose() Implements IDisposable.Dispose
    Dispose(True)
    GC.SuppressFinalize(Me)
End Sub
#End Region

Public Sub PrintDocument(ByVal param As String, ByVal printerName As String, ByVal copies As Integer, _
                    Optional ByVal exportPDFFilePath As String = "", Optional ByRef printAndSendEmail As PrintAndSendEmail = PrintAndSendEmail.None)
    ' The constructor has already reported a workbook it could not open.
    If m_xlsWbk Is Nothing Then Dispose() : Return
    ' When param has non-blank text, it is sent to the workbook's PassParameter macro. Any
    ' failure, such as a workbook without that macro, is ignored and printing goes on.
    If param <> String.Empty Then
        Try
            If Not String.IsNullOrEmpty(param.Trim) Then
                m_xlsApp.ActiveWorkbook.Application.Run("PassParameter", param)
            End If
        Catch ex As Exception

        End Try
    End If

    If printAndSendEmail = PrintAndSendEmail.None OrElse printAndSendEmail = PrintAndSendEmail.Email Then
        ' Only None and Email print, using the first workbook of the Excel instance, the given
        ' number of copies and printerName as the active printer. Preview produces only the PDF.
        m_xlsApp.Workbooks.Item(1).PrintOut(, , copies, , printerName)
    End If

    Try
        If printAndSendEmail = PrintAndSendEmail.Email OrElse printAndSendEmail = PrintAndSendEmail.Preview Then
            If Not String.IsNullOrEmpty(exportPDFFilePath) Then
                ' Exports the workbook as a minimum-quality PDF. The final False keeps the PDF
                ' from opening after it is published.
                m_xlsWbk.ExportAsFixedFormat(XlFixedFormatType.xlTypePDF, exportPDFFilePath, XlFixedFormatQuality.xlQualityMinimum, , , , , False)
            End If

            If printAndSendEmail = PrintAndSendEmail.Preview Then
                ' Preview closes Excel once the PDF exists, because the PDF is all that is
                ' needed afterwards. An instance the user opened keeps running.
                ReleaseExcel()
            End If

            ' The PDF is read fully into memory and the file is then deleted, so the attachment no
            ' longer depends on the temporary file.
            Dim br As BinaryReader = New BinaryReader(File.OpenRead(exportPDFFilePath))
            Dim attachmentStream() As Byte = br.ReadBytes(br.BaseStream.Length)
            br.Close()
            File.Delete(exportPDFFilePath)

            EmailProperties.AttachmentStream = New MemoryStream(attachmentStream, 0, attachmentStream.Length)
            EmailProperties.AttachmentStream.Write(attachmentStream, 0, attachmentStream.Length)

            ' The filled fields are enqueued as a clone, and EmailProperties is then replaced by a
            ' new EmailFields so the next document starts from empty fields. Email.SendMailTask
            ' runs afterwards on a thread-pool thread.
            EmailQueue.Enqueue(EmailProperties.Clone())
            EmailProperties = New EmailFields

            ThreadPool.QueueUserWorkItem(AddressOf Email.SendMailTask, Nothing)

            PrintCenter.EmailHasBeenSent(printAndSendEmail)
        End If

    Catch ex As Exception
        ' Any failure between export and queuing shows a red status line naming the attachment
        ' file. PrintDocument then carries on without rethrowing.
        If printAndSendEmail = PrintAndSendEmail.Email OrElse printAndSendEmail = PrintAndSendEmail.Preview Then
            SetMDITempStatusWithColor(String.Format(Dictionary.GetResource("strErrorEmailSend"), EmailProperties.AttachmentFileName), Color.Red)
        End If

    End Try

    ' Puts the caller's culture back. Dispose checks again and skips the restore when it is
    ' already current.
    If Not currentCulture Is Nothing Then
        Thread.CurrentThread.CurrentCulture = currentCulture
    End If

End Sub

Public Sub PrintPreviewExcelDocument(ByVal param As String, Optional ByVal printTable As System.Data.DataTable = Nothing, Optional ByVal exportPDFFilePath As String = "", Optional ByRef printAndSendEmail As PrintAndSendEmail = PrintAndSendEmail.None)
    If m_xlsWbk Is Nothing Then Dispose() : Return
    Try
        ' A Nothing param throws inside this Try and is ignored in the same way as a macro
        ' failure.
        If Not String.IsNullOrEmpty(param.Trim) Then
            m_xlsApp.ActiveWorkbook.Application.Run("PassParameter", param)
        End If
    Catch ex As Exception

    End Try
    Try
        ' Writes printTable into a hidden PrintSettings sheet, one row per table row, with Path in
        ' column 1 and Copies in column 2. Excel rows start at 1 while DataTable rows start at 0,
        ' so two table rows fill A1:B2. The sheet is added only when the workbook lacks it, so a
        ' second call adds no duplicate.
        If printTable IsNot Nothing AndAlso Not ContainsSheet("PrintSettings") Then
            Dim xlsCell As Range
            Dim newSheet As Worksheet = CType(m_xlsApp.Sheets.Add, Worksheet)
            newSheet.Name = "PrintSettings"
            xlsCell = newSheet.Cells
            With printTable
                For rowIndex As Integer = 1 To .Rows.Count
                    xlsCell(rowIndex, 1) = CStr(.Rows(rowIndex - 1).Item("Path"))
                    xlsCell(rowIndex, 2) = CStr(.Rows(rowIndex - 1).Item("Copies"))
                Next
            End With
            newSheet.Visible = XlSheetVisibility.xlSheetHidden
        End If
        If printAndSendEmail = PrintAndSendEmail.Email OrElse printAndSendEmail = PrintAndSendEmail.Preview Then
            If Not String.IsNullOrEmpty(exportPDFFilePath) Then
                m_xlsWbk.ExportAsFixedFormat(XlFixedFormatType.xlTypePDF, exportPDFFilePath, XlFixedFormatQuality.xlQualityMinimum, , , , , False)
            End If

            If printAndSendEmail = PrintAndSendEmail.Preview Then
                ReleaseExcel()
            End If

            Dim br As BinaryReader = New BinaryReader(File.OpenRead(exportPDFFilePath))
            Dim attachmentStream() As Byte = br.ReadBytes(br.BaseStream.Length)
            br.Close()
            File.Delete(exportPDFFilePath)

            EmailProperties.AttachmentStream = New MemoryStream(attachmentStream, 0, attachmentStream.Length)
            EmailProperties.AttachmentStream.Write(attachmentStream, 0, attachmentStream.Length)

            EmailQueue.Enqueue(EmailProperties.Clone())
            EmailProperties = New EmailFields

            ThreadPool.QueueUserWorkItem(AddressOf Email.SendMailTask, Nothing)

            PrintCenter.EmailHasBeenSent(printAndSendEmail)
        End If
    Catch ex As Exception
        ' Unlike PrintDocument, errors are rethrown after the status message. The Finally block
        ' still restores the culture.
        If printAndSendEmail = PrintAndSendEmail.Email OrElse printAndSendEmail = PrintAndSendEmail.Preview Then
            SetMDITempStatusWithColor(String.Format(Dictionary.GetResource("strErrorEmailSend"), EmailProperties.AttachmentFileName), Color.Red)
        End If
        Throw
    Finally
        If Not currentCulture Is Nothing Then
            Thread.CurrentThread.CurrentCulture = currentCulture
        End If
    End Try
End Sub


#Region "Public Structures"

''' <summary>
''' Catalogue entry for one workbook. FilePath holds the bare file name, not the full path.
''' </summary>
Public Structure ExcelDocumentsDetails
    Dim Caption As String
    Dim Description As String
    Dim Type As String
    Dim FilePath As String
    Dim Country As String
    Dim VisualStyle As TDocStyles
    Dim Author As String
End Structure

#End Region

#Region "Private Function"

''' <summary>
''' Returns False when no workbook is open. Otherwise it compares each sheet name of the opened
''' workbook with name.
''' </summary>
Private Function ContainsSheet(ByVal name As String) As Boolean
    If Not m_xlsWbk Is Nothing Then
        For Each sheet As Worksheet In m_xlsWbk.Sheets
            If sheet.Name = name Then Return True
        Next
    End If
    Return False
End Function

''' <summary>
''' Builds catalogue details for one file name, filtered by documentType. Templates skips names
''' starting with templateowner, OwnersOnly keeps only those names, and All applies no prefix. Names
''' that fail the filter come back with every field empty, including FilePath.
''' </summary>
Friend Shared Function GetExcelDocumentDetails(ByVal filePath As String, _
                                                 Optional ByVal documentType As DocumentTypeStruct = DocumentTypeStruct.All) _
                                        As ExcelDocumentsDetails
    Dim docDetails As ExcelDocumentsDetails
    Dim insideFileName As String
    Dim templPrefix As String
    Dim fileName As String

    docDetails = New ExcelDocumentsDetails
    insideFileName = String.Empty
    templPrefix = "template"
    fileName = Path.GetFileName(filePath)
    docDetails.Caption = String.Empty
    docDetails.Caption = String.Empty
    docDetails.Country = String.Empty
    docDetails.Description = String.Empty
    docDetails.FilePath = String.Empty
    docDetails.Type = String.Empty
    docDetails.VisualStyle = TDocStyles.LIGHT

    Select Case documentType
        Case DocumentTypeStruct.Templates
            templPrefix = "template"
            If fileName.StartsWith("templateowner") Then Return docDetails
        Case DocumentTypeStruct.OwnersOnly
            templPrefix = "templateowner"
            If Not fileName.StartsWith("templateowner") Then Return docDetails
        Case DocumentTypeStruct.All
            templPrefix = ""
    End Select

    ' The name is lower-cased, so .XLS passes. A name ending in .xlsx ends in x and is returned
    ' empty here.
    If Not fileName.ToLower.EndsWith("xls") Then
        Return docDetails
    End If

    ' The three characters starting at prefix length plus three are compared with loc. With
    ' Templates the prefix has 8 characters, so in templateABCloc.xls characters 11–13 are loc and
    ' the caption is the sheet name. In templateABCsales.xls they are sal, so the caption is read
    ' from a cell. With All the prefix is empty, StartsWith always matches, and characters 3–5
    ' decide.
    If fileName.Length > templPrefix.Length + 3 Then
        If Not Path.GetFileName(fileName).StartsWith(templPrefix) Or _
           fileName.Substring(templPrefix.Length + 3, 3) = "loc" Then
            docDetails = GetWorkSheetInfo(filePath, False)
        Else
            docDetails = GetWorkSheetInfo(filePath, True)

        End If
    End If
    ' Every name that passed the filters reaches this line, including names too short to be
    ' opened. So FilePath is set even when the other fields stay empty.
    docDetails.FilePath = fileName

    Return docDetails
End Function

''' <summary>
''' Reads the first worksheet of an .xls file with xlsgen, opened in memory. For templates the
''' caption is the text at row 4, column 26; otherwise it is the sheet name. Type, description,
''' country and author come from rows 5 to 8 of that column. A missing file returns only an empty
''' caption, errors are reported rather than thrown, and the workbook is closed in Finally.
''' </summary>
Friend Shared Function GetWorkSheetInfo(ByVal filename As String, _
                            ByVal isTemplate As Boolean) As ExcelDocumentsDetails

    Dim docDetails As ExcelDocumentsDetails
    Dim xlsEngine As xlsgen.CoXlsEngine
    Dim xlsWorkbook As xlsgen.IXlsWorkbook
    Dim loadSheets As Object

    docDetails = New ExcelDocumentsDetails
    xlsEngine = New xlsgen.CoXlsEngine
    xlsWorkbook = Nothing
    loadSheets = New Object
    docDetails.Caption = String.Empty
    Try
        If File.Exists(filename) Then
            xlsWorkbook = xlsEngine.OpenInMemory(filename, loadSheets, enumExcelTargetVersion.xlsOffice97_2000)
            If (xlsWorkbook.WorksheetCount > 0) Then
                If isTemplate Then
                    docDetails.Caption = xlsWorkbook.WorksheetByIndex(1).Label(4, 26)
                Else
                    docDetails.Caption = xlsWorkbook.WorksheetByIndex(1).Name
                End If
                docDetails.Type = xlsWorkbook.WorksheetByIndex(1).Label(5, 26)
                docDetails.Description = xlsWorkbook.WorksheetByIndex(1).Label(6, 26)
                docDetails.Country = xlsWorkbook.WorksheetByIndex(1).Label(7, 26)
                docDetails.Author = xlsWorkbook.WorksheetByIndex(1).Label(8, 26)
                docDetails.VisualStyle = TDocStyles.LIGHT
            End If
        End If
    Catch ex As FileNotFoundException
        ErrorReport.ShowError(ex, "Telbebex.Documents.Outputs.ExcelDocuments.GetWorkSheetInfo()", "")
    Catch ex As Exception
        ErrorReport.ShowError(ex, "Telbebex.Documents.Outputs.ExcelDocuments.GetWorkSheetInfo()", "")
    Finally
        If Not xlsWorkbook Is Nothing Then xlsWorkbook.Close()
        xlsWorkbook = Nothing
        xlsEngine = Nothing
    End Try
    Return docDetails
End Function

#End Region

#Region "Private Enumerations"

Friend Enum DocumentTypeStruct
    All
    Templates
    OwnersOnly
End Enum

#End Region

End Class
