' Pushes each edit made on the setup form's settings controls into one of two stores: the selected
' user or group's settings (config) or the machine-wide settings (currentGlobalSettings). One
' handler serves every combo box and text box; it chooses the branch by the name of the control
' that raised the event. A few risky changes ask for confirmation first, and some choices enable
' or disable dependent controls. After every change that is kept, the Apply button is enabled if
' either store differs from its saved state.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources
Imports Telbebex.Controls
Imports Telbebex.Controls.SkinManager
Imports Telbebex.Common.CurrencyModule
Imports Telbebex.Common.Messages

Imports System.IO.Ports

Imports Telbebex.DBConnection

Imports Telbebex.Common.Security
Imports System.Security.Cryptography

Partial Public Class SetupForm : Inherits MIForm
#Region "Class variables"
#End Region   'Class variables

#Region "Form Events handlers"
    ''' <summary>
    ''' Skips events raised while the form is still loading or while a user's values are being
    ''' loaded into the controls, so filling the controls never writes back into config.
    ''' </summary>
    Private Sub OnSettingsCombosChange(ByVal sender As Object, ByVal e As EventArgs)
        If Not formLoaded OrElse changingUser Then Exit Sub
        DoEvents()

        Select Case DirectCast(sender, Control).Name
            'config
            Case cbAutoComplete.Name
                ' Yes/No combos use index 0 for No and 1 for Yes. Multiplying by -1 gives 0 or -1,
                ' and Visual Basic reads these as False and True when the target is Boolean.
                config.AutoComplete = cbAutoComplete.SelectedIndex * -1

            Case cbAutoBackup.Name
                If cbAutoBackup.SelectedIndex = 0 Then
                    config.AutoBackup = 0
                Else
                    ' Each step doubles the interval: index 1 gives 9 * 1 * 100000 = 900000, index
                    ' 2 gives 1800000 and index 3 gives 3600000. Index 0 stores 0 and also
                    ' disables the backup count combo.
                    config.AutoBackup = CInt((9 * (2 ^ (cbAutoBackup.SelectedIndex - 1)) * 100000))
                End If
                cbMaxBackupCount.Enabled = Not (cbAutoBackup.SelectedIndex = 0)

            Case cbMaxBackupCount.Name
                ' Index 0 maps to 10 and index 5 maps to 15, so the stored count is never below
                ' 10.
                config.MaxBackupCount = cbMaxBackupCount.SelectedIndex + 10

            Case tbUserDiscountPercent.Name
                If tbUserDiscountPercent.Text.Trim() = String.Empty Then
                    tbUserDiscountPercent.Text = config.UserDiscount
                End If

                ' Blank, non-numeric or out-of-range input (for example "150" or "-5") is put back
                ' to the stored discount, so the CDbl below always parses a value from 0 to 100.
                If Not IsNumeric(tbUserDiscountPercent.Text) OrElse CDbl(tbUserDiscountPercent.Text) < 0 OrElse CDbl(tbUserDiscountPercent.Text) > 100 Then
                    tbUserDiscountPercent.Text = config.UserDiscount
                End If
                config.UserDiscount = CDbl(tbUserDiscountPercent.Text)

            Case cbPriceFormat.Name
                config.PriceFormat = cbPriceFormat.SelectedIndex
            Case cbQttyFormat.Name
                config.QttyFormat = cbQttyFormat.SelectedIndex
            Case cbDefaultQtty.Name
                config.DefaultQtty = cbDefaultQtty.SelectedIndex

            Case cmbOperationsLockMode.Name
                config.OperationsLockMode = CType(cmbOperationsLockMode.SelectedIndex, Configuration.EnumLockModes)
            Case cmbLogAdvancedData.Name
                config.MustLogAdvancedData = cmbLogAdvancedData.SelectedIndex <> 0
            Case cbGroupPayment.Name
                config.GroupPayment = cbGroupPayment.SelectedIndex

            Case cbAssistant.Name
                config.Assistant = cbAssistant.SelectedIndex * -1
            Case cbWizard.Name
                config.Wizard = cbWizard.SelectedIndex * -1
            Case cbToolbar.Name
                config.ShowToolbar = cbToolbar.SelectedIndex * -1
            Case cbStatusbar.Name
                config.ShowStatusBar = cbStatusbar.SelectedIndex * -1
            Case cbSerialization.Name
                config.Serialization = cbSerialization.SelectedIndex * -1

            Case cbWarningSaveChages.Name
                config.WarningSaveChages = cbWarningSaveChages.SelectedIndex * -1

            Case cbColoredInvalidQtty.Name
                config.ColoredInvalidQtty = cbColoredInvalidQtty.SelectedIndex * -1
            Case cbRestriction.Name
                config.Restriction = cbRestriction.SelectedIndex

            Case cbCodeSort.Name
                config.CodeSort = cbCodeSort.SelectedIndex * -1

            Case cbDocsLimitation.Name
                ' Indexes 0 to 6 map in order onto the limitation values; any other index leaves
                ' the stored limitation unchanged.
                Select Case cbDocsLimitation.SelectedIndex
                    Case 0
                        config.DocumentsLimitation = Configuration.TDocsLimitation.NoLimit
                    Case 1
                        config.DocumentsLimitation = Configuration.TDocsLimitation.Limit_50
                    Case 2
                        config.DocumentsLimitation = Configuration.TDocsLimitation.Limit_100
                    Case 3
                        config.DocumentsLimitation = Configuration.TDocsLimitation.Limit_250
                    Case 4
                        config.DocumentsLimitation = Configuration.TDocsLimitation.Limit_500
                    Case 5
                        config.DocumentsLimitation = Configuration.TDocsLimitation.Limit_1000
                    Case 6
                        config.DocumentsLimitation = Configuration.TDocsLimitation.Limit_2500
                End Select

            Case cbPaymentMethod.Name
                config.PaymentMethod = CType(cbPaymentMethod.SelectedIndex, Configuration.TPaymentMethod)
            Case cbRevisionPayment.Name
                config.RevisionPaymentType = CType(cbRevisionPayment.SelectedIndex, Configuration.TRevisionPaymentType)

            Case cbTransferPriceOut.Name
                config.TransferPriceOut = cbTransferPriceOut.SelectedIndex * -1
            Case cbWriteOffByPriceOut.Name
                config.WriteOffByPriceOut = cbWriteOffByPriceOut.SelectedIndex * -1

            Case cbDelInvoice.Name
                config.QuickInvoice = cbDelInvoice.SelectedIndex * -1
            Case cbDiscountMethod.Name
                config.DiscountCalculation = cbDiscountMethod.SelectedIndex

            Case cbMixedPayment.Name
                config.MixedPayment = cbMixedPayment.SelectedIndex * -1
            Case cbCompleteRevision.Name
                ' The integer is tested as a Boolean, so only a switch to a nonzero index asks for
                ' confirmation. Switching back to index 0 is saved without a prompt.
                If cbCompleteRevision.SelectedIndex * -1 Then
                    If MIMessageBox.Show(String.Concat(Dictionary.GetResource("strWarning"), " ", Dictionary.GetResource("strCompleteRevisionChanged")), Dictionary.GetResource("strWarning"), _
                                         MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning) = MIMessageBox.DialogResult.No Then
                        ' Declining puts the combo back to the stored value (True becomes -1,
                        ' times -1 gives index 1) and leaves before the Apply button is refreshed.
                        cbCompleteRevision.SelectedIndex = (CInt(config.CompleteRevision)) * -1
                        Exit Sub
                    End If
                End If
                config.CompleteRevision = cbCompleteRevision.SelectedIndex * -1

            Case cbAdditionalColumns.Name

            Case cbPriceRulesActive.Name
                config.PriceRulesActive = cbPriceRulesActive.SelectedIndex * -1
                ' Preview only makes sense while price rules are on, so it is enabled only at
                ' index 1.
                cbPriceRulesPreview.Enabled = (cbPriceRulesActive.SelectedIndex = 1)
            Case cbPriceRulesPreview.Name
                config.PriceRulesPreview = cbPriceRulesPreview.SelectedIndex * -1

            Case cbHideQuantityInGoods.Name
                config.HideQuantityInGoods = cbHideQuantityInGoods.SelectedIndex * -1
            Case cbHideDeliveryPricesInGoods.Name
                config.HideDeliveryPrices = cbHideDeliveryPricesInGoods.SelectedIndex * -1

            Case cmbAllowSaleWithNoPrice.Name
                config.AllowSaleWithNoPrice = cmbAllowSaleWithNoPrice.SelectedIndex * -1

            Case cmbAllowChangeSalePrice.Name
                config.AllowChangeSalePrice = cmbAllowChangeSalePrice.SelectedIndex * -1

            'print settings
            Case cbStandartPrinter.Name
                config.StandartPrint = cbStandartPrinter.SelectedIndex
                ' Index 2 of the printer choice disables the preview combo.
                cbPrintPreview.Enabled = (Not cbStandartPrinter.SelectedIndex = 2)
            Case cbPrintPreview.Name
                config.PrintPreview = cbPrintPreview.SelectedIndex * -1
            Case cbFPPPrint.Name
                config.FPPrintSource = cbFPPPrint.SelectedIndex
                ' The smart printer address is editable only when fiscal print source index 4 is
                ' chosen.
                tbSmartPrinterAddress.Enabled = (cbFPPPrint.SelectedIndex = 4)
            Case tbSmartPrinterAddress.Name
                config.SmartPrinterAddress = tbSmartPrinterAddress.Text.Trim()
            Case cbPrintZeroPay.Name
                config.PrintZeroPayment = cbPrintZeroPay.SelectedIndex * -1
            Case cbClientDisplayInfo.Name
                config.ClientDisplayInfo = cbClientDisplayInfo.SelectedIndex * -1

            Case cbDocumentsCopies.Name
                config.DocumentsCopies = cbDocumentsCopies.SelectedIndex

            Case chPrintLot.Name
                config.PrintLot = chPrintLot.SelectedIndex * -1

            Case cbDocStyle.Name
                config.DocStyle = cbDocStyle.SelectedIndex

            Case cbWorkMethod.Name
                ' Indexes 0 to 1 and indexes 2 and up form two groups, and crossing between them
                ' in either direction asks for confirmation. For example, stored 1 and new 3
                ' prompts, but 2 to 3 does not. The prompt appears only when item 1 of the users
                ' list is selected. Because And does not short-circuit, SelectedItems(0) is read
                ' on every work method change, so the list needs a selected item.
                If config.WorkMethod <= 1 And cbWorkMethod.SelectedIndex >= 2 And lvUsersAndGroups.SelectedItems(0).Index = 1 Then
                    If MIMessageBox.Show(String.Concat(Dictionary.GetResource("strWarning"), " ", Dictionary.GetResource("strLotChanged")), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning) = MIMessageBox.DialogResult.No Then
                        cbWorkMethod.SelectedIndex = config.WorkMethod
                        Exit Sub
                    End If
                End If
                If config.WorkMethod >= 2 And cbWorkMethod.SelectedIndex <= 1 And lvUsersAndGroups.SelectedItems(0).Index = 1 Then
                    If MIMessageBox.Show(String.Concat(Dictionary.GetResource("strWarning"), " ", Dictionary.GetResource("strLotChanged")), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning) = MIMessageBox.DialogResult.No Then
                        cbWorkMethod.SelectedIndex = config.WorkMethod
                        Exit Sub
                    End If
                End If

                ' ChangeLot runs only after config holds the new method, so it sees the new value.
                config.WorkMethod = cbWorkMethod.SelectedIndex
                ChangeLot()

            Case cbNegativeQtty.Name
                config.NegativeQtty = cbNegativeQtty.SelectedIndex * -1
                ' ChangeNegativeQtty runs after the new flag is stored.
                ChangeNegativeQtty()

            Case cbAutoProduce.Name
                config.AutoProduceMode = cbAutoProduce.SelectedIndex

            Case cbVATPrice.Name
                ' Asks only when the new Yes/No value differs from the stored one, and only when
                ' item 1 of the users list is selected. Declining restores the combo from the
                ' stored flag and exits.
                If config.VATPrice <> CBool(cbVATPrice.SelectedIndex * -1) And lvUsersAndGroups.SelectedItems(0).Index = 1 Then
                    If MIMessageBox.Show(String.Concat(Dictionary.GetResource("strWarning"), " ", Dictionary.GetResource("strVATChanged")), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning) = MIMessageBox.DialogResult.No Then
                        cbVATPrice.SelectedIndex = (CInt(config.VATPrice)) * -1
                        Exit Sub
                    End If
                End If
                config.VATPrice = cbVATPrice.SelectedIndex * -1

            Case cbVATRegistration.Name
                config.VATRegistration = cbVATRegistration.SelectedIndex * -1
            Case cbDocsbyObjects.Name
                config.DocsByObjects = cbDocsbyObjects.SelectedIndex * -1
            'global settings
            Case cbDBType.Name
                ' Database type changes are left entirely to ChangeDatabaseType; no value is
                ' written here.
                ChangeDatabaseType()

            Case tbDBPath.Name
                currentGlobalSettings.DatabasePath = tbDBPath.Text.Trim

            Case tbServerName.Name
                currentGlobalSettings.ServerName = tbServerName.Text.Trim

            Case tbReplicationsServerName.Name
                currentGlobalSettings.ReplicationServerName = tbReplicationsServerName.Text.Trim

            Case tbDBName.Name
                currentGlobalSettings.DatabaseName = tbDBName.Text.Trim

            Case tbUserName.Name
                currentGlobalSettings.UserName = tbUserName.Text.Trim
            Case tbPassword.Name
                currentGlobalSettings.UserPassword = tbPassword.Text.Trim
            Case tbSMTPServer.Name
                currentGlobalSettings.SMTPServer = tbSMTPServer.Text.Trim
            Case tbEmail.Name
                ' Writes the address only when it actually changed, then enables the test button
                ' based on the resulting validity.
                If config.EmailSetup.Email <> tbEmail.Text.Trim() Then
                    config.EmailSetup.Email = tbEmail.Text.Trim()
                End If
                btnEmailTest.Enabled = config.EmailSetup.IsEmailValid
                If btnEmailTest.Enabled AndAlso config.EmailSetup.IsEmailValid Then
                    ' Looks for a known SMTP entry whose host and port both match the current
                    ' email setup.
                    Dim currentSmtpHost As SMTPHost = SMTPHosts.Hosts.Find(
                        Function(host As SMTPHost) _
                            host.Smtp.Host = config.EmailSetup.SMTPServerHost AndAlso
                                host.Smtp.Port = config.EmailSetup.SMTPServerPort)

                    ' A match is copied only when the global email setup differs from config's.
                    ' The copy takes host, port and SSL from the matched entry, keeping the three
                    ' consistent.
                    If currentSmtpHost IsNot Nothing AndAlso currentGlobalSettings.EmailSetup <> config.EmailSetup Then
                        config.EmailSetup.SMTPServerHost = currentSmtpHost.Smtp.Host
                        config.EmailSetup.SMTPServerPort = currentSmtpHost.Smtp.Port
                        config.EmailSetup.SSL = currentSmtpHost.Smtp.EnableSsl
                    End If
                End If
                ' The error icon appears only for a non-blank address that fails validation. An
                ' empty or valid address clears it.
                EmailErrorProvider.SetError(tbEmail, If(Not config.EmailSetup.IsEmailValid AndAlso config.EmailSetup.Email IsNot Nothing AndAlso Not IsNullOrWhiteSpace(config.EmailSetup.Email), Dictionary.GetResource("strInvalidEmail"), String.Empty))
            Case cbScanner.Name
                currentGlobalSettings.ScannerPort = cbScanner.SelectedItem
                ' The chosen port is opened right away through ComPortOpen after it is stored.
                ComPortOpen(currentGlobalSettings.ScannerPort)

            Case tbEmailPassword.Name
                ' Unlike the other text fields, the password is not trimmed, so leading and
                ' trailing spaces are kept.
                If config.EmailSetup.Password <> tbEmailPassword.Text Then
                    config.EmailSetup.Password = tbEmailPassword.Text
                End If
                btnEmailTest.Enabled = config.EmailSetup.IsEmailValid
            Case cbLanguage.Name
                ' Language and country come from the combos' bound SelectedValue rather than their
                ' index.
                currentGlobalSettings.Language = CInt(cbLanguage.SelectedValue)

            Case cbCountry.Name
                currentGlobalSettings.Country = CInt(cbCountry.SelectedValue)

            Case cbTheme.Name
                ' The skin is applied immediately, so the form previews the theme before it is
                ' saved. The stored name is built from the trimmed item text.
                LoadSkin(GetSkinConfigName(cbTheme.SelectedItem.ToString()))
                currentGlobalSettings.Skin = GetSkinConfigName(cbTheme.SelectedItem.ToString().Trim())

            Case cbCheckForUpdates.Name
                currentGlobalSettings.CheckForUpdates = cbCheckForUpdates.SelectedIndex * -1
            Case cbAllowPMSSSync.Name
                currentGlobalSettings.AllowPMSsItemsSync = cbAllowPMSSSync.SelectedIndex * -1
        End Select

        DoEvents()
        ' Apply is enabled if either the user/group config or the global settings have pending
        ' changes. Branches that exit early after a declined prompt skip this refresh.
        btnApplySelected.Enabled = config.HasChanges Or GlobalSettingsChanged()
        DoEvents()

    End Sub
#End Region   'Form Events Handlers

End Class
