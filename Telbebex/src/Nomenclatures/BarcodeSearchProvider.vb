' Resolves a scanned barcode to a goods row and, for weight or price style barcodes, also parses
' quantity, price, dates, lot, serial number and storage location out of it. Find first filters
' the caller's DataView on the raw string through GetBarcodeDetails. If that finds nothing and is
' not ambiguous, Find tries every mask whose digit length fits the scan; LoadBarcodeMasks builds
' these masks from stored Barcode1, Barcode2 and Barcode3 values by turning their digits into §.
' Each such mask rebuilds the stored form with GetBarcodeFromMask, and on a match
' ExtractItemDetails reads the variable parts; for Russia and Kazakhstan FindByDataMatrix then
' hands the string to ExciseLabeling. ValidateTemplate and GetBarcodeFromTemplate are stand-alone
' helpers, while the mask list and the IsMultiple flag are instance state shared across calls.
Imports System.Data
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions

Imports Telbebex.Common.CommonModule
Imports Telbebex.Data

Imports Telbebex.Nomenclatures.ExciseLabeling

Namespace Nomenclatures

    Public Class BarcodeSearchProvider

        ''' <summary>
        ''' Holds the optional values parsed from a weight or price barcode; a field left Nothing
        ''' means the mask had no such part or its text failed to parse, and Find copies only the
        ''' fields that are set onto the found item.
        ''' </summary>
        Public Class ItemDetails
            Public qtty As Double? = Nothing
            Public price As Double? = Nothing
            Public lot As String = Nothing
            Public serialNumber As String = Nothing
            Public storageLocation As String = Nothing
            Public productionDate As DateTime? = Nothing
            Public expiryDate As DateTime? = Nothing
        End Class

        ' SERVICE CHARACTERS OF WEIGHT BARCODES
        Const DECIMALSEPARATOR As Char = "."c

        ' BARCODE DATE FORMATS
        Const DATEFORMAT6 As String = "ddMMyy"
        ''' <summary>
        ''' Both formats read day, then month, then year, and ExtractItemDetails applies them with
        ''' the invariant culture to the 6- or 8-character P and E blocks.
        ''' </summary>
        Const DATEFORMAT8 As String = "ddMMyyyy"

        ''' <summary>
        ''' Placeholder for one digit position: GetMaskFromBarcode writes it for every digit of a
        ''' stored barcode, GetBarcodeFromMask fills it from the scanned code, and
        ''' GetBarcodeFromTemplate fills its first run with the item code.
        ''' </summary>
        Const BARCODEIDENTIFIER As Char = "§"c

        ' BARCODE QUANTITY IDENTIFIER
        ' (d* = free space for the parsed digits, W* - weight according to fixed format)
        Const BARCODEWEIGHT As Char = "W"c

        ' BARCODE PRICE IDENTIFIER
        ' (d* = free space for the parsed digits, $* - price according to fixed format)
        Const BARCODEPRICE As Char = "$"c

        ' BARCODE PRODUCTION DATE IDENTIFIER
        ' (d* = free space for the parsed digits, d* - date according to fixed format)
        Const BARCODEPRODUCTIONDATE6 As String = "PPPPPP"
        ''' <summary>
        ''' The 8-character block contains the 6-character one, so ExtractItemDetails looks for this
        ''' one first; otherwise an 8-digit date would be read as only its first 6 digits.
        ''' </summary>
        Const BARCODEPRODUCTIONDATE8 As String = "PPPPPPPP"
        Const BARCODEPRODUCTIONDAY As String = "PD"
        Const BARCODEPRODUCTIONMONTH As String = "PM"
        Const BARCODEPRODUCTIONYEAR2 As String = "PY"
        ''' <summary>
        ''' Every template letter stands in for one scan digit, so PD, PM and PY each cover two
        ''' digits and PYYY covers four.
        ''' </summary>
        Const BARCODEPRODUCTIONYEAR4 As String = "PYYY"

        ' BARCODE EXPIRY DATE IDENTIFIER
        ' (d* = free space for the parsed digits, d* - date according to fixed format)
        Const BARCODEEXPIRYDATE6 As String = "EEEEEE"
        ''' <summary>
        ''' Same layout as the production tokens: the 8-character E block is searched before the
        ''' 6-character one, and EYYY before EY.
        ''' </summary>
        Const BARCODEEXPIRYDATE8 As String = "EEEEEEEE"
        Const BARCODEEXPIRYDAY As String = "ED"
        Const BARCODEEXPIRYMONTH As String = "EM"
        Const BARCODEEXPIRYYEAR2 As String = "EY"
        Const BARCODEEXPIRYYEAR4 As String = "EYYY"

        'BARCODE LOT IDENTIFIER
        ' (l* - real string)
        Const BARCODELOT As Char = "L"c

        'BARCODE SERIALNO IDENTIFIER
        ' (l* - real string)
        Const BARCODESERIALNO As Char = "N"c

        'BARCODE STORAGE LOCATION IDENTIFIER
        ' (l* - real string)
        Const BARCODESTORAGE As Char = "S"c

        ' the barcode database connection object
        Private dbApplication As Database

        ' Barcode masks
        Public barcodeMasks As List(Of String) = Nothing

        ''' <summary>
        ''' Backing field for IsMultiple; every GetBarcodeDetails call with a non-empty search
        ''' overwrites it, so after Find it reflects the last filter that was tried.
        ''' </summary>
        Private m_IsMultiple As Boolean

        ''' <summary>
        ''' Only stores the database; masks are not read until LoadBarcodeMasks is called or Find
        ''' first needs them.
        ''' </summary>
        Public Sub New(ByVal dbApp As Database)
            Me.dbApplication = dbApp
        End Sub

        ' Shows if last search was narrowed to multiple items
        Public ReadOnly Property IsMultiple() As Boolean
            Get
                Return Me.m_IsMultiple
            End Get
        End Property

        ''' <summary>
        ''' Builds the mask list once per instance from goods rows with at least one non-blank
        ''' Barcode1, Barcode2 or Barcode3; since barcodeMasks is public, setting it back to Nothing
        ''' makes the next call, or the next Find, reload from the database.
        ''' </summary>
        Public Sub LoadBarcodeMasks()
            ' if barcodeMasks were already loaded, do nothing
            If barcodeMasks IsNot Nothing Then Exit Sub
            barcodeMasks = New List(Of String)

            Using reader As IDataReader = dbApplication.ExecuteReader(
                                              "SELECT Barcode1, Barcode2, Barcode3 FROM goods WHERE LTRIM(Barcode1) <> '' OR LTRIM(Barcode2) <> '' OR LTRIM(Barcode3) <> ''")
                barcodeMasks.Clear()

                While reader.Read()
                    ' NULL columns become empty strings, which ProcessBarcodeMask ignores; all
                    ' three columns of each row pass through the same filtering and duplicate
                    ' check.
                    ProcessBarcodeMask(If(IsDBNull(reader("Barcode1")), String.Empty, CType(reader("Barcode1"), String)))
                    ProcessBarcodeMask(If(IsDBNull(reader("Barcode2")), String.Empty, CType(reader("Barcode2"), String)))
                    ProcessBarcodeMask(If(IsDBNull(reader("Barcode3")), String.Empty, CType(reader("Barcode3"), String)))
                End While
            End Using
        End Sub

        ''' <summary>
        ''' Expands a template into a concrete barcode: the first contiguous run of § receives the
        ''' item code left-padded with zeros to the run length, any other § becomes 0, and all other
        ''' characters are copied. Example: template §§§§WW with code 42 pads the code to 0042 and
        ''' returns 0042WW. The template needs at least one §.
        ''' </summary>
        Public Function GetBarcodeFromTemplate(ByVal template As String, ByVal codeIdentifier As String) As String
            Dim tempBarcode As New StringBuilder ' temporary string builder holding the maybe-dirty barcode mask

            'process the incoming data - first slightly prepare the code-containing string
            Dim codeChars As Char() = template.ToCharArray()
            Dim posOfFirstCodeChar As Integer = template.IndexOf(BARCODEIDENTIFIER)
            Dim posOfLastCodeChar As Integer

            ' Walks from the first § to find where its run ends; the second test covers a run that
            ' reaches the end of the template, where no other character stops the loop.
            For i As Integer = posOfFirstCodeChar To codeChars.Length - 1
                If codeChars(i) <> BARCODEIDENTIFIER Then
                    posOfLastCodeChar = i - 1
                    Exit For
                End If

                If i = codeChars.Length - 1 Then
                    posOfLastCodeChar = i
                End If
            Next

            ' PadLeft only widens, so a code shorter than the run gets leading zeros (run of 5,
            ' code 42 gives 00042); the next loop takes it one character per run position.
            Dim codeIdentifierPadded As String = codeIdentifier.PadLeft(posOfLastCodeChar + 1 - posOfFirstCodeChar, "0"c)

            Dim barcodeCodeIndex As Integer = 0

            For i As Integer = 0 To codeChars.Length - 1
                If i >= posOfFirstCodeChar AndAlso i <= posOfLastCodeChar Then
                    tempBarcode.Append(codeIdentifierPadded.Substring(barcodeCodeIndex, 1))
                    barcodeCodeIndex += 1
                Else
                    ' if we encounter an identifier character repeated not in the code area,
                    ' then we should replace it with '0'
                    If codeChars(i) = BARCODEIDENTIFIER Then
                        tempBarcode.Append("0")
                    Else
                        tempBarcode.Append(codeChars(i))
                    End If
                End If
            Next

            Return tempBarcode.ToString()
        End Function

        ''' <summary>
        ''' Looks up a scanned barcode in three stages: exact match on barcode and catalog columns,
        ''' then each stored mask of the right digit length with its variable parts parsed, then for
        ''' Russia or Kazakhstan the DataMatrix path. Returns Nothing when nothing matches or when
        ''' the exact lookup finds several rows; IsMultiple tells whether the last filter tried
        ''' matched more than one row. The view's RowFilter stays at the last filter applied.
        ''' </summary>
        Public Function Find(ByRef goodsView As DataView, ByVal barcode As String,
                             Optional ByVal Country As TCountry = TCountry.Others) As BarcodeItemDetails
            Dim item As BarcodeItemDetails

            item = GetBarcodeDetails(goodsView, barcode)

            If item IsNot Nothing Then
                ' For Russia the raw scan is stored as the excise value of the found item, both
                ' for this exact match and for a mask match below.
                If Country = TCountry.RUSSIA Then
                    item.LabeledItemData.Excise = barcode
                End If
                Return item
            End If


            ' An ambiguous exact match stops the search at once; masks and the DataMatrix path are
            ' not tried.
            If Me.m_IsMultiple Then
                Return Nothing
            Else
                If barcodeMasks Is Nothing Then
                    LoadBarcodeMasks()
                End If

                For Each barcodeMask As String In Me.barcodeMasks
                    ' Split yields one more piece than there are separators, so this compares the
                    ' mask length minus its separators with the scan length, because separators
                    ' are never typed in the scan. Example: §§§§§§§WW.WWW has 13 characters and
                    ' one separator, so it is tried only for 12-character scans.
                    If (barcodeMask.Length - barcodeMask.Split(DECIMALSEPARATOR).Length) + 1 = barcode.Length Then
                        ' Rebuilds the barcode as stored in the goods table, with scanned digits
                        ' put back where the stored value had digits and letters and separators
                        ' copied from the mask, so the same exact filter can find the row.
                        Dim barcodeFromMask As String = GetBarcodeFromMask(barcodeMask, barcode)

                        item = GetBarcodeDetails(goodsView, barcodeFromMask)

                        If item IsNot Nothing Then
                            Dim details As New ItemDetails()

                            ' Any exception inside ExtractItemDetails discards everything it
                            ' parsed and leaves details empty, so the item is still returned with
                            ' only its catalog values.
                            Try
                                details = ExtractItemDetails(barcode, barcodeMask)
                            Catch ex As Exception
                            End Try

                            If details.qtty IsNot Nothing Then
                                ' A quantity read for an item matched through Barcode2 is
                                ' multiplied by that row's ratio, e.g. 3 scanned with ratio 12
                                ' becomes 36.
                                item.qtty = details.qtty.Value
                                If item.IsFoundByBarcode2 Then
                                    item.qtty *= item.ratio
                                End If

                                ' IsWeightBarcode is set only when a quantity actually parsed.
                                item.IsWeightBarcode = True
                            End If

                            If details.price IsNot Nothing Then
                                ' A zero price in the barcode falls back to the item's priceOut2;
                                ' the resulting value then overwrites both priceOut1 and
                                ' priceOut2.
                                If details.price.Value = 0 Then
                                    details.price = item.priceOut2
                                End If
                                item.priceOut1 = details.price.Value
                                item.priceOut2 = details.price.Value
                                ' A price barcode without a quantity part defaults to one unit, or
                                ' to the ratio for a Barcode2 match, the same value
                                ' GetBarcodeDetails already assigned in that case.
                                If details.qtty Is Nothing Then
                                    If item.IsFoundByBarcode2 Then
                                        item.qtty = item.ratio
                                    Else
                                        item.qtty = 1
                                    End If
                                End If

                                item.IsPriceBarcode = True
                            End If

                            If details.productionDate IsNot Nothing Then
                                item.productionDate = details.productionDate.Value
                            End If

                            If details.expiryDate IsNot Nothing Then
                                item.expiryDate = details.expiryDate.Value
                            End If

                            If details.lot IsNot Nothing Then
                                item.lot = details.lot
                            End If

                            If details.serialNumber IsNot Nothing Then
                                item.serialNumber = details.serialNumber
                            End If

                            If details.storageLocation IsNot Nothing Then
                                item.storageLocation = details.storageLocation
                            End If

                            If Country = TCountry.RUSSIA Then
                                item.LabeledItemData.Excise = barcode
                            End If

                            Return item
                        End If
                    End If
                Next

                ' Only reached when no mask produced a match; DataMatrix and excise codes are
                ' tried just for these two countries.
                If Country = TCountry.RUSSIA Or Country = TCountry.KAZAKHSTAN Then
                    item = Me.FindByDataMatrix(goodsView, barcode, Country)
                    If item IsNot Nothing Then
                        Return item
                    End If
                End If

            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Checks a template written with digits for the item code and letters for the variable
        ''' parts, returning the first error in a fixed order, or None. Each letter occupies one
        ''' scan digit, so the checks enforce the token shapes ExtractItemDetails reads: one W run
        ''' and one $ run each with at most one inner separator, one run each of L, N and S, day and
        ''' month as PD, PM, ED or EM, years as PY, PYYY, EY or EYYY, and full dates as exactly 6 or
        ''' 8 P or E.
        ''' </summary>
        Public Shared Function ValidateTemplate(ByVal template As String) As TemplateValidationError

            ' Allowed barcode chars are numbers, ., $, L, N, S, E, P, D, M, Y, C and W
            ' Check for invalid chars in template
            If Regex.IsMatch(template, "[^0-9$LNSEPDMYCW.]") Then
                Return TemplateValidationError.InvalidCharsFound
            End If

            ' At least one digit must be present for the item code.
            If Not Regex.IsMatch(template, "[\d]+") Then
                Return TemplateValidationError.ItemCodeNotSpecified
            End If

            ' Check for multiple quantities
            If Regex.IsMatch(template, "(W+[^W\.][^W]*W+)") Then
                Return TemplateValidationError.MultipleQuantities
            End If

            ' Check for multiple price
            If Regex.IsMatch(template, "(\$+[^\$\.][^\$]*\$+)") Then
                Return TemplateValidationError.MultiplePrices
            End If

            ' Check for multiple lots
            If Regex.IsMatch(template, "L+[^L]+L+") Then
                Return TemplateValidationError.MultipleLots
            End If

            ' Check for multiple serial numbers
            If Regex.IsMatch(template, "N+[^N]+N+") Then
                Return TemplateValidationError.MultipleSerialNumbers
            End If

            ' Check for multiple locations
            If Regex.IsMatch(template, "S+[^S]+S+") Then
                Return TemplateValidationError.MultipleLocations
            End If

            ' Check for multiple production dates
            If Regex.IsMatch(template, "(.*(PD|PPPPPP).*(PD|PPPPPP))|PPPPPPD") Then
                Return TemplateValidationError.MultipleProductionDates
            End If
            If Regex.IsMatch(template, "(.*(PM|PPPPPP).*(PM|PPPPPP))|PPPPPPM") Then
                Return TemplateValidationError.MultipleProductionDates
            End If
            If Regex.IsMatch(template, "(.*(PY|PPPPPP).*(PY|PPPPPP))|PPPPPPY") Then
                Return TemplateValidationError.MultipleProductionDates
            End If

            ' Check for multiple expiry dates
            If Regex.IsMatch(template, "(.*(ED|EEEEEE).*(ED|EEEEEE))|EEEEEED") Then
                Return TemplateValidationError.MultipleExpiryDates
            End If
            If Regex.IsMatch(template, "(.*(EM|EEEEEE).*(EM|EEEEEE))|EEEEEEM") Then
                Return TemplateValidationError.MultipleExpiryDates
            End If
            If Regex.IsMatch(template, "(.*(EY|EEEEEE).*(EY|EEEEEE))|EEEEEEY") Then
                Return TemplateValidationError.MultipleExpiryDates
            End If

            ' Check for decimal separator inside  price/quantity fragment
            If Regex.IsMatch(template, "(\.([^W\$]|$))|(\.W+\.)") Then
                Return TemplateValidationError.InvalidFormat
            End If

            If Regex.IsMatch(template, "(\.([^W\$]|$))|(\.\$+\.)") Then
                Return TemplateValidationError.InvalidFormat
            End If

            ' Check for incorrect year format. The correct should be YY or YYYY
            If Regex.IsMatch(template, "((^|[^EPY])Y)|([^Y]([Y]{2}([^Y]|$)|[Y]{4,}))") Then
                Return TemplateValidationError.InvalidFormat
            End If

            ' Check for incorrect month format. The correct should be M
            If Regex.IsMatch(template, "((^|[^EP])[M])|MM+") Then
                Return TemplateValidationError.InvalidFormat
            End If

            ' Check for incorrect day format. The correct should be D
            If Regex.IsMatch(template, "((^|[^EP])[D])|DD+") Then
                Return TemplateValidationError.InvalidFormat
            End If

            ' Check for incorrect production date format. The correct should be DMY or DMYYYY
            If Regex.IsMatch(template, "(^|[^P])P($|[^DMYP]|(P{1,4}([^P]|$))|(P{6}([^P]|$))|(P{8,}([^P]|$)))") Then
                Return TemplateValidationError.InvalidFormat
            End If

            ' Check for incorrect expiry date format. The correct should be DMY or DMYYYY
            If Regex.IsMatch(template, "(^|[^E])E($|[^DMYE]|(E{1,4}([^E]|$))|(E{6}([^E]|$))|(E{8,}([^E]|$)))") Then
                Return TemplateValidationError.InvalidFormat
            End If

            ' Once any production part token appears after the first character, a month token and
            ' one of the year forms are required; a day token is not demanded here.
            If template.IndexOf(BARCODEPRODUCTIONDAY) > 0 OrElse template.IndexOf(BARCODEPRODUCTIONMONTH) > 0 OrElse
               template.IndexOf(BARCODEPRODUCTIONYEAR2) > 0 OrElse template.IndexOf(BARCODEPRODUCTIONYEAR4) > 0 Then
                If template.IndexOf(BARCODEPRODUCTIONMONTH) < 0 OrElse
                   (template.IndexOf(BARCODEPRODUCTIONYEAR2) < 0 AndAlso template.IndexOf(BARCODEPRODUCTIONYEAR4) < 0) Then
                    Return TemplateValidationError.ProductionDateIncomplete
                End If
            End If

            ' Same completeness rule for the expiry part tokens.
            If template.IndexOf(BARCODEEXPIRYDAY) > 0 OrElse template.IndexOf(BARCODEEXPIRYMONTH) > 0 OrElse
               template.IndexOf(BARCODEEXPIRYYEAR2) > 0 OrElse template.IndexOf(BARCODEEXPIRYYEAR4) > 0 Then
                If template.IndexOf(BARCODEEXPIRYMONTH) < 0 OrElse
                   (template.IndexOf(BARCODEEXPIRYYEAR2) < 0 AndAlso template.IndexOf(BARCODEEXPIRYYEAR4) < 0) Then
                    Return TemplateValidationError.ExpiryDateIncomplete
                End If
            End If

            Return TemplateValidationError.None
        End Function

        ''' <summary>
        ''' Adds a stored barcode to the mask list only if it is non-blank, MINumericParse returns
        ''' False for it, it has at least one digit so its mask holds a §, and that mask is not
        ''' already listed. Example: a stored 12AB34 becomes §§AB§§.
        ''' </summary>
        Private Sub ProcessBarcodeMask(ByVal barcode As String)
            Dim strBarcodeMask As String
            Dim dTemp As Double = 0

            If (barcode.Trim() <> String.Empty) Then
                If Not MINumericParse(barcode, dTemp) Then
                    strBarcodeMask = Me.GetMaskFromBarcode(barcode)
                    If (strBarcodeMask.Contains(BARCODEIDENTIFIER)) AndAlso (Not (Me.barcodeMasks.Contains(strBarcodeMask))) Then
                        Me.barcodeMasks.Add(strBarcodeMask)
                    End If
                End If
            End If
        End Sub

        ''' <summary>
        ''' Replaces each digit with § and keeps every other character, so the mask has the same
        ''' length as the stored barcode with its letters and separators in place.
        ''' </summary>
        Private Function GetMaskFromBarcode(ByVal barcode As String) As String
            Dim barcodeMask As New StringBuilder(barcode.Length)
            For i As Integer = 0 To barcode.Length - 1
                If Char.IsDigit(barcode(i)) Then
                    barcodeMask.Append(BARCODEIDENTIFIER)
                Else
                    barcodeMask.Append(barcode(i))
                End If
            Next
            Return barcodeMask.ToString()
        End Function

        ''' <summary>
        ''' Overlays a scanned code onto a mask: each § takes the next scanned character, every
        ''' other mask character is copied, and the scan index advances for every mask position
        ''' except the separator, which has no counterpart in the scan. Example: mask §§§WW.W with
        ''' scan 123456 gives 123WW.W.
        ''' </summary>
        Private Function GetBarcodeFromMask(ByVal mask As String, ByVal barcode As String) As String
            Dim scannedBarcode As New StringBuilder(mask.Length)
            Dim barcodeIndex As Integer = 0

            For Count As Integer = 0 To mask.Length - 1
                If mask(Count) = BARCODEIDENTIFIER Then
                    scannedBarcode.Append(barcode(barcodeIndex))
                Else
                    scannedBarcode.Append(mask(Count))
                End If
                If mask(Count) <> DECIMALSEPARATOR Then
                    barcodeIndex += 1
                End If
            Next

            Return scannedBarcode.ToString()
        End Function

        ''' <summary>
        ''' Filters the view on the search text and builds a BarcodeItemDetails from the single
        ''' matching row, turning NULL text into empty strings and NULL numbers into 0. Returns
        ''' Nothing for no rows or for several rows, the latter also setting m_IsMultiple. An empty
        ''' search returns Nothing without changing the filter or m_IsMultiple.
        ''' </summary>
        Private Function GetBarcodeDetails(ByRef goodsView As DataView, ByVal barcodeSearch As String) As BarcodeItemDetails
            If barcodeSearch <> String.Empty Then
                ' QualifyRowFilter runs before carriage returns are stripped and the text is
                ' trimmed; the resulting string goes both into the filter and into the Barcode2
                ' comparison below.
                barcodeSearch = QualifyRowFilter(barcodeSearch)

                barcodeSearch = Trim(barcodeSearch.Replace(vbCr, ""))

                ' the filter string which will be used for the distinct barcode actual details querying
                Dim filter As String = String.Format("Barcode1 = '{0}' OR Barcode2 = '{0}' OR Barcode3 LIKE '%{0}%' OR Catalog1 = '{0}' OR Catalog2 = '{0}' OR Catalog3 = '{0}'", barcodeSearch)


                ' Barcode1, Barcode2 and the three catalog columns must equal the search exactly,
                ' while Barcode3 matches when it contains the search anywhere. The filter stays on
                ' the caller's view after the method returns.
                goodsView.RowFilter = filter

                m_IsMultiple = (goodsView.Count > 1)

                If m_IsMultiple Then
                    Return Nothing
                ElseIf goodsView.Count > 0 Then
                    Dim bid As New BarcodeItemDetails()

                    bid.goodID = CInt(IIf(IsDBNull(goodsView(0)("ID")), 0, goodsView(0)("ID")))
                    bid.code = CStr(IIf(IsDBNull(goodsView(0)("Code")), String.Empty, goodsView(0)("Code"))).Trim()
                    bid.primaryBarcode = CStr(IIf(IsDBNull(goodsView(0)("Barcode1")), String.Empty, goodsView(0)("Barcode1"))).Trim()
                    bid.primaryCatalog = CStr(IIf(IsDBNull(goodsView(0)("Catalog1")), String.Empty, goodsView(0)("Catalog1"))).Trim()
                    bid.goodName = CStr(IIf(IsDBNull(goodsView(0)("Name")), String.Empty, goodsView(0)("Name"))).Trim()
                    bid.goodPrintName = CStr(IIf(IsDBNull(goodsView(0)("Name2")), String.Empty, goodsView(0)("Name2"))).Trim()
                    bid.measure = CStr(IIf(IsDBNull(goodsView(0)("Measure1")), String.Empty, goodsView(0)("Measure1"))).Trim()
                    bid.priceIn = CDbl(IIf(IsDBNull(goodsView(0)("PriceIn")), 0, goodsView(0)("PriceIn")))
                    bid.priceOut1 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut1")), 0, goodsView(0)("PriceOut1")))
                    bid.priceOut2 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut2")), 0, goodsView(0)("PriceOut2")))
                    bid.priceOut3 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut3")), 0, goodsView(0)("PriceOut3")))
                    bid.priceOut4 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut4")), 0, goodsView(0)("PriceOut4")))
                    bid.priceOut5 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut5")), 0, goodsView(0)("PriceOut5")))
                    bid.priceOut6 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut6")), 0, goodsView(0)("PriceOut6")))
                    bid.priceOut7 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut7")), 0, goodsView(0)("PriceOut7")))
                    bid.priceOut8 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut8")), 0, goodsView(0)("PriceOut8")))
                    bid.priceOut9 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut9")), 0, goodsView(0)("PriceOut9")))
                    bid.priceOut10 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut10")), 0, goodsView(0)("PriceOut10")))
                    bid.vatValue = CDbl(IIf(IsDBNull(goodsView(0)("VatValue")), 0, goodsView(0)("VatValue")))

                    ' Only a match on Barcode2 sets ratio (1 when NULL), presets qtty to that
                    ' ratio and marks IsFoundByBarcode2, the flag Find uses to scale parsed
                    ' quantities; rows matched on another column keep the defaults of
                    ' BarcodeItemDetails for these fields.
                    If barcodeSearch = CStr(IIf(IsDBNull(goodsView(0)("Barcode2")), String.Empty, goodsView(0)("Barcode2"))).Trim Then
                        bid.ratio = CDbl(IIf(IsDBNull(goodsView(0)("Ratio")), 1, goodsView(0)("Ratio")))
                        bid.qtty = bid.ratio
                        bid.IsFoundByBarcode2 = True
                    End If

                    Return bid
                End If
            End If

            Return Nothing
        End Function


        ''' <summary>
        ''' Reads variable parts from the scan by position: once the W and $ separators are gone
        ''' from the mask, mask index i lines up with scan character i. Quantity is read first, then
        ''' price, because each removes its separator and the later date, lot, serial and location
        ''' lookups use raw mask positions. Number and date parsing are wrapped so a bad part stays
        ''' Nothing, while Substring calls outside those blocks can throw to the caller, where Find
        ''' discards all details.
        ''' </summary>
        Private Function ExtractItemDetails(ByVal barcode As String, ByVal mask As String) As ItemDetails
            Dim details As New ItemDetails()

            ' Uppercasing lets lower-case letters in stored barcodes act as tokens; the §
            ' placeholder is not affected.
            mask = mask.ToUpperInvariant()

            Dim posOfFirstCodeChar As Integer = mask.IndexOf(BARCODEWEIGHT)
            ' This is the start of the W run in the scan: the index of the first W after all
            ' separators are dropped, since the scan contains none.
            Dim maskLastCharPos As Integer = mask.Replace(DECIMALSEPARATOR, "").IndexOf(BARCODEWEIGHT)

            ' Extract item quantity
            If posOfFirstCodeChar >= 0 Then
                Dim weightMask As String = mask.Substring(posOfFirstCodeChar, mask.LastIndexOf(BARCODEWEIGHT) - posOfFirstCodeChar + 1)

                Dim posSeparator As Integer = weightMask.IndexOf(DECIMALSEPARATOR)
                Dim weightString As String

                If posSeparator >= 0 Then
                    ' The scan holds one digit fewer than the run, and the separator is put back
                    ' at the same offset. Example: mask §§§§§§§WW.WWW with scan 210004201234 gives
                    ' run start 7, weightString 01234 and text 01.234, that is 1.234.
                    weightString = barcode.Substring(maskLastCharPos, weightMask.Length - 1)
                    Try
                        details.qtty = Double.Parse(weightString.Substring(0, posSeparator) + DECIMALSEPARATOR + weightString.Substring(posSeparator), CultureInfo.InvariantCulture)
                    Catch
                    End Try
                    ' Drops the separator from the mask so that positions after the W run match
                    ' scan positions for the price and all later fields.
                    mask = mask.Remove(posOfFirstCodeChar + posSeparator, 1)
                Else
                    Try
                        ' Without a separator the run is read as a whole number of the same width,
                        ' e.g. WWW over 015 gives 15.
                        details.qtty = Integer.Parse(barcode.Substring(maskLastCharPos, weightMask.Length))
                    Catch
                    End Try
                End If
            End If

            ' Extract item price
            posOfFirstCodeChar = mask.IndexOf(BARCODEPRICE)
            ' Recomputed after the weight separator has been removed; the price block then mirrors
            ' the weight block step for step.
            maskLastCharPos = mask.Replace(DECIMALSEPARATOR, "").IndexOf(BARCODEPRICE)

            If posOfFirstCodeChar >= 0 Then
                Dim priceMask As String = mask.Substring(posOfFirstCodeChar, mask.LastIndexOf(BARCODEPRICE) - posOfFirstCodeChar + 1)

                Dim posSeparator As Integer = priceMask.IndexOf(DECIMALSEPARATOR)
                Dim priceString As String

                If posSeparator >= 0 Then
                    priceString = barcode.Substring(maskLastCharPos, priceMask.Length - 1)
                    Try
                        details.price = Double.Parse(priceString.Substring(0, posSeparator) + DECIMALSEPARATOR + priceString.Substring(posSeparator), CultureInfo.InvariantCulture)
                    Catch
                    End Try
                    mask = mask.Remove(posOfFirstCodeChar + posSeparator, 1)
                Else
                    Try
                        details.price = Integer.Parse(barcode.Substring(maskLastCharPos, priceMask.Length))
                    Catch
                    End Try
                End If
            End If

            Dim productionDay As Integer = -1
            Dim productionMonth As Integer = -1
            Dim productionYear As Integer = -1

            ' Extract item production date
            posOfFirstCodeChar = mask.IndexOf(BARCODEPRODUCTIONDATE8)

            ' A full date block is parsed with the invariant culture; an invalid value leaves
            ' productionDate Nothing unless the part tokens below supply one.
            If posOfFirstCodeChar >= 0 Then
                Try
                    details.productionDate = DateTime.ParseExact(barcode.Substring(posOfFirstCodeChar, BARCODEPRODUCTIONDATE8.Length), DATEFORMAT8, CultureInfo.InvariantCulture)
                Catch
                End Try
            Else
                ' Check for the 6 character format
                posOfFirstCodeChar = mask.IndexOf(BARCODEPRODUCTIONDATE6)

                If posOfFirstCodeChar >= 0 Then
                    Try
                        details.productionDate = DateTime.ParseExact(barcode.Substring(posOfFirstCodeChar, BARCODEPRODUCTIONDATE6.Length), DATEFORMAT6, CultureInfo.InvariantCulture)
                    Catch
                    End Try
                End If
            End If

            ' Extract day part
            posOfFirstCodeChar = mask.IndexOf(BARCODEPRODUCTIONDAY)

            If posOfFirstCodeChar >= 0 Then
                Try
                    ' Each part token is two characters wide and covers two scan digits, so PD
                    ' over 07 gives day 7; a part that fails to parse stays -1.
                    productionDay = Integer.Parse(barcode.Substring(posOfFirstCodeChar, 2))
                Catch
                End Try
            End If

            ' Extract month part
            posOfFirstCodeChar = mask.IndexOf(BARCODEPRODUCTIONMONTH)

            If posOfFirstCodeChar >= 0 Then
                Try
                    productionMonth = Integer.Parse(barcode.Substring(posOfFirstCodeChar, 2))
                Catch
                End Try
            End If

            ' Extract year part
            posOfFirstCodeChar = mask.IndexOf(BARCODEPRODUCTIONYEAR4)

            ' PYYY is tried first because it also contains PY, which would otherwise capture only
            ' its first two digits.
            If posOfFirstCodeChar >= 0 Then
                Try
                    productionYear = Integer.Parse(barcode.Substring(posOfFirstCodeChar, 4))
                Catch
                End Try
            Else
                posOfFirstCodeChar = mask.IndexOf(BARCODEPRODUCTIONYEAR2)
                If posOfFirstCodeChar >= 0 Then
                    Try
                        ' Add 2000 to ensure the year will be 4-digit
                        productionYear = 2000 + Integer.Parse(barcode.Substring(posOfFirstCodeChar, 2))
                    Catch
                    End Try
                End If
            End If

            ' Day, month and year must all be positive for a date to be built from parts; a built
            ' date replaces any value from a full block, and an impossible combination such as
            ' month 13 throws and is ignored, keeping the earlier value.
            If (productionDay > 0 AndAlso productionMonth > 0 AndAlso productionYear > 0) Then
                Try
                    details.productionDate = New DateTime(productionYear, productionMonth, productionDay)
                Catch
                End Try
            End If

            ' Resetting the shared part variables keeps production parts from completing an expiry
            ' date that lacks some of its own tokens.
            productionDay = -1
            productionMonth = -1
            productionYear = -1

            ' Extract item expiry date
            posOfFirstCodeChar = mask.IndexOf(BARCODEEXPIRYDATE8)

            ' The expiry steps repeat the production steps with E tokens and reuse the production
            ' part variables.
            If posOfFirstCodeChar >= 0 Then
                Try
                    details.expiryDate = DateTime.ParseExact(barcode.Substring(posOfFirstCodeChar, BARCODEEXPIRYDATE8.Length), DATEFORMAT8, CultureInfo.InvariantCulture)
                Catch
                End Try
            Else
                ' Check for the 6 character format
                posOfFirstCodeChar = mask.IndexOf(BARCODEEXPIRYDATE6)

                If posOfFirstCodeChar >= 0 Then
                    Try
                        details.expiryDate = DateTime.ParseExact(barcode.Substring(posOfFirstCodeChar, BARCODEEXPIRYDATE6.Length), DATEFORMAT6, CultureInfo.InvariantCulture)
                    Catch
                    End Try
                End If
            End If

            ' Extract day part
            posOfFirstCodeChar = mask.IndexOf(BARCODEEXPIRYDAY)

            If posOfFirstCodeChar >= 0 Then
                Try
                    productionDay = Integer.Parse(barcode.Substring(posOfFirstCodeChar, 2))
                Catch
                End Try
            End If

            ' Extract month part
            posOfFirstCodeChar = mask.IndexOf(BARCODEEXPIRYMONTH)

            If posOfFirstCodeChar >= 0 Then
                Try
                    productionMonth = Integer.Parse(barcode.Substring(posOfFirstCodeChar, 2))
                Catch
                End Try
            End If

            ' Extract year part
            posOfFirstCodeChar = mask.IndexOf(BARCODEEXPIRYYEAR4)

            If posOfFirstCodeChar >= 0 Then
                Try
                    productionYear = Integer.Parse(barcode.Substring(posOfFirstCodeChar, 4))
                Catch
                End Try
            Else
                posOfFirstCodeChar = mask.IndexOf(BARCODEEXPIRYYEAR2)
                If posOfFirstCodeChar >= 0 Then
                    Try
                        ' Add 2000 to ensure the year will be 4-digit
                        productionYear = 2000 + Integer.Parse(barcode.Substring(posOfFirstCodeChar, 2))
                    Catch
                    End Try
                End If
            End If

            If (productionDay > 0 AndAlso productionMonth > 0 AndAlso productionYear > 0) Then
                Try
                    details.expiryDate = New DateTime(productionYear, productionMonth, productionDay)
                Catch
                End Try
            End If

            ' Extract lot
            posOfFirstCodeChar = mask.IndexOf(BARCODELOT)

            If posOfFirstCodeChar >= 0 Then
                ' Lot, serial number and storage location take the scan characters from the first
                ' to the last position of their letter as text, so leading zeros survive; e.g.
                ' mask §§§§§§LLLL yields scan characters 6 to 9.
                details.lot = barcode.Substring(posOfFirstCodeChar, mask.LastIndexOf(BARCODELOT) - posOfFirstCodeChar + 1)
            End If

            ' Extract serial number
            posOfFirstCodeChar = mask.IndexOf(BARCODESERIALNO)

            If posOfFirstCodeChar >= 0 Then
                details.serialNumber = barcode.Substring(posOfFirstCodeChar, mask.LastIndexOf(BARCODESERIALNO) - posOfFirstCodeChar + 1)
            End If

            ' Extract location
            posOfFirstCodeChar = mask.IndexOf(BARCODESTORAGE)

            If posOfFirstCodeChar >= 0 Then
                details.storageLocation = barcode.Substring(posOfFirstCodeChar, mask.LastIndexOf(BARCODESTORAGE) - posOfFirstCodeChar + 1)
            End If

            Return details
        End Function

        ''' <summary>
        ''' Classifies a code that matched no plain or masked barcode with ExciseLabeling after
        ''' cleaning and patching it, then either sends it to GetItemByAlcoExcise for the licence
        ''' type or fills an ExciseStructure with GTIN, serial and item type for
        ''' GetItemByDataMatrix. Returns Nothing for unknown or unlisted classifications and when a
        ''' tobacco or footwear check changes the string.
        ''' </summary>
        Private Function FindByDataMatrix(ByRef goodsView As DataView, ByVal searchString As String,
                                          ByVal Country As TCountry) As BarcodeItemDetails
            Dim exciseStruct As New ExciseStructure
            Dim GS1ValidationResult As eGS1ValidationResult
            Dim retres As BarcodeItemDetails

            Dim Excise As New ExciseLabeling(Me.dbApplication, Country)

            ' Trims, then removes carriage returns, line feeds and the ASCII group separator
            ' (character 29) that can appear between GS1 fields, before BarcodePatch and
            ' classification see the string.
            searchString = Trim(searchString).Replace(vbCr, "").Replace(vbCr, "").Replace(vbLf, "").Replace(Chr(29), "")
            searchString = Excise.BarcodePatch(searchString, Country)

            ' First check for Data Matrix GS1
            GS1ValidationResult = ExciseLabeling.CheckGS1Datamatrix(searchString, Country)

            ' An unrecognized code ends the search here, so Find returns Nothing.
            If GS1ValidationResult = eGS1ValidationResult.vrUnknownBarcode Then
                Return Nothing
            End If
            exciseStruct.ObjectID = 1
            exciseStruct.Excise = searchString

            Select Case GS1ValidationResult
                Case eGS1ValidationResult.vrTobacoMark
                    ' The tobacco and footwear checks must return the string unchanged; any
                    ' difference rejects the scan.
                    If searchString <> Excise.CheckTobacoDatamatrix(searchString) Then
                        Return Nothing
                    End If
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(searchString, 0, 14)
                    exciseStruct.Serial = Excise.ExtractFromDataMatrix(searchString, 14, 7)
                    exciseStruct.ItemType = eLabeledItemsType.Tobacco

                Case eGS1ValidationResult.vrShoesOld
                    If searchString <> Excise.CheckFootWearDatamatrix(searchString, True) Then
                        Return Nothing
                    End If
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(searchString, 2, 14)
                    exciseStruct.Serial = Excise.ExtractFromDataMatrix(searchString, 18, 7)
                    exciseStruct.ItemType = eLabeledItemsType.Tobacco

                ' The GS1 cases below take the GTIN with the same arguments and differ only in the
                ' number passed to ExtractSerialFromGS1 and in the item type they assign.
                Case eGS1ValidationResult.vrPharmaGS1
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 13)   ' 31
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrPharmaGS1Err
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 13)   ' 31
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrPharmaGS1Err2
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 20)   ' 31
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco10
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 6)   ' 31
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco11
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 6)   ' 31
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco12
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 13)   ' 31
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco21
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 7)   ' 29
                    exciseStruct.ItemType = eLabeledItemsType.TobaccoOther

                Case eGS1ValidationResult.vrTabaco22
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 7)   ' 29
                    exciseStruct.ItemType = eLabeledItemsType.TobaccoOther

                Case eGS1ValidationResult.vrTabaco23
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 6)   ' 29
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco400
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 7)   ' 29
                    ' This classification maps to Tobacco for Kazakhstan and to Perfumes for every
                    ' other country.
                    If Country = TCountry.KAZAKHSTAN Then
                        exciseStruct.ItemType = eLabeledItemsType.Tobacco
                    Else
                        exciseStruct.ItemType = eLabeledItemsType.Perfumes
                    End If

                Case eGS1ValidationResult.vrTabaco40
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 8)   ' 29
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco16
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 9)   ' 28
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco17
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 10)   ' 31
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco18
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 11)   ' 34
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco19
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 12)   ' 35
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                Case eGS1ValidationResult.vrTabaco20
                    exciseStruct.GTIN = Excise.ExtractFromDataMatrix(exciseStruct.Excise, 2, 14)
                    exciseStruct.Serial = Excise.ExtractSerialFromGS1(exciseStruct.Excise, 13)   ' 36
                    exciseStruct.ItemType = eLabeledItemsType.Perfumes

                ' No GTIN is taken here; the whole cleaned string becomes the serial.
                Case eGS1ValidationResult.vrInvalidFormat                                                ' "only BSTU's, Paint And Lubes & Chem now"
                    exciseStruct.GTIN = ""
                    exciseStruct.Serial = exciseStruct.Excise
                    exciseStruct.ItemType = eLabeledItemsType.AlcoholOrOther

                ' For this footwear form the whole string serves as both GTIN and serial once it
                ' passes the footwear check.
                Case eGS1ValidationResult.vrShoes
                    If searchString <> Excise.CheckFootWearDatamatrix(searchString, False) Then
                        Return Nothing
                    End If
                    exciseStruct.GTIN = searchString
                    exciseStruct.Serial = searchString
                    exciseStruct.ItemType = eLabeledItemsType.Shoes

                Case eGS1ValidationResult.vrLicenceType

                    ' Licence-type codes skip the GTIN and serial fields and GetItemByDataMatrix,
                    ' going straight to GetItemByAlcoExcise.
                    exciseStruct.Excise = searchString
                    Return Excise.GetItemByAlcoExcise(goodsView, exciseStruct, Country)

                Case Else
                    Return Nothing
            End Select

            ' Every other accepted classification is looked up through GetItemByDataMatrix with
            ' the filled ExciseStructure.
            retres = Excise.GetItemByDataMatrix(goodsView, exciseStruct, Country)

            Return retres
        End Function


    End Class

End Namespace
