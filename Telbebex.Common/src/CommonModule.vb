Imports Telbebex.Common.Database
Imports System.Runtime.InteropServices
Imports Telbebex.Data
Imports System.Text.RegularExpressions
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Text
Imports System.Data.SqlClient
Imports System.Threading
Imports System.Management
Imports System.Net
Imports System.Net.Mail
Imports System.Net.Sockets
Imports System.Globalization
Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing


''' <summary>
''' Общи функции за употреба в различните модули на програмата
''' </summary>
Public Module CommonModule

    ''' <summary>
    ''' Gathers the shared state, enums, data structures and helper routines that the application's
    ''' modules use. Module-level fields hold process-wide state: DPI ratios set by InitDpi and read
    ''' by the millimetre conversions, delegate hooks through which shared code reaches UI features,
    ''' the encrypted receipt-settings value, the mail queue and the focus stack. The helpers cover
    ''' rounding and number parsing, an arithmetic evaluator that tries DataTable.Compute before a
    ''' hand-written parser, DataSet teardown, error logging to a file under the common
    ''' application-data folder, SMTP sending, keyboard-wedge barcode detection, XML serialization
    ''' and SQL text cleanup. Several helpers chain together: WriteError uses GetOSVersion and
    ''' GetApplicationDataPath, and every DataDispose overload reports its failures through
    ''' WriteError.
    ''' </summary>
    Public statusBarDate As String
    Public statusBarTag As DateTime

    ''' <summary>
    ''' Ratios of the display DPI to 96, set by InitDpi. They stay zero until InitDpi runs, so
    ''' MillimetresToPixels returns 0 before that.
    ''' </summary>
    Public DpiXRatio As Single, DpiYRatio As Single
    ''' <summary>
    ''' The 96 DPI baseline that DpiXRatio and DpiYRatio are measured against.
    ''' </summary>
    Public Const DefaultDpiX As Single = 96.0!, DefaultDpiY As Single = 96.0!

    ''' <summary>
    ''' The one-decimal discount format matches DiscountDecimalPlaces, so a discount of 12.345 is
    ''' shown as 12.3; addition percentages keep two decimals.
    ''' </summary>
    Public Const DiscountFormat As String = "0.0"
    Public Const AdditionPercentFormat As String = "0.00"
    Public Const DiscountDecimalPlaces As Integer = 1

    ''' <summary>
    ''' Placeholder lot text. GetComputerIP also returns it when no IPv4 address is found.
    ''' </summary>
    Public Const DefaultLot As String = "NA"

    ''' <summary>
    ''' This delegate field and those below are assigned from outside this module, so shared code
    ''' can trigger e-mail sending, status-bar updates, printing, user switching and similar UI work
    ''' without referring to forms. Invoking one that has not been assigned throws
    ''' NullReferenceException.
    ''' </summary>
    Public EmailTask As DelegateEmail
    Public CheckSMTPConfig As DelegateSMTP
    Public ShowEmailMessage As DelegateEmailMessage
    Public ComPortOpen As DelegateComPortOpen

    ''' <summary>
    ''' Windows WM_CHAR message identifier, used with code that posts or filters character messages.
    ''' </summary>
    Public Const WM_CHAR = &H102
    Public Const SMARTPRINTER_DEFAULT_URL = "http://localhost:8000"

    Public ToolBarVisibility As DelegateToolBar
    Public PrintAgainOperation As DelegatePrintAgainOperation
    Public AutomaticRequest As DelegateAutomaticRequest
    Public PrintCrystal As DelegatePrintCrystal
    Public SetMDIObject As DelegateSetObject
    Public SetMDIStatus As DelegateSetStatus
    Public SetMDITempStatus As DelegateSetTempStatus
    Public SetMDITempStatusWithColor As DelegateSetTempStatusWithColor
    Public SetMDIPercent As DelegateSetPercent
    Public ExitChangeBase As DelegateCloseActiveForms
    Public ShowTouchScreen As DelegateShowTouchScreen
    Public ActiveUserChange As DelegateActiveUser
    Public ActiveUserChangeWithPassword As DelegateActiveUserWithPassword
    Public GetMDIParent As DelegateMDIParent
    Public ApplyConfiguration As DelegateApplyConfig
    Public ApplyUserSecurity As DelegateApplySecurity
    Public RefreshOper As DelegateRefreshOperations
    Public CreateOperationFromReportResult As DelegateCreateOperationFromReportResult
    Public GetLanguage As DelegateGetLanguage
    Public GetScaleQtty As DelegateGetQttyFromScale
    Public FillNewDbWithWizardForSetup As DelegateFillNewDbWithWizardForSetup

    ''' <summary>
    ''' Signatures for the hook fields above. Each hook's type names one of these, so changing a
    ''' signature means changing every handler assigned to that hook.
    ''' </summary>
    Public Delegate Function DelegateActiveUser() As Boolean
    Public Delegate Function DelegateActiveUserWithPassword(ByVal isTouchscreen As Boolean, ByVal password As String) As Boolean
    Public Delegate Sub DelegateApplyConfig()
    Public Delegate Sub DelegateApplySecurity()
    Public Delegate Sub DelegateAutomaticRequest(ByVal objectID As Integer, ByVal userID As Integer, ByVal operationTable As DataTable)
    Public Delegate Sub DelegateCloseActiveForms(ByVal Value As Boolean)
    Public Delegate Sub DelegateComPortDataReceived(ByVal data As String)
    Public Delegate Sub DelegateComPortOpen(ByVal name As String)
    Public Delegate Sub DelegateCreateOperationFromReportResult(ByVal rptResult As ReportsResultStructure)
    Public Delegate Sub DelegateEmail(ByVal email As EmailFields)
    Public Delegate Sub DelegateEmailMessage(ByVal message As String, ByVal caption As String, ByVal button As Object, ByVal icon As Object)
    Public Delegate Sub DelegateFillNewDbWithWizardForSetup(ByVal dbNew As Telbebex.Data.Database)
    Public Delegate Function DelegateGetLanguage() As String
    Public Delegate Function DelegateGetQttyFromScale(ByVal priceOut As Double) As String
    Public Delegate Function DelegateMDIParent() As Form
    Public Delegate Sub DelegatePrintAgainOperation(ByVal operType As TOperType, ByVal acct As Integer)
    Public Delegate Sub DelegatePrintCrystal(ByVal filePath As String, ByVal ds As DataSet)
    Public Delegate Sub DelegateRefreshOperations(ByVal Nomeclature As TDatabase)
    Public Delegate Function DelegateSMTP() As Boolean
    Public Delegate Sub DelegateSetObject(ByVal objectName As String)
    Public Delegate Sub DelegateSetPercent(ByVal Perc As Double)
    Public Delegate Sub DelegateSetStatus(ByVal Message As String)
    Public Delegate Sub DelegateSetTempStatus(ByVal Message As String)
    Public Delegate Sub DelegateSetTempStatusWithColor(ByVal Message As String, ByVal color As Color)
    Public Delegate Sub DelegateShowTouchScreen(ByVal Value As Boolean)
    Public Delegate Sub DelegateToolBar()

    ''' <summary>
    ''' Database engine kinds. All is -1 and lies outside the engine values, so it can stand for no
    ''' particular engine.
    ''' </summary>
    Public Enum DatabaseType
        All = -1
        Access = 0
        MSSQL = 1
        MySQL = 2
        Oracle = 3
    End Enum

    ''' <summary>
    ''' Byte-backed print choice in which aliases share values: None equals NoPrint (0), PrintDirect
    ''' equals Print (1), PrintInPreview equals Preview (2), and Cancel is 3.
    ''' </summary>
    Public Enum PrintAction As Byte
        NoPrint
        None = NoPrint
        Print
        PrintDirect = Print
        Preview
        PrintInPreview = Preview
        Cancel
    End Enum


    Public Enum DateFilterRange

        ''' <summary>
        ''' None
        ''' </summary>
        All = 0

        ''' <summary>
        ''' The report start date is the current date and the end date is the current date.
        ''' </summary>
        Today = 1

        ''' <summary>
        ''' The report start date is set to 7 days past the current date. The intended end date is the current date.
        ''' </summary>
        WeekAgo = 2

        ''' <summary>
        ''' The report start date is set to one month and one day past the current date. The intended end date is the current date.
        ''' </summary>
        MonthAgo = 3

        ''' <summary>
        ''' The report start date is set to one year and one day past the current date. The intended end date is the current date.
        ''' </summary>
        YearAgo = 4

        ''' <summary>
        ''' Custom range.
        ''' </summary>
        Custom = 5
    End Enum

    ''' <summary>
    ''' Returns True when the current UserNumber appears in the comma-separated list after both
    ''' sides are trimmed; for example " 3, 7 " with UserNumber "7" gives True. UserNumber and
    ''' numberList must be set, because Trim and Split are called on them.
    ''' </summary>
    Public Function ChechForUserNumberCompability(ByVal numberList As String) As Boolean

        Dim numberArray() As String
        Dim i As Integer = 0

        ' Splitting an empty list gives one empty entry, which matches only an empty UserNumber.
        numberArray = numberList.Split(CChar(","))

        While i < numberArray.Length

            If numberArray(i).Trim() = UserNumber.Trim() Then Return True

            i += 1

        End While

        Return False

    End Function

    ''' <summary>
    ''' Based on the type of operation this method will return the latest user entity name.
    ''' </summary>
    ''' <param name="opType">The operatitions type.</param>
    ''' <returns>The name entity or otherwise <c>string.Empty</c></returns>
    Public Function GetOperationName(ByVal opType As TOperType) As String

        ' The Select picks a resource key, and the lookup at the end turns it into localized text.
        ' Types without a case return an empty string and skip the lookup.
        Dim name As String = String.Empty

        Select Case opType
            Case TOperType.Delivery
                name = "strDeliveryOp"

            ' Several related types share one caption here and below, for example both directions
            ' of a transfer or a production.
            Case TOperType.Sale, TOperType.TradeObject, TOperType.TouchScreen
                name = "strSaleOp"

            Case TOperType.Waste
                name = "strWaste"

            Case TOperType.Revision
                name = "strRevision"

            Case TOperType.ProduceIn, TOperType.ProduceOut
                name = "strProduction"

            Case TOperType.TransferIn, TOperType.TransferOut
                name = "strTransfer"

            Case TOperType.WriteOut
                name = "strWriteOut"

            Case TOperType.Request
                name = "strRequest"

            Case TOperType.Offer
                name = "strOffer"

            Case TOperType.Proform
                name = "strProform"

            Case TOperType.ConsigGive
                name = "strConsigmentGive"

            Case TOperType.ConsigAccounting
                name = "strConsigmentAccouting"

            Case TOperType.ConsigReturn
                name = "strReturnConsignment"

            Case TOperType.ConsigTake
                name = "strDeliveryOnConsignment"

            Case TOperType.Order, TOperType.RestaurantOrder
                name = "strOrderOp"

            Case TOperType.RecipeIn, TOperType.ComplexRecipeIn
                name = "strRecipeIn"

            Case TOperType.RecipeOut, TOperType.ComplexRecipeOut
                name = "strProduct"

            Case TOperType.ComplexProduceIn, TOperType.ComplexProduceOut
                name = "strComplexProduction"

            Case TOperType.DebitNote
                name = "strDebitNote"

            Case TOperType.CreditNote
                name = "strCreditNote"

            Case TOperType.Guarantee
                name = "strWarrantyCard"

            Case TOperType.Refund
                name = "strRefund"

            Case TOperType.AdvancePayment
                name = "strAdvancePayment"

            Case TOperType.DebitNoteBySupplier
                name = "strReceivedDebitNote"

            Case TOperType.CreditNoteBySupplier
                name = "strReceivedCreditNote"

            ' The last four cases use dotted resource keys, but these are passed to GetResource in
            ' the same way as the others.
            Case TOperType.InputControl
                name = "mnuOperManagementInputControl.Text"

            Case TOperType.ConsigGiveBySupplier
                name = "mnuOperReceiveConsignationGive.Text"

            Case TOperType.ConsigAccountingBySupplier
                name = "mnuOperReceiveConsignationAccounting.Text"

            Case TOperType.ConsigReturnBySupplier
                name = "mnuOperReceiveConsignationReturn.Text"

            Case Else
                Return String.Empty
        End Select

        If String.IsNullOrEmpty(name) Then
            Return name
        Else
            Return Telbebex.Resources.Dictionary.GetResource(name)
        End If

    End Function

    ''' <summary>
    ''' Determine is a good with a given measure should be measured with whole numbers e.g. 1, 2, 3, ...
    ''' </summary>
    ''' <param name="measure">The name of a given measure.</param>
    ''' <returns>True if the good with a given measure can be measured with whole numbers otherwise false.</returns>
    Public Function HasWholeNumberMeasure(ByVal measure As String) As Boolean

        ' The comparison ignores case because both the measure and each localized unit name are
        ' lowered with invariant rules, so "BOX" matches a resource value of "box". A Nothing
        ' measure throws here.
        Dim eMeasure = measure.ToLowerInvariant

        ' Only the six count-like units read from the resources give True; any other unit, for
        ' example a weight, gives False.
        If eMeasure = Resources.Dictionary.GetResource("strMeasureNumber").ToLowerInvariant OrElse _
            eMeasure = Resources.Dictionary.GetResource("strMeasurePack").ToLowerInvariant OrElse _
            eMeasure = Resources.Dictionary.GetResource("strMeasureBox").ToLowerInvariant OrElse _
            eMeasure = Resources.Dictionary.GetResource("strMeasurePacking").ToLowerInvariant OrElse _
            eMeasure = Resources.Dictionary.GetResource("strMeasurePackage").ToLowerInvariant OrElse _
            eMeasure = Resources.Dictionary.GetResource("strMeasureCashbox").ToLowerInvariant _
            Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Създаване схемата на DataTable по подадени тип.
    ''' </summary>
    ''' <param name="type">Тип обект за който се създава таблица.</param>
    ''' <returns>DataTable</returns>
    Public Function CreateDataTableSchema(Of T)(ByVal type As T) As DataTable

        ' Columns come only from T's public fields and then its public properties; the argument's
        ' value is never read. A field and a property with the same name make Columns.Add throw
        ' DuplicateNameException.
        Dim dt As New DataTable
        ' GetFields and GetProperties called without binding flags also return public static
        ' members, so those become columns too.
        Dim fields = GetType(T).GetFields()
        Dim arrProperty = GetType(T).GetProperties()

        For Each fi In fields
            dt.Columns.Add(fi.Name, fi.FieldType)
        Next

        For Each pi In arrProperty
            dt.Columns.Add(pi.Name, pi.PropertyType)
        Next

        Return dt

    End Function

    Public Function GetDefaultPrinterName() As String

        ' A new PrinterSettings refers to the system default printer, so its PrinterName is the
        ' name of that printer.
        Dim settings As New PrinterSettings

        Return settings.PrinterName

    End Function

#Region "Settings of receipts"

    ''' <summary>
    ''' Receipt settings are kept encrypted in memory: the setter stores Crypto.EncryptText of the
    ''' value in d_prm, and the getter decrypts it again on each read.
    ''' </summary>
    Public Property BlockData() As String
        Get
            Return Common.Crypto.DecryptText(d_prm)
        End Get

        Set(ByVal Value As String)
            d_prm = Crypto.EncryptText(Value)
        End Set
    End Property

    ''' <summary>
    ''' Backing store for BlockData; it holds only the encrypted text.
    ''' </summary>
    Private d_prm As String

#End Region

    ''' <summary>
    ''' Contains information about the pending outgoing mail queue.
    ''' </summary>
    Private m_emailQueue As New System.Collections.Queue

    ''' <summary>
    ''' Gets or sets the mail queue.
    ''' </summary>
    ''' <value>
    ''' The object of type Queue.
    ''' </value>
    ''' <returns>
    ''' A synchronized wrapper of the mail queue.
    ''' </returns>
    Public Property EmailQueue() As System.Collections.Queue
        Get
            ' Each read wraps the current queue in a new synchronized wrapper. All wrappers lock
            ' on the underlying queue, so enqueue and dequeue calls made through this property are
            ' serialized. A wrapper taken before the setter replaces the queue still points at the
            ' old queue.
            Return Queue.Synchronized(m_emailQueue)
        End Get
        Set(ByVal value As System.Collections.Queue)
            m_emailQueue = value
        End Set
    End Property

    ''' <summary>
    ''' Contains information about the email.
    ''' </summary>
    Private m_EmailProperties As EmailFields = New EmailFields

    ''' <summary>
    ''' Gets or sets a <see cref="EmailFields"/>.
    ''' </summary>
    ''' <value>
    ''' An object of type <see cref="EmailFields"/>.
    ''' </value>
    ''' <returns>
    ''' An object of type <see cref="EmailFields"/>.
    ''' </returns>
    Public Property EmailProperties() As EmailFields
        Get
            Return m_EmailProperties
        End Get

        Set(ByVal value As EmailFields)
            m_EmailProperties = value
        End Set
    End Property

    ''' <summary>
    ''' Stack of controls or grid cells that held focus; DataGridViewControlOnFocusPush pushes grid
    ''' cells onto it.
    ''' </summary>
    Private m_ControlOnFocus As Stack(Of Object) = New Stack(Of Object)

    Public Property ControlOnFocus() As Stack(Of Object)
        Get
            Return m_ControlOnFocus
        End Get
        Set(ByVal value As Stack(Of Object))
            m_ControlOnFocus = value
        End Set
    End Property

    ''' <summary>
    ''' Selects which WMI size figure GetDiskSpace returns.
    ''' </summary>
    Public Enum DiskSpace As Byte
        Free
        Total
    End Enum

    Public Enum GoodType
        Standard
        Excise
        Service
        CutService
        Liquid
        Alcohol
        PackageRecipe
    End Enum

    Public Enum LotMethod
        FIFO
        LIFO
        Choice
    End Enum

    ''' <summary>
    ''' Result type of GetOSVersion. Systems newer than those listed map to Unknown.
    ''' </summary>
    Public Enum OSVersion As Byte
        Unknown
        Windows95
        Windows98
        Windows98SE
        WindowsMe
        WindowsNT351
        WindowsNT4
        Windows2K
        WindowsXP
        Windows2K3
        Vista
    End Enum

    Public Enum OperatorLockMode
        None
        OperatorOnly
        OperatorAndLocation
    End Enum

    Public Enum PartnerType
        All
        Supplier
        Customer
    End Enum

    Public Enum ColumnNavType As Integer
        NoEdit
        Edit
        Nomenclature
    End Enum

    Public Enum ConsignationAccountingTypes As Byte
        ''' <summary>
        ''' only sold goods
        ''' </summary>
        BySellGoods

        ''' <summary>
        ''' only rest goods
        ''' </summary>
        ByRestGoods
    End Enum

    Public Enum CheckUserOperation
        Login
        Change
    End Enum

    ''' <summary>
    ''' Each price group has several alias names that share one value. WholeSalePrice and its
    ''' aliases are 0, RetailPrice is 1, PriceGroup1 to PriceGroup8 are 2 to 9, NotSet is 10,
    ''' LastPrice is 11 and LastOfferPrice is 12. The PriceOutN aliases match TGood's PriceOut1 to
    ''' PriceOut10 fields by number.
    ''' </summary>
    Public Enum GoodPriceGroup
        WholeSalePrice
        SalePrice1 = WholeSalePrice
        Price1 = WholeSalePrice
        PriceOut1 = WholeSalePrice
        First = WholeSalePrice
        RetailPrice
        SalePrice2 = RetailPrice
        Price2 = RetailPrice
        PriceOut2 = RetailPrice
        PriceGroup1
        SalePrice3 = PriceGroup1
        Price3 = PriceGroup1
        PriceOut3 = PriceGroup1
        PriceGroup2
        SalePrice4 = PriceGroup2
        Price4 = PriceGroup2
        PriceOut4 = PriceGroup2
        PriceGroup3
        SalePrice5 = PriceGroup3
        Price5 = PriceGroup3
        PriceOut5 = PriceGroup3
        PriceGroup4
        SalePrice6 = PriceGroup4
        Price6 = PriceGroup4
        PriceOut6 = PriceGroup4
        PriceGroup5
        SalePrice7 = PriceGroup5
        Price7 = PriceGroup5
        PriceOut7 = PriceGroup5
        PriceGroup6
        SalePrice8 = PriceGroup6
        Price8 = PriceGroup6
        PriceOut8 = PriceGroup6
        PriceGroup7
        SalePrice9 = PriceGroup7
        Price9 = PriceGroup7
        PriceOut9 = PriceGroup7
        PriceGroup8
        SalePrice10 = PriceGroup8
        Price10 = PriceGroup8
        PriceOut10 = PriceGroup8
        NotSet
        None = NotSet
        LastPrice
        LastSalePrice = LastPrice
        LastOfferPrice
    End Enum

    ''' <summary>
    ''' User is 0, Chief and Normal are 1, Admin and Administrator are 2, Owner is 3 and Service is
    ''' 4.
    ''' </summary>
    Public Enum UserLevel
        User
        Chief
        Normal = Chief
        Admin
        Administrator = Admin
        Owner
        Service
    End Enum

    Public Enum DiscountedPrice As Integer
        PriceIn
        PriceOut
        NoDiscount
    End Enum

    Public Enum OperationResult As Integer
        OK
        NetworkError
        Exception
        Cancel
    End Enum

    ''' <summary>
    ''' Bit flags. Combine them with Or, for example HasPayment Or CheckForZeroQtty gives 3, and
    ''' test for one with And.
    ''' </summary>
    <Flags()> _
    Public Enum OperationAttributes As Integer
        HasPayment = 1
        CheckForZeroQtty = 2
        CheckForNegativeQtty = 4
        CheckForValidDiscount = 8
        DoNotShowGoods = 16
    End Enum

    Public Enum OperationSign
        Income = -1
        Outcome = 1
        Neutral = 0
    End Enum

    Public Enum PaymentMode
        Debt = -1
        Paid = 1
    End Enum

    ''' <summary>
    ''' Alias pairs share values: Email equals SendEmail (1), and PrintAndSend equals
    ''' PrintAndSendEmail (2).
    ''' </summary>
    Public Enum PrintAndSendEmail
        Print
        SendEmail
        Email = SendEmail
        PrintAndSendEmail
        PrintAndSend = PrintAndSendEmail
        None
        Preview
        DontPrintAndDontSendEmail
    End Enum

    ''' <summary>
    ''' Maps a language to a culture name. Languages without a case, including every member from
    ''' Macedonian onward, fall back to "bg-BG". Each culture begins with the two letters that
    ''' GetLanguageByTwoLetterISOLanguageName accepts, so the short form converts back to the same
    ''' language.
    ''' </summary>
    Public Function GetCultureName(ByVal language As TLanguage, Optional ByVal shortName As Boolean = False) As String

        Dim result As String = String.Empty

        Select Case language

            Case TLanguage.Bulgarian
                result = "bg-BG"

            Case TLanguage.English
                result = "en-US"

            Case TLanguage.German
                result = "de-DE"

            Case TLanguage.Russian
                result = "ru-RU"

            Case TLanguage.Turkish
                result = "tr-TR"

            Case TLanguage.Albanian
                result = "sq-AL"

            Case TLanguage.Serbian
                result = "sr-Latn-CS"

            Case TLanguage.Romanian
                result = "ro-RO"

            Case TLanguage.Greek
                result = "el-GR"

            Case TLanguage.EnglishUS
                result = "zu-ZA"

            Case TLanguage.Armenian
                result = "hy-AM"

            Case TLanguage.Georgian
                result = "ka-GE"

            Case TLanguage.Spanish
                result = "es-ES"

            Case TLanguage.Ukrainian
                result = "uk-UA"

            Case TLanguage.Polish
                result = "pl-PL"

            Case TLanguage.Latvian
                result = "lv-LV"

            Case TLanguage.Finnish
                result = "fi-FI"

            Case TLanguage.Arabic
                result = "ar-DZ"

            Case TLanguage.Turkmen
                result = "tk-TM"

            Case Else
                result = "bg-BG"

        End Select

        ' Without shortName the whole name is kept. shortName cuts it to two characters, so
        ' Serbian gives "sr" instead of "sr-Latn-CS".
        Dim length As Integer = result.Length
        If shortName = True Then length = 2

        Return result.Substring(0, length)

    End Function

    ''' <summary>
    ''' True sets the wait cursor and False sets the arrow; the cursor is assigned only when it
    ''' differs from the current one.
    ''' </summary>
    Public Sub Busy(ByVal Flag As Boolean)

        If Flag Then
            If Cursor.Current IsNot Cursors.WaitCursor Then
                Cursor.Current = Cursors.WaitCursor
            End If
        Else
            If Cursor.Current IsNot Cursors.Arrow Then
                Cursor.Current = Cursors.Arrow
            End If
        End If

    End Sub

    ''' <summary>
    ''' Processes pending window messages while keeping the current cursor. Message handling can
    ''' change Cursor.Current, so the saved cursor is put back. The calculator loop calls this on
    ''' each pass.
    ''' </summary>
    Public Sub DoEvents()
        Dim cur As Cursor = Cursor.Current
        Application.DoEvents()
        If cur IsNot Cursor.Current Then
            Cursor.Current = cur
        End If
    End Sub

    ''' <summary>
    ''' Queries WMI's Win32_LogicalDisk for one drive and returns its free or total size in
    ''' megabytes. Only the first character of DrvLetter is used, so "C:\" and "C" both query drive
    ''' C. For example, 10737418240 free bytes gives 10240.
    ''' </summary>
    Public Function GetDiskSpace(ByVal DrvLetter As String, ByVal Mode As DiskSpace) As Double

        If (DrvLetter <> "") Then DrvLetter = DrvLetter.Substring(0, 1)
        Dim mDrive As New ManagementObject("win32_logicaldisk.deviceid=""" & DrvLetter & ":""")
        mDrive.Get()

        Select Case Mode
            Case DiskSpace.Free
                Return (Convert.ToDouble(mDrive("FreeSpace")) / 1024 / 1024)
            Case DiskSpace.Total
                Return (Convert.ToDouble(mDrive("Size")) / 1024 / 1024)
        End Select

    End Function

    ''' <summary>
    ''' Collapses rows that share the same values in groupCols into one row. SumCol is summed, and
    ''' every other column takes its value from the last row seen. For example, rows (A, 2), (B, 1),
    ''' (A, 3) grouped on the first column with the second as SumCol give (A, 5), (B, 1).
    ''' </summary>
    Public Function GetGroupedTable(ByRef tbl As DataTable, ByVal groupCols() As String, ByVal SumCol As DataColumn) As DataTable

        Dim colList As New ArrayList
        Dim colListVal As New ArrayList
        Dim groupTbl As DataTable
        Dim grpNewRow As DataRow
        Dim objColVals() As Object
        Dim groupCol As String
        Dim oldRow As DataRow
        Dim grpDestRow As DataRow
        Dim i As Integer
        Dim j As Integer

        ' Clone copies the columns and constraints but no rows.
        groupTbl = tbl.Clone

        Try
            groupTbl.Clear()
            For Each groupCol In groupCols
                colList.Add(groupTbl.Columns(groupCol))
            Next

            ' A temporary primary key on the group columns lets Rows.Contains and Rows.Find locate
            ' an existing group. Key columns cannot hold DBNull, so a null group value makes the
            ' add throw, and the exception is rethrown to the caller.
            groupTbl.PrimaryKey = CType(colList.ToArray(GetType(DataColumn)), DataColumn())

            For Each oldRow In tbl.Rows

                colListVal.Clear()
                For i = 0 To groupCols.GetLength(0) - 1
                    colListVal.Add(oldRow(groupCols(i)))
                Next
                objColVals = colListVal.ToArray
                ' The first row of a group is copied column by column, by position, into the new
                ' table.
                If Not groupTbl.Rows.Contains(objColVals) Then
                    grpNewRow = groupTbl.NewRow
                    For j = 0 To tbl.Columns.Count - 1
                        grpNewRow(j) = oldRow(j)
                    Next
                    groupTbl.Rows.Add(grpNewRow)
                Else
                    grpDestRow = groupTbl.Rows.Find(objColVals)
                    For i = 0 To groupTbl.Columns.Count - 1
                        If groupTbl.Columns(i).ColumnName = SumCol.ColumnName Then
                            ' SumCol is added with late-bound +, so it must hold a type that
                            ' supports addition; all other columns are overwritten with the
                            ' current row's values.
                            grpDestRow(groupTbl.Columns(i).ColumnName) = grpDestRow(groupTbl.Columns(i).ColumnName) + oldRow(groupTbl.Columns(i).ColumnName)
                        Else
                            grpDestRow(groupTbl.Columns(i).ColumnName) = oldRow(groupTbl.Columns(i).ColumnName)
                        End If
                    Next
                End If

            Next
            ' The returned table has no primary key, even when the source table had one.
            groupTbl.PrimaryKey = Nothing
        Catch ex As Exception

            Throw

        End Try

        Return groupTbl
    End Function

    ''' <summary>
    ''' Stock sign of an operation type. It is +1 for Delivery, Revision, ProduceOut, TransferIn,
    ''' ConsigReturn and ConsigTake, and -1 for Sale, Waste, WriteOut, ProduceIn, TransferOut and
    ''' ConsigGive. It is 0 for ConsigAccounting, Request and Offer, and also 0 for every type
    ''' without a case, because sign starts at 0.
    ''' </summary>
    Public Function OP_GetOperationSign(ByVal OperType As TOperType) As Integer

        Dim sign As Integer

        Select Case OperType
            Case TOperType.Delivery
                sign = 1
            Case TOperType.Sale
                sign = -1
            Case TOperType.Waste, TOperType.WriteOut
                sign = -1
            Case TOperType.Revision
                sign = 1
            Case TOperType.ProduceIn
                sign = -1
            Case TOperType.ProduceOut
                sign = 1
            Case TOperType.TransferIn
                sign = 1
            Case TOperType.TransferOut
                sign = -1
            Case TOperType.ConsigGive
                sign = -1
            Case TOperType.ConsigAccounting
                sign = 0
            Case TOperType.ConsigReturn
                sign = 1
            Case TOperType.ConsigTake
                sign = 1
            Case TOperType.Request
                sign = 0
            Case TOperType.Offer
                sign = 0
        End Select

        Return sign

    End Function

    ''' <summary>
    ''' Classifies Environment.OSVersion. On the 9x platform it uses the minor version (0, 10 or
    ''' 90). On NT it uses the major and then the minor version, so 5.1 gives WindowsXP and 6.0
    ''' gives Vista; 6.1 and anything later give Unknown.
    ''' </summary>
    Public Function GetOSVersion() As OSVersion

        Dim version As OSVersion

        With Environment.OSVersion
            Select Case .Platform
                Case PlatformID.Win32Windows
                    Select Case .Version.Minor
                        Case 0
                            version = OSVersion.Windows95
                        Case 10
                            If .Version.Revision.ToString() = "2222A" Then
                                version = OSVersion.Windows98SE
                            Else
                                version = OSVersion.Windows98
                            End If
                        Case 90
                            version = OSVersion.WindowsMe
                        Case Else
                            version = OSVersion.Unknown
                    End Select

                Case PlatformID.Win32NT
                    Select Case .Version.Major
                        Case 3
                            version = OSVersion.WindowsNT351
                        Case 4
                            version = OSVersion.WindowsNT4
                        Case 5
                            Select Case .Version.Minor
                                Case 0
                                    version = OSVersion.Windows2K
                                Case 1
                                    version = OSVersion.WindowsXP
                                Case 2
                                    version = OSVersion.Windows2K3
                                Case Else
                                    version = OSVersion.Unknown
                            End Select
                        Case 6
                            If .Version.Minor = 0 Then
                                version = OSVersion.Vista
                            Else
                                version = OSVersion.Unknown
                            End If
                        Case Else
                            version = OSVersion.Unknown
                    End Select

                Case Else
                    version = OSVersion.Unknown
            End Select
        End With

        Return version

    End Function

    ''' <summary>
    ''' Fills the numbered placeholders %1, %2, ... with the parameters in order; for example "%1 of
    ''' %2" with "3" and "5" gives "3 of 5". Placeholders without a matching parameter are left
    ''' unchanged.
    ''' </summary>
    Public Function GetResStringWithParams(ByVal ResourceString As String, ByVal ParamArray Parameters() As String) As String

        Dim i As Integer

        For i = 1 To Parameters.GetUpperBound(0) + 1
            ResourceString = ResourceString.Replace("%" & i.ToString(), Parameters(i - 1))
        Next

        Return ResourceString

    End Function

    ''' <summary>
    ''' Rounds halves away from zero: the scaled value gets 0.5 added with the number's sign and is
    ''' then truncated by Fix. For example, 1.25 to one digit gives Fix(12.5 + 0.5) / 10 = 1.3, and
    ''' -2.5 to zero digits gives -3. Math.Round's default would give 1.2 and -2.
    ''' </summary>
    Public Function MIRound(ByVal Number As Double, Optional ByVal NumDigitsAfterDecimal As Integer = 0) As Double
        Return Fix(Number * 10 ^ NumDigitsAfterDecimal + 0.5 * Math.Sign(Number)) / 10 ^ NumDigitsAfterDecimal
    End Function

    ''' <summary>
    ''' Parses with invariant rules and any number style, so "1,234.5" gives 1234.5 whatever the
    ''' user's culture is. TryParse fills result, and the return value reports success.
    ''' </summary>
    Public Function MINumericParse(ByVal s As String, ByRef result As Double) As Boolean
        Return Double.TryParse(s, NumberStyles.Any, NumberFormatInfo.InvariantInfo, result)
    End Function

    ''' <summary>
    ''' True only for one or more digits. Signs, decimal points, spaces and the empty string give
    ''' False.
    ''' </summary>
    Public Function MI_IsNumber(ByVal s As String) As Boolean
        Return Regex.IsMatch(s, "^\d+$")
    End Function

    ''' <summary>
    ''' Rounds toward positive infinity at intDecPlaces digits by flooring the negated, scaled value
    ''' and negating it back. For example, 1.231 to 2 places gives floor(-123.1) = -124, and -124 /
    ''' -100 = 1.24; -1.231 gives -1.23.
    ''' </summary>
    Public Function MIRoundUp(ByVal dblValue As Double, ByVal intDecPlaces As Integer) As Double
        Dim factor As Integer = CInt(10 ^ intDecPlaces)
        Return Convert.ToDouble(Decimal.Floor(CDec(dblValue * -factor)) / -factor)
    End Function

    ''' <summary>
    ''' Rounds to a multiple of 10^power with Math.Round's default midpoint-to-even rule. For
    ''' example, with power 2, 1234 gives 1200, and 1250 also gives 1200 because 12.5 rounds to 12.
    ''' </summary>
    Public Function MIRoundOff(ByVal number As Double, ByVal power As Integer) As Integer
        Return CInt(CInt(Math.Round(number / 10 ^ power)) * 10 ^ power)
    End Function

    Public Function IsPrinterAvailable() As Boolean
        If PrinterSettings.InstalledPrinters.Count > 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Nothing, empty and all-blank strings give True. The argument is ByRef but is never changed.
    ''' </summary>
    Public Function IsNullOrWhiteSpace(ByRef s As String) As Boolean
        Return String.IsNullOrEmpty(s) OrElse s.Trim().Length = 0
    End Function

    ''' <summary>
    ''' Blank input is rejected first. Otherwise the address is valid when MailAddress can parse it;
    ''' only a FormatException is turned into False.
    ''' </summary>
    Public Function IsValidEmail(ByRef email As String) As Boolean

        If IsNullOrWhiteSpace(email) Then Return False

        Try
            Dim address As New MailAddress(email)
        Catch ex As FormatException
            Return False
        End Try

        Return True

    End Function

    Public Enum TOperationState
        Add
        Edit
        Transform
        Import
        Consignation
    End Enum

    ''' <summary>
    ''' Members without explicit values are numbered in order from NonValid = 0 (Delivery is 1, Sale
    ''' 2, through ConsigReturnBySupplier 43), so inserting or reordering a member changes every
    ''' later value. Each alias shares the value of the member it names.
    ''' </summary>
    Public Enum TOperType As Byte               'Типове операции от Операции таблицата
        NonValid
        Delivery
        ReceivedGoodVoucher = Delivery
        Sale
        GoodVoucher = Sale
        SELL = Sale
        operSale = Sale
        Waste
        Revision
        ProduceIn
        Production = ProduceIn
        ProduceOut
        ProductionResult = ProduceOut
        TransferIn
        ReceivedTransferGoodVoucher = TransferIn
        TransferOut
        TransferGoodVoucher = TransferOut
        GoodsTransfer = TransferOut
        TradeObject
        TouchScreen
        WriteOut
        WriteOff = WriteOut
        SPISANA = WriteOut
        Request
        Offer
        Proform
        ConsigGive
        ConsigmentGiveProtocol = ConsigGive
        ConsigAccounting
        ConsigmentSale = ConsigAccounting
        ConsigReturn
        ConsigmentReturnProtocol = ConsigReturn
        ConsigTake
        Order
        RecipeIn
        RecipeOut
        ComplexRecipeIn
        ComplexRecipeOut
        ComplexProduceIn
        ComplexProduction = ComplexProduceIn
        ComplexProduceOut
        ComplexProductionResult = ComplexProduceOut
        DebitNote
        CreditNote
        Guarantee
        PackingRecipeIn
        PackingRecipeOut
        PackingGive
        PackingReturn
        RestaurantOrder
        operOrder = RestaurantOrder
        Refund
        Reservation
        AdvancePayment
        ReceivedAdvancePayment = AdvancePayment
        DebitNoteBySupplier
        ReceivedDebitNote = DebitNoteBySupplier
        CreditNoteBySupplier
        ReceivedCreditNote = CreditNoteBySupplier
        RefundToSupplier
        InputControl
        ConsigGiveBySupplier
        ConsigmentGiveBySupplier = ConsigGiveBySupplier
        ConsigAccountingBySupplier
        ConsigmentAcctBySupplier = ConsigAccountingBySupplier
        ConsigReturnBySupplier
        ConsigmentReturnBySupplier = ConsigReturnBySupplier

        ''' <summary>
        ''' Тази стойност показва, че се извършва импорт на операции.
        ''' </summary>
        ImportProcessing = 80

        ''' <summary>
        ''' Numbering restarts at 101 here, so Invoice is 101 and Waybill is 119; every value must
        ''' fit in a Byte.
        ''' </summary>
        Invoice = 101
        OutgoingVatForm
        ReceivedInvoice
        RetailInvoice
        INCOMERESTRICTED
        CashierReport
        RevisionProduce
        CashierInput
        CashierOutput
        PartnerInput
        PartnerOutput
        Calculation
        Load
        CashierPayment
        Receipt
        AccountingOperation
        VATStatusOperation
        PartnerPresentation
        Waybill
    End Enum

    ''' <summary>
    ''' Invoice, DebitNote and CreditNote are 0 to 2. The VAT variants start at 100 and run to
    ''' SupplierCreditNote at 108, and ImportProcessing is fixed at 109.
    ''' </summary>
    Public Enum TDocumentType As Byte

        ''' <summary>
        ''' Фактура
        ''' </summary>
        Invoice

        ''' <summary>
        ''' Дебитно известие
        ''' </summary>
        DebitNote

        ''' <summary>
        ''' Кредитно известие
        ''' </summary>
        CreditNote

        ''' <summary>
        ''' Фактура ФАП.
        ''' </summary>
        InvoiceWithVat = 100

        ''' <summary>
        ''' Дебитно известие ФАП.
        ''' </summary>
        DebitNoticeWithVat

        ''' <summary>
        ''' Кредитно известие ФАП.
        ''' </summary>
        CreditNoticeWithVat

        ''' <summary>
        ''' Фактура БФАП.
        ''' </summary>
        InvoiceWithoutVAT

        ''' <summary>
        ''' Дебитно известие БФАП.
        ''' </summary>
        DebitNoticeWithoutVAT

        ''' <summary>
        ''' Кредитно известие БФАП.
        ''' </summary>
        CreditNoticeWithoutVAT

        ''' <summary>
        ''' Проформа фактура.
        ''' </summary>
        ProformInvoice

        ''' <summary>
        ''' Дебитно известие получено от доставчик.
        ''' </summary>
        SupplierDebitNote

        ''' <summary>
        ''' Кредитно известие получено от доставчик.
        ''' </summary>
        SupplierCreditNote

        ImportProcessing = 109
    End Enum

    ''' <summary>
    ''' The expense kinds have values -1 to -5, and the remaining members have values 6 to 10.
    ''' </summary>
    Public Enum TExpenceType As Integer
        ExpenceDelivery = -1
        ExpenceConsumable = -2
        ExpenceSalary = -3
        ExpenceRent = -4
        ExpenceOther = -5
        NotDefined = 6
        ProfitOther = 7
        ProfitSale = 8
        ExpenseFuel = 9
        ProfitAdvance = 10
    End Enum

    ''' <summary>
    ''' Value type holding one goods record. Because it is a Structure it is copied on assignment,
    ''' so changes made to a copy do not reach the original.
    ''' </summary>
    Public Structure TGood
        Public ID As Integer
        Public Code As String
        Public BarCode1 As String
        Public BarCode2 As String
        Public BarCode3 As String
        Public Catalog1 As String
        Public Catalog2 As String
        Public Catalog3 As String
        Public Name As String
        Public DisplayName As String
        Public Measure1 As String
        Public Measure2 As String
        Public Ratio As Double
        Public PriceIn As Double
        Public PriceOut1 As Double
        Public PriceOut2 As Double
        Public PriceOut3 As Double
        Public PriceOut4 As Double
        Public PriceOut5 As Double
        Public PriceOut6 As Double
        Public PriceOut7 As Double
        Public PriceOut8 As Double
        Public PriceOut9 As Double
        Public PriceOut10 As Double
        Public PriceOut As Double
        Public Qtty As Double
        Public MinQtty As Double
        Public NominalQtty As Double
        Public WeightQtty As Double
        Public Description As String
        Public Type As GoodType
        Public IsRecipe As Boolean
        Public VATGroupID As Integer
        Public VATValue As Double
        Public IsVeryUsed As Boolean
        Public Search As String
        Public GroupID As Integer
        Public Discontinued As Boolean
        Public IsFoundByBarcode2 As Boolean
    End Structure

    ''' <summary>
    ''' Inside a Structure, members declared with Dim are Public, so every field here can be reached
    ''' like userID and userRealTime.
    ''' </summary>
    Public Structure Operation
        Dim operType As TOperType
        Dim acct As Integer
        Dim goodID As Integer
        Dim partnerID As Integer
        Dim objectID As Integer
        Dim operatorID As Long
        Dim qtty As Double
        Dim sign As Integer
        Dim priceIn As Double
        Dim priceOut As Double
        Dim VATIn As Double
        Dim VATOut As Double
        Dim discount As Double
        Dim currencyID As Integer
        Dim [date] As String
        Dim lot As String
        Dim note As String
        Dim srcDocID As Integer
        Public userID As Integer
        Public userRealTime As String
    End Structure

    ''' <summary>
    ''' The task-pane commands field name starts with a Cyrillic capital letter, not a Latin T, so
    ''' code that refers to it must use the same character.
    ''' </summary>
    Public Structure ReportElement
        Public ID As String
        Public SerializationReportType As String
        Public Name As String
        Public Description As String
        Public SQL As String
        Public colExpresion() As DataColumn
        Public ТaskPaneResultCommands() As ReportResultsCommands
        Public PostProcessor As IDataTablePostProcessor
    End Structure

    Public Enum ReportResultsCommands
        None
        EditSelectedDocument
        CreateOperationFromSelection
        OpenConsignation
        CreatePayment
    End Enum

    ''' <summary>
    ''' GridView and DataAndChart share 0; CrystalView and Preview share 1.
    ''' </summary>
    Public Enum ReportResultViewType
        GridView
        DataAndChart = GridView
        CrystalView
        Preview = CrystalView
    End Enum

    ''' <summary>
    ''' Values are positional starting at Sales = 0, so adding a member anywhere except the end
    ''' renumbers the members after it.
    ''' </summary>
    Public Enum ReportType
        Sales
        Deliveries
        Transfers
        Wastes
        WriteOuts
        Revisions
        Consigments
        ConsigmentsFlow
        Orders
        Offers
        Proforms
        Requests
        Partners
        Goods
        Users
        Objects
        Currencies
        GoodsMoves
        PrivatesReports
        GoodsQtty
        GoodsAvailable
        GoodsList
        GoodsInvoice
        SalesDeliveriesByGoods
        OperationsPeriod
        GoodProfit
        GoodSaleValue
        GoodSaleQtty
        GoodMinQtty
        GoodOperations
        MinQtty
        PartnersSales
        PartnersDeliveries
        ParnersByProfit
        PartnersByTurnover
        ObjectsSales
        ObjectsDeliveries
        ObjectsByProfit
        ObjectsByTurnover
        UsersSales
        UsersDeliveries
        UsersByProfit
        UsersByTurnover
        SalesBySum
        DeliveriesBySum
        PublishedInvoices
        ReceivedInvoices
        PaymentsByDocuments
        PaymentsChronology
        PaymentsByPartners
        Incomes
        AllOperations
        Production
        Recipe
        ComplexProduction
        ComplexRecipe
        Guarantees
        DueByConsignators
        OperationsGrouping
        GoodsBalance
        DebitNotes
        CreditNotes
        DebitNotesOper
        CreditNotesOper
        GoodsBalanceNEW
        Owners
        PaymentsDates
        CashBook
        AdvancePayment
        TransferGrouping
        Refunds
        Transformation
        ECRReceipt
        ApplicationLog
        DocumentsList
        SupplierDebitNoteOper
        SupplierCreditNoteOper
        SupplierDebitNote
        SupplierCreditNote
        DublicatedNomenclatures
        InputControl
    End Enum

    ''' <summary>
    ''' OperType uses TExpenceType, whose negative values are the expense kinds.
    ''' </summary>
    Public Structure TCashBook
        Public ID As Integer
        Public [Date] As String
        Public [Desc] As String
        Public [OperType] As TExpenceType
        Public [Sign] As Integer
        Public [Profit] As Double
        Public [ObjectID] As Integer

        Public UserID As Integer
        'Хранещ UserRealTime на създавашият документ.
        Public UserRealTime As String
    End Structure

    Public Structure TCurrency
        Public ID As Integer
        Public Currency As String
        Public Description As String
        Public ExchangeRate As Double
        Public Deleted As Boolean
    End Structure

    Public Structure TGroupResult
        Public ID As Integer
        Public Code As String
        Public Caption As String
        Public FullPath As String
    End Structure

    ''' <summary>
    ''' The first 19 members, Bulgarian through Turkmen (0 to 18), match TLanguageShort one to one
    ''' and are the only ones with a culture in GetCultureName. Each alias shares the value of the
    ''' member before it.
    ''' </summary>
    Public Enum TLanguage As Byte
        Bulgarian
        bgBulgarian = Bulgarian
        tlBulgarian = Bulgarian
        English
        tlEnglish = English
        German
        Russian
        Russia = Russian
        rsRussian = Russian
        tlRussian = Russian
        Turkish
        Albanian
        Serbian
        Romanian
        RO = Romanian
        RomanianRomania = Romanian
        tlRomanian = Romanian
        Greek
        tlGreek = Greek
        EnglishUS
        Armenian
        Georgian
        Spanish
        Ukrainian
        UkrainianUkraine = Ukrainian
        Polish
        Polski = Polish
        Latvian
        Finnish
        Arabic
        Turkmen
        Macedonian
        Croatia
        Checz
        Ceskyanglicky
        Slovak
        SerbianCyrillicSerbia
        PortuguesePortugal
        Portugal = PortuguesePortugal
        Mongolian
        Uzbek
        Swedish
    End Enum

    ''' <summary>
    ''' Same order as the first 19 TLanguage members, so casting a value between the two enums keeps
    ''' the language.
    ''' </summary>
    Public Enum TLanguageShort As Byte
        BG
        EN
        DE
        RU
        TR
        SQ
        SR
        RO
        EL
        ZU
        HY
        KA
        ES
        UK
        PL
        LV
        FI
        AR
        TK
    End Enum

    Public Structure TObject
        Public ID As Integer
        Public Code As String
        Public Name As String
        Public DisplayName As String
        Public PriceGroup As GoodPriceGroup
        Public IsVeryUsed As Boolean
        Public GroupID As Integer
        Public Disabled As Boolean
    End Structure

    Public Structure TObjectRegistration
        Public ID As Integer
        Public Code As String
        Public Company As String
        Public MOL As String
        Public City As String
        Public Address As String
        Public Phone As String
        Public Fax As String
        Public email As String
        Public TaxNo As String
        Public Bulstat As String
        Public BankName As String
        Public BankCode As String
        Public BankAcct As String
        Public BankVATAcct As String
        Public IsDefault As Boolean
        Public Note1 As String
        Public Note2 As String
    End Structure

    Public Structure TPartner
        Public ID As Integer
        Public Code As String
        Public Company As String
        Public MOL As String
        Public City As String
        Public Address As String
        Public Phone As String
        Public Fax As String
        Public email As String
        Public TaxNo As String
        Public Bulstat As String
        Public BankName As String
        Public BankCode As String
        Public BankAcct As String
        Public BankVATAcct As String
        Public PriceGroup As GoodPriceGroup
        Public Discount As Double
        Public Type As PartnerType
        Public IsVeryUsed As Boolean
        Public Search As String
        Public GroupID As Integer
        Public CardNumber As String
        Public Disabled As Boolean
        Public DisplayCompany As String
        Public DisplayMOL As String
        Public DisplayCity As String
        Public DisplayAddress As String
        Public DisplayPhone As String
        Public Note1 As String
        Public Note2 As String
        Public PaymentDays As Integer
        Public Birthday As String
        ''' <summary>
        ''' Буквен идентификационен номер за лица
        ''' </summary>
        Public BIN As String
    End Structure

    ''' <summary>
    ''' ForgetGravity is 0, and the eight compass positions plus CenterGravity follow as 1 to 9.
    ''' </summary>
    Public Enum TGravity As Integer
        ForgetGravity = 0
        NorthWestGravity
        NorthGravity
        NorthEastGravity
        WestGravity
        CenterGravity
        EastGravity
        SouthWestGravity
        SouthGravity
        SouthEastGravity
    End Enum

    ''' <summary>
    ''' Short codes and spelling variants are aliases that share one value; the main names are
    ''' numbered in order from Bulgaria = 0.
    ''' </summary>
    Public Enum TCountry As Integer
        Bulgaria
        Russia
        Kenya
        KE = Kenya
        Romania
        Malta
        Greece
        GR = Greece
        Cyprus
        Kazakhstan
        Kazahstan = Kazakhstan
        Moldova
        MD = Moldova
        Belarus
        Belorus = Belarus
        USA
        USASales = USA
        Canada
        CA = Canada
        KANADA = Canada
        Armenia
        AM = Armenia
        Georgia
        GE = Georgia
        Spain
        ES = Spain
        Mexico
        MX = Mexico
        Austria
        Ukraine
        Ukraina = Ukraine
        UA = Ukraine
        Tanzania
        TZ = Tanzania
        SouthAfrica
        South_Africa = SouthAfrica
        ZA = SouthAfrica
        Rwanda
        RW = Rwanda
        Germany
        Turkey
        Azerbaijan
        Poland
        Zambia
        UnitedKingdom
        UK = UnitedKingdom
        Britain = UnitedKingdom
        Great_Britain = UnitedKingdom
        UAE
        AED = UAE
        Latvia
        Oman
        OM = Oman
        Cuba
        CU = Cuba
        Finland
        Kyrgyzstan
        SaudiArabia
        Saudi_Arabia = SaudiArabia
        SA = SaudiArabia
        Turkmenistan
        TM = Turkmenistan
        Universal
        Other = Universal
        Others = Universal
        Kuwait
        KW = Kuwait
        Bahrain
        bh = Bahrain
        Nigeria
        NG = Nigeria
        Uzbekistan
        UZ = Uzbekistan
        Uganda
        UG = Uganda
        Malawi
        MW = Malawi
        Macedonia
        Vietnam
        Australia
        Romania1990
        Bahamas
        SouthSudan
        Aruba
        Syria
        EU
        cCroatia
    End Enum

    Public Structure TGroup
        Public ID As Integer
        Public Code As String
        Public Name As String
    End Structure

    Public Structure TUser
        Public ID As Integer
        Public Code As String
        Public Name As String
        Public DisplayName As String
        Public Password As String
        Public UserLevel As UserLevel
        Public IsVeryUsed As Boolean
        Public GroupID As Integer
        Public CardNumber As String
        Public Disabled As Boolean
    End Structure

    Public Structure TVATGroup
        Public ID As Integer
        Public Code As String
        Public Name As String
        Public VATValue As Double
    End Structure

    ''' <summary>
    ''' Standart is 0 and Style1 to Style8 are 1 to 8, with Special another name for Style8.
    ''' Invisible is 100 and LIGHT is 101.
    ''' </summary>
    Public Enum TDocStyles As Byte
        Standart
        Style1
        DocStyle01 = Style1
        Style2
        DocStyle02 = Style2
        Style3
        DocStyle03 = Style3
        Style4
        DocStyle04 = Style4
        Style5
        DocStyle05 = Style5
        Style6
        DocStyle06 = Style6
        Style7
        DocStyle07 = Style7
        Style8
        Special = Style8
        Invisible = 100
        LIGHT
    End Enum

    ''' <summary>
    ''' Each operation up to PercentDecrease has an alias name with the same value; RoundingUpTo and
    ''' the members after it have no alias.
    ''' </summary>
    Public Enum TRevaluation As Byte
        Addition
        IncreaseByValue = Addition
        Substraction
        DecreaseByValue = Substraction
        Multiplication
        MultByValue = Multiplication
        Division
        DivByValue = Division
        PercentIncrease
        IncreaseByPercent = PercentIncrease
        PercentDecrease
        DecreaseByPercent = PercentDecrease
        RoundingUpTo
        RoundingDownTo
        MathematicalRoundingTo
        MarketingRounding
        EqualsTo
        MultByPercent
    End Enum

    ''' <summary>
    ''' Cash starts at 1, so Bank is 2, Card 3, Other 4 and ElectronicPoints 5. ptClaim is also 2,
    ''' the same value as Bank, so the two cannot be told apart once stored.
    ''' </summary>
    Public Enum TPaymentType As Byte
        Cash = 1
        Bank
        Card
        Other
        ElectronicPoints
        ptClaim = 2             'OperType values of sales in payments (2, 16), as in PartnerInfo
        ptPOSCredit = 16
    End Enum

    Public Enum TGroupPayment
        ByObject
        ByPartner
    End Enum

    Public Structure Payment

        Public ID As Integer

        Public Acct As Long
        Public OperType As TOperType

        Public PartnerID As Integer

        Public DebtSum As Double
        Public PaidSum As Double
        Public PaymentMode As PaymentMode

        Public PaymentSign As Integer
        Public PaymentDate As Date
        Public EndDate As String

        Public PaymentTypeID As Integer
        Public PaymentTypeName As String
        Public TransactionNumber As String

        'Хранещ UserID на създавашият документ.
        Public UserID As Integer
        'Хранещ UserRealTime на създавашият документ.
        Public UserRealTime As String
    End Structure

    Public Structure SelectedAccountDetails
        Public Acct As Long
        Public OperType As TOperType
        Public PartnerID As Integer
    End Structure

    ''' <summary>
    ''' Passed to the CreateOperationFromReportResult hook to describe a command chosen from a
    ''' report result.
    ''' </summary>
    Public Structure ReportsResultStructure
        Public CommandID As ReportResultsCommands
        Public OperType As TOperType
        Public PartnerID As Integer
        Public ReportID As String
        Public DocumentNumber As Integer
        Public ResultTable As ImportOperationTable
        Public IsAdvancedPurchase As Boolean
    End Structure

    Public Structure TInvalidData
        Public RowIndex As Integer
        Public ColumnName As String
        Public Message As String
    End Structure

    ''' <summary>
    ''' Backing field for UserNumber, which ChechForUserNumberCompability reads; it is Nothing until
    ''' something sets it.
    ''' </summary>
    Dim m_userNumber As String

    Public Property UserNumber() As String
        Get
            Return m_userNumber
        End Get
        Set(ByVal value As String)
            m_userNumber = value
        End Set
    End Property

#Region "Calculator"

    ''' <summary>
    ''' Изчислява стойността на подаден аритметичен израз.
    ''' </summary>
    Public Function CalcString(ByVal expr As String) As Double

        ' DataTable.Compute evaluates the expression first. Any exception it throws is swallowed,
        ' and the hand-written parser below is tried instead; that parser also handles '!' as
        ' factorial and '^' as power.
        Try
            Return CDbl(New DataTable().Compute(expr, Nothing))

        Catch ex As Exception

        End Try

        ' Fallback parser: each innermost parenthesised group is evaluated by givePrecedence and
        ' replaced by its value, and then the remaining flat text is evaluated the same way.
        ' Malformed input returns 0, the function's default value.
        Dim tempvar As Double, i As Double, posclose2 As Double, sign As String

        expr = Trim(expr)
        If InStr(expr, "(") Then
            i = 1
            ' Scans left to right and remembers the last '(' seen, so the first ')' after it
            ' closes an innermost group. Running past the end (an empty Mid) or reaching a ')'
            ' with no open group exits with 0. For example, "(2+3)*4" becomes " 5*4".
            While InStr(expr, "(")
                sign = Mid(expr, i, 1)
                If sign = "(" Then
                    posclose2 = i
                ElseIf sign = "" Then
                    Exit Function
                ElseIf sign = ")" Then
                    If posclose2 = 0 Then
                        Exit Function
                    End If
                    tempvar = i
                    ' The group's contents, without either bracket, are evaluated and read back
                    ' with Val; Str in the splice adds a leading space for non-negative values.
                    i = Val(givePrecedence(Mid(expr, posclose2 + 1, tempvar - posclose2 - 1)))
                    expr = Left(expr, (posclose2 - 1)) & Str(i) & Right(expr, Len(expr) - tempvar)
                    posclose2 = 0
                    tempvar = 0
                    ' Resetting i to 0 makes the increment below restart the scan at the first
                    ' character of the rewritten string, where the next innermost group will be
                    ' found.
                    i = 0
                End If
                i = i + 1
            End While
        End If

        ' An empty expression returns 0.
        If expr <> "" Then
            CalcString = Val(givePrecedence(expr))
        Else
            CalcString = i
        End If

    End Function

    ''' <summary>
    ''' Applies one operator per pass until none is left or solveFor gives up. The order of the
    ''' checks sets the precedence: '!', '^', '/', '*', then '+' and '-'. Each pass replaces one
    ''' operation with its result, so "2+3*4" becomes "2+ 12" and then " 14".
    ''' </summary>
    Private Function givePrecedence(ByVal expr As String) As String

        Dim temp As String = ""

        While InStr(expr, "!") Or InStr(expr, "*") Or InStr(expr, "/") Or InStr(expr, "^") Or InStr(expr, "+") Or InStr(expr, "-")
            ' Keeps the UI responsive during long evaluations; this module's DoEvents is used, so
            ' the cursor is kept.
            DoEvents()
            If InStr(expr, "!") Then
                temp = solveFor("!", expr)
            ElseIf InStr(expr, "^") Then
                temp = solveFor("^", expr)
            ElseIf InStr(expr, "/") Then
                temp = solveFor("/", expr)
            ElseIf InStr(expr, "*") Then
                temp = solveFor("*", expr)
            ElseIf InStr(expr, "+") Then
                temp = solveFor("+", expr)
            ElseIf InStr(expr, "-") Then
                temp = solveFor("-", expr)
            End If

            ' An empty result means solveFor could not apply the operator, for example to a lone
            ' negative number; the loop stops and the current text is returned.
            If temp = "" Then Exit While
            expr = temp
        End While

        Return expr
    End Function

    ''' <summary>
    ''' Performs one occurrence of the operator on expr and returns the rewritten string, or an
    ''' empty string when it cannot.
    ''' </summary>
    Private Function solveFor(ByVal sign As String, ByVal expr As String) As String
        Dim k, temppos, exprpos As String
        Dim position, endpos, temppos2, i As Integer


        solveFor = ""
        temppos2 = 1
        position = InStr(expr, sign)

        If sign <> "!" Then
            ' Addition and subtraction always combine the first two numbers, left to right. The
            ' second number is read with its sign, and that sign decides whether to add or
            ' subtract, whatever operator the caller passed. For example, "10-4+1" reads "10" and
            ' "-4" and gives " 6+1".
            If sign = "+" Or sign = "-" Then
                temppos = GetNumFrom(1, expr)
                ' A single signed number such as "-5" leaves nothing to combine.
                If Len(temppos) = Len(expr) Then
                    Exit Function
                End If
                exprpos = GetNumFrom(Len(temppos) + 1, expr)
                If Math.Sign(Val(exprpos)) < 0 Then
                    sign = "-"
                Else
                    sign = "+"
                End If
                ' The search for the operator starts at the end of the first number, so that
                ' number's own leading sign is not taken as the operator. endpos marks where the
                ' second number ends, and since temppos2 is 1 the result replaces everything up to
                ' there.
                position = InStr(Len(temppos), expr, sign)
                endpos = Len(temppos) + Len(exprpos)
                k = Eval(GetNumFrom(position + 1, expr), sign, temppos)
                expr = Left(expr, (temppos2 - 1)) & k & Right(expr, Len(expr) - endpos)
                Return expr
            End If
        End If

        ' For the other operators, the loop walks left from the operator and collects the left
        ' operand's digits, spaces, points and exponent marks; a sign counts only directly after
        ' an 'e'. Any other character stops the walk: temppos2 records where the operand starts,
        ' and setting i to 1 ends the loop.
        For i = position - 1 To 1 Step -1
            temppos = Mid(expr, i, 1)
            If Asc(temppos) >= 48 And Asc(temppos) <= 58 Or temppos = " " Or temppos = "." Or LCase(temppos) = "e" Then
                k = temppos + k
            ElseIf (temppos = "-" Or temppos = "+") And i - 1 > 0 Then
                If Mid(expr, i - 1, 1) = "e" Then
                    k = temppos + k
                Else
                    temppos2 = i + 1
                    i = 1
                End If
            Else
                temppos2 = i + 1
                i = 1
            End If
        Next i
        If Trim(k) <> "" Then
            If sign = "!" Then
                ' Factorial needs a whole number; a fractional operand returns the empty string,
                ' which stops givePrecedence.
                If Int(Val(k)) <> Val(k) Then
                    Exit Function
                Else
                    ' The operand and the '!' are replaced by the factorial, so "3!+1" becomes "
                    ' 6+1".
                    expr = Left(expr, (temppos2 - 1)) & Str(fact(Val(k))) & Right(expr, Len(expr) - position)
                    Return expr
                End If
            Else
                ' The right operand is read with GetNumFrom, which accepts a leading sign, so
                ' "2*-3" multiplies by -3. The text from the start of the left operand to the end
                ' of the right operand is replaced by the result.
                endpos = position + Len(GetNumFrom(position + 1, expr))
                k = Eval(GetNumFrom(position + 1, expr), sign, k)
                expr = Left(expr, (temppos2 - 1)) & k & Right(expr, Len(expr) - endpos)
                Return expr
            End If
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Reads the number that starts at Pos: digits, spaces, points, and a + or - only before any
    ''' non-blank character. An 'e' is written as 'E', and the exponent is read by a recursive call
    ''' that ends the scan. For example, from position 1 of "1.5e-3*2" it returns "1.5E-3". A
    ''' position past the end gives an empty string.
    ''' </summary>
    Private Function GetNumFrom(ByVal Pos As Integer, ByVal expr As String) As String

        If Pos <= Len(expr) Then
            Dim temp As String
            Dim i As Integer
            GetNumFrom = ""
            For i = Pos To Len(expr)
                temp = Mid(expr, i, 1)
                If Asc(temp) >= 48 And Asc(temp) <= 58 Or temp = " " Or temp = "." Or ((temp = "-" Or temp = "+") And Trim(GetNumFrom) = "") Then
                    GetNumFrom = GetNumFrom & temp
                ElseIf LCase(temp) = "e" Then
                    GetNumFrom = GetNumFrom & "E" & GetNumFrom(i + 1, expr)
                    i = Len(expr)
                Else
                    i = Len(expr)
                End If
            Next
        Else
            GetNumFrom = ""
        End If


    End Function

    ''' <summary>
    ''' Applies one binary operator to the numeric values of two strings and returns the result
    ''' through Str, which puts a space before non-negative numbers. The parser counts spaces as
    ''' part of a number, so the space does not disturb later passes. An unknown operator gives an
    ''' empty string.
    ''' </summary>
    Private Function Eval(ByVal temp As String, ByVal sign As String, ByVal prevExpr As String) As String

        Eval = String.Empty

        Select Case sign
            Case "+"
                Eval = Str(Val(prevExpr) + Val(temp))

            Case "-"
                Eval = Str(Val(prevExpr) - Val(temp))

            Case "*"
                Eval = Str(Val(prevExpr) * Val(temp))

            Case "/"
                Eval = Str(Val(prevExpr) / Val(temp))

            Case "^"
                Eval = Str(Val(prevExpr) ^ Val(temp))

            Case Else
                Eval = String.Empty

        End Select

    End Function

    ''' <summary>
    ''' Product of 1 to num as a Double. Zero and negative inputs give 1, and inputs above 170
    ''' overflow to infinity.
    ''' </summary>
    Private Function fact(ByVal num As Integer) As Double
        Dim k As Double
        Dim i As Integer

        k = 1
        For i = 1 To num
            k = k * i
        Next i

        Return k

    End Function

    ''' <summary>
    ''' Decrypts each string and writes it to SQLLog.txt in appPath, replacing any earlier file,
    ''' with a line of 60 dashes after each entry. Each element must be a String, because the loop
    ''' variable has that type.
    ''' </summary>
    Public Sub DecryptToFile(ByVal stringsToDecrypt() As Object, ByVal appPath As String)

        Dim sw As New System.IO.StreamWriter(IO.Path.Combine(appPath, "SQLLog.txt"), False)
        Dim sqlStr As String

        For Each sqlStr In stringsToDecrypt
            sw.WriteLine(Crypto.DecryptText(sqlStr))
            sw.WriteLine(StrDup(60, "-"c))
        Next

        sw.Close()

    End Sub

#End Region

    ''' <summary>
    ''' Записва менютата на програмата в текстов файл.
    ''' </summary>
    Public Sub WriteMenuItems(Optional ByVal mainMen As MainMenu = Nothing, Optional ByVal itm As MenuItem = Nothing)

        ' The list is Static, so recursive calls for submenus add to the same list. Each call
        ' writes the collected captions to Menus.txt and clears the list, so captions reach the
        ' file in menu order over several appends. Separator items ("-") are skipped. One of the
        ' two arguments must be given, or the loop meets a Nothing collection. The file path is
        ' relative, so the file lands in the current directory.
        Static itemList As New ArrayList

        Dim menuItemCol As Menu.MenuItemCollection = Nothing

        If Not IsNothing(mainMen) Then
            menuItemCol = mainMen.MenuItems
        ElseIf Not IsNothing(itm) Then
            menuItemCol = itm.MenuItems
        End If


        For Each item As MenuItem In menuItemCol
            If item.Text <> "-" Then
                itemList.Add(item.Text)
                If item.MenuItems.Count > 0 Then
                    WriteMenuItems(Nothing, item)
                End If
            End If
        Next

        Dim menuItemSW As New System.IO.StreamWriter("Menus.txt", True)

        For Each itemText As String In itemList
            menuItemSW.WriteLine(itemText)
        Next

        menuItemSW.Close()
        itemList.Clear()

    End Sub

    ''' <summary>
    ''' Writes a table to the debug output: the column names separated by tabs, a dash rule as long
    ''' as the names plus 4 per column, and then each row's values.
    ''' </summary>
    Public Sub PrintTable(ByVal dt As DataTable)

        Dim nc As Integer = 0, ls As Integer = 0

        For Each col As DataColumn In dt.Columns
            nc += 1
            ls += col.ColumnName.Length + 4
            Debug.Write(col.ColumnName & vbTab)
        Next col

        Debug.WriteLine("")
        Debug.WriteLine(StrDup(ls, "-"))

        Dim r As DataRow
        Dim i As Integer
        For Each r In dt.Rows
            For i = 0 To nc - 1
                Debug.Write(r(i) & vbTab & vbTab)
            Next i


            Debug.WriteLine("")
        Next

    End Sub

    ''' <summary>
    ''' Appends the time, the method name, the SQL text and a blank line to a fixed log file.
    ''' </summary>
    Public Sub SetLog(ByVal sql As String, ByVal methodName As String)


        Dim sw As New System.IO.StreamWriter("C:\testLog.txt", True)

        sw.WriteLine(Now.ToShortTimeString())
        sw.WriteLine(methodName)
        sw.WriteLine(sql)
        sw.WriteLine()

        sw.Close()


    End Sub

    ''' <summary>
    ''' Exports the report in the requested format and copies the bytes into a new MemoryStream
    ''' positioned at its start, so the result stays usable after the Using block closes the export
    ''' stream.
    ''' </summary>
    Public Function ExportCrystalReport(ByRef crDoc As ReportDocument, ByVal docFormat As ExportFormatType) As System.IO.MemoryStream

        Dim byteArray As Byte()
        Using strm As IO.Stream = crDoc.ExportToStream(docFormat)
            ReDim byteArray(CInt(strm.Length) - 1)
            strm.Read(byteArray, 0, CInt(strm.Length))
        End Using
        Return New System.IO.MemoryStream(byteArray)
    End Function

    ''' <summary>
    ''' Attaches a keyword-index help topic to a control, using a help file chosen by UI language
    ''' from the application's startup folder.
    ''' </summary>
    Public Sub SetHelpKeyword(ByVal ctrl As Control, ByVal keyword As String)

        Dim hlpProv As New HelpProvider()

        ' The first two letters of the UI culture name, for example "bg" from "bg-BG".
        Dim language As String = System.Threading.Thread.CurrentThread.CurrentUICulture.Name.Substring(0, 2)

        ' The languages listed here use another help file: zu, ar, fi, lv, pl and tk use the "us"
        ' file, and uk uses the "ru" file.
        If language = "zu" Then language = "us"
        If language = "ar" Then language = "us"
        If language = "fi" Then language = "us"
        If language = "lv" Then language = "us"
        If language = "pl" Then language = "us"
        If language = "tk" Then language = "us"
        If language = "uk" Then language = "ru"

        hlpProv.HelpNamespace = IO.Path.Combine(Application.StartupPath, "help_" & language & ".chm")

        hlpProv.SetHelpNavigator(ctrl, HelpNavigator.KeywordIndex)
        hlpProv.SetHelpKeyword(ctrl, keyword)
        hlpProv.Dispose()

    End Sub

    ''' <summary>
    ''' Same as the overload above, but the caller chooses the navigator, the two-letter language is
    ''' used without remapping, and the help file is taken from the application-data folder.
    ''' </summary>
    Public Sub SetHelpKeyword(ByVal ctrl As Control, ByVal keyword As String, _
            ByVal hlpNavigator As HelpNavigator)

        Dim language As String = System.Threading.Thread.CurrentThread. _
                CurrentUICulture.Name.Substring(0, 2)

        Dim hlpProv As New HelpProvider

        hlpProv.HelpNamespace = IO.Path.Combine(GetApplicationDataPath, "help_" & language & ".chm")

        hlpProv.SetHelpNavigator(ctrl, hlpNavigator)

        hlpProv.SetHelpKeyword(ctrl, keyword)
        hlpProv.Dispose()

    End Sub

    ''' <summary>
    ''' Вземане на автоинкрементното отместване
    ''' </summary>
    ''' <returns>Стойността на автоинкрементното отместването</returns>
    Public Function GetAutoIncrementOffset(ByVal dbConnection As Telbebex.Data.Database) As Integer
        ' Defaults to 1. Only MySQL connections are queried for auto_increment_increment, whose
        ' value is in the second column of the result. Any error is swallowed and the default is
        ' kept.
        Dim AutoIncrementOffset As Integer = 1

        Try
            ' Добавя се проверка за тип на базата
            If dbConnection.DatabaseType = Telbebex.Data.Database.DatabaseTypes.MySQL Then
                Dim rdr As IDataReader = dbConnection.ExecuteReader("SHOW variables LIKE 'auto_increment_increment'")
                If rdr.Read Then AutoIncrementOffset = rdr.GetInt32(1)
                rdr.Close()
            End If
        Catch ex As Exception

        End Try

        Return AutoIncrementOffset
    End Function


#Region "Convert long to string"

    Public Function ConvertLongToString(ByVal lngParameter As Long) As String
        Dim lngResult As String
        lngResult = CStr(lngParameter)
        Return lngResult
    End Function

#End Region

    ''' <summary>
    ''' Pixels = floor(mm × DPI / 25.4), with the DPI rebuilt as DpiXRatio × 96. At a ratio of 1,
    ''' 25.4 mm gives 96 pixels and 10 mm gives 37. InitDpi must run first.
    ''' </summary>
    Public Function MillimetresToPixels(ByVal mm As Double) As Integer
        Return CInt(Math.Floor(mm * (DpiXRatio * DefaultDpiX) / 25.4))
    End Function

    ''' <summary>
    ''' Width and height both use the horizontal ratio, and the results are whole pixels even in
    ''' this SizeF overload.
    ''' </summary>
    Public Function MillimetresToPixels(ByVal size As SizeF) As SizeF
        Dim result As New SizeF(MillimetresToPixels(CDbl(size.Width)), MillimetresToPixels(CDbl(size.Height)))
        Return result
    End Function

    Public Function MillimetresToPixels(ByVal size As Size) As Size
        Dim result As New Size(MillimetresToPixels(CDbl(size.Width)), MillimetresToPixels(CDbl(size.Height)))
        Return result
    End Function

    ''' <summary>
    ''' Converts to points at 72 per inch, rounded to the nearest quarter point with ties to even:
    ''' 10 mm is 28.35 points, or 113.39 quarters, which rounds to 113 and gives 28.25.
    ''' </summary>
    Public Function MillimetresToPoints(ByVal mm As Double) As Single
        Return CSng(Math.Round(4 * (mm * 72 / 25.4), MidpointRounding.ToEven) / 4)
    End Function


    ''' <summary>
    ''' Appends a block describing an exception to a log file in the application-data folder. The
    ''' block holds the OS version from GetOSVersion, the date and time, this assembly's version,
    ''' the module and method names and the message, and it ends with 100 dashes.
    ''' </summary>
    Public Sub WriteError(ByVal Ex As Exception, ByVal Method As String)

        Dim m_objApp As Reflection.Assembly = GetType(CommonModule).Assembly
        Dim msg As String = ""
        Dim Location As String

        Location = New Uri(m_objApp.CodeBase).LocalPath


        Dim m_assmName2 As Reflection.AssemblyName = Reflection.AssemblyName.GetAssemblyName(Location)

        Dim appVersion As String = ""
        ' The version text is Major.Minor(two digits).Build(three digits) followed by the
        ' revision, so version 3.5.12 revision 40 reads " 3.05.012 (Build 40)".
        appVersion &= " " & m_assmName2.Version.Major.ToString
        appVersion &= "." & m_assmName2.Version.Minor.ToString("00")
        appVersion &= "." & m_assmName2.Version.Build.ToString("000") & " "
        appVersion &= "(Build " + m_assmName2.Version.Revision.ToString + ")"

        msg &= "User OS Version: " & GetOSVersion().ToString() & vbNewLine
        msg &= "Date & Time: " & Format(Now, "dd.MM.yyyy hh:mm:ss") & vbNewLine
        msg &= "Build version: " & appVersion & vbNewLine


        If Ex.TargetSite IsNot Nothing Then
            msg &= "Module name: " & Ex.TargetSite.ReflectedType.Module.Name & vbNewLine
        End If

        msg &= "Method name: " & Method & vbNewLine
        msg &= "Exception: " & Ex.Message.ToString() & vbNewLine
        msg &= StrDup(100, "-") & vbNewLine

        ' Failures while opening or writing the log are swallowed, so writing the log itself
        ' cannot throw from this block.
        Try
            ' The log file is named after the entry assembly's module; a fixed name is used when
            ' there is no entry assembly.
            Dim entryAssemblyName As String = "Telbebex Warehouse.exe"
            If Not (System.Reflection.Assembly.GetEntryAssembly Is Nothing) Then
                entryAssemblyName = System.Reflection.Assembly.GetEntryAssembly.ManifestModule.Name
            End If

            Dim sw As New System.IO.StreamWriter(IO.Path.Combine(Common.GetApplicationDataPath, entryAssemblyName & ".Log"), True)
            sw.WriteLine(msg)
            sw.Close()
        Catch ex0 As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Tears down a DataSet: each table's default view and then the table are released, the set is
    ''' cleared and disposed, and the caller's variable is set to Nothing through the ByRef
    ''' parameter. Errors are logged through WriteError, not thrown.
    ''' </summary>
    Public Sub DataDispose(ByRef dsDoomed As DataSet)

        If Not dsDoomed Is Nothing Then

            Try
                Dim i As Integer

                ' Index 0 is used every time because DataDispose(DataTable) removes the table from
                ' the set, which moves the next table into slot 0. The loop count was fixed from
                ' the original number of tables.
                For i = 0 To dsDoomed.Tables.Count - 1
                    dsDoomed.Tables(0).DefaultView.Dispose()
                    DataDispose(dsDoomed.Tables(0))
                Next

                dsDoomed.Clear()  'Изтрива всички редове във всички таблици на подаденият DataSet.
                GC.ReRegisterForFinalize(dsDoomed)
                dsDoomed.Dispose()
                dsDoomed = Nothing
            Catch ex As Exception
                WriteError(ex, "DataDispose(DataSet())")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Empties and dismantles a table so it can be removed from its DataSet. Relations and other
    ''' tables' constraints, then its rows, its own constraints, column expressions and columns are
    ''' cleared in that order; after that the table is disposed and removed from the set. The
    ''' caller's variable is not changed.
    ''' </summary>
    Public Sub DataDispose(ByRef dtDoomed As DataTable)

        If Not dtDoomed Is Nothing Then

            Try
                Dim i As Integer

                If Not dtDoomed.DataSet Is Nothing Then

                    'Ако таблицата е във DataSet и в DataSet-а
                    'има връзки с други таблици, то трябва да се изтрият
                    'тези връзки, защото иначе не може да се изтрие таблицата.
                    If dtDoomed.DataSet.Relations.Count > 0 Then

                        ' This clears every relation in the DataSet, not only the relations that
                        ' involve this table.
                        dtDoomed.DataSet.Relations.Clear()

                        'След изтриване на връзките се премахват ограниченията
                        'на останалите таблици в същия DataSet.
                        For Each tbl As DataTable In dtDoomed.DataSet.Tables
                            If tbl.TableName <> dtDoomed.TableName Then
                                If tbl.Constraints.Count > 0 Then tbl.Constraints.Clear()
                            End If
                        Next tbl

                    End If

                End If

                dtDoomed.Clear()

                If dtDoomed.Constraints.Count > 0 Then dtDoomed.Constraints.Clear()     'Изтрива всички ограничения от таблицата.

                'Изтриване на израженията, ако има.
                For i = 0 To dtDoomed.Columns.Count - 1
                    ' Expressions are cleared before any column is removed, because a column that
                    ' another column's expression refers to cannot be removed.
                    dtDoomed.Columns(i).Expression = String.Empty
                Next

                'Освобождава и премахва колоните на таблицата.
                For i = 0 To dtDoomed.Columns.Count - 1
                    ' Index 0 is used every time because DataDispose(DataColumn) removes the
                    ' column and the others shift down; the loop bound was read before any
                    ' removal.
                    DataDispose(dtDoomed.Columns(0))
                Next

                GC.ReRegisterForFinalize(dtDoomed)
                dtDoomed.Dispose()

                ' Removal from the DataSet comes last, after the relations and constraints that
                ' would block it are gone.
                If Not dtDoomed.DataSet Is Nothing Then
                    dtDoomed.DataSet.Tables.Remove(dtDoomed)
                End If

            Catch ex As Exception
                WriteError(ex, "DataDispose(DataTable(*" & dtDoomed.TableName & "*))")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Releases each column in the array, then sets the caller's array variable to Nothing.
    ''' </summary>
    Public Sub DataDispose(ByRef dcDoomed As DataColumn())

        If Not dcDoomed Is Nothing Then

            Try
                For Each col As DataColumn In dcDoomed
                    DataDispose(col)
                Next

                dcDoomed = Nothing
            Catch ex As Exception
                WriteError(ex, "DataDispose(DataColumn())")
            End Try

        End If

    End Sub

    ''' <summary>
    ''' Disposes the column and removes it from its table. For a column that has no table, Table is
    ''' Nothing, and the resulting exception is logged.
    ''' </summary>
    Public Sub DataDispose(ByRef dcDoomed As DataColumn)

        If Not dcDoomed Is Nothing Then

            Try
                'Щом не се използва, DataColumn-ът трябва
                'да се закрие.
                GC.ReRegisterForFinalize(dcDoomed)
                dcDoomed.Dispose()
                dcDoomed.Table.Columns.Remove(dcDoomed)
            Catch ex As Exception
                WriteError(ex, "DataDispose(DataColumn(*" & dcDoomed.Caption & "*)")
            End Try

        End If

    End Sub

    Public Sub DataDispose(ByRef dvDoomed As DataView)

        If Not dvDoomed Is Nothing Then
            'Няма нужда от изтриване на редове, защото 
            'обектът е само препратка, а не данни.
            GC.ReRegisterForFinalize(dvDoomed)
            dvDoomed.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Stores the device DPI as ratios to 96, so 144 DPI gives 1.5; the millimetre conversions read
    ''' these ratios.
    ''' </summary>
    Public Sub InitDpi(ByVal g As Graphics)

        DpiXRatio = g.DpiX / 96
        DpiYRatio = g.DpiY / 96

    End Sub

    ''' <summary>
    ''' Returns the first IPv4 address of this machine as dotted text, or "NA" (DefaultLot) when
    ''' none is found or the lookup fails.
    ''' </summary>
    Function GetComputerIP() As String

        Dim result As String = DefaultLot

        Try
            Dim addresslist() As IPAddress = Dns.GetHostAddresses(My.Computer.Name)

            If Not addresslist Is Nothing AndAlso 0 < addresslist.Length Then

                For Each addr As Net.IPAddress In addresslist
                    If addr.AddressFamily = AddressFamily.InterNetwork Then
                        If Text.RegularExpressions.Regex.Match(addr.ToString, "\d{1,3}\.\d{1,3}\.\d{1,3}\.\d{1,3}").Success Then
                            result = addr.ToString
                            Exit For
                        End If
                    End If
                Next

            End If

        Catch ex As System.Exception

        End Try

        Return result
    End Function

    Private _appDataPath As String = Nothing

    ''' <summary>
    ''' Resolves the shared application-data folder once, creates it if needed, and keeps it in
    ''' _appDataPath for later calls. WriteError and the second help overload build their file paths
    ''' on it.
    ''' </summary>
    Public Function GetApplicationDataPath() As String

        If String.IsNullOrEmpty(_appDataPath) Then

            _appDataPath = IO.Path.Combine(Environment.GetFolderPath(System.Environment.SpecialFolder.CommonApplicationData), "Telbebex\Warehouse Pro")

            If Not IO.Directory.Exists(_appDataPath) Then
                IO.Directory.CreateDirectory(_appDataPath)
            End If

        End If

        Return _appDataPath

    End Function

    ''' <summary>
    ''' Fixed names for the temporary spreadsheet file and for the template, user-report and
    ''' document subfolders.
    ''' </summary>
    Public Const ExcelTempFileName As String = "~tmpxls.xls"
    Public Const ExcelDocumentsFolder As String = "Templates"
    Public Const UsersReportsFolder As String = "UsersReports"
    Public Const DocumentsFolder As String = "Documents"

    ''' <summary>
    ''' Shifts each character code up by its zero-based position, so "abc" becomes "ace" (a+0, b+1,
    ''' c+2). GetOriginalPassword applies the opposite shift.
    ''' </summary>
    Public Function GetObfuscatedPassword(ByVal originalPassword As String) As String

        Dim stbPassword As New System.Text.StringBuilder
        Dim number As Integer

        For Each [char] As Char In originalPassword.ToCharArray()
            stbPassword.Append(Chr(Asc([char]) + number))
            number += 1
        Next

        Return stbPassword.ToString()
    End Function

    Public Function GetOriginalPassword(ByVal obfuscatedPassword As String) As String

        Dim stbPassword As New System.Text.StringBuilder
        Dim number As Integer

        For Each [char] As Char In obfuscatedPassword.ToCharArray()
            stbPassword.Append(Chr(Asc([char]) - number))
            number += 1
        Next

        Return stbPassword.ToString()
    End Function

    ''' <summary>
    ''' Case-insensitive reverse of GetCultureName's short form. Codes it does not recognise give
    ''' English, and "ZU" gives EnglishUS as in GetCultureName. A Nothing argument throws.
    ''' </summary>
    Public Function GetLanguageByTwoLetterISOLanguageName(ByVal languageAbbreviation As String) As TLanguage

        Select Case languageAbbreviation.ToUpper()
            Case "EN"
                Return TLanguage.English
            Case "DE"
                Return TLanguage.German
            Case "EL"
                Return TLanguage.Greek
            Case "BG"
                Return TLanguage.Bulgarian
            Case "ES"
                Return TLanguage.Spanish
            Case "HY"
                Return TLanguage.Armenian
            Case "KA"
                Return TLanguage.Georgian
            Case "PL"
                Return TLanguage.Polish
            Case "RO"
                Return TLanguage.Romanian
            Case "RU"
                Return TLanguage.Russian
            Case "SQ"
                Return TLanguage.Albanian
            Case "SR"
                Return TLanguage.Serbian
            Case "TR"
                Return TLanguage.Turkish
            Case "UK"
                Return TLanguage.Ukrainian
            Case "ZU"
                Return TLanguage.EnglishUS
            Case "LV"
                Return TLanguage.Latvian
            Case "FI"
                Return TLanguage.Finnish
            Case "AR"
                Return TLanguage.Arabic
            Case "TK"
                Return TLanguage.Turkmen
            Case Else
                Return TLanguage.English
        End Select

    End Function

    ''' <summary>
    ''' Makes each column at least as wide as its longest header word plus 13 pixels, so auto-sized
    ''' header text wraps only between words. With isFillWeight, each column's fill weight is also
    ''' set to its preferred header width, so fill-mode columns share space in proportion to their
    ''' headers.
    ''' </summary>
    Public Sub DataGridViewSetColumnHeadersWidth(ByRef dgView As DataGridView, Optional ByVal isFillWeight As Boolean = True)

        Dim words As String()
        Dim word As String
        Dim currentWidth As Integer
        Dim maxWidth As Integer
        Dim g As Graphics = dgView.CreateGraphics

        ' The header height follows the wrapped header text.
        dgView.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize

        For Each column As DataGridViewColumn In dgView.Columns

            If isFillWeight Then
                column.FillWeight = CType(column.GetPreferredWidth(DataGridViewAutoSizeColumnMode.ColumnHeader, True), Single)
            End If

            maxWidth = 0
            words = column.HeaderText.Split(New Char() {" "c})

            For Each word In words
                ' Each word is measured separately and padded by 13 pixels; the widest word sets
                ' the minimum width.
                currentWidth = CType(g.MeasureString(word, dgView.ColumnHeadersDefaultCellStyle.Font).Width, Integer) + 13
                maxWidth = If(currentWidth > maxWidth, currentWidth, maxWidth)
            Next

            ' MinimumWidth only grows; a larger minimum that is already set is kept.
            column.MinimumWidth = If(maxWidth > column.MinimumWidth, maxWidth, column.MinimumWidth)

        Next

    End Sub

    ''' <summary>
    ''' Pushes the cell when the stack is empty, or when the top of the stack is a different grid
    ''' cell, compared by hash code. If the top holds something that is not a DataGridViewCell,
    ''' nothing is pushed. Errors are logged.
    ''' </summary>
    Public Sub DataGridViewControlOnFocusPush(ByRef currentCell As DataGridViewCell)

        Try
            If ControlOnFocus.Count > 0 Then
                If TypeOf ControlOnFocus.Peek Is DataGridViewCell AndAlso _
                      Not (currentCell.GetHashCode = DirectCast(ControlOnFocus.Peek(), DataGridViewCell).GetHashCode) Then
                    ControlOnFocus.Push(currentCell)
                End If
            Else
                ControlOnFocus.Push(currentCell)
            End If
        Catch ex As Exception
            WriteError(ex, "CommonModule.DataGridViewControlOnFocusPush")
        End Try

    End Sub

    ''' <summary>
    ''' Convert the drawing string size to pixel value.
    ''' </summary>
    ''' <param name="g">The <c>drawing graphic</c> object.</param>
    ''' <param name="txt">The <c>string</c> value.</param>
    ''' <param name="fnt">The <c>font</c> used for print.</param>
    ''' <param name="addOffset">Determine whether to add offset value. The default parameter is <c>False</c></param>
    ''' <returns>The size in pixels.</returns>
    Public Function MIMeasureString(ByVal g As Graphics, ByVal txt As String, ByVal fnt As Font, _
                              Optional ByVal addOffset As Boolean = False) As Integer

        ' Measures one character range that spans the whole text inside a 1000 by 1000 layout. It
        ' returns the right edge of the bounds plus 1 pixel, or plus 8 with addOffset. Empty text
        ' returns 0 before any measuring.
        Dim strfmt As New StringFormat
        Dim offset As Integer

        strfmt.SetMeasurableCharacterRanges(New CharacterRange() {New CharacterRange(0, txt.Length)})
        Dim layoutRect As New RectangleF(0, 0, 1000, 1000)
        Dim stringRegions(1) As Region

        offset = 1

        If addOffset Then
            offset = 8
        End If

        If txt <> String.Empty Then
            stringRegions = g.MeasureCharacterRanges(txt, fnt, layoutRect, strfmt)
            ' The right edge of the region's bounds is used, so any offset from the layout origin
            ' is included in the width.
            layoutRect = stringRegions(0).GetBounds(g)
            Return CType(layoutRect.Right + offset, Integer)
        Else
            Return 0
        End If
    End Function

    ' Take a text string and encode it.
    Function Base64Encode(ByVal SorceString As String) As String
        ' Convert text string into a byte array.
        Dim encodingASCII As Encoding = Encoding.ASCII
        ' Characters outside ASCII become '?' before encoding, so only ASCII text survives a round
        ' trip.
        Dim bytes As Byte() = encodingASCII.GetBytes(SorceString)
        ' Convert byte array to Base64 encoded string.
        Dim EncodedString As String = Convert.ToBase64String(bytes)
        Return EncodedString
    End Function

    ''' <summary>
    ''' Sends one plain-text message by speaking SMTP directly over a TCP socket to a fixed relay on
    ''' port 587. The sequence is EHLO, AUTH LOGIN with a base64 user name and password, MAIL FROM,
    ''' RCPT TO, DATA, then the headers and body ended by a line holding a single dot, and finally
    ''' QUIT. Any exception is logged through WriteError.
    ''' </summary>
    Public Sub SendMailViaPublicServer(ByVal MailFrom As String, ByVal MailTo As String, ByVal Subject As String, ByVal Body As String)

        Dim asciiEncoding As Encoding
        Dim receiveBuffer() As Byte
        Dim sendBuffer() As Byte
        Dim hostEntry As IPHostEntry
        Dim command As String
        Dim smtpSocket As Socket = Nothing
        Dim bytesReceived As Integer

        hostEntry = New IPHostEntry
        asciiEncoding = Encoding.ASCII
        ReDim receiveBuffer(255)

        Try
            hostEntry = Dns.GetHostEntry("smtp.mailrelay.example")

            ' Tries the resolved addresses in order and keeps the first socket that connects. When
            ' none connects, the method returns without sending.
            For Each address As IPAddress In hostEntry.AddressList
                Dim endPoint As New IPEndPoint(address, 587)
                Dim tempSocket As New Socket(endPoint.AddressFamily, SocketType.Stream, ProtocolType.Tcp)
                tempSocket.Connect(endPoint)
                If tempSocket.Connected Then
                    smtpSocket = tempSocket
                    Exit For
                End If
            Next

            If smtpSocket Is Nothing Then Return

            command = "EHLO" & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            Dim response As String = ""
            ' Each Receive blocks until the server replies, so every command is sent only after
            ' the reply to the previous one. Up to 256 bytes of each reply are read.
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

            command = "AUTH LOGIN" & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

            command = Base64Encode("<smtp-user>") & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

            command = Base64Encode("<smtp-password>") & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

            command = "MAIL FROM: " & MailFrom & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

            command = "RCPT TO: " & MailTo & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

            command = "DATA" & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

            ' Subject, From and To headers come first, then a blank line, then the body; the line
            ' holding only "." tells the server the data is complete.
            command = "Subject: " & Subject & vbCrLf & "From: " & MailFrom & vbCrLf & "To: " & MailTo & vbCrLf & vbCrLf
            command = command & Body & vbCrLf & "." & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

            command = "QUIT" & vbCrLf
            sendBuffer = asciiEncoding.GetBytes(command)
            smtpSocket.Send(sendBuffer)
            bytesReceived = smtpSocket.Receive(receiveBuffer)
            response = ""
            response = Encoding.ASCII.GetString(receiveBuffer)

        Catch ex As Exception
            WriteError(ex, "CommonModule.SendMailViaPublicServer")
        End Try

    End Sub

    ''' <summary>
    ''' Sends through SmtpClient on port 25. When no server is given, a built-in relay and its
    ''' credentials are used; otherwise empty credentials are sent with the caller's server.
    ''' Failures are logged, not thrown.
    ''' </summary>
    Public Sub SendMail(ByVal server As String, ByVal sender As String, ByVal reciever As String, ByVal subject As String, ByVal body As String)

        Dim user As String = String.Empty
        Dim pass As String = String.Empty

        If String.IsNullOrEmpty(server) Then
            server = "smtp.mailrelay.example"
            user = "<smtp-user>"
            pass = "<smtp-password>"
        End If

        Try
            Dim smtpMail As New SmtpClient
            Dim message As New MailMessage

            smtpMail.Credentials = New NetworkCredential(user, pass)
            smtpMail.Port = 25

            smtpMail.Host = server
            message = New MailMessage

            message.From = New MailAddress(sender)
            message.To.Add(reciever)
            message.Subject = subject
            message.Body = body
            smtpMail.Send(message)

        Catch ex As Exception
            WriteError(ex, "CommonModule.SendMail")
        End Try

    End Sub


#Region "BARCODE"

#Region "Считчик за баркод"

    '==============================================================================================================================
    '  BarCodeDetect: checks if barcode is detected
    '    Return: if barcode detected or not
    '    Params: KeyCode    - keycode
    '            BarCode    - barcode
    '==============================================================================================================================
    Public Function BarCodeDetect(ByRef KeyCode As Integer, ByRef BarCode As String) As Boolean

        ' Tells scanner input from typing by timing. Keys are collected while they arrive within
        ' 500 ms of the first key in the buffer. A 13 inside that window ends a barcode when more
        ' than 7 characters were collected; the timer is then reset and three control codes are
        ' stripped from the returned text.
        BarCodeDetect = False

        ' These are Static, so the buffer and the time it was started persist between key events.
        Static lastKeyTime As Integer
        Static keyboardBuffer As String

        Dim bufferOk As Boolean
        Dim validChars As String
        Dim specialChars As String
        Dim charCode As Integer
        Dim key As Char

        ' The accepted codes are space, digits, A to Z and the special codes listed here; code 13,
        ' which ends a barcode below, is among them.
        specialChars = "?" & Chr(191) & Chr(16) & Chr(186) & Chr(144) & Chr(20) & Chr(45) & Chr(13)
        validChars = " 0123456789"
        validChars &= specialChars
        For charCode = 65 To 90
            validChars &= Chr(charCode)
        Next

        key = Chr(KeyCode)

        If KeyCode = Keys.OemMinus Then
            key = "-"
        End If

        ' True when the key is not in the accepted set; such a key restarts the buffer just as a
        ' pause does.
        bufferOk = validChars.IndexOf(key) = -1

        ' lastKeyTime changes only when the buffer restarts, so the 500 ms window runs from the
        ' first character, not the latest one, and a whole barcode must arrive inside it. For
        ' example, eight digits followed by 13 within 300 ms return True with those digits.
        If (Environment.TickCount - lastKeyTime) > 500 Or bufferOk Then
            lastKeyTime = Environment.TickCount
            keyboardBuffer = key

        ElseIf KeyCode = 13 Then

            'Wedge Zeichen löschen
            'Second Sight Code löschen
            'Code128 FNC3  Code löschen
            If keyboardBuffer.Length > 7 Then
                ' KeyCode is ByRef, so the caller's key event sees code 8 instead of 13.
                KeyCode = 8
                lastKeyTime = 0
                BarCodeDetect = True
                BarCode = keyboardBuffer.Replace(Chr(16), "")
                BarCode = BarCode.Replace(Chr(144), "")
                BarCode = BarCode.Replace(Chr(20), "")
            Else
                ' A short run that ends in 13, such as a few typed digits, is discarded and False
                ' is returned.
                keyboardBuffer = ""
            End If

        Else
            ' Any other accepted key inside the window is appended to the buffer.
            keyboardBuffer = keyboardBuffer + key
        End If

    End Function

    ''' <summary>
    ''' Simpler variant: any key within 500 ms of the buffer's first key is appended, and a 13
    ''' inside that window returns the buffer with one control code removed. There is no minimum
    ''' length and no character check.
    ''' </summary>
    Public Function IsBarcodeDetected(ByVal keyCode As Integer, ByRef barCode As String) As Boolean

        Static lastInputTime As Integer
        Static keyboardBuffer As String

        IsBarcodeDetected = False

        Dim key As Char = Chr(keyCode)

        If Environment.TickCount - lastInputTime > 500 Then
            lastInputTime = Environment.TickCount
            keyboardBuffer = key

        ElseIf keyCode = 13 Then
            keyCode = 8
            lastInputTime = 0
            IsBarcodeDetected = True
            barCode = keyboardBuffer.Replace(Chr(16), "")
        Else
            keyboardBuffer = keyboardBuffer + key
        End If

    End Function


#End Region

    '''<summary>
    '''  Checks if BarcodePrinterPro is installed on the target machine.
    '''</summary>
    '''<returns>True if the application is installed, otherwise false.</returns>
    Public Function IsBarcodePrinterProInstalled() As Boolean

        ' True only when the registry install path is not empty and the wizard executable exists
        ' there. An empty or missing path falls through to the default False, and registry errors
        ' also give False.
        Try
            Dim installPath As String = _
                CStr(My.Computer.Registry.GetValue( _
                            "HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "Install Path", String.Empty))


            If installPath <> String.Empty _
                Then Return IO.File.Exists(IO.Path.Combine(installPath, "MiBarcodePrinterProWizard.exe"))

        Catch ex As Exception
            Return False
        End Try

    End Function

    '''<summary>
    '''  Gets the path to the install folder of the BarcodePrinterPro application.
    '''</summary>
    '''<returns>The full path of the install folder.</returns>
    Public Function GetBarcodePrinterProInstallPath() As String

        ' Returns the full path of the wizard executable, not only its folder, or an empty string
        ' when the check above fails.
        If Common.IsBarcodePrinterProInstalled Then
            Dim installPath As String = _
                CStr(My.Computer.Registry.GetValue( _
                            "HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "Install Path", String.Empty))


            Return IO.Path.Combine(installPath, "MiBarcodePrinterProWizard.exe")
        Else
            Return String.Empty
        End If

    End Function

#End Region


    ''' <summary>
    ''' Сериализира обект до XML
    ''' </summary>
    ''' <typeparam name="T">Тип</typeparam>
    ''' <param name="toSerialize">Обект</param>
    ''' <returns>XML</returns>
    Public Function XMLSerialize(Of T)(ByVal toSerialize As T) As String

        ' Serializes with the object's runtime type, so a derived instance keeps its own members.
        ' Any failure, including a Nothing argument, gives an empty string.
        Try
            Dim xmlSerializer As New XmlSerializer(toSerialize.GetType)

            Using stringWriter As New StringWriter()
                xmlSerializer.Serialize(stringWriter, toSerialize)

                Return stringWriter.ToString()
            End Using
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Десериализира обект от XML
    ''' </summary>
    ''' <typeparam name="T">Тип</typeparam>
    ''' <param name="toDeserialize">XML</param>
    ''' <returns>Обект</returns>
    Public Function XMLDeserialize(Of T As New)(ByVal toDeserialize As String) As T

        ' Any failure, such as malformed XML, gives a new default T, so callers cannot tell bad
        ' input from an empty object.
        Try
            Dim xmlSerializer As New XmlSerializer(GetType(T))

            Using stringReader As New StringReader(toDeserialize)
                Return CType(xmlSerializer.Deserialize(stringReader), T)
            End Using
        Catch ex As Exception
            Return Activator.CreateInstance(Of T)()
        End Try

    End Function

#Region "QualifySQL"

    ''' <summary>
    ''' Removes every character found in CorrectionString instead of escaping it; for example "it's
    ''' [x]" becomes "its x".
    ''' </summary>
    Public Function QualifySQL(ByVal SQLString As String) As String
        Dim intPosition As Integer
        Dim strChar As String = ""
        Dim NewSQLString As String = ""
        Dim CorrectionString As String

        CorrectionString = "'><#$&{}[]%*"
        For intPosition = 0 To SQLString.Length - 1
            ' Check the next char in the string.
            strChar = SQLString.Substring(intPosition, 1)
            If CorrectionString.IndexOf(strChar) <> -1 Then
                '  is not a valid SQL character.
                strChar = ""
            End If
            ' Append the current char to the clean string.
            NewSQLString = NewSQLString & strChar
        Next intPosition
        ' Return cleaned up string.
        Return NewSQLString
    End Function

    ''' <summary>
    ''' Same as QualifySQL, but '!', ';' and '.' are also removed, so "t.name" becomes "tname".
    ''' </summary>
    Public Function QualifySQLAllias(ByVal SQLString As String) As String

        Dim intPosition As Integer
        Dim strChar As String = ""
        Dim NewSQLString As String = ""
        Dim CorrectionString As String

        CorrectionString = "'><#$&{}[]%*!;."
        For intPosition = 0 To SQLString.Length - 1
            ' Check the next char in the string.
            strChar = SQLString.Substring(intPosition, 1)
            If CorrectionString.IndexOf(strChar) <> -1 Then
                '  is not a valid SQL character.
                strChar = ""
            End If
            ' Append the current char to the clean string.
            NewSQLString = NewSQLString & strChar
        Next intPosition
        ' Return cleaned up string.
        Return NewSQLString
    End Function

    ''' <summary>
    ''' Escapes text for a DataView RowFilter literal: '*', '%' and '[' are each wrapped in
    ''' brackets, and single quotes are doubled, so "50% it's" becomes "50[%] it''s".
    ''' </summary>
    Public Function QualifyRowFilter(ByVal filter As String) As String

        Dim newFilter As String = filter

        'Ref http://support.microsoft.com/kb/920585
        newFilter = Regex.Replace(filter, "([\*])|([\%])|([\[])", "[$1$2$3]")
        newFilter = Regex.Replace(newFilter, "([\'])", "'$1")

        Return newFilter

    End Function

    ''' <summary>
    ''' Replaces the body of one clause in a SQL string, up to the next listed clause found after it
    ''' or to the end of the string. For example, "SELECT a FROM t WHERE x=1 ORDER BY a" with WHERE
    ''' and "y=2" gives "SELECT a FROM t WHERE y=2 ORDER BY a". Empty input, a clause not found in
    ''' the SQL, or an end that falls before the start returns an empty string.
    ''' </summary>
    Public Function ReplaceSQL(ByVal SQL As String, ByVal Clause As String, ByVal ReplStr As String) As String
        Dim SQLClauseArray() As String = {"SELECT", "FROM", "LEFT JOIN", "RIGHT JOIN", "WHERE", "GROUP BY", "ORDER BY"}
        Dim i As Integer
        Dim NewSQL As String
        Dim StártPos1, StártPos2, CaseIndex As Integer

        If SQL = "" Or Clause = "" Then Return ""
        Clause = Clause.ToUpperInvariant
        NewSQL = SQL.ToUpperInvariant
        ' Уеднаквява изписването на всички клаузи в SQL низа
        For i = 0 To SQLClauseArray.Length - 1
            ' Finds each keyword's first occurrence regardless of case and replaces that spelling
            ' throughout SQL with the upper-case keyword, so the later IndexOf searches match
            ' exactly.
            StártPos1 = NewSQL.IndexOf(SQLClauseArray(i))
            If StártPos1 > -1 Then
                SQL = SQL.Replace(SQL.Substring(StártPos1, SQLClauseArray(i).Length), SQLClauseArray(i))
            End If
        Next

        i = 0
        ' Finds the clause's index in the list; the keywords after it in the list are the
        ' candidates for where the replaced text ends.
        Do Until Clause = SQLClauseArray(i) Or i >= SQLClauseArray.Length - 1
            i = i + 1
        Loop
        If i > SQLClauseArray.Length - 1 Then Return ""

        StártPos1 = SQL.IndexOf(Clause)
        If StártPos1 < 0 Then Return ""
        ' Moving the start past the keyword keeps the keyword in the output; with an empty ReplStr
        ' the keyword is replaced too.
        If ReplStr <> "" Then StártPos1 = StártPos1 + Clause.Length
        StártPos2 = SQL.Length

        ' Определя позицията на следващата клауза във входния стринг
        For CaseIndex = i + 1 To SQLClauseArray.Length - 1
            ' The first later keyword in list order, not text order, that occurs in SQL ends the
            ' replaced text.
            StártPos2 = SQL.IndexOf(SQLClauseArray(CaseIndex))
            If StártPos2 < 0 Then StártPos2 = SQL.Length
            If StártPos2 <> SQL.Length Then
                Exit For
            End If
        Next CaseIndex

        If StártPos2 <= StártPos1 Then
            Return ""
        End If

        NewSQL = SQL.Substring(StártPos2, SQL.Length - StártPos2)

        Return SQL.Substring(0, StártPos1) & " " & ReplStr & " " & NewSQL
    End Function

    ''' <summary>
    ''' Date formats of the current UI culture, which can differ from the formatting culture.
    ''' </summary>
    Public Function SystemDTFI() As DateTimeFormatInfo
        Return System.Threading.Thread.CurrentThread.CurrentUICulture.DateTimeFormat
    End Function

    ''' <summary>
    ''' Characters from "А" to "я" in binary string order are replaced by the character whose Asc
    ''' code is 64 lower; all other characters are copied unchanged.
    ''' </summary>
    Public Function Xlat(ByVal s As String) As String
        Dim sR, c As String, i As Integer

        sR = ""
        For i = 0 To s.Length - 1
            c = s.Substring(i, 1)
            If c >= "А" And c <= "я" Then
                sR = sR & Chr(Asc(c) - 64)
            Else
                sR = sR & c
            End If
        Next i

        Return sR
    End Function

#End Region

End Module
