' Fills the setup form's drop-down lists with their fixed option sets and exposes two read-only
' values, the form result and a default database user name chosen from the current database type.
' FillCombos is the single entry point. It sends most lists through FillCommonCombo, which
' rebuilds a list in array order, so each list's item index follows the order written here. The
' language and country lists are instead data-bound to key/value collections, so their selected
' value is a numeric code, not a position. The theme list is built from the Skins folder through
' SkinManager and kept alongside the shared m_themes collection.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports System.Drawing
Imports System.Windows.Forms
Imports CrystalDecisions.Shared
Imports System.IO

Imports Telbebex
Imports System.IO.Ports

Partial Public Class SetupForm
    Inherits Telbebex.Controls.MIForm

#Region "Declarations"

#End Region

#Region "Properties"
    ''' <summary>
    ''' Hands back m_result unchanged; nothing in this file assigns it.
    ''' </summary>
    Public ReadOnly Property FormResult() As SaveDialogResult
        Get
            Return m_result
        End Get
    End Property
    Private ReadOnly Property DefaultDBUserName() As String
        Get
            ' MSDE and MS SQL Server share the "sa" default and MySQL gets "root"; any other
            ' database type falls through to the empty string below.
            Select Case currentGlobalSettings.DatabaseType
                Case Telbebex.Common.TDBAccessType.madbMSDE _
                    , Telbebex.Common.TDBAccessType.madbMsSQLServer
                    Return "sa"
                Case Telbebex.Common.TDBAccessType.madbMySQL
                    Return "root"
            End Select
            Return String.Empty
        End Get
    End Property
#End Region

#Region "Private Methods"

#Region "Common"
    ''' <summary>
    ''' Puts the inactive text at index 0 and the active text at index 1, so the selected index is 0
    ''' for off and 1 for on.
    ''' </summary>
    Private Sub FillBooleanCombo(ByRef cbBoolean As Telbebex.Controls.MIComboBox)
        ' The cast reaches the standard ComboBox item collection, so MIComboBox must derive from
        ' ComboBox for this to succeed.
        CType(cbBoolean, ComboBox).Items.Clear()
        FillCommonCombo(cbBoolean, New String() { _
               Dictionary.GetResource("strNoActive"), _
               Dictionary.GetResource("strActive")})
    End Sub
    ''' <summary>
    ''' Index 0 is the localized standard entry; index n from 1 to 7 is a .NET custom numeric format
    ''' with n-1 decimal places. For example, index 3 is "0.00", which renders 2.5 as "2.50".
    ''' </summary>
    Private Sub FillFormatCombo(ByRef cbFormat As Telbebex.Controls.MIComboBox)
        CType(cbFormat, ComboBox).Items.Clear()
        FillCommonCombo(cbFormat, New String() { _
              Dictionary.GetResource("strStandard"), _
              "0", "0.0", "0.00", "0.000", "0.0000", "0.00000", "0.000000"})
    End Sub
    ''' <summary>
    ''' Replaces every item with the array contents in order, so item index equals array index.
    ''' Duplicate strings are kept as separate items, and an empty array leaves the list empty.
    ''' </summary>
    Private Sub FillCommonCombo(ByRef cbCommon As Telbebex.Controls.MIComboBox, ByVal arrItems() As String)
        CType(cbCommon, ComboBox).Items.Clear()

        Dim newItem As String

        For Each newItem In arrItems
            CType(cbCommon, ComboBox).Items.Add(newItem)
        Next
    End Sub
    ''' <summary>
    ''' Keys are fixed numeric language codes unrelated to list position; for example, English is 1
    ''' while Finnish is 16. Dictionary.Add throws on a repeated key, so each code must be unique.
    ''' </summary>
    Private Sub FillLanguageCombo()
        Dim languages As New System.Collections.Generic.Dictionary(Of Integer, String)
        languages.Add(5, Dictionary.GetResource("strAlbanian"))
        languages.Add(10, Dictionary.GetResource("strArmenian"))
        languages.Add(0, Dictionary.GetResource("strBulgarian"))
        languages.Add(1, Dictionary.GetResource("strEnglish"))
        languages.Add(9, Dictionary.GetResource("strEnglishUS"))
        languages.Add(11, Dictionary.GetResource("strGeorgian"))
        languages.Add(2, Dictionary.GetResource("strGerman"))
        languages.Add(8, Dictionary.GetResource("strGreek"))
        languages.Add(15, Dictionary.GetResource("strLatvian"))
        languages.Add(14, Dictionary.GetResource("strPolish"))
        languages.Add(7, Dictionary.GetResource("strRomanian"))
        languages.Add(3, Dictionary.GetResource("strRussian"))
        languages.Add(6, Dictionary.GetResource("strSerbian"))
        languages.Add(12, Dictionary.GetResource("strSpanish"))
        languages.Add(4, Dictionary.GetResource("strTurkish"))
        languages.Add(13, Dictionary.GetResource("strUkrainian"))
        languages.Add(16, Dictionary.GetResource("strFinnish"))
        languages.Add(17, Dictionary.GetResource("strArabic"))
        languages.Add(18, Dictionary.GetResource("strTurkmen"))

        ' The binding exposes KeyValuePair items, which is why the member names are "Key" and
        ' "Value". The list shows the localized name and SelectedValue returns the numeric code.
        cbLanguage.DataSource = New BindingSource(languages, "")
        cbLanguage.DisplayMember = "Value"
        cbLanguage.ValueMember = "Key"
    End Sub
    ''' <summary>
    ''' The SortedList is keyed by the localized country name, so the list appears alphabetically in
    ''' the current language whatever the Add order is. Two resources resolving to the same text
    ''' would throw on Add. Codes are not in name order; for example, the United Kingdom is 26 and
    ''' Latvia is 28.
    ''' </summary>
    Private Sub FillCountryCombo()
        Dim countries As New SortedList(Of String, Integer)
        countries.Add(Dictionary.GetResource("strBulgaria"), 0)
        countries.Add(Dictionary.GetResource("strRussia"), 1)
        countries.Add(Dictionary.GetResource("strKenya"), 2)
        countries.Add(Dictionary.GetResource("strRomania"), 3)
        countries.Add(Dictionary.GetResource("strMalta"), 4)
        countries.Add(Dictionary.GetResource("strGreece"), 5)
        countries.Add(Dictionary.GetResource("strCyprus"), 6)
        countries.Add(Dictionary.GetResource("strUnitedKingdom"), 26)
        countries.Add(Dictionary.GetResource("strKazakhstan"), 7)
        countries.Add(Dictionary.GetResource("strMoldova"), 8)
        countries.Add(Dictionary.GetResource("strBelarus"), 9)
        countries.Add(Dictionary.GetResource("strUSA"), 10)
        countries.Add(Dictionary.GetResource("strCanada"), 11)
        countries.Add(Dictionary.GetResource("strArmenia"), 12)
        countries.Add(Dictionary.GetResource("strGeorgia"), 13)
        countries.Add(Dictionary.GetResource("strSpain"), 14)
        countries.Add(Dictionary.GetResource("strMexico"), 15)
        countries.Add(Dictionary.GetResource("strAustria"), 16)
        countries.Add(Dictionary.GetResource("strLatvia"), 28)
        countries.Add(Dictionary.GetResource("strUkraine"), 17)
        countries.Add(Dictionary.GetResource("strTanzania"), 18)
        countries.Add(Dictionary.GetResource("strSouthAfrica"), 19)
        countries.Add(Dictionary.GetResource("strRwanda"), 20)
        countries.Add(Dictionary.GetResource("strUAE"), 27)
        countries.Add(Dictionary.GetResource("strGermany"), 21)
        countries.Add(Dictionary.GetResource("strTurkey"), 22)
        countries.Add(Dictionary.GetResource("strAzerbaijan"), 23)
        countries.Add(Dictionary.GetResource("strPoland"), 24)
        countries.Add(Dictionary.GetResource("strZambia"), 25)
        countries.Add(Dictionary.GetResource("strOman"), 29)
        countries.Add(Dictionary.GetResource("strCuba"), 30)
        countries.Add(Dictionary.GetResource("strFinland"), 31)
        countries.Add(Dictionary.GetResource("strKyrgyzstan"), 32)
        countries.Add(Dictionary.GetResource("strSaudiArabia"), 33)
        countries.Add(Dictionary.GetResource("strTurkmenistan"), 34)

        ' This entry is sorted among the country names by its localized text, like every other
        ' key.
        countries.Add(Dictionary.GetResource("strUniversal1"), 35)
        countries.Add(Dictionary.GetResource("strKuwait"), 36)
        countries.Add(Dictionary.GetResource("strBahrain"), 37)
        countries.Add(Dictionary.GetResource("strNigeria"), 38)
        countries.Add(Dictionary.GetResource("strUzbekistan"), 39)
        countries.Add(Dictionary.GetResource("strUganda"), 40)
        countries.Add(Dictionary.GetResource("strMalawi"), 41)

        cbCountry.DataSource = New BindingSource(countries, "")
        ' The mapping is the reverse of the language list: here the key is the display text and
        ' the value is the code.
        cbCountry.DisplayMember = "Key"
        cbCountry.ValueMember = "Value"
    End Sub
    ''' <summary>
    ''' The standard theme, with file name "standard", is always the first item at index 0, followed
    ''' by any skin names. Any exception collapses the list to the standard entry and turns off skin
    ''' application.
    ''' </summary>
    Private Sub FillThemeCombo()
        Try
            Dim dir As New IO.DirectoryInfo(IO.Path.Combine(config.ApplicationPath, "Skins"))
            ' Without a Skins folder, both the combo and m_themes are reset so that they hold only
            ' the standard theme.
            If Not dir.Exists Then
                cbTheme.Items.Clear()
                m_themes.Clear()
                Dim newTheme As New Themes()
                newTheme.ThemeName = Dictionary.GetResource("strDocStyle00")
                newTheme.FileName = "standard"
                m_themes.Add(newTheme)
                cbTheme.Items.Add(Dictionary.GetResource("strDocStyle00"))
                cbTheme.SelectedIndex = 0
            Else
                cbTheme.Items.Clear()
                Dim newTheme As New Themes()
                newTheme.ThemeName = Dictionary.GetResource("strDocStyle00")
                newTheme.FileName = "standard"
                m_themes.Add(newTheme)
                cbTheme.Items.Add(Dictionary.GetResource("strDocStyle00"))
                ' Skin names follow the standard entry, so skin k from SkinNames sits at index
                ' k+1.
                cbTheme.Items.AddRange(SkinManager.SkinNames())

                Dim skinDisplayName As String = _
                    SkinManager.GetSkinDisplayName(currentGlobalSettings.Skin)

                ' An empty display name for the saved skin selects the standard entry; otherwise
                ' the saved skin is matched by its display text.
                If skinDisplayName = String.Empty Then
                    cbTheme.SelectedIndex = 0
                Else
                    cbTheme.SelectedItem = skinDisplayName
                End If
            End If
        Catch ex As Exception
            ' The only item added is this same text, so IndexOf returns 0.
            Dim savedSkinDisplayName As String = Dictionary.GetResource("strDocStyle00")
            cbTheme.Items.Clear()
            cbTheme.Items.Add(Dictionary.GetResource("strDocStyle00"))
            cbTheme.SelectedIndex = cbTheme.Items.IndexOf(savedSkinDisplayName)
            ' Turns off skin application after the failure, so the standard look stays in effect.
            SkinManager.ApplySkin = False
        End Try
        ' Covers a saved skin name that matched no item, which leaves the index below zero; the
        ' standard entry is chosen in that case.
        If cbTheme.SelectedIndex < 0 Then
            cbTheme.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Every list here is rebuilt from scratch except the scanner list. The meaning of each
    ''' selection is its position in the arrays below.
    ''' </summary>
    Private Sub FillCombos()

        FillBooleanCombo(cbNegativeQtty)
        FillBooleanCombo(cbVATPrice)
        FillBooleanCombo(cbAutoComplete)
        FillBooleanCombo(cbAssistant)
        FillBooleanCombo(cbSerialization)
        FillBooleanCombo(cbToolbar)
        FillBooleanCombo(cbStatusbar)
        FillBooleanCombo(cbWizard)
        FillBooleanCombo(cbWarningSaveChages)
        FillBooleanCombo(cbColoredInvalidQtty)
        FillBooleanCombo(cbCodeSort)
        FillBooleanCombo(cbDelInvoice)
        FillBooleanCombo(cbTransferPriceOut)
        FillBooleanCombo(cbWriteOffByPriceOut)
        FillBooleanCombo(cbMixedPayment)
        FillBooleanCombo(cbCompleteRevision)
        FillBooleanCombo(cbPrintZeroPay)
        FillBooleanCombo(chPrintLot)
        FillBooleanCombo(cbPrintPreview)
        FillBooleanCombo(cbClientDisplayInfo)
        FillBooleanCombo(cbHideQuantityInGoods)
        FillBooleanCombo(cbHideDeliveryPricesInGoods)
        FillBooleanCombo(cbDocsbyObjects)
        FillBooleanCombo(cbCheckForUpdates)
        FillBooleanCombo(cbAllowPMSSSync)
        FillBooleanCombo(cbPriceRulesActive)
        FillBooleanCombo(cbPriceRulesPreview)
        FillBooleanCombo(cbVATRegistration)
        FillBooleanCombo(cmbAllowSaleWithNoPrice)
        FillBooleanCombo(cmbAllowChangeSalePrice)
        FillBooleanCombo(cmbLogAdvancedData)
        FillFormatCombo(cbPriceFormat)
        FillFormatCombo(cbQttyFormat)

        ' Only two default quantities are offered, "0" at index 0 and "1" at index 1.
        FillCommonCombo(cbDefaultQtty, New String() {"0", "1"})
        ' disabledString occupies index 0, and the lock periods follow from today through this
        ' year.
        FillCommonCombo(cmbOperationsLockMode, New String() {disabledString, _
        Dictionary.GetResource("strToday"), _
        Dictionary.GetResource("strYesterday"), _
        Dictionary.GetResource("strThreeDaysAgo"), _
        Dictionary.GetResource("strFiveDaysAgo"), _
        Dictionary.GetResource("strSevenDaysAgo"), _
        Dictionary.GetResource("strFifteenDaysAgo"), _
        Dictionary.GetResource("strThisWeek"), _
        Dictionary.GetResource("strThisMonth"), _
        Dictionary.GetResource("strThisYear")})

        'Production
        FillCommonCombo(cbAutoProduce, New String() { _
                Dictionary.GetResource("strNoActive"), _
                Dictionary.GetResource("strProductNameShort"), _
                Dictionary.GetResource("strWarehouseProAndLight")})
        FillCommonCombo(cbDiscountMethod, New String() { _
                Dictionary.GetResource("strStandard"), _
                Dictionary.GetResource("strAlternative")})

        ' Positions are fixed: average price 0, last delivery price 1, FIFO 2, LIFO 3, choice 4,
        ' FEFO 5.
        FillCommonCombo(cbWorkMethod, New String() { _
                    Dictionary.GetResource("strAveragePrice"), _
                    Dictionary.GetResource("strLastDeliveryPrice"), _
                    "FIFO", _
                    "LIFO", _
                    Dictionary.GetResource("strChoise"), _
                    "FEFO"})
        ' Index 0 means no automatic backup, and indexes 1 to 6 run from 15 minutes to 8 hours.
        FillCommonCombo(cbAutoBackup, New String() { _
                   Dictionary.GetResource("strNever"), _
                   Dictionary.GetResource("str15min"), _
                   Dictionary.GetResource("str30min"), _
                   Dictionary.GetResource("str1h"), _
                   Dictionary.GetResource("str2h"), _
                   Dictionary.GetResource("str4h"), _
                   Dictionary.GetResource("str8h")})
        FillLanguageCombo()
        FillCountryCombo()

        FillCommonCombo(cbPaymentMethod, New String() { _
        Dictionary.GetResource("strPayMethodClientPaidAll"), _
        Dictionary.GetResource("strPayMethodPaymentWindowManual"), _
        Dictionary.GetResource("strPayMethodPaymentWindowAuto"), _
        Dictionary.GetResource("strPayMethodAllasDuty")})

        FillCommonCombo(cbRevisionPayment, New String() { _
        Dictionary.GetResource("strByDeliveryPrice"), _
        Dictionary.GetResource("strBySalePrice")})

        FillCommonCombo(cbStandartPrinter, New String() {Dictionary.GetResource("strEver"), _
        Dictionary.GetResource("strQuestion"), Dictionary.GetResource("strNever")})

        ' The item at index n reads as n+1 copies; only the first uses the singular resource.
        FillCommonCombo(cbDocumentsCopies, New String() {"1 " + Dictionary.GetResource("strCrystalCopy"), _
        "2 " + Dictionary.GetResource("strCopies"), _
        "3 " + Dictionary.GetResource("strCopies")})

        ' The classic style takes index 0, numbered styles 01 to 07 take indexes 1 to 7, and the
        ' special style is last at index 8.
        FillCommonCombo(cbDocStyle, New String() {Dictionary.GetResource("strClassicSkinName"), _
        Dictionary.GetResource("strDocStyle01"), Dictionary.GetResource("strDocStyle02"), Dictionary.GetResource("strDocStyle03"), _
        Dictionary.GetResource("strDocStyle04"), Dictionary.GetResource("strDocStyle05"), Dictionary.GetResource("strDocStyle06"), _
        Dictionary.GetResource("strDocStyle07"), Dictionary.GetResource("strSpecial")})

        FillCommonCombo(cbRestriction, New String() {Dictionary.GetResource("strAll"), _
        Dictionary.GetResource("strReportDeliveryToolbar"), Dictionary.GetResource("strSales"), _
        Dictionary.GetResource("strNewWasteCaption"), Dictionary.GetResource("strRevisions")})

        ' Database type names are literal rather than localized, at indexes 0 to 3 in this order.
        FillCommonCombo(cbDBType, New String() {"MS Access", "MSDE", "My SQL", "MS SQL Server"})

        ' Index 0 is disabled, indexes 1 to 3 are single columns, indexes 4 to 6 are pairs, and
        ' index 7 combines code, barcode and catalog.
        FillCommonCombo(cbAdditionalColumns, New String() { _
            disabledString, _
            Dictionary.GetResource("strCode"), _
            Dictionary.GetResource("strBarcode"), _
            Dictionary.GetResource("strCatalog"), _
            Dictionary.GetResource("strCode") & ", " & Dictionary.GetResource("strBarcode"), _
            Dictionary.GetResource("strCode") & ", " & Dictionary.GetResource("strCatalog"), _
            Dictionary.GetResource("strBarcode") & ", " & Dictionary.GetResource("strCatalog"), _
            Dictionary.GetResource("strCode") & ", " & Dictionary.GetResource("strBarcode") & ", " & Dictionary.GetResource("strCatalog")})

        ' Index 0 means no limit; the other items are numeric strings from 50 to 2500.
        FillCommonCombo(cbDocsLimitation, New String() {Dictionary.GetResource("strNoLimitation"), "50", "100", "250", "500", "1000", "2500"})

        FillCommonCombo(cbFPPPrint, New String() {Dictionary.GetResource("strNoActive"), Dictionary.GetResource("strFPServer"), Dictionary.GetResource("strFPManager"), Dictionary.GetResource("strDeviceManager"), Dictionary.GetResource("strSmartPrinter")})
        FillCommonCombo(cbGroupPayment, New String() {Dictionary.GetResource("strByObjectsUppercase"), Dictionary.GetResource("strByPartnersUppercase")})

        'Scanner
        cbScanner.Items.Add(Dictionary.GetResource("strNoActive"))
        ' Port names are appended after the inactive entry at index 0. If no serial ports exist,
        ' only that entry is present.
        cbScanner.Items.AddRange(SerialPort.GetPortNames())

        ' backup count
        cbMaxBackupCount.Items.Clear()
        ' Adds counts from 10 to 200 inclusive, which is 191 items, so index i stands for a count
        ' of i+10; for example, index 0 is "10" and index 190 is "200".
        Dim number = 10
        While number <= 200
            cbMaxBackupCount.Items.Add(number.ToString())
            number += 1
        End While

    End Sub

#End Region
#End Region

End Class
