' Exposes document, printing, VAT, numeric-precision and user-selection settings as typed
' properties over a configuration dataset. Most properties share one pattern: the getter reads a
' cfgItem key through GetFromDataset and returns that key's Default if the read or the implicit
' conversion throws, and the setter turns the value into text and writes it with SaveIntoDataset.
' Some values are derived from others. Lot comes from WorkMethod and forces CompleteRevision and
' NegativeQtty to False, PrintToFP comes from FPPrintSource, and VAT comes from VATPercent. The
' declared-values region turns the quantity and price precision settings into decimal counts, .NET
' format strings and Crystal Reports rounding values, while SelectedUserID follows SetupMode.
Option Explicit On

Imports Telbebex.Common.CommonModule
Imports Telbebex.CommonLibrary
Imports Telbebex.Common

Partial Public Class Configuration

    ''' <summary>
    ''' Booleans are stored as CInt(Value).ToString, which in VB gives "-1" for True and "0" for
    ''' False. A reader of the raw dataset sees those strings, not "1" or "True".
    ''' </summary>
    Public Property WriteOffByPriceOut As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.WriteOffByPriceOut)
            Catch err As Exception
                ' Unlike the other getters, this fallback passes the default through CBool
                ' explicitly; the rest rely on implicit conversion of Default to the property
                ' type.
                Return CBool(cfgItem.WriteOffByPriceOut.Default)
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveIntoDataset(cfgItem.WriteOffByPriceOut, CInt(Value).ToString)
        End Set
    End Property
    ''' <summary>
    ''' Enum settings are stored as their underlying integer text, so the numeric value of each
    ''' TDiscountMethod member is what persists.
    ''' </summary>
    Public Property DiscountCalculation As TDiscountMethod
        Get
            Try
                Return GetFromDataset(cfgItem.DiscountCalculation)
            Catch err As Exception
                Return cfgItem.DiscountCalculation.Default
            End Try
        End Get
        Set(ByVal Value As TDiscountMethod)
            SaveIntoDataset(cfgItem.DiscountCalculation, CInt(Value).ToString)
        End Set
    End Property
    Public Property MixedPayment As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.MixedPayment)
            Catch err As Exception
                Return cfgItem.MixedPayment.Default
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveIntoDataset(cfgItem.MixedPayment, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' The getter checks Lot before it touches the dataset. This makes the result depend on
    ''' WorkMethod as well as on the stored flag.
    ''' </summary>
    Public Property CompleteRevision() As Boolean
        Get
            Try
                ' In lot mode the answer is always False, whatever is stored. The setter still
                ' writes the value, so the stored flag takes effect again once WorkMethod drops
                ' below Dividable_Lot.
                If Lot Then
                    Return False
                Else
                    Return GetFromDataset(cfgItem.CompleteRevision)
                End If
            Catch err As Exception
                Return cfgItem.CompleteRevision.Default
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveIntoDataset(cfgItem.CompleteRevision, CInt(Value).ToString)
        End Set
    End Property
    Public Property StandartPrint As TStandartPrint
        Get
            Try
                Return GetFromDataset(cfgItem.StandartPrint)
            Catch err As Exception
                Return cfgItem.StandartPrint.Default
            End Try
        End Get
        Set(ByVal Value As TStandartPrint)
            SaveIntoDataset(cfgItem.StandartPrint, CInt(Value).ToString)
        End Set
    End Property
    Public Property PrintPreview As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.PrintPreview)
            Catch err As Exception
                Return cfgItem.PrintPreview.Default
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.PrintPreview, CInt(value).ToString)
        End Set
    End Property
    ''' <summary>
    ''' CStr on an enum in VB produces the numeric value, not the member name, so this stores the
    ''' same kind of text as the CInt(...).ToString setters elsewhere.
    ''' </summary>
    Public Property FPPrintSource As TPrintReceiptSource
        Get
            Try
                Return GetFromDataset(cfgItem.FPPrintSource)
            Catch err As Exception
                Return cfgItem.FPPrintSource.Default
            End Try
        End Get
        Set(ByVal value As TPrintReceiptSource)
            SaveIntoDataset(cfgItem.FPPrintSource, CStr(value))
        End Set
    End Property
    Public Property SmartPrinterAddress As String
        Get
            ' Two fallbacks apply here: an exception returns Default, and so does a stored value
            ' that is Nothing or an empty string. Clearing the address in the dataset therefore
            ' restores the default rather than giving a blank address.
            Try
                Dim strValue As String = GetFromDataset(cfgItem.SmartPrinterAddress)
                If String.IsNullOrEmpty(strValue) Then
                    strValue = cfgItem.SmartPrinterAddress.Default
                End If
                Return strValue
            Catch err As Exception
                Return cfgItem.SmartPrinterAddress.Default
            End Try
        End Get
        Set(ByVal value As String)
            SaveIntoDataset(cfgItem.SmartPrinterAddress, value)
        End Set
    End Property
    ''' <summary>
    ''' Derived only from FPPrintSource: any source whose numeric value is above zero counts as
    ''' printing to the fiscal printer. A zero value, or a default returned after a read failure
    ''' that is not positive, gives False.
    ''' </summary>
    Public ReadOnly Property PrintToFP As Boolean
        Get
            Return FPPrintSource > 0
        End Get
    End Property
    Public Property ClientDisplayInfo As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.ClientDisplayInfo)
            Catch err As Exception
                Return cfgItem.ClientDisplayInfo.Default
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.ClientDisplayInfo, CInt(value).ToString())
        End Set
    End Property
    Public Property PrintZeroPayment As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.PrintZeroPayment)
            Catch err As Exception
                Return cfgItem.PrintZeroPayment.Default
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.PrintZeroPayment, CInt(value).ToString())
        End Set
    End Property
    Public Property PrintLot As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.PrintLot)
            Catch err As Exception
                Return cfgItem.PrintLot.Default
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.PrintLot, CInt(value).ToString)
        End Set
    End Property
    Public Property DocumentsCopies As TDocumentCopies
        Get
            Try
                Return GetFromDataset(cfgItem.DocumentsCopies)
            Catch err As Exception
                Return cfgItem.DocumentsCopies.Default
            End Try
        End Get
        Set(ByVal value As TDocumentCopies)
            SaveIntoDataset(cfgItem.DocumentsCopies, CStr(value))
        End Set
    End Property
    Public Property DocStyle As TDocStyles
        Get
            Try
                Return GetFromDataset(cfgItem.DocStyle)
            Catch err As Exception
                Return cfgItem.DocStyle.Default
            End Try
        End Get
        Set(ByVal Value As TDocStyles)
            SaveIntoDataset(cfgItem.DocStyle, CStr(Value))
        End Set
    End Property

    Public Property WorkMethod As TWorkMethod
        Get
            Try
                Return GetFromDataset(cfgItem.WorkMethod)
            Catch err As Exception
                Return cfgItem.WorkMethod.Default
            End Try
        End Get
        Set(ByVal Value As TWorkMethod)
            SaveIntoDataset(cfgItem.WorkMethod, CStr(Value))
        End Set
    End Property
    ''' <summary>
    ''' True for Dividable_Lot and for every TWorkMethod member with a higher numeric value.
    ''' CompleteRevision and NegativeQtty read this property, so changing WorkMethod silently
    ''' changes what they return.
    ''' </summary>
    Public ReadOnly Property Lot As Boolean
        Get
            Return WorkMethod >= TWorkMethod.Dividable_Lot
        End Get
    End Property
    ''' <summary>
    ''' Has the same lot override as CompleteRevision: in lot mode negative quantities are reported
    ''' as disallowed regardless of the stored flag.
    ''' </summary>
    Public Property NegativeQtty() As Boolean
        Get
            Try
                If Lot Then
                    Return False
                Else
                    Return GetFromDataset(cfgItem.NegativeQtty)
                End If
            Catch err As Exception
                Return cfgItem.NegativeQtty.Default
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveIntoDataset(cfgItem.NegativeQtty, CInt(Value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' The property is named AutoProduceMode but reads and writes the cfgItem.AutoProduce key. Any
    ''' integer is accepted without a range check.
    ''' </summary>
    Public Property AutoProduceMode As Integer
        Get
            Try
                Return GetFromDataset(cfgItem.AutoProduce)
            Catch err As Exception
                Return cfgItem.AutoProduce.Default
            End Try
        End Get
        Set(ByVal value As Integer)
            SaveIntoDataset(cfgItem.AutoProduce, value.ToString)
        End Set
    End Property
    Public Property VATPrice As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.VATPrice)
            Catch err As Exception
                Return cfgItem.VATPrice.Default
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.VATPrice, CInt(value).ToString)
        End Set
    End Property
    ''' <summary>
    ''' The getter returns whatever integer is stored; only the setter enforces a range.
    ''' </summary>
    Public Property VATPercent() As Integer
        Get
            Try
                Return GetFromDataset(cfgItem.VATPercent)
            Catch err As Exception
                Return cfgItem.VATPercent.Default
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' The setter clamps input to the range -1 to 22 before saving. For example, 25 is
            ' saved as 22, -5 as -1, and 18 unchanged.
            If Value < -1 Then Value = -1
            If Value > 22 Then Value = 22
            SaveIntoDataset(cfgItem.VATPercent, Value.ToString)
        End Set
    End Property
    Public Property VATRegistration() As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.VATRegistration)
            Catch err As Exception
                Return cfgItem.VATRegistration.Default
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveIntoDataset(cfgItem.VATRegistration, CInt(Value).ToString)
        End Set
    End Property
    Public Property DocsByObjects() As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.DocsByObjects)
            Catch err As Exception
                Return cfgItem.DocsByObjects.Default
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveIntoDataset(cfgItem.DocsByObjects, CInt(Value).ToString)
        End Set
    End Property
    Public Property InnerFormat As TNumericPrecision
        Get
            Try
                Return GetFromDataset(cfgItem.InnerFormat)
            Catch ex As Exception
                Return cfgItem.InnerFormat.Default
            End Try
        End Get
        Set(ByVal Value As TNumericPrecision)
            SaveIntoDataset(cfgItem.InnerFormat, CStr(Value))
        End Set
    End Property
    ''' <summary>
    ''' Reads the stored number as a TAdditionalColumns value and may rewrite it before returning
    ''' it.
    ''' </summary>
    Public Property AdditionalColumns As TAdditionalColumns
        Get
            Try
                Dim Columns As TAdditionalColumns

                Columns = GetFromDataset(cfgItem.AdditionalColumns)

                ' Stored values 1 through 7 are translated into flag combinations that always
                ' include Note. For example, 4 becomes Code Or Barcode Or Note, and 7 combines all
                ' four. The Select Case tests the raw number, so this applies to any stored 1 to 7
                ' whatever bits they would otherwise stand for. Every other value is returned
                ' unchanged.
                Select Case Columns
                    Case 1
                        Columns = TAdditionalColumns.Code Or TAdditionalColumns.Note
                    Case 2
                        Columns = TAdditionalColumns.Barcode Or TAdditionalColumns.Note
                    Case 3
                        Columns = TAdditionalColumns.Catalog Or TAdditionalColumns.Note
                    Case 4
                        Columns = TAdditionalColumns.Code Or TAdditionalColumns.Barcode Or TAdditionalColumns.Note
                    Case 5
                        Columns = TAdditionalColumns.Code Or TAdditionalColumns.Catalog Or TAdditionalColumns.Note
                    Case 6
                        Columns = TAdditionalColumns.Barcode Or TAdditionalColumns.Catalog Or TAdditionalColumns.Note
                    Case 7
                        Columns = TAdditionalColumns.Code Or TAdditionalColumns.Barcode Or TAdditionalColumns.Catalog Or TAdditionalColumns.Note
                End Select

                Return Columns
            Catch ex As Exception
                Return cfgItem.AdditionalColumns.Default
            End Try
        End Get
        Set(ByVal Value As TAdditionalColumns)
            ' The setter writes the combined flags as one numeric string, and the getter above
            ' reinterprets it on the next read.
            SaveIntoDataset(cfgItem.AdditionalColumns, CStr(Value))
        End Set
    End Property
    ''' <summary>
    ''' The getter returns the stored integer as is; the setter limits the saved value to 0, 1 or 2.
    ''' </summary>
    Public Property DropConfirmation As Integer
        Get
            Try
                Return GetFromDataset(cfgItem.DropConfirmation)
            Catch err As Exception
                Return cfgItem.DropConfirmation.Default
            End Try
        End Get
        Set(ByVal value As Integer)
            ' Out-of-range input is pulled to the nearest bound, so -3 saves as 0 and 9 saves as
            ' 2.
            If (value < 0) Then value = 0
            If (value > 2) Then value = 2
            SaveIntoDataset(cfgItem.DropConfirmation, value.ToString)
        End Set
    End Property

    ''' <summary>
    ''' Backed by m_selectedUserID and governed by m_setupMode. Only in setup mode can a user other
    ''' than ActiveUserID be selected.
    ''' </summary>
    Public Property SelectedUserID() As Integer
        Get
            ' Outside setup mode the getter refreshes the field from ActiveUserID on every read. A
            ' value stored earlier during setup is lost as soon as it is read in normal mode.
            If Not m_setupMode Then m_selectedUserID = ActiveUserID
            Return m_selectedUserID
        End Get
        Set(ByVal Value As Integer)
            ' Outside setup mode the incoming value is discarded and replaced with ActiveUserID,
            ' so assignments have no visible effect there.
            If Not m_setupMode Then Value = ActiveUserID
            m_selectedUserID = Value
        End Set
    End Property

    Public Property SetupMode() As Boolean
        Get
            Return m_setupMode
        End Get
        Set(ByVal Value As Boolean)
            ' Leaving setup mode resets the selection to ActiveUserID at once. Entering it keeps
            ' the current selection, which then becomes freely settable.
            m_setupMode = Value
            If Not m_setupMode Then m_selectedUserID = ActiveUserID
        End Set
    End Property

#Region "Declared Values"

    ''' <summary>
    ''' With Standard precision quantities use 3 decimals; otherwise the count is the precision's
    ''' numeric value minus one. For example, a value of 4 gives 3 decimals and a value of 1 gives
    ''' 0.
    ''' </summary>
    Public ReadOnly Property DecimalPlacesQuantity() As Integer
        Get
            If QttyFormat = TNumericPrecision.Standard Then
                Return 3
            Else
                Return CInt(QttyFormat) - 1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Same rule as DecimalPlacesQuantity but based on PriceFormat, with Standard meaning 2
    ''' decimals.
    ''' </summary>
    Public ReadOnly Property DecimalPlacesPrice() As Integer
        Get
            If PriceFormat = TNumericPrecision.Standard Then
                Return 2
            Else
                Return CInt(PriceFormat) - 1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Builds a .NET custom numeric format with one "0" per decimal place. Standard gives "0.000",
    ''' and a precision value of 3 gives "0.00". A value of 1 gives StrDup(0) and so the bare "0.".
    ''' </summary>
    Public ReadOnly Property StringFormatQuantity() As String
        Get
            If QttyFormat = TNumericPrecision.Standard Then
                Return "0." & StrDup(3, "0")
            Else
                Return "0." & StrDup(CInt(QttyFormat) - 1, "0")
            End If
        End Get
    End Property
    ''' <summary>
    ''' The price counterpart of StringFormatQuantity: Standard gives "0.00". Its decimal count
    ''' always matches DecimalPlacesPrice.
    ''' </summary>
    Public ReadOnly Property StringFormatPrice() As String
        Get
            If PriceFormat = TNumericPrecision.Standard Then
                Return "0." & StrDup(2, "0")
            Else
                Return "0." & StrDup(CInt(PriceFormat) - 1, "0")
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the same decimal counts as DecimalPlacesQuantity, but as Short for Crystal Reports
    ''' field formatting.
    ''' </summary>
    Public ReadOnly Property CrystalFormatQuantity() As Short
        Get
            If QttyFormat = TNumericPrecision.Standard Then
                Return 3
            Else
                Return CShort(QttyFormat) - 1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Returns the same decimal counts as DecimalPlacesPrice, typed as Short.
    ''' </summary>
    Public ReadOnly Property CrystalFormatPrice() As Short
        Get
            If PriceFormat = TNumericPrecision.Standard Then
                Return 2
            Else
                Return CShort(PriceFormat) - 1
            End If
        End Get
    End Property
    ''' <summary>
    ''' Maps the quantity precision to a Crystal Reports rounding level that agrees with the decimal
    ''' count above. Standard (3 decimals) rounds to thousandths, One (0 decimals) to units, Two to
    ''' tenths, and so on up to Four + 3, which rounds to millionths.
    ''' </summary>
    Public ReadOnly Property CrystalRoundingQuantity() As CrystalDecisions.Shared.RoundingFormat
        Get
            ' A QttyFormat outside the listed cases matches no branch, and the property returns
            ' the RoundingFormat enum's default zero value.
            Select Case QttyFormat
                Case TNumericPrecision.Standard
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToThousandth
                Case TNumericPrecision.One
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToUnit
                Case TNumericPrecision.Two
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToTenth
                Case TNumericPrecision.Tree
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToHundredth
                Case TNumericPrecision.Four
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToThousandth
                Case TNumericPrecision.Four + 1
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToTenThousandth
                Case TNumericPrecision.Four + 2
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToHundredThousandth
                Case TNumericPrecision.Four + 3
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToMillionth
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Matches CrystalRoundingQuantity except that Standard maps to hundredths, agreeing with the 2
    ''' price decimals of Standard precision. Unmatched values likewise return the enum's zero
    ''' value.
    ''' </summary>
    Public ReadOnly Property CrystalRoundingPrice() As CrystalDecisions.Shared.RoundingFormat
        Get
            Select Case PriceFormat
                Case TNumericPrecision.Standard
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToHundredth
                Case TNumericPrecision.One
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToUnit
                Case TNumericPrecision.Two
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToTenth
                Case TNumericPrecision.Tree
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToHundredth
                Case TNumericPrecision.Four
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToThousandth
                Case TNumericPrecision.Four + 1
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToTenThousandth
                Case TNumericPrecision.Four + 2
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToHundredThousandth
                Case TNumericPrecision.Four + 3
                    Return CrystalDecisions.Shared.RoundingFormat.RoundToMillionth
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Read-only and looked up with GetNode rather than GetFromDataset, so it does not go through
    ''' the dataset that SaveIntoDataset updates. Any exception yields the key's Default.
    ''' </summary>
    Public ReadOnly Property OracleSID() As String
        Get
            Try
                Return GetNode(cfgItem.OracleSID)
            Catch ex As Exception
                Return cfgItem.OracleSID.Default
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Converts the percentage to a fraction by floating-point division: 20 gives 0.2, and the
    ''' lowest allowed setting, -1, gives -0.01.
    ''' </summary>
    Public ReadOnly Property VAT() As Double
        Get
            Return VATPercent / 100
        End Get
    End Property
    Public Property PriceRulesActive As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.PriceRulesActive)
            Catch err As Exception
                Return cfgItem.PriceRulesActive.Default
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.PriceRulesActive, CInt(value).ToString())
        End Set
    End Property
    Public Property PriceRulesPreview As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.PriceRulesPreview)
            Catch err As Exception
                Return cfgItem.PriceRulesPreview.Default
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.PriceRulesPreview, CInt(value).ToString())
        End Set
    End Property
    ''' <summary>
    ''' The property name differs from its key: it is persisted under cfgItem.LimitedDocuments.
    ''' </summary>
    Public Property DocumentsLimitation As TDocsLimitation
        Get
            Try
                Return GetFromDataset(cfgItem.LimitedDocuments)
            Catch err As Exception
                Return cfgItem.LimitedDocuments.Default
            End Try
        End Get
        Set(ByVal value As TDocsLimitation)
            SaveIntoDataset(cfgItem.LimitedDocuments, CStr(value))
        End Set
    End Property
    Public Property UseToolBarSmallIcons As Boolean
        Get
            Try
                Return GetFromDataset(cfgItem.UseToolBarSmallIcons)
            Catch err As Exception
                Return cfgItem.UseToolBarSmallIcons.Default
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.UseToolBarSmallIcons, CInt(value).ToString())
        End Set
    End Property
    ''' <summary>
    ''' Stored as the integer's text with no validation, so any value the caller assigns, including
    ''' negatives, is kept.
    ''' </summary>
    Public Property LastSynchronizedItemnID As Integer
        Get
            Try
                Return GetFromDataset(cfgItem.LastSynchronizedItemnID)
            Catch err As Exception
                Return cfgItem.LastSynchronizedItemnID.Default
            End Try
        End Get
        Set(ByVal value As Integer)
            SaveIntoDataset(cfgItem.LastSynchronizedItemnID, CStr(value))
        End Set
    End Property
    ''' <summary>
    ''' The string is stored exactly as passed and is not checked for GUID syntax. An empty stored
    ''' value is returned as is, unlike SmartPrinterAddress.
    ''' </summary>
    Public Property DatabaseGUID As String
        Get
            Try
                Return GetFromDataset(cfgItem.DatabaseGUID)
            Catch err As Exception
                Return cfgItem.DatabaseGUID.Default
            End Try
        End Get
        Set(ByVal value As String)
            SaveIntoDataset(cfgItem.DatabaseGUID, value)
        End Set
    End Property
    ''' <summary>
    ''' Persisted under cfgItem.GoodNameDuplicate; GoodDuplicateCode below uses
    ''' cfgItem.GoodCodeDuplicate. Both store the CheckMatching numeric value.
    ''' </summary>
    Public Property GoodDuplicateName As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.GoodNameDuplicate)
            Catch err As Exception
                Return cfgItem.GoodNameDuplicate.Default
            End Try
        End Get
        Set(ByVal value As CheckMatching)
            SaveIntoDataset(cfgItem.GoodNameDuplicate, CInt(value).ToString)
        End Set
    End Property
    Public Property GoodDuplicateCode As CheckMatching
        Get
            Try
                Return GetFromDataset(cfgItem.GoodCodeDuplicate)
            Catch err As Exception
                Return cfgItem.GoodCodeDuplicate.Default
            End Try
        End Get
        Set(ByVal value As CheckMatching)
            SaveIntoDataset(cfgItem.GoodCodeDuplicate, CInt(value).ToString)
        End Set
    End Property
#End Region

End Class
