' Handles the goods edit form's events and checks the three catalog fields for duplicates.
' ValidateCatalogs reads m_Good's duplicate-catalog setting, may save a changed setting, and
' returns False to stop its caller when a duplicate has to be corrected. Load changes the layout
' and locks fields when the command line contains "mirkas". Otherwise it starts the code tooltip
' delegate, which the tab handler also starts once isLoaded is set. Checking chbAutoGenerate, from
' Load or from a scan, makes its handler replace the code in Edit mode. Enter and Leave share
' CommonModule.ControlOnFocus as a stack of focused controls.
Imports CrystalDecisions.CrystalReports.Engine
Imports Telbebex.Common
Imports Telbebex.Common.Serialization
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports System.IO

Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits Telbebex.Nomenclatures.NomenclaturesEditForm

    ''' <summary>
    ''' To valide catalog
    ''' </summary>
    Private Function ValidateCatalogs() As Boolean
        ' Checks catalog 1, then 2, then the packed codes in catalog 3, and each check runs only
        ' if the earlier ones found nothing, so at most one warning appears per call. It returns
        ' False only when the user answers No or the setting is Disabled. A Yes, a Cancel, the
        ' Enabled setting or no match all lead to True.
        Dim blnMatching1 As Boolean = False
        Dim blnMatching2 As Boolean = False
        Dim strMsg As String
        Dim str As String = String.Empty
        Dim arr() As String = Nothing
        Dim strMatching As String = String.Empty

        'Catalog1
        If m_Good.Config.GoodDuplicateCatalog <> Configuration.CheckMatching.Enabled _
            AndAlso m_Good.IsCatalogDuplicated(m_Good.Good.Catalog1, m_Good.Good.ID) Then
            ' The Enabled value turns duplicate checking off entirely, so every lookup is skipped
            ' under it.
            blnMatching1 = True
        End If

        'Catalog2
        If Not blnMatching1 AndAlso m_Good.Config.GoodDuplicateCatalog <> Configuration.CheckMatching.Enabled _
            AndAlso m_Good.IsCatalogDuplicated(m_Good.Good.Catalog2, m_Good.Good.ID) Then
            blnMatching2 = True
        End If

        'Catalog3
        If Not blnMatching1 AndAlso Not blnMatching2 AndAlso m_Good.Config.GoodDuplicateCatalog <> Configuration.CheckMatching.Enabled Then
            ' Catalog 3 is treated as several 15-character codes packed together, and it is cut
            ' into pieces before each piece is looked up.
            If Not CommonModule.IsNullOrWhiteSpace(m_Good.Good.Catalog3) Then
                str = m_Good.Good.Catalog3

                'Base case - e listes te Catalog3 ka vetem nje kod
                If str.Length < 105 AndAlso str.Length > 0 _
                    AndAlso str.Substring(0, 1) <> " " Then

                    'do t'rregulli ne gjatesine e str. 15*7 = 105, qe eshte gjatesia maxsimale permbajtse nga katalogu.
                    Dim max As Integer = 15 - str.Length Mod 15
                    ' Left padding brings the length up to the next multiple of 15 above it. For
                    ' example, a 28-character value gets 2 spaces to reach 30. A length already
                    ' divisible by 15 gets a full extra 15 spaces. Values of 105 characters or
                    ' more, or ones starting with a space, are left unpadded.
                    str = str.PadLeft(str.Length + max)
                End If
                ' VB evaluates the For limit once, at the start. Because each insert lengthens the
                ' string by one, a step of 16 keeps each comma after another 15 original
                ' characters. For 30 characters the loop inserts only at index 15, and the text
                ' splits into two 15-character pieces. Commas already in the text also split it.
                For i As Integer = 15 To str.Length - 1 Step 16
                    str = str.Insert(i, ",")
                Next

                'dhe tani kur i ka vendosur presje do t'i ndajme sa here qe gjen presje. 
                arr = str.Split(",")
                If arr IsNot Nothing AndAlso arr.Length > 0 Then
                    ' The first piece that matches stops the scan. Its trimmed text is kept so the
                    ' same piece can be highlighted in the text box.
                    For Each s As String In arr
                        'meqense do marre ndonjehere space-at qe si paraardhesi i kemi bere rregullim do ti heqim se realisht mund te na mbetet 49 karaktere qe eshte me shum se realisht munden te jene krahasuar me DB
                        'Dhe kombinimi mund te jete "1 ܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀܀1" qe do thote se kishim serish qe te dy dyshen duplicate
                        If m_Good.IsCatalogDuplicated(s.Trim, m_Good.Good.ID) Then
                            strMatching = s.Trim
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ' In Show mode the user gets a Yes/No/Cancel dialog with a "don't ask again" box. Yes
        ' accepts the duplicate. No sends the user back to the field. Either answer with the box
        ' ticked saves the matching setting to the database.
        If blnMatching1 Then
            strMsg = Dictionary.GetResource("strErrCatalog")
            If m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Show Then
                Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(strMsg, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNoCancel, MIMessageBox.MIMessageBoxIcon.Warning,
                                                                            Dictionary.GetResource("strDontAskMeAgain"), False)
                If result = MIMessageBox.DialogResult.Yes Then
                    If MIMessageBox.CheckBoxChecked Then
                        ' Saving Enabled makes later calls skip all catalog checks.
                        m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Enabled
                        m_Good.Config.SaveChanges(m_Good.dbApp)
                    End If
                ElseIf result = MIMessageBox.DialogResult.No Then
                    If MIMessageBox.CheckBoxChecked Then
                        m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Disabled
                        m_Good.Config.SaveChanges(m_Good.dbApp)
                    End If
                    ' The first tab is shown and the field is selected so the user can correct the
                    ' duplicate.
                    tabNomenclatures.SelectedIndex = 0
                    tbCatalog1.SelectAll()
                    tbCatalog1.Focus()
                    Return False
                End If
            ElseIf m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Disabled Then
                ' In Disabled mode no dialog is shown, and a duplicate always blocks with a red
                ' status message.
                SetMDITempStatusWithColor(Dictionary.GetResource("strErrDuplicateCatalog"), Color.Red)
                tabNomenclatures.SelectedIndex = 0
                tbCatalog1.SelectAll()
                tbCatalog1.Focus()
                Return False
            End If
        End If


        If blnMatching2 Then
            ' The same resource is formatted with "1" here and "2" for catalog 3, while the
            ' catalog 1 message uses it unformatted.
            strMsg = String.Format(Dictionary.GetResource("strErrCatalog"), "1")
            If m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Show Then
                Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(strMsg, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNoCancel, MIMessageBox.MIMessageBoxIcon.Warning,
                                                                            Dictionary.GetResource("strDontAskMeAgain"), False)
                If result = MIMessageBox.DialogResult.Yes Then
                    If MIMessageBox.CheckBoxChecked Then
                        m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Enabled
                        m_Good.Config.SaveChanges(m_Good.dbApp)
                    End If
                ElseIf result = MIMessageBox.DialogResult.No Then
                    If MIMessageBox.CheckBoxChecked Then
                        m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Disabled
                        m_Good.Config.SaveChanges(m_Good.dbApp)
                    End If
                    tabNomenclatures.SelectedIndex = 0
                    tbCatalog2.SelectAll()
                    tbCatalog2.Focus()
                    Return False
                End If
            ElseIf m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Disabled Then
                SetMDITempStatusWithColor(Dictionary.GetResource("strErrDuplicateCatalog"), Color.Red)
                tabNomenclatures.SelectedIndex = 0
                tbCatalog2.SelectAll()
                tbCatalog2.Focus()
                Return False
            End If
        End If
        ' strMatching is non-empty only when a piece of catalog 3 matched.
        If Not CommonModule.IsNullOrWhiteSpace(strMatching) Then
            strMsg = String.Format(Dictionary.GetResource("strErrCatalog"), "2")
            If m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Show Then
                Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(strMsg, Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNoCancel, MIMessageBox.MIMessageBoxIcon.Warning,
                                                                            Dictionary.GetResource("strDontAskMeAgain"), False)
                If result = MIMessageBox.DialogResult.Yes Then
                    If MIMessageBox.CheckBoxChecked Then
                        m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Enabled
                        m_Good.Config.SaveChanges(m_Good.dbApp)
                    End If
                ElseIf result = MIMessageBox.DialogResult.No Then
                    If MIMessageBox.CheckBoxChecked Then
                        m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Disabled
                        m_Good.Config.SaveChanges(m_Good.dbApp)
                    End If
                    tabNomenclatures.SelectedIndex = 0
                    tbCatalog3.Focus()
                    ' Selects the matching code at its first occurrence in the box, using the
                    ' trimmed piece's length.
                    tbCatalog3.Select(tbCatalog3.Text.IndexOf(strMatching), strMatching.Length)
                    Return False
                End If
            ElseIf m_Good.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Disabled Then
                SetMDITempStatusWithColor(Dictionary.GetResource("strErrDuplicateCatalog"), Color.Red)
                tabNomenclatures.SelectedIndex = 0
                tbCatalog3.Focus()
                tbCatalog3.Select(tbCatalog3.Text.IndexOf(strMatching), strMatching.Length)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Runs the extra layout only when the process command line contains "mirkas", in any letter
    ''' case. isLoaded is set last, so tab events raised during load do not start the tooltip
    ''' delegate.
    ''' </summary>
    Private Sub GoodsEditForm_Load(sender As Object, e As System.EventArgs) _
        Handles MyBase.Load
        If Command.ToLowerInvariant.Contains("mirkas") Then
            Dim chbQuickPrint As New MICheckBox
            chbQuickPrint.AutoSize = True

            If Action = ActionType.Edit Then

                ' The Using block disposes the Barcodes helper after it writes an EAN barcode into
                ' tbBarcode1. The trailing spaces are trimmed afterwards.
                Using bar As New Barcodes(m_Good, tbCode.Text)
                    bar.GenerateEANBarcode(tbBarcode1, False)
                End Using

                tbBarcode1.Text = tbBarcode1.Text.TrimEnd
                ' In Edit mode catalog 1 is filled from the stored good's PriceOut through
                ' GetScaleQtty, the same value Ctrl+F produces in Croatia.
                tbCatalog1.Text = GetScaleQtty(m_Good.Good.PriceOut)

            End If

            ' The quick-print check box is placed 48 pixels below cmbState and only gets added to
            ' the basic tab further down.
            chbQuickPrint.Location = New System.Drawing.Point(cmbState.Location.X, cmbState.Location.Y + 48)
            chbQuickPrint.Name = "chbQuickPrint"
            chbQuickPrint.Size = New System.Drawing.Size(154, 17)
            chbQuickPrint.TabIndex = 12
            chbQuickPrint.Text = Dictionary.GetResource("strPrintBarcodes")
            chbQuickPrint.UseVisualStyleBackColor = True

            ' Each price 2 control is removed from the prices tab before being added to the basic
            ' tab, and then shifted 106 pixels down.
            tbpPrices.Controls.Remove(lblPriceOut2)
            tbpPrices.Controls.Remove(tbPriceOut2)
            tbpBasic.Controls.Add(lblPriceOut2)
            tbpBasic.Controls.Add(tbPriceOut2)

            lblPriceOut2.Location = New System.Drawing.Point(lblPriceOut2.Location.X, lblPriceOut2.Location.Y + 106)
            tbPriceOut2.Location = New System.Drawing.Point(tbPriceOut2.Location.X - 10, tbPriceOut2.Location.Y + 106)
            btnPrintBarcodes.Location = New System.Drawing.Point(btnPrintBarcodes.Location.X, btnPrintBarcodes.Location.Y + 18)
            ' The tab control and the form each grow by 10 pixels, and Save and Cancel move down
            ' by the same 10 pixels to stay below the tabs.
            With tabNomenclatures
                .Height = .Height + 10
                Me.Height = Me.Height + 10
                btnCancel.Location = New System.Drawing.Point(btnCancel.Location.X, btnCancel.Location.Y + 10)
                btnSave.Location = New System.Drawing.Point(btnSave.Location.X, btnSave.Location.Y + 10)
            End With

            ' Users below the high access level cannot edit the code, barcodes, catalogs 2 and 3,
            ' or the description. Price 2 gets tab index 4 for them.
            If m_Good.Config.GetActiveUserLevelAsUserLevel(m_Good.DatabaseApplication, Config.ActiveUserID) < TAccessLevel.alHighLevel Then
                tbCode.Enabled = False
                tbBarcode1.Enabled = False
                tbBarcode2.Enabled = False
                tbBarcode3.Enabled = False
                tbCatalog2.Enabled = False
                tbCatalog3.Enabled = False
                btnGenerateBarcode.Enabled = False
                btnGenerateCatalog.Enabled = False
                tbDescription.Enabled = False
                tbPriceOut2.TabIndex = 4
                ' Checking the box raises chbAutoGenerate_CheckedChanged, which in Edit mode
                ' replaces the code with the next free one.
                chbAutoGenerate.Checked = True
            End If

            tbpBasic.Controls.Add(chbQuickPrint)
            ' The saved state of the check box is restored from "EditItems2.dat" after the box has
            ' been added and named.
            Serialization.Restore("EditItems2.dat", chbQuickPrint)
        Else
            ' BeginInvoke runs the tooltip delegate asynchronously, so loading does not wait for
            ' it.
            SetCodeToolTipDelegate.BeginInvoke(Nothing, Nothing)
        End If

        InitAutoComplete()
        LocalizeControlsByLanguage()
        ' The labeled-item check box is shown only for countries in the label-weight group, and it
        ' is initialised from m_Good.
        If CommonModule.CountryGroup(m_Good.Config.Country, CommonModule.TCountryGroups.cgLabelWeightGoodsCountry) Then
            chbLabeledItem.Visible = True
            chbLabeledItem.Checked = m_Good.IsLabeledItem
        End If

        tbName.Focus()
        tbName.Select()
        isLoaded = True
    End Sub

    Private Sub tabNomenclatures_Selected(sender As Object, e As System.Windows.Forms.TabControlEventArgs) _
        Handles tabNomenclatures.Selected
        ' The tooltip is refreshed when the basic tab is selected, but only after load, in Edit
        ' mode, with groups shown and without "mirkas".
        If isLoaded AndAlso Action = ActionType.Edit AndAlso m_Good.ShowGroups AndAlso e.TabPage.Name = "tbpBasic" _
            AndAlso Not Command.ToLowerInvariant.Contains("mirkas") Then
            SetCodeToolTipDelegate.BeginInvoke(Nothing, Nothing)
        End If
    End Sub

    Private Sub tabNomenclatures_SelectedIndexChanged(sender As Object, e As System.EventArgs) _
        Handles tabNomenclatures.SelectedIndexChanged
        With CType(sender, MITabControl)
            ' Tabs are matched by their TabIndex, and each tab moves focus to its first input. The
            ' groups tab does nothing.
            Select Case .SelectedTab.TabIndex
                Case tbpGroups.TabIndex
                Case tbpBasic.TabIndex
                    tbName.Focus()
                    tbName.Select()
                Case tbpAdditional.TabIndex
                    cbMeasure1.Focus()
                    cbMeasure1.Select()
                Case tbpPrices.TabIndex
                    tbPriceOut2.Focus()
                    tbPriceOut2.Select()
            End Select
        End With
    End Sub

    Private Sub btnCopyPrice_Click(sender As Object, e As System.EventArgs) _
        Handles btnCopyPrice.Click

        ' Only price groups at zero or below are filled from price 2, and positive prices are
        ' kept. Empty or non-numeric text counts as zero.
        tbPriceOut1.Text = IIf(PriceValue(tbPriceOut1.Text) > 0, tbPriceOut1.Text, tbPriceOut2.Text)
        tbPriceOut3.Text = IIf(PriceValue(tbPriceOut3.Text) > 0, tbPriceOut3.Text, tbPriceOut2.Text)
        tbPriceOut4.Text = IIf(PriceValue(tbPriceOut4.Text) > 0, tbPriceOut4.Text, tbPriceOut2.Text)
        tbPriceOut5.Text = IIf(PriceValue(tbPriceOut5.Text) > 0, tbPriceOut5.Text, tbPriceOut2.Text)
        tbPriceOut6.Text = IIf(PriceValue(tbPriceOut6.Text) > 0, tbPriceOut6.Text, tbPriceOut2.Text)
        tbPriceOut7.Text = IIf(PriceValue(tbPriceOut7.Text) > 0, tbPriceOut7.Text, tbPriceOut2.Text)
        tbPriceOut8.Text = IIf(PriceValue(tbPriceOut8.Text) > 0, tbPriceOut8.Text, tbPriceOut2.Text)
        tbPriceOut9.Text = IIf(PriceValue(tbPriceOut9.Text) > 0, tbPriceOut9.Text, tbPriceOut2.Text)
        tbPriceOut10.Text = IIf(PriceValue(tbPriceOut10.Text) > 0, tbPriceOut10.Text, tbPriceOut2.Text)
        tbPriceOut2.Focus()
        tbPriceOut2.Select()
    End Sub

    ''' <summary>
    ''' Parses with Double.TryParse under the current culture and returns 0 when parsing fails. That
    ''' is why the copy button treats empty or invalid prices as unset.
    ''' </summary>
    Private Function PriceValue(text As String) As Double
        Dim value As Double
        If Double.TryParse(text, value) Then
            Return value
        End If
        Return 0
    End Function

    Private Sub chbAutoGenerate_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chbAutoGenerate.CheckedChanged
        If Action = ActionType.Edit Then
            If chbAutoGenerate.Checked Then

                ' The next code is the highest stored code plus one, for example 1045 becomes
                ' 1046. It is assigned to the text box through an implicit conversion to string.
                Dim MaxCode As Long = m_Good.GetMaxCode + 1
                tbCode.Text = MaxCode

                tbName.SelectAll()
                tbName.Focus()
            End If
        End If
    End Sub

    Private Sub btnPrintBarcodes_Click(sender As Object, e As System.EventArgs) _
        Handles btnPrintBarcodes.Click
        Try
            Dim strExePath As String = CommonModule.GetBarcodePrinterProInstallPath()

            If File.Exists(strExePath) Then
                Try
                    ' The database type, path, name, server, user and password are each written
                    ' through Crypto.EncryptText to the machine registry for the external barcode
                    ' program. Any failure here is swallowed, so the program is still launched.
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "WHPdatabasetype", Crypto.EncryptText(CInt(m_Good.DatabaseApplication.DatabaseType).ToString))
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "WHPdatabasepath", Crypto.EncryptText(m_Good.Config.DatabasePath))
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "WHPdatabasename", Crypto.EncryptText(m_Good.Config.DatabaseName))
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "WHPservername", Crypto.EncryptText(m_Good.Config.ServerName))
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "WHPusername", Crypto.EncryptText(m_Good.Config.UserName))
                    My.Computer.Registry.SetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "WHPuserpassword", Crypto.EncryptText(m_Good.Config.UserPassword))
                Catch
                End Try
                ' The executable path is quoted so paths with spaces work, and the good's ID is
                ' passed as its only argument.
                Shell("""" & strExePath & """" & " " & m_Good.Good.ID.ToString, AppWinStyle.NormalFocus)
            End If
        Catch ex As Exception
            ' Errors such as a failed lookup of the install path or a failed Shell call are shown
            ' as a red status message instead of being thrown.
            SetMDITempStatusWithColor(ex.Message, Color.Red)
        End Try
    End Sub

    Private Sub tbName_TextChanged(sender As Object, e As System.EventArgs) _
        Handles tbName.TextChanged
        ' tbPrintName follows tbName only while typingFlag is set. Once the print name is edited
        ' to differ, tbPrintName_TextChanged clears the flag and mirroring stops.
        If typingFlag Then
            tbPrintName.Text = tbName.Text
        End If
    End Sub


    Private Sub On_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) _
        Handles tbName.PreviewKeyDown, tbCode.PreviewKeyDown
        Dim invoker = CType(sender, MITextBox)
        ' Only the Return key in the name or code box triggers the scan lookup, and the box text
        ' is trimmed first.
        If invoker IsNot Nothing AndAlso e.KeyCode = Keys.Return Then
            Dim strScan As String = CType(invoker, TextBox).Text.Trim
            'Patjeter per artikujt provo me kerku unikat per te nje baze
            If PMSS.CheckBarcode(strScan) Then
                If Config.AllowPMSSItemsSynchronization Then
                    ' Dim arr(3) creates four elements, indices 0 to 3, that form the request
                    ' payload.
                    Dim arr(3) As String
                    Dim asm As System.Reflection.AssemblyName = System.Reflection.Assembly.GetEntryAssembly.GetName
                    ' The version is built as Major.MM.BBB. For example, version 2.3.45 becomes
                    ' "2.03.045".
                    Dim strVersion As String = asm.Version.Major.ToString & "." & asm.Version.Minor.ToString("00") & "." & asm.Version.Build.ToString("000")

                    arr(0) = "1"
                    arr(1) = strVersion
                    arr(2) = strScan
                    arr(3) = PMSS.GetLanguage(Config).ToUpper

                    ' The request type must be set before SendAsync, so the encrypted array goes
                    ' to the item-reading endpoint.
                    client.RequestType = ClubTelbebexClient.TEndPoints.ReadItemEP
                    client.SendAsync(ClubTelbebexEncrypt.Encrypt(arr))
                Else
                    ' When synchronization is not allowed, the scanned text is cleared from the
                    ' box it was typed into.
                    CType(invoker, TextBox).Text = String.Empty
                End If
                ' In both cases the scan is moved into barcode 1 and auto-generation is checked.
                ' In Edit mode that replaces the code.
                tbBarcode1.Text = strScan
                chbAutoGenerate.Checked = True
                ' Marking Return as an input key keeps it in the text box rather than letting the
                ' form treat it as a dialog key.
                e.IsInputKey = True
            End If
        End If

    End Sub

    Private Sub tbPrintName_TextChanged(sender As Object, e As System.EventArgs) _
        Handles tbPrintName.TextChanged
        ' When tbName's handler copies identical text here, the flag stays set. Only a differing
        ' edit clears it.
        If tbPrintName.Text <> tbName.Text Then
            typingFlag = False
        End If
    End Sub

    Private Sub tbCode_Enter(sender As Object, e As System.EventArgs) _
        Handles tbBarcode3.Enter, tbBarcode2.Enter, tbBarcode1.Enter, tbName.Enter, tbCode.Enter
        ' A control is pushed on enter unless the control on top has the same hash code, so
        ' re-entering the same box does not stack duplicates.
        If CommonModule.ControlOnFocus.Count > 0 Then
            If CommonModule.ControlOnFocus.Peek.GetHashCode <> sender.GetHashCode Then
                CommonModule.ControlOnFocus.Push(sender)
            End If
        Else
            CommonModule.ControlOnFocus.Push(sender)
        End If
    End Sub

    Private Sub tbCode_Leave(sender As Object, e As System.EventArgs) _
        Handles tbBarcode3.Leave, tbBarcode2.Leave, tbBarcode1.Leave, tbName.Leave, tbCode.Leave
        If CommonModule.ControlOnFocus.Count > 0 Then
            ' Each leave pops the top entry, and the Count guard keeps an empty stack from
            ' throwing.
            CommonModule.ControlOnFocus.Pop()
        End If
    End Sub

    Private Sub tbCatalog_PreviewKeyDown(sender As Object, e As System.Windows.Forms.PreviewKeyDownEventArgs) _
        Handles tbCatalog3.PreviewKeyDown, tbCatalog2.PreviewKeyDown, tbCatalog1.PreviewKeyDown
        ' Ctrl+F in any catalog box fills it from the stored good's PriceOut through GetScaleQtty,
        ' but only when the configured country is Croatia.
        If e.Control AndAlso e.KeyCode = Keys.F AndAlso m_Good.Config.Country = Common.CommonModule.TCountry.cCroatia Then
            CType(sender, MITextBox).Text = GetScaleQtty(m_Good.Good.PriceOut)
        End If
    End Sub

End Class
End Namespace
