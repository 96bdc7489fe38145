Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Documents
Imports Telbebex.Resources
Imports Telbebex.Setup

''' <summary>
''' Prints an operation's documents as its screen does: PrintDocuments ENTRY NUMBER [MODE], e.g.
''' "Sale 1", or "Sale 1 Preview" to print and e-mail the PDF ("Print" e-mails it only). The number is
''' the operation's account; for Invoice, DebitNote, CreditNote, ReceivedInvoice and PurchaseInvoice
''' it is the invoice number. The settings and the database are the program's (App.config).
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 2 Then Return Report("Usage: PrintDocuments entry number [None|Preview|Print]")
        ' As the program's start: the settings, the texts' culture, the status line, the database.
        Dim config As New Configuration()
        Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(GetCultureName(config.Language))
        Dictionary.Culture = Threading.Thread.CurrentThread.CurrentUICulture
        SetMDITempStatusWithColor = Sub(text As String, color As Color) Console.WriteLine(text)
        Dim db As Database
        If config.DatabaseType = TDBAccessType.Access Then
            db = New Database(config.DatabasePath)
        Else
            db = New Database(config.ServerName, config.UserName, config.UserPassword, config.DatabaseName,
                              If(config.DatabaseType = TDBAccessType.MySQL, Database.DatabaseTypes.MySQL, Database.DatabaseTypes.MSSQL))
        End If
        config.Load(db)

        Dim entry As String = args(0)
        Dim number As Integer
        Dim mode As PrintAndSendEmail = If(args.Length > 2, CType([Enum].Parse(GetType(PrintAndSendEmail), args(2), True), PrintAndSendEmail), PrintAndSendEmail.None)
        Dim entries As New DataSet
        entries.ReadXml(GetType(PrintCenter).Assembly.GetManifestResourceStream("Telbebex.Documents.EntryPoints.xml"))
        If entries.Tables("Entry").Select("Key = '" & entry.Replace("'", "''") & "'").Length = 0 Then Return Report("Unknown entry: " & entry)
        ' The operation the entry prints: its own type, a sale's or a delivery's invoice, a sale's payment.
        Dim operType As TOperType
        Select Case entry
            Case "Invoice", "Payment" : operType = TOperType.Sale
            Case "ReceivedInvoice", "PurchaseInvoice" : operType = TOperType.Delivery
            Case Else
                If Not [Enum].TryParse(entry, operType) Then Return Report("Unknown operation type for the entry " & entry)
        End Select
        Dim byInvoice As Boolean = {"Invoice", "DebitNote", "CreditNote", "ReceivedInvoice", "PurchaseInvoice"}.Contains(entry)
        If Not Integer.TryParse(args(1), number) OrElse CInt(If(byInvoice,
                db.ExecuteScalar("SELECT COUNT(*) FROM documents WHERE OperType = ? AND InvoiceNumber = ?", CInt(operType), args(1)),
                db.ExecuteScalar("SELECT COUNT(*) FROM operations WHERE OperType = ? AND Acct = ?", CInt(operType), number))) = 0 Then
            Return Report("No " & entry & " operation with the number " & args(1))
        End If

        Dim source As New DocumentsSource(db, config)
        Dim data As DataSet
        Select Case entry
            Case "Invoice", "DebitNote", "CreditNote"
                data = source.GetInvoiceData(operType, args(1), False)
            Case "ReceivedInvoice", "PurchaseInvoice"
                ' The supplier's invoice is looked up by its partner too: the delivery's.
                Dim partnerID As Integer = CInt(db.ExecuteScalar("SELECT o.PartnerID FROM documents d, operations o " &
                    "WHERE d.OperType = ? AND d.InvoiceNumber = ? AND o.OperType = d.OperType AND o.Acct = d.Acct", CInt(operType), args(1)))
                data = source.GetReceivedInvoiceData(operType, args(1), partnerID, False)
            Case "Payment"
                data = source.GetPaymentData(operType, number, -1)
            Case "AdvancePayment"
                data = source.GetAdvancePaymentData(number)
            Case Else
                data = source.GetReceiptData(operType, number)
        End Select

        Using pc As New PrintCenter(data, db, config)
            pc.Print(entry, mode)
        End Using
        ' The e-mail goes out on a pool thread; this waits for it before the program ends.
        If mode <> PrintAndSendEmail.None Then Email.SendMailTask(Nothing)
        Return 0
    End Function

    Private Function Report(ByVal text As String) As Integer
        Console.WriteLine(text)
        Return 1
    End Function

End Module
