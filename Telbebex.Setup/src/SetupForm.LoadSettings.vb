' Fills the setup form's controls from the shared config object, first the per-user options and
' then, once per form load, the global database and environment settings. LoadUserConfigSettings
' does this work; it only runs when the selected user changes and no user list is being filled. It
' stores the global values in currentGlobalSettings through GetGlobalSettings, then calls
' ChangeDatabaseType. Leaving the server name or user name box calls SetDefaultServerCredentials.
Imports Telbebex.CommonLibrary
Imports Telbebex.CommonClasses
Imports Telbebex.Controls

Partial Public Class SetupForm
    Inherits Telbebex.Controls.MIForm

#Region "Global variables"

#End Region

#Region "Controls"
#End Region

#Region "Private methods"

    ''' <summary>
    ''' Reads config and sets each option control's SelectedIndex or Text. Boolean settings map
    ''' through CInt(value) * -1: in VB, CInt(True) is -1 and CInt(False) is 0, so True selects
    ''' index 1 and False selects index 0.
    ''' </summary>
    Private Sub LoadUserConfigSettings()
        ' While FillingUsers is set, selection changes in the user list would call this
        ' repeatedly, so loading is skipped.
        If FillingUsers Then
            Return
        End If

        ' Caching the last loaded user ID stops the controls from being reloaded when the same
        ' user is selected again.
        If oldSelectedUser = config.SelectedUserID Then
            Return
        End If
        oldSelectedUser = config.SelectedUserID

        ' set current user settings
        cbAutoComplete.SelectedIndex = CInt(config.AutoComplete) * -1

        ' Only these seven stored values map to an index; any other value leaves cbAutoBackup's
        ' current selection unchanged.
        Select Case config.AutoBackup
            Case 0
                cbAutoBackup.SelectedIndex = 0
            Case 900000
                cbAutoBackup.SelectedIndex = 1
            Case 1800000
                cbAutoBackup.SelectedIndex = 2
            Case 3600000
                cbAutoBackup.SelectedIndex = 3
            Case 7200000
                cbAutoBackup.SelectedIndex = 4
            Case 14400000
                cbAutoBackup.SelectedIndex = 5
            Case 28800000
                cbAutoBackup.SelectedIndex = 6
        End Select

        ' A count below 10 is reset to 200 in config itself before display, because the index is
        ' the count minus 10. For example, 200 gives index 190 and 10 gives index 0.
        If config.MaxBackupCount < 10 Then
            config.MaxBackupCount = 200
        End If
        cbMaxBackupCount.SelectedIndex = config.MaxBackupCount - 10

        tbUserDiscountPercent.Text = config.UserDiscount
        cbPriceFormat.SelectedIndex = config.PriceFormat
        cbQttyFormat.SelectedIndex = config.QttyFormat
        cbDefaultQtty.SelectedIndex = config.DefaultQtty
        cmbOperationsLockMode.SelectedIndex = config.OperationsLockMode
        cmbLogAdvancedData.SelectedIndex = CInt(config.MustLogAdvancedData) * -1

        cbGroupPayment.SelectedIndex = config.GroupPayment
        cbAssistant.SelectedIndex = CInt(config.Assistant) * -1
        cbWizard.SelectedIndex = CInt(config.Wizard) * -1
        cbToolbar.SelectedIndex = CInt(config.ShowToolbar) * -1
        cbStatusbar.SelectedIndex = CInt(config.ShowStatusBar) * -1
        cbSerialization.SelectedIndex = CInt(config.Serialization) * -1
        cbWarningSaveChages.SelectedIndex = CInt(config.WarningSaveChages) * -1
        cbColoredInvalidQtty.SelectedIndex = CInt(config.ColoredInvalidQtty) * -1
        cbRestriction.SelectedIndex = config.Restriction
        cbCodeSort.SelectedIndex = CInt(config.CodeSort) * -1

        ' An enum value not listed here leaves cbDocsLimitation unchanged.
        Select Case config.DocumentsLimitation
            Case Configuration.TDocsLimitation.NoLimit
                cbDocsLimitation.SelectedIndex = 0
            Case Configuration.TDocsLimitation.Limit_50
                cbDocsLimitation.SelectedIndex = 1
            Case Configuration.TDocsLimitation.Limit_100
                cbDocsLimitation.SelectedIndex = 2
            Case Configuration.TDocsLimitation.Limit_250
                cbDocsLimitation.SelectedIndex = 3
            Case Configuration.TDocsLimitation.Limit_500
                cbDocsLimitation.SelectedIndex = 4
            Case Configuration.TDocsLimitation.Limit_1000
                cbDocsLimitation.SelectedIndex = 5
            Case Configuration.TDocsLimitation.Limit_2500
                cbDocsLimitation.SelectedIndex = 6
        End Select

        cbPaymentMethod.SelectedIndex = config.PaymentMethod
        cbRevisionPayment.SelectedIndex = config.RevisionPaymentType
        cbTransferPriceOut.SelectedIndex = CInt(config.TransferPriceOut) * -1
        cbWriteOffByPriceOut.SelectedIndex = CInt(config.WriteOffByPriceOut) * -1
        cbDelInvoice.SelectedIndex = CInt(config.QuickInvoice) * -1
        cbDiscountMethod.SelectedIndex = config.DiscountCalculation
        cbMixedPayment.SelectedIndex = CInt(config.MixedPayment) * -1
        cbCompleteRevision.SelectedIndex = CInt(config.CompleteRevision) * -1

        ' Runs while the user's settings are loaded, before the price-rule and goods options below
        ' are set.
        UpdateAdditionalColumnsContextMenu()

        cbPriceRulesActive.SelectedIndex = CInt(config.PriceRulesActive) * -1
        cbPriceRulesPreview.SelectedIndex = CInt(config.PriceRulesPreview) * -1
        cbHideQuantityInGoods.SelectedIndex = CInt(config.HideQuantityInGoods) * -1
        cbHideDeliveryPricesInGoods.SelectedIndex = CInt(config.HideDeliveryPrices) * -1

        cmbAllowSaleWithNoPrice.SelectedIndex = CInt(config.AllowSaleWithNoPrice) * -1
        cmbAllowChangeSalePrice.SelectedIndex = CInt(config.AllowChangeSalePrice) * -1

        cbStandartPrinter.SelectedIndex = config.StandartPrint
        cbPrintPreview.SelectedIndex = CInt(config.PrintPreview) * -1
        ' When the standard printer option is index 2, the preview combo is disabled but still
        ' shows its stored value.
        cbPrintPreview.Enabled = Not (cbStandartPrinter.SelectedIndex = 2)

        cbFPPPrint.SelectedIndex = config.FPPrintSource
        tbSmartPrinterAddress.Text = config.SmartPrinterAddress
        cbPrintZeroPay.SelectedIndex = CInt(config.PrintZeroPayment) * -1
        cbClientDisplayInfo.SelectedIndex = CInt(config.ClientDisplayInfo) * -1
        cbDocumentsCopies.SelectedIndex = config.DocumentsCopies
        chPrintLot.SelectedIndex = CInt(config.PrintLot) * -1
        cbDocStyle.SelectedIndex = config.DocStyle
        ' Any exception from this comparison is caught and ignored, so the address box keeps its
        ' previous Enabled state and loading continues.
        Try
            tbSmartPrinterAddress.Enabled = (config.FPPrintSource = Configuration.TPrintReceiptSource.SmartPrinter)
        Catch ex As Exception
        End Try
        cbWorkMethod.SelectedIndex = config.WorkMethod
        cbNegativeQtty.SelectedIndex = CInt(config.NegativeQtty) * -1

        ' A negative mode would be an invalid SelectedIndex, so it is changed to 1, and that
        ' change is also written back to config.
        If config.AutoProduceMode < 0 Then
            config.AutoProduceMode = 1
        End If
        cbAutoProduce.SelectedIndex = config.AutoProduceMode
        cbVATPrice.SelectedIndex = CInt(config.VATPrice) * -1
        cbVATRegistration.SelectedIndex = CInt(config.VATRegistration) * -1

        ' User ID -2 shows the default DocsByObjects value and locks the combo; every other user
        ' gets their own value and an editable combo.
        If config.SelectedUserID = -2 Then
            cbDocsbyObjects.SelectedIndex = CInt(config.DefaultDocsByObjects) * -1
            cbDocsbyObjects.Enabled = False
        Else
            cbDocsbyObjects.SelectedIndex = CInt(config.DocsByObjects) * -1
            cbDocsbyObjects.Enabled = True
        End If

        ' These run only after all combos above hold the new user's values, so they see the
        ' current selections.
        ChangeLot()
        ChangeNegativeQtty()

        ' IndexOf returns -1 when the stored port is not among the items, and the check below then
        ' falls back to the first item.
        cbScanner.SelectedIndex = cbScanner.Items.IndexOf(config.ScannerPort)
        If cbScanner.SelectedIndex = -1 Then
            cbScanner.SelectedIndex = 0
        End If

        ' Global settings are loaded on the first call only. After formLoaded is set, switching
        ' users refreshes just the per-user controls.
        If formLoaded Then
            Return
        End If

        GetGlobalSettings(currentGlobalSettings)

        cbDBType.SelectedIndex = CInt(currentGlobalSettings.DatabaseType)
        tbDBPath.Text = currentGlobalSettings.DatabasePath
        tbServerName.Text = currentGlobalSettings.ServerName
        tbReplicationsServerName.Text = currentGlobalSettings.ReplicationServerName
        tbDBName.Text = currentGlobalSettings.DatabaseName
        tbUserName.Text = currentGlobalSettings.UserName
        tbPassword.Text = currentGlobalSettings.UserPassword
        tbSMTPServer.Text = currentGlobalSettings.SMTPServer
        ' Language and country are chosen by SelectedValue, which matches a bound value rather
        ' than a position in the list.
        cbLanguage.SelectedValue = CInt(currentGlobalSettings.Language)
        cbCountry.SelectedValue = CInt(currentGlobalSettings.Country)
        cbCheckForUpdates.SelectedIndex = CInt(currentGlobalSettings.CheckForUpdates) * -1
        cbAllowPMSSSync.SelectedIndex = CInt(currentGlobalSettings.AllowPMSsItemsSync) * -1
        FillThemeCombo()

        ' Called last so that it works from the cbDBType index and connection fields already
        ' filled above.
        ChangeDatabaseType()
    End Sub

    ''' <summary>
    ''' ByRef lets the assignments reach the caller's variable even if TGlobalSettings is a value
    ''' type. EmailSetup is taken through Clone and cast to EmailSettings, not assigned directly
    ''' from config.
    ''' </summary>
    Private Sub GetGlobalSettings(ByRef globalSettings As TGlobalSettings)
        globalSettings.DatabaseType = config.DatabaseType
        globalSettings.DatabasePath = config.DatabasePath
        globalSettings.ServerName = config.ServerName
        globalSettings.ReplicationServerName = config.ReplicationServerName
        globalSettings.DatabaseName = config.DatabaseName
        globalSettings.UserName = config.UserName
        globalSettings.UserPassword = config.UserPassword
        globalSettings.SMTPServer = config.SMTPServer
        globalSettings.EmailSetup = DirectCast(config.EmailSetup.Clone, EmailSettings)
        globalSettings.ScannerPort = config.ScannerPort
        globalSettings.Skin = config.Skin
        globalSettings.Language = config.Language
        globalSettings.Country = config.Country
        globalSettings.CheckForUpdates = config.CheckForUpdates
        globalSettings.AllowPMSsItemsSync = config.AllowPMSSItemsSynchronization
    End Sub

#End Region

#Region "User events"

    ''' <summary>
    ''' Leaving either of these text boxes calls SetDefaultServerCredentials.
    ''' </summary>
    Private Sub OnServerControlLeave(ByVal sender As Object, ByVal e As EventArgs) Handles tbUserName.Leave, tbServerName.Leave
        SetDefaultServerCredentials()
    End Sub

#End Region

End Class
