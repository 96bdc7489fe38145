' Declares the value sets that Configuration settings take, the private record of every setting
' (ConfigItems) and the per-item descriptor, plus helpers for default print-controller text and
' per-user column names. DefaultPrintController builds its text by concatenating one fragment per
' operation type, each from OperationDefaultPrintController. GetColumnName maps a user id to the
' name under which that user's values are kept. Many enums give several names to one value, so a
' stored number cannot tell which alias was used.
Imports Telbebex.Common.CommonModule
Imports Telbebex.DBEngine
Imports Telbebex.Dictionary
Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports System.Text
Imports System.Windows.Forms
Imports System.Windows.Forms.Control
Imports Telbebex.Common.Classes

Partial Public Class Configuration

#Region " Declarations "
    ''' <summary>
    ''' Only three underlying values exist: 0 for Confirmation and every name set equal to it, 1 for
    ''' Always and its names, 2 for Never and its names. Once stored, No and CheckMatchingOn both
    ''' read back as 0, and Yes and Enabled both as 2.
    ''' </summary>
    Public Enum CheckMatching As Byte
        Confirmation
        No = Confirmation
        Show = Confirmation
        Ask = Confirmation
        CheckMatchingOn = Confirmation
        Always
        Bar = Always
        AutoCheck = Always
        Prevent = Always
        Disabled = Always
        CheckMatchingSave = Always
        Never
        Yes = Never
        Allow = Never
        DontCheck = Never
        Enabled = Never
        CheckMatchingOff = Never
    End Enum

    ''' <summary>
    ''' Each member's value is the number in its name, so the value can be used directly as a count,
    ''' for example Limit_250 is 250. NoLimit is 0.
    ''' </summary>
    Public Enum TDocsLimitation As Integer
        NoLimit = 0
        Limit_50 = 50
        Limit_100 = 100
        Limit_250 = 250
        Limit_500 = 500
        Limit_1000 = 1000
        Limit_2500 = 2500
    End Enum

    ''' <summary>
    ''' Values run from 0 upward, with each short name sharing the value of the member before it.
    ''' Standard is 0, NoDigits 1, OneDigit 2, TwoDigits 3, up to SixDigits 7. For a Digits member
    ''' the digit count is therefore the value minus one, for example TwoDigits is 3 and gives 2
    ''' digits.
    ''' </summary>
    Public Enum TNumericPrecision As Byte
        Standard
        NoDigits ''Без цифри след десетичната запетая.
        One = NoDigits
        OneDigit ''Една цифра след десетичната запетая.
        Two = OneDigit
        TwoDigits ''два цифра след десетичната запетая.
        Tree = TwoDigits
        ThreeDigits ''три следи след десетичната запетая.
        Four = ThreeDigits
        FourDigits ''4-дубоко пресмятане
        FiveDigits ''5-дубоко пресмятане
        SixDigits ''6-дубоко пресмятане
    End Enum

    ''' <summary>
    ''' Implicit values 0 to 4 in declaration order, with None as 0; inserting a member in the
    ''' middle would shift every stored value after it.
    ''' </summary>
    Public Enum TPrintReceiptSource As Integer
        None
        FPServerOld
        FPManagerNew
        DeviceManager
        SmartPrinter
    End Enum

#Region " Операции "
    ''' <summary>
    ''' AllAvailable is 0, followed by Delivery 1 through Revision 4.
    ''' </summary>
    Public Enum TRestriction As Byte
        AllAvailable
        Delivery
        Sales
        Waste
        Revision
    End Enum

    ''' <summary>
    ''' SetEveryOperation is 0, then 1 to 6 in declaration order.
    ''' </summary>
    Public Enum TOperationType As Byte
        SetEveryOperation
        WithTaxCredit
        WithoutTaxCredit
        FreeDeals
        ImportWithTaxCredit
        ImportWithoutTaxCredit
        Export
    End Enum

    ''' <summary>
    ''' ClientPaidAll is 0 and AllasDuty is 3.
    ''' </summary>
    Public Enum TPaymentMethod As Byte
        ClientPaidAll
        PaymentWindowManual
        PaymentWindowAuto
        AllasDuty
    End Enum

    ''' <summary>
    ''' Показва типът ревизионна операция документ - входящо/изходящо падежиране
    ''' </summary>
    Public Enum TRevisionPaymentType As Byte
        ByInPrices
        ''' <summary>
        ''' DeliveryPrice is an alias for ByInPrices, so both are 0; ByOutPrices is 1.
        ''' </summary>
        DeliveryPrice = ByInPrices
        ByOutPrices
    End Enum

#End Region

#Region " Печат "
    ''' <summary>
    ''' Values differ from CheckMatching despite shared names: here Always is 0, Confirmation and
    ''' Ask are 1, Never is 2 and OldVersion is 3, while in CheckMatching Confirmation is 0.
    ''' </summary>
    Public Enum TStandartPrint As Byte
        Always
        Confirmation
        Ask = Confirmation
        Never
        OldVersion
    End Enum
#End Region

    ''' <summary>
    ''' Standart is 0, Mini 1, Specialize 2.
    ''' </summary>
    Public Enum TDocumentSet As Byte
        Standart
        Mini
        Specialize
    End Enum
#End Region

    ''' <summary>
    ''' Concatenates the fragments for nineteen operation types in a fixed order with no separator
    ''' between them, so the result is a run of nested tags, one outer tag per operation. Every
    ''' fragment names the same printer, because each call reads the current default printer.
    ''' </summary>
    Private Function DefaultPrintController() As String
        Dim sb As New StringBuilder
        sb = sb.Append(OperationDefaultPrintController(TOperType.Delivery))
        sb = sb.Append(OperationDefaultPrintController(TOperType.GoodsTransfer))
        sb = sb.Append(OperationDefaultPrintController(TOperType.WriteOff))
        sb = sb.Append(OperationDefaultPrintController(TOperType.CashierReport))
        sb = sb.Append(OperationDefaultPrintController(TOperType.RevisionProduce))
        sb = sb.Append(OperationDefaultPrintController(TOperType.CashierInput))
        sb = sb.Append(OperationDefaultPrintController(TOperType.CashierOutput))
        sb = sb.Append(OperationDefaultPrintController(TOperType.PartnerInput))
        sb = sb.Append(OperationDefaultPrintController(TOperType.PartnerOutput))
        sb = sb.Append(OperationDefaultPrintController(TOperType.Calculation))
        sb = sb.Append(OperationDefaultPrintController(TOperType.Load))
        sb = sb.Append(OperationDefaultPrintController(TOperType.CashierPayment))
        sb = sb.Append(OperationDefaultPrintController(TOperType.Invoice))
        sb = sb.Append(OperationDefaultPrintController(TOperType.Receipt))
        sb = sb.Append(OperationDefaultPrintController(TOperType.AccountingOperation))
        sb = sb.Append(OperationDefaultPrintController(TOperType.VATStatusOperation))
        sb = sb.Append(OperationDefaultPrintController(TOperType.PartnerPresentation))
        sb = sb.Append(OperationDefaultPrintController(TOperType.Waybill))
        sb = sb.Append(OperationDefaultPrintController(TOperType.Order))
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Returns one fragment of the form &lt;N&gt;&lt;printer&gt;1&lt;/printer&gt;&lt;/N&gt;, where
    ''' N is the operation's integer value and printer is the name PrinterSettings reports. A
    ''' PrintDocument is created for each call only to read that name.
    ''' </summary>
    Private Function OperationDefaultPrintController(ByVal Oper As TOperType) As String
        Dim sb As New StringBuilder
        ' A new PrintDocument's PrinterSettings refer to the system default printer, which is
        ' where the name comes from.
        Dim doc As New PrintDocument()

        sb = sb.Append("<")
        ' The tag uses the numeric value of the operation, not its name, so renumbering TOperType
        ' changes the generated text.
        sb = sb.Append(CType(Oper, Integer).ToString)
        sb = sb.Append(">")
        sb = sb.Append("<")
        sb = sb.Append(doc.PrinterSettings.PrinterName)
        sb = sb.Append(">")
        ' The value 1 sits between the printer's opening and closing tags.
        sb = sb.Append("1")
        sb = sb.Append("</")
        sb = sb.Append(doc.PrinterSettings.PrinterName)
        sb = sb.Append(">")
        sb = sb.Append("</")
        sb = sb.Append(CType(Oper, Integer).ToString)
        sb = sb.Append(">")

        ' Disposed only after the name has been appended twice, so the returned string no longer
        ' depends on the document.
        doc.Dispose()

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Both -2 and 0 return "Program", -1 returns "Database", and any other id is prefixed, so 15
    ''' gives "USER_15" and -5 gives "USER_-5".
    ''' </summary>
    Private Function GetColumnName(ByVal UserID As Integer) As String
        Select Case UserID
            Case -2 : Return "Program"
            Case -1 : Return "Database"
            Case 0 : Return "Program"
            Case Else : Return "USER_" & UserID.ToString
        End Select
    End Function

End Class

#Region " ConfigItem "
Partial Public Class Configuration
    ''' <summary>
    ''' NoLotsAveragePrice is 0, NoLotsLastPrice 1, LotsFIFO and Dividable_Lot 2, LotsLIFO 3,
    ''' LotsChoise 4, LotsFEFO 5. The lot members are offset by 2 from TLotMethod, for example
    ''' LotsLIFO is 3 while LIFO is 1.
    ''' </summary>
    Public Enum TWorkMethod As Integer
        NoLotsAveragePrice
        NoLotsLastPrice
        LotsFIFO
        Dividable_Lot = LotsFIFO
        LotsLIFO
        LotsChoise
        LotsFEFO
    End Enum

    ''' <summary>
    ''' FIFO is 0, LIFO 1, Choice 2, FEFO 3.
    ''' </summary>
    Public Enum TLotMethod As Integer
        FIFO
        LIFO
        Choice
        FEFO
    End Enum

    ''' <summary>
    ''' Values start at 0, so the value is one less than the copy count, for example TwoCopies is 1.
    ''' </summary>
    Public Enum TDocumentCopies As Byte
        OneCopies
        TwoCopies
        ThreeCopies
    End Enum

    ''' <summary>
    ''' Standart and Standard are both 0; Alternative and ForReceipt are both 1.
    ''' </summary>
    Public Enum TDiscountMethod As Byte
        Standart
        Standard = Standart
        Alternative
        ForReceipt = Alternative
    End Enum
End Class

#End Region

#Region " Configuration Items "
Partial Public Class Configuration
    ''' <summary>
    ''' Holds one descriptor per setting, each pairing the setting's key text with its default and
    ''' the level at which it is stored.
    ''' </summary>
    Private Structure ConfigItems
        Public ActiveUserID As ConfigurationItem
        Public DatabaseType As ConfigurationItem
        Public DatabasePath As ConfigurationItem
        Public ServerName As ConfigurationItem
        Public ReplicationServerName As ConfigurationItem
        Public DatabaseName As ConfigurationItem
        Public UserName As ConfigurationItem
        Public UserPassword As ConfigurationItem
        Public SignOnOff As ConfigurationItem
        Public PrintController As ConfigurationItem
        Public UseTransactions As ConfigurationItem
        Public UseThreading As ConfigurationItem
        Public SQLLog As ConfigurationItem
        Public CheckForUpdates As ConfigurationItem
        Public LastCheckDate As ConfigurationItem
        Public InstanceCheck As ConfigurationItem
        Public OracleSID As ConfigurationItem
        Public HideDocumentFooter As ConfigurationItem
        Public DefaultUserName As ConfigurationItem
        Public DefaultUserPassword As ConfigurationItem
        Public DefaultDatabaseName As ConfigurationItem
        Public AllowPMSSItemsSynchronization As ConfigurationItem
        Public AutoComplete As ConfigurationItem
        Public AutoBackup As ConfigurationItem
        Public MaxBackupCount As ConfigurationItem
        Public UserDiscount As ConfigurationItem
        Public PriceFormat As ConfigurationItem
        Public QttyFormat As ConfigurationItem
        Public DefaultQtty As ConfigurationItem
        Public OperationsLockMode As ConfigurationItem
        Public LogAdvancedData As ConfigurationItem
        Public Assistant As ConfigurationItem
        Public Serialization As ConfigurationItem
        Public ShowStatusBar As ConfigurationItem
        Public ShowToolbar As ConfigurationItem
        Public Wizard As ConfigurationItem
        Public WarningSaveChages As ConfigurationItem
        Public ColoredInvalidQtty As ConfigurationItem
        Public Restriction As ConfigurationItem
        Public HideDeliveryPrices As ConfigurationItem
        Public HideQuantityInGoods As ConfigurationItem
        Public CodeSort As ConfigurationItem
        Public LimitedDocuments As ConfigurationItem
        Public UseToolBarSmallIcons As ConfigurationItem
        Public OperationType As ConfigurationItem
        Public PaymentMethod As ConfigurationItem
        Public RevisionPaymentType As ConfigurationItem
        Public QuickInvoice As ConfigurationItem
        Public TransferPriceOut As ConfigurationItem
        Public WriteOffByPriceOut As ConfigurationItem
        Public DiscountCalculation As ConfigurationItem
        Public MixedPayment As ConfigurationItem
        Public CompleteRevision As ConfigurationItem
        Public AdditionalColumns As ConfigurationItem
        Public PriceRulesActive As ConfigurationItem
        Public PriceRulesPreview As ConfigurationItem
        Public AllowSaleWithNoPrice As ConfigurationItem
        Public AllowChangeSalePrice As ConfigurationItem
        Public StandartPrint As ConfigurationItem
        Public PrintPreview As ConfigurationItem
        Public FPPrintSource As ConfigurationItem
        Public SmartPrinterAddress As ConfigurationItem
        Public ClientDisplayInfo As ConfigurationItem
        Public DocumentsCopies As ConfigurationItem
        Public DocStyle As ConfigurationItem
        Public PrintZeroPayment As ConfigurationItem
        Public PrintLot As ConfigurationItem
        Public WorkMethod As ConfigurationItem
        Public NegativeQtty As ConfigurationItem
        Public AutoProduce As ConfigurationItem
        Public VATPrice As ConfigurationItem
        Public VATPercent As ConfigurationItem
        Public DocsByObjects As ConfigurationItem
        Public Skin As ConfigurationItem
        Public Language As ConfigurationItem
        Public Country As ConfigurationItem
        Public SMTPServer As ConfigurationItem
        Public EmailSetup As ConfigurationItem
        Public ScannerPort As ConfigurationItem
        Public VATRegistration As ConfigurationItem
        Public InnerFormat As ConfigurationItem
        Public DropConfirmation As ConfigurationItem
        Public UsersByObjects As ConfigurationItem
        Public UsersByRegObjects As ConfigurationItem
        Public Version As ConfigurationItem
        Public PrintLandscape As ConfigurationItem
        Public ReportPrintFilters As ConfigurationItem
        Public LastSynchronizedItemnID As ConfigurationItem
        Public DatabaseGUID As ConfigurationItem
        Public GoodNameDuplicate As ConfigurationItem
        Public GoodCodeDuplicate As ConfigurationItem
        Public GoodBarcodeDuplicate As ConfigurationItem
        Public GoodCatalogDuplicate As ConfigurationItem
        Public PartnerNameDuplicate As ConfigurationItem
        Public PartnerCodeDuplicate As ConfigurationItem
        Public PartnerTaxNoDuplicate As ConfigurationItem
        Public PartnerBulstatDuplicate As ConfigurationItem
        Public ObjectCodeDuplicate As ConfigurationItem
        Public UserNameDuplicate As ConfigurationItem
        Public UserCodeDuplicate As ConfigurationItem
        Public IsNotAssistantForm As ConfigurationItem
        Public WorkStationLockedObjectID As ConfigurationItem
        Public GroupPayment As ConfigurationItem
    End Structure

    ''' <summary>
    ''' Values are positions, not day counts: Disabled 0, Today 1, Yesterday 2, ThreeDays 3,
    ''' FiveDays 4, SevenDays 5, FifteenDays and TwoWeeks 6, ThisWeek 7, ThisMonth 8, ThisYear 9.
    ''' </summary>
    Public Enum EnumLockModes
        Disabled
        Today
        CurrentDay = Today
        Yesterday
        Day = Yesterday
        ThreeDays
        FiveDays
        SevenDays
        FifteenDays
        TwoWeeks = FifteenDays
        ThisWeek
        CurrentWeek = ThisWeek
        ThisMonth
        Month = ThisMonth
        ThisYear
        Year = ThisYear
    End Enum

    ''' <summary>
    ''' Members are single bits meant to be combined with Or, for example Code Or Barcode is 24.
    ''' Setting every named flag gives 126, which fits the Byte base type.
    ''' </summary>
    <Flags()> _
    Public Enum TAdditionalColumns As Byte
        None = 0
        Code = 8
        Barcode = 16
        Catalog = 32
        [Note] = 64
        Country = 2
        Weight = 4
    End Enum

    ''' <summary>
    ''' Program is 0, Database and Local are both 1, and User is 2.
    ''' </summary>
    Public Enum TConfigurationLevel As Byte
        Program
        Database
        Local = Database
        User
    End Enum

    ''' <summary>
    ''' Describes one setting: Index is its identifying text, Default holds its default as a string
    ''' whatever the setting's real type, and Level gives the scope it belongs to.
    ''' </summary>
    Private Structure ConfigurationItem
        Public Index As String
        Public [Default] As String
        Public Level As TConfigurationLevel
    End Structure

End Class
#End Region
