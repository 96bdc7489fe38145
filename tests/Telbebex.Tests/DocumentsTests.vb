Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Documents
Imports Telbebex.Documents.PrintCenter
Imports Telbebex.Setup

Public Class DocumentsTests
    Implements IDisposable

    ''' <summary>
    ''' The program's settings and the Print Center configuration that these tests write, as each
    ''' test found them; Dispose puts them back (or deletes the ones it made).
    ''' </summary>
    Private ReadOnly m_settings As String() = {Path.Combine(CommonModule.GetApplicationDataPath, "App.config"), Path.Combine(CommonModule.GetApplicationDataPath, "PrintCenterConfigBG.xml")}
    ''' <summary>
    ''' Field initializers run when the class is constructed, so the snapshot is taken before a test
    ''' body writes anything; a Nothing entry marks a file that did not exist yet.
    ''' </summary>
    Private ReadOnly m_found As Byte()() = m_settings.Select(Function(f) If(IO.File.Exists(f), IO.File.ReadAllBytes(f), Nothing)).ToArray

    ''' <summary>
    ''' Puts each settings file back byte for byte as it was before the test, so one test's Print
    ''' Center layout or settings cannot leak into the next.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For i As Integer = 0 To m_settings.Length - 1
            If m_found(i) IsNot Nothing Then
                IO.File.WriteAllBytes(m_settings(i), m_found(i))
            ElseIf IO.File.Exists(m_settings(i)) Then
                IO.File.Delete(m_settings(i))
            End If
        Next
    End Sub

    ''' <summary>
    ''' A database with sale 1: two pieces of good 1 at 5 + 1 VAT and one tea at 10 + 2 VAT, paid 24 in cash.
    ''' </summary>
    Private Function SaleDatabase(ByVal name As String, ByRef config As Configuration) As Database
        ' The config is handed back through the ByRef parameter because the tests need the same
        ' loaded Configuration for PrintCenter and DocumentsSource.
        config = TestDatabase.Create(name)
        Dim db As Database = TestDatabase.Open(config)
        config.Load(db)
        ' Prices are kept without VAT, so the expected total adds VAT on top: 2 × (5 + 1) + 1 ×
        ' (10 + 2) = 24, with VAT 2 × 1 + 2 = 4.
        config.VATPrice = False
        db.ExecuteNonQuery("INSERT INTO goods (Code, Name, Name2, Measure1, PriceOut1, TaxGroup) VALUES ('2', 'Tea', 'Tea', 'pcs.', 10, 1)")
        ' Parameters bind in order: GoodID, Qtty, PriceOut, VATOut, Date; OperType 2 and Acct 1
        ' make this the sale with number 1 that PrintSale and the receipt test read.
        Dim sale As String = "INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceOut, VATOut, [Date], LotID) VALUES (2, 1, ?, 1, 1, 1, ?, -1, ?, ?, ?, 1)"
        db.ExecuteNonQuery(sale, 1, 2, 5, 1, Today)
        ' Good 2 is the tea inserted above: one piece at 10 with VAT 2.
        db.ExecuteNonQuery(sale, 2, 1, 10, 2, Today)
        ' The single payment of 24 matches the sale total, so the receipt's PaidAmount is expected
        ' to be 24.00.
        db.ExecuteNonQuery("INSERT INTO payments (OperType, Acct, PartnerID, Qtty, Mode, Sign, [Date], EndDate, Type, ObjectID, UserID) VALUES (2, 1, 1, 24, 1, 1, ?, ?, 1, 1, 1)", Today, Today)
        Return db
    End Function

    Private Function NewFile(ByVal name As String, ByVal text As String) As String
        ' The file lands in the temp folder under a fixed name, so tests that use the same name
        ' overwrite one another's file.
        Dim file As String = Path.Combine(Path.GetTempPath(), name)
        IO.File.WriteAllText(file, text)
        Return file
    End Function

    ''' <summary>
    ''' Saves a Print Center configuration holding only the given documents of the sale entry (not the
    ''' country's default ones), each with its action and one printer.
    ''' </summary>
    Private Sub Configure(ByVal db As Database, ByVal config As Configuration, ByVal ParamArray documents()() As Object)
        Using pc As New PrintCenter(db, config)
            ' Deleting the saved configuration first makes Load start from the program's defaults
            ' instead of a layout left by an earlier run.
            IO.File.Delete(pc.ConfigFileName)
            pc.Load()
            ' Clearing both tables drops the country's default documents and printers, so only the
            ' documents passed in are configured.
            pc.ConfigurationDataSet.Tables("Printer").Clear()
            pc.ConfigurationDataSet.Tables("Document").Clear()
            For Each document As Object() In documents
                ' Entry 2 is the entry the sale is printed under, matching OperType 2 of the sale
                ' rows; each tuple is path, element type, action, printer path and copies.
                pc.AddDocument(New DocumentDetails With {.Path = CStr(document(0)), .DocumentType = CType(document(1), TExternalElementType)}, 2)
                Dim tables As DataTableCollection = pc.ConfigurationDataSet.Tables
                ' AddDocument is relied on to append one Document row and one Printer row, so the
                ' last row of each table belongs to the document just added.
                tables("Document").Rows(tables("Document").Rows.Count - 1)("Action") = document(2)
                tables("Printer").Rows(tables("Printer").Rows.Count - 1)("Path") = document(3)
                tables("Printer").Rows(tables("Printer").Rows.Count - 1)("Copies") = document(4)
            Next
            pc.Save()
        End Using
    End Sub

    Private Sub PrintSale(ByVal db As Database, ByVal config As Configuration, Optional ByVal copies As TDocumentCopies = TDocumentCopies.Original, Optional ByVal mode As PrintAndSendEmail = PrintAndSendEmail.None)
        ' The receipt data of sale 1 is built first, and the PrintCenter prints the documents
        ' configured for the "Sale" entry from it.
        Using pc As New PrintCenter(New DocumentsSource(db, config).GetReceiptData(TOperType.Sale, 1), db, config)
            pc.DocumentCopies = copies
            pc.Print("Sale", mode)
        End Using
    End Sub

    <Fact>
    Public Sub PrintingASaleShowsItsDocumentsToChooseFromAndPrintsTheChosen()
        Dim config As Configuration = Nothing
        Using db As Database = SaleDatabase("telbebex_test_docs_choose", config)
            ' With the Choose action, a dialog lists the documents; the queued OK answer accepts
            ' it so the chosen one is printed.
            Configure(db, config, New Object() {NewFile("sale.rpt", ""), TExternalElementType.CrystalDocument, TDocumentAction.Choose, "PDF", 1})
            ' Printed is a shared list, so it is emptied before each test counts its own jobs.
            ReportDocument.Printed.Clear()
            TestDatabase.AnswerMessageBox(DialogResult.OK)
            PrintSale(db, config)
            Dim job As PrintJob = Assert.Single(ReportDocument.Printed)
            Assert.Equal("PDF", job.PrinterName)
            ' Each recorded job's text starts with the report file name and includes the data
            ' rows, so the tea from the sale must appear.
            Assert.StartsWith("sale.rpt", job.Text)
            Assert.Contains("Tea", job.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OriginalAndCopyGoEachWithThePrintersCopies()
        Dim config As Configuration = Nothing
        Using db As Database = SaleDatabase("telbebex_test_docs_copies", config)
            ' The printer is set to two copies, so OriginalAndCopy is expected to yield four jobs.
            Configure(db, config, New Object() {NewFile("sale.rpt", ""), TExternalElementType.CrystalDocument, TDocumentAction.Print, "PDF", 2})
            ReportDocument.Printed.Clear()
            PrintSale(db, config, TDocumentCopies.OriginalAndCopy)
            ' The Configuration table's last column is IsOriginal.
            Dim flags As String() = ReportDocument.Printed.Select(Function(j) j.Text.Split(New String() {"[Configuration]" & vbLf}, StringSplitOptions.None)(1).Split(ControlChars.Lf)(0).Split(ControlChars.Tab).Last).ToArray
            ' Both copies of the original come first with IsOriginal 1, then both copies of the
            ' copy with 0.
            Assert.Equal(New String() {"1", "1", "0", "0"}, flags)
        End Using
    End Sub

    <Fact>
    Public Sub PrintAndSendMailsTheDocumentAsPdfWithoutPrinting()
        Dim config As Configuration = Nothing
        ' A separate Configuration is used only to change and later restore the e-mail settings.
        Dim program As New Configuration()
        Dim saved As EmailSettings = program.EmailSetup
        Using db As Database = SaleDatabase("telbebex_test_docs_email", config)
            Configure(db, config, New Object() {NewFile("sale.rpt", ""), TExternalElementType.CrystalDocument, TDocumentAction.Print, "PDF", 1})
            ' SMTP settings for the test run; sending goes through these instead of the printer.
            program.EmailSetup = New EmailSettings With {.Email = "shop@example.com", .Password = "secret", .SMTPServerHost = "127.0.0.1", .SMTPServerPort = 2525, .SSL = False}
            Try
                ' One second is subtracted so a mail file written in the same second as the start
                ' still passes the time filter below.
                Dim started As DateTime = DateTime.Now.AddSeconds(-1)
                Directory.CreateDirectory("/tmp/telbebex-mail")
                ReportDocument.Printed.Clear()
                ' PrintAndSendEmail.Print sends the document by mail as a PDF, and the next
                ' assertion checks that no print job is made.
                PrintSale(db, config, mode:=PrintAndSendEmail.Print)
                Assert.Empty(ReportDocument.Printed)
                Dim mail As String = Nothing
                ' Sending may finish later, so the folder is polled up to 100 times at 100 ms,
                ' about ten seconds, for a new file naming the sale's PDF.
                For i As Integer = 1 To 100
                    mail = Directory.GetFiles("/tmp/telbebex-mail").Where(Function(f) IO.File.GetLastWriteTime(f) >= started).Select(Function(f) IO.File.ReadAllText(f)).FirstOrDefault(Function(t) t.Contains("Sale 0000000001.pdf"))
                    If mail IsNot Nothing Then Exit For
                    Threading.Thread.Sleep(100)
                Next
                Assert.NotNull(mail)
            Finally
                ' Restored in Finally so the changed e-mail settings are undone even when an
                ' assertion fails.
                program.EmailSetup = saved
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AddedAndEditedDocumentsAreSavedForTheCountry()
        Dim config As Configuration = Nothing
        Using db As Database = SaleDatabase("telbebex_test_docs_config", config)
            Dim invoice As String = NewFile("invoice.rpt", "")
            Configure(db, config, New Object() {NewFile("sale.rpt", ""), TExternalElementType.CrystalDocument, TDocumentAction.Preview, "0", 1})
            Using pc As New PrintCenter(db, config)
                pc.Load()
                ' Reads the ID of the one configured document so its details can be fetched and
                ' edited.
                Dim id As Integer = CInt(pc.ConfigurationDataSet.Tables("Document").Rows(0)("Document_Id"))
                Dim details As DocumentDetails = pc.GetCurrentDocumentDetails(id)
                details.Path = invoice
                ' The path change and the new Print action are both applied by EditDocument and
                ' then written by Save.
                pc.EditDocument(details, TDocumentAction.Print)
                pc.Save()
            End Using
            ' A second PrintCenter reloads from the saved file, proving the edit was persisted
            ' rather than only held in memory.
            Using pc As New PrintCenter(db, config)
                pc.Load()
                Dim row As DataRow = pc.ConfigurationDataSet.Tables("Document").Rows(0)
                ' The reloaded row must keep entry 2, take the new path and action, and be marked
                ' available.
                Assert.Equal(New Object() {invoice, 2, CInt(TDocumentAction.Print), True}, New Object() {row("FilePath"), row("EntryID"), row("Action"), row("Available")})
                ' Editing keeps the document's single printer row instead of adding another.
                Assert.Equal(1, row.GetChildRows("Document_Printer").Length)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub AnOldConfigurationIsConvertedAndSavedWithTheVersion()
        Dim config As Configuration = Nothing
        Using db As Database = SaleDatabase("telbebex_test_docs_conversion", config)
            Dim file As String
            Using pc As New PrintCenter(db, config)
                file = pc.ConfigFileName
            End Using
            ' Writes a configuration with no Properties table or version, the shape that the
            ' conversion expects from an old file.
            IO.File.WriteAllText(file, "<PrintCenterConfig><Document><EntryID>2</EntryID><UserID>7</UserID><FilePath>sale.rpt</FilePath><Type>0</Type><Action>1</Action>" &
                                 "<Printer><Path>0</Path><Copies>3</Copies></Printer></Document></PrintCenterConfig>")
            ' Constructing a PrintCenter with a data set is enough to load, convert and save the
            ' old file; nothing else is done with it.
            Using pc As New PrintCenter(New DataSet, db, config)
            End Using
            Dim saved As New DataSet
            ' ReadXml infers the schema from the file, so every value comes back as a string,
            ' hence "0" and "3" below.
            saved.ReadXml(file)
            Assert.Equal(Documents.Conversion.AssemblyVersion(), saved.Tables("Properties").Rows(0)("Version"))
            ' Conversion resets the user ID from 7 to 0 and keeps the printer's 3 copies.
            Assert.Equal(New Object() {"0", "3"}, New Object() {saved.Tables("Document").Rows(0)("UserID"), saved.Tables("Printer").Rows(0)("Copies")})
        End Using
    End Sub

    <Fact>
    Public Sub ReceiptDataHoldsTheSaleWithItsTotalsInWords()
        Dim config As Configuration = Nothing
        Using db As Database = SaleDatabase("telbebex_test_docs_source", config)
            Dim data As DataSet = New DocumentsSource(db, config).GetReceiptData(TOperType.Sale, 1)
            Dim header As DataRow = data.Tables("OperationHeader").Rows(0)
            Assert.Equal(24.0, CDbl(header("Total")))
            ' The amount in words is produced for the configured language and country from the
            ' total 24; VAT in words uses 4.
            Assert.Equal(NumberToText.Convert(24, config.Language, config.Country), header("ToWords"))
            Assert.Equal(NumberToText.Convert(4, config.Language, config.Country), header("VATToWords"))
            ' Both goods of the sale give one detail row each.
            Assert.Equal(2, data.Tables("OperationDetails").Rows.Count)
            Assert.Equal("24.00", data.Tables("Payment").Rows(0)("PaidAmount").ToString)
            ' Both lines are expected to fall in one VAT group.
            Assert.Equal(1, data.Tables("VatGroups").Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RevaluationDataPairsCurrentAndRevaluedPrices()
        Dim config As Configuration = Nothing
        Using db As Database = SaleDatabase("telbebex_test_docs_revaluation", config)
            ' Gives good 1 a current price of 10 so the revaluation result is easy to trace.
            db.ExecuteNonQuery("UPDATE goods SET PriceOut1 = 10 WHERE ID = 1")
            Dim data As DataSet = New DocumentsSource(db, config).GetRevaluationPrintDataSet("PriceOut1", "PriceOut1", TRevaluation.MultByPercent, 20, New TGroupResult, False, 0)
            Dim row As DataRow = data.Tables("ItemPrices").Rows(0)
            ' With 20, the current 10 stays in SelectedPrice while both Old columns hold 12, the
            ' revalued price.
            Assert.Equal(New Object() {10.0, 12.0, 12.0}, New Object() {row("SelectedPrice"), row("OldSelectedPrice"), row("OldPriceOut1")})
            data = New DocumentsSource(db, config).GetRevaluationPrintDataSet("PriceOut1", "PriceOut1", TRevaluation.IncreaseByPercent, 20, New TGroupResult, False, 0)
            ' IncreaseByPercent with 20 is expected to give the same 12 from 10.
            Assert.Equal(12.0, data.Tables("ItemPrices").Rows(0)("OldPriceOut1"))
        End Using
    End Sub

    <Fact>
    Public Sub ExcelTemplatesAndExternalProgramsGetTheSaleAndThePrinter()
        Dim config As Configuration = Nothing
        Using db As Database = SaleDatabase("telbebex_test_docs_excel", config)
            Dim args As String = Path.Combine(Path.GetTempPath(), "telbebex_external_args")
            IO.File.Delete(args)
            ' A shell script that writes the arguments it receives into a file, so the test can
            ' read what the program was started with.
            Dim program As String = NewFile("telbebex_external.sh", "#!/bin/sh" & vbLf & "echo ""$@"" > " & args & vbLf)
            ' The script must be executable before it can be launched as an external program.
            Process.Start("chmod", "+x " & program).WaitForExit()
            Dim template As String = NewFile("sale.xls", "Sale" & vbTab & "Template")
            ' Two documents under the same entry: an Excel template printed in two copies and the
            ' external program with one.
            Configure(db, config, New Object() {template, TExternalElementType.ExcelDocument, TDocumentAction.Print, "PDF", 2},
                      New Object() {program, TExternalElementType.ExternalApplication, TDocumentAction.Print, "PDF", 1})
            PrintSale(db, config)
            ' The last workbook opened from the template path is the one the print run used.
            Dim book As Microsoft.Office.Interop.Excel.Workbook = Microsoft.Office.Interop.Excel.Workbooks.Opened.Last(Function(b) b.FullName = template)
            ' Exactly one macro run is expected, passing the sale's number 1.
            Assert.Equal("PassParameter(1)", Assert.Single(book.MacroRuns))
            Dim printOut As Microsoft.Office.Interop.Excel.PrintOut = Assert.Single(book.PrintOuts)
            Assert.Equal(New Object() {"PDF", 2}, New Object() {printOut.Printer, printOut.Copies})
            ' The external program may still be running, so its output file is polled up to 50
            ' times at 100 ms.
            For i As Integer = 1 To 50
                If IO.File.Exists(args) Then Exit For
                Threading.Thread.Sleep(100)
            Next
            ' The expected argument line holds the values 1 and 2, the printer and its one copy.
            Assert.Equal("1 2 PDF 1", IO.File.ReadAllText(args).Trim)

            ' A template that can't be opened is reported once, and printing it does nothing.
            TestDatabase.AnswerMessageBox(DialogResult.OK)
            ' The OK answer closes the report about the template that cannot be opened;
            ' PrintDocument then has nothing to print.
            Using missing As New ExcelDocument(template & ".missing")
                missing.PrintDocument("1", "PDF", 1)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub UsersReportRunsItsQueryAndPrintsTheResult()
        Dim config As Configuration = Nothing
        Using db As Database = SaleDatabase("telbebex_test_docs_userreport", config)
            ' The report layout lives next to the definition file in the temp folder, and is
            ' expected to be the one printed.
            NewFile("goods.rpt", "")
            Dim definition As String = NewFile("goods.xml", "<UserReport><Report><Caption>^Goods^</Caption><SQL>SELECT Code, Name FROM goods ORDER BY ID</SQL><NoFilters>true</NoFilters></Report></UserReport>")
            ' The caption is read without its caret marks.
            Assert.Equal("Goods", New UserReportsDocument(definition, config).GetUserDocumentsDetails().Caption)
            Configure(db, config, New Object() {definition, TExternalElementType.UserReportsDocument, TDocumentAction.Print, "PDF", 1})
            ReportDocument.Printed.Clear()
            TestDatabase.AnswerMessageBox(DialogResult.OK)
            PrintSale(db, config)
            Dim job As PrintJob = Assert.Single(ReportDocument.Printed)
            Assert.StartsWith("goods.rpt", job.Text)
            ' The query's rows are printed; tea has code 2, so its row reads "2" then a tab then
            ' "Tea".
            Assert.Contains("2" & vbTab & "Tea", job.Text)

            ' A cancelled filter dialog prints nothing.
            TestDatabase.AnswerMessageBox(DialogResult.Cancel)
            ' Answering Cancel stops the run, so the job list still holds only the first job.
            PrintSale(db, config)
            Assert.Single(ReportDocument.Printed)
        End Using
    End Sub

End Class
