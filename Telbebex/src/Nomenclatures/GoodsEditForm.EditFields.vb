' Backs the goods edit form: it loads a good's values into the controls, sets defaults and help
' keywords, saves and restores layout and remembered defaults, and validates the good before it is
' saved. FillEditFields and InitFormControls write the controls. SerializationSave and
' SerializationRestore pass the group tree's expanded-node list and the first measure through
' Serialization files. ValidateData reads m_Good.Good rather than the text boxes. It can change
' the code or first barcode and then call itself again, so every check reruns on the new values.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.AccessDatabase
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Resources.Dictionary
Imports System.IO
Imports System.Text.RegularExpressions
Imports Telbebex.Common.Serialization
Imports Telbebex.Controls.MIMessageBox

Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits NomenclaturesEditForm
#Region "Fields"

    ''' <summary>
    ''' Set to False while FillEditFields writes the controls. Afterwards it is True only when the
    ''' print name came back empty.
    ''' </summary>
    Private typingFlag As Boolean = True

    ''' <summary>
    ''' Keeps a single MethodInvoker bound to SetCodeToolTip, so the same delegate instance can be
    ''' passed wherever a callback is needed.
    ''' </summary>
    Private SetCodeToolTipDelegate As MethodInvoker = AddressOf SetCodeToolTip

#End Region

#Region "Methods"

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Cleans up any resources being used
    ''' </summary>
    ''' <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
    ''' <remarks></remarks>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Managed cleanup runs only when disposing is true. The base class is disposed in either
        ' case.
        If disposing Then
            If (Not (Me.components Is Nothing)) Then
                Me.components.Dispose()
            End If
            ' The completion handler is detached before the client is disposed, so the client
            ' cannot call back into this form afterwards.
            If Not client Is Nothing Then
                RemoveHandler client.ClubRequestCompleted, AddressOf OnGetSingleItemCompleted
                client.Dispose()
            End If
            ' Detaches the LostFocus handler shared by the ten price boxes and the two quantity
            ' boxes.
            RemoveHandler tbPriceOut1.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut2.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut3.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut4.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut5.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut6.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut7.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut8.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut9.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbPriceOut10.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbNominalQtty.LostFocus, AddressOf TextBox_LostFocus
            RemoveHandler tbMinQtty.LostFocus, AddressOf TextBox_LostFocus
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Fill edit fields
    '''</summary>
    '''<remarks></remarks>
    Protected Overrides Sub FillEditFields()
        ' Old tooltips are cleared and localized texts reapplied before any values are written.
        TelbebexToolTip.RemoveAll()
        Dictionary.ApplyResources(Me)

        Dim PriceFormat As String = m_Good.Config.StringFormatPrice
        Dim QtyFormat As String = m_Good.Config.StringFormatQuantity

        chbAutoGenerate.Visible = False

        ' Cleared for the whole fill so that setting Text below is not treated as user typing.
        typingFlag = False
        tbCode.Text = m_Good.Good.Code
        tbName.Text = m_Good.Good.Name
        tbPrintName.Text = m_Good.Good.DisplayName
        tbBarcode1.Text = m_Good.Good.BarCode1.TrimStart()
        tbBarcode2.Text = m_Good.Good.BarCode2.TrimStart()
        tbBarcode3.Text = m_Good.Good.BarCode3.TrimStart()
        tbCatalog1.Text = m_Good.Good.Catalog1.TrimStart()
        tbCatalog2.Text = m_Good.Good.Catalog2.TrimStart()
        tbCatalog3.Text = m_Good.Good.Catalog3
        cbMeasure1.Text = m_Good.Good.Measure1.TrimStart()
        cbMeasure2.Text = m_Good.Good.Measure2.TrimStart()
        tbDescription.Text = m_Good.Good.Description.TrimStart()
        tbRatio.Text = m_Good.Good.Ratio.ToString().TrimStart()
        tbMinQtty.Text = m_Good.Good.MinQtty.ToString(QtyFormat).TrimStart()
        tbNominalQtty.Text = m_Good.Good.NominalQtty.ToString(QtyFormat).TrimStart()

        ' Maps the two flags to a state index: neither gives 0, only IsVeryUsed gives 1, only
        ' Discontinued gives 2, and both also fall back to 0.
        If Not m_Good.Good.IsVeryUsed AndAlso Not m_Good.Good.Discontinued Then
            cmbState.SelectedIndex = 0
        ElseIf m_Good.Good.IsVeryUsed AndAlso Not m_Good.Good.Discontinued Then
            cmbState.SelectedIndex = 1
        ElseIf Not m_Good.Good.IsVeryUsed AndAlso m_Good.Good.Discontinued Then
            cmbState.SelectedIndex = 2
        Else
            cmbState.SelectedIndex = 0
        End If

        ' The index is reset to 0 first. The resource key is built from the type number, so Type 1
        ' looks up "strType1". If the lookup throws, the error is swallowed and index 0 stays. If
        ' FindString finds nothing it returns -1, which clears the selection.
        Try
            cbType.SelectedIndex = 0
            cbType.SelectedIndex = cbType.FindString(GetResource(String.Format("strType{0}", m_Good.Good.Type.ToString())))
        Catch
        End Try

        'Init VATGroupID
        For i As Integer = 0 To cbVATGroup.Items.Count - 1
            ' Selects the item whose Value equals VATGroupID. If several match, the last one wins.
            ' If none match, the previous selection is left as it was.
            If CType(cbVATGroup.Items.Item(i), ComboItem).Value = m_Good.Good.VATGroupID Then
                cbVATGroup.SelectedIndex = i
            End If
        Next

        tbPriceOut1.Text = m_Good.Good.PriceOut1.ToString(PriceFormat)
        tbPriceOut2.Text = m_Good.Good.PriceOut2.ToString(PriceFormat)
        tbPriceOut3.Text = m_Good.Good.PriceOut3.ToString(PriceFormat)
        tbPriceOut4.Text = m_Good.Good.PriceOut4.ToString(PriceFormat)
        tbPriceOut5.Text = m_Good.Good.PriceOut5.ToString(PriceFormat)
        tbPriceOut6.Text = m_Good.Good.PriceOut6.ToString(PriceFormat)
        tbPriceOut7.Text = m_Good.Good.PriceOut7.ToString(PriceFormat)
        tbPriceOut8.Text = m_Good.Good.PriceOut8.ToString(PriceFormat)
        tbPriceOut9.Text = m_Good.Good.PriceOut9.ToString(PriceFormat)
        tbPriceOut10.Text = m_Good.Good.PriceOut10.ToString(PriceFormat)
        ' Re-enabled only when there is no print name yet.
        typingFlag = (tbPrintName.Text = String.Empty)
    End Sub

    ''' <summary>
    ''' Init all form controls with default values
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitFormControls()
        ' Holds the result of Format applied to "0" with the configured price style. It is used as
        ' the initial text of the price boxes, not as a format string.
        Dim PriceFormat As String = Format("0", m_Good.Config.StringFormatPrice)

        ' Defaults apply only when adding: both measures get the localized unit text, the ratio
        ' becomes 1, and every MITextBox on the prices tab gets the formatted zero.
        If Action = ActionType.Add Then
            Me.Text = GetResource("strHelpNewGood")
            cbMeasure1.Text = GetResource("strMeasureNumber")
            cbMeasure2.Text = GetResource("strMeasureNumber")
            tbRatio.Text = "1"
            For Each MITextBox As Control In tbpPrices.Controls
                If TypeOf MITextBox Is Telbebex.Controls.MITextBox Then
                    MITextBox.Text = PriceFormat
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Init TranslationTool context help with default values
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub InitHelp()
        ' The basic tab, the additional tab and the form itself all get the new-good keyword when
        ' adding and the edit-good keyword otherwise.
        If Action = ActionType.Add Then
            SetHelpKeyword(tbpBasic, GetResource("strHelpNewGood"))
            SetHelpKeyword(Me, GetResource("strHelpNewGood"))
        Else
            SetHelpKeyword(tbpBasic, GetResource("strHelpEditGood"))
            SetHelpKeyword(Me, GetResource("strHelpEditGood"))
        End If
        If Action = ActionType.Add Then
            SetHelpKeyword(tbpAdditional, GetResource("strHelpNewGood"))
            SetHelpKeyword(Me, GetResource("strHelpNewGood"))
        Else
            SetHelpKeyword(tbpAdditional, GetResource("strHelpEditGood"))
            SetHelpKeyword(Me, GetResource("strHelpEditGood"))
        End If
        ' The groups tab gets its keyword only while it is actually part of the tab control.
        If tabNomenclatures.Contains(GetGroupsTabPage()) Then
            SetHelpKeyword(tbpGroups, GetResource("strHelpEditGoodsGroups"))
        End If
    End Sub
    ''' <summary>
    ''' Save form size and tree nodes position
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SerializationSave()
        ' Appends the selected node's Tag to the list, or "-1" when no node is selected. The list
        ' is then stored in the tree's Tag so it is saved together with the tree.
        If Not IsNothing(trvGroups.SelectedNode) Then
            ExpNodesCode.Add(trvGroups.SelectedNode.Tag)
        Else
            ExpNodesCode.Add("-1")
        End If
        trvGroups.Tag = ExpNodesCode
        ' A throwaway Button carries the trimmed first measure in its Tag. SerializationRestore
        ' reads it back through a Button of its own.
        Serialization.Save("GoodEdit.dat", Me, trvGroups, chbAutoGenerate, New Button() With {.Tag = cbMeasure1.Text.TrimEnd()})
        Dim chbQuickPrint As Control = tbpBasic.Controls.Item("chbQuickPrint")
        ' Applies when the quick-print checkbox exists and the command line contains "mirkas".
        If Not chbQuickPrint Is Nothing AndAlso Command.ToLowerInvariant().Contains("mirkas") Then
            If Action = ActionType.Edit Then
                ' When editing, the three combos are reloaded from the file before saving, so the
                ' file keeps its earlier defaults for state, type and VAT group and does not take
                ' them from the edited good. Only the quick-print flag picks up a new value.
                Serialization.Restore("EditItems2.dat", cmbState, cbType, cbVATGroup)
            End If
            Serialization.Save("EditItems2.dat", cmbState, cbType, cbVATGroup, CType(chbQuickPrint, MICheckBox))
        ElseIf Action = ActionType.Add Then
            ' Outside that mode, the combo defaults are remembered only after adding a good.
            Serialization.Save("EditItems2.dat", cmbState, cbType, cbVATGroup)
        End If
    End Sub

    ''' <summary>
    ''' Load form size and tree nodes position
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub SerializationRestore()
        Dim NodesCode As New ArrayList
        Dim tbProduguctCode As String
        Dim getCode As New Button()
        Dim currGood As TGood = m_Good.Good

        ' Restores the form, the tree (whose Tag receives the saved node list), the checkbox and
        ' the measure carrier.
        Serialization.Restore("GoodEdit.dat", Me, trvGroups, chbAutoGenerate, getCode)
        If Not getCode.Tag Is Nothing Then
            ' A remembered measure missing from the list is added first, so setting Text selects a
            ' real item.
            If Not cbMeasure1.Items.Contains(CType(getCode.Tag, String)) Then
                cbMeasure1.Items.Add(CType(getCode.Tag, String))
            End If
            cbMeasure1.Text = CType(getCode.Tag, String)
        End If

        ' Remembered state, type and VAT defaults are applied only to new goods.
        If Action = ActionType.Add Then
            Serialization.Restore("EditItems2.dat", cmbState, cbType, cbVATGroup)
        End If
        ' The node list is taken out of the tree's Tag before the tree is reloaded, then used to
        ' expand the same nodes again.
        NodesCode = trvGroups.Tag
        m_Groups.LoadTreeView(trvGroups, True)
        m_Groups.Expand(NodesCode, trvGroups)

        ' A GroupID of 0 is turned into -1 on a copy of the good, and the copy is written back.
        ' The group code is then looked up from that ID to select the matching node.
        If m_Good.Good.GroupID = 0 Then
            currGood.GroupID = -1
        End If
        m_Good.Good = currGood

        tbProduguctCode = m_Groups.GetGroupCode(m_Good.Good.GroupID)
        trvGroups.SelectedNode = m_Groups.Find(tbProduguctCode, trvGroups)

        ' The shared list is emptied. It is then replaced by the restored list only when one
        ' exists, otherwise it stays empty.
        ExpNodesCode.Clear()
        If Not IsNothing(NodesCode) Then
            ExpNodesCode = NodesCode
        End If
        tabNomenclatures.SelectedIndex = 0

        Try
            ' Only in edit mode. The print-barcodes button is shown when the registry install path
            ' is non-empty, the wizard executable exists there and the command line lacks
            ' "mirkas". It is hidden when the file is missing. An empty path leaves visibility
            ' unchanged, and any exception is ignored.
            If Action = ActionType.Edit Then
                Dim s As String = My.Computer.Registry.GetValue("HKEY_LOCAL_MACHINE\SOFTWARE\Telbebex\Barcode Printer Pro", "Install Path", String.Empty)
                If s <> String.Empty Then
                    If File.Exists(Path.Combine(s, "MiBarcodePrinterProWizard.exe")) Then
                        If Command.ToLowerInvariant().Contains("mirkas") Then
                            btnPrintBarcodes.Visible = False
                        Else
                            btnPrintBarcodes.Visible = True
                        End If
                    Else
                        btnPrintBarcodes.Visible = False
                    End If
                End If
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Validates data, entered by user
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Protected Overrides Function ValidateData() As Boolean
        Dim criteria As String

        ' When editing, the good's own record is excluded from the duplicate lookups. For ID 7
        ' this appends " AND ID <> 7".
        If Me.Action = ActionType.Edit Then
            criteria = " AND ID <> " & m_Good.NomenclatureID
        Else
            criteria = String.Empty
        End If

        ' A good of type 1 with a zero second price raises a warning. Answering No opens tab 2 and
        ' focuses that price.
        If (m_Good.Good.Type = 1) AndAlso (m_Good.Good.PriceOut2 = 0.0R) Then
            If MIMessageBox.Show(GetResource("strErrExciseGood"), GetResource("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Warning) = Windows.Forms.DialogResult.No Then
                Me.tabNomenclatures.SelectedIndex = 2
                tbPriceOut2.SelectAll()
                Me.tbPriceOut2.Focus()
                Return False
            End If
        End If

        'Validate good code
        If Not m_Good.Good.Code.Trim = "" Then
            ' Duplicate codes are checked only when the code is not blank. With the check On, Yes
            ' accepts the duplicate and, if "don't ask again" is ticked, switches the check Off.
            ' No rejects the save and, if ticked, switches to Save mode. Save mode rejects
            ' duplicates silently with a red status message. Off accepts them.
            If m_Good.DatabaseReplication.ExecuteScalar( _
                "SELECT Code FROM " & m_Good.TableName & _
                " WHERE Code = ? AND deleted = 0" & criteria, m_Good.Good.Code) <> "" Then
                If m_Good.Config.GoodDuplicateCode = Setup.Configuration.CheckMatching.CheckMatchingOn Then
                    Select Case MIMessageBox.Show(GetResource("strErrCodeItem"), GetResource("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Information, GetResource("strDontAskMeAgain"), False)
                        Case Windows.Forms.DialogResult.Yes
                            If MIMessageBox.CheckBoxChecked Then
                                m_Good.Config.GoodDuplicateCode = Setup.Configuration.CheckMatching.CheckMatchingOff
                                m_Good.Config.SaveChanges(m_Good.dbApp)
                            End If
                        Case Windows.Forms.DialogResult.No
                            If MIMessageBox.CheckBoxChecked Then
                                m_Good.Config.GoodDuplicateCode = Setup.Configuration.CheckMatching.CheckMatchingSave
                                m_Good.Config.SaveChanges(m_Good.dbApp)
                            End If
                            Me.tabNomenclatures.SelectedIndex = 0
                            Me.tbCode.SelectAll()
                            Me.tbCode.Focus()
                            Return False
                    End Select
                ElseIf m_Good.Config.GoodDuplicateCode = Setup.Configuration.CheckMatching.CheckMatchingSave Then
                    SetMDITempStatusWithColor(GetResource("strErrDuplicateCodeItem"), Drawing.Color.Red)
                    Me.tabNomenclatures.SelectedIndex = 0
                    Me.tbCode.SelectAll()
                    Me.tbCode.Focus()
                    Return False
                End If
            End If
        End If

        ' Unless special symbols are allowed, code and name are each tested against the same
        ' character set, and both failures use the same message.
        If Not Config.AllowSpecialSymbols Then
            'Validate code and name for special symbols
            Dim rgxSpecialSymbols As New Regex("[!$%^&*~{}\[\]:;'<>?]")

            'Validate code for spec. symbols
            If rgxSpecialSymbols.IsMatch(m_Good.Good.Code) Then
                MIMessageBox.Show(GetResource("strSpecialSymbolInCodeError"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                Me.tabNomenclatures.SelectedIndex = 0
                Me.tbCode.SelectAll()
                Me.tbCode.Focus()
                Return False
            End If

            'Validate name for spec. symbols
            If rgxSpecialSymbols.IsMatch(m_Good.Good.Name) Then
                MIMessageBox.Show(GetResource("strSpecialSymbolInCodeError"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                Me.tabNomenclatures.SelectedIndex = 0
                Me.tbName.SelectAll()
                Me.tbName.Focus()
                Return False
            End If
        End If

        'Validate name
        If m_Good.DatabaseReplication.ExecuteScalar( _
                "SELECT Name FROM " & m_Good.TableName & _
                " WHERE Name = ? AND deleted = 0" & criteria, m_Good.Good.Name) <> String.Empty Then

            If m_Good.Config.GoodDuplicateName = Setup.Configuration.CheckMatching.CheckMatchingOn Then
                Select Case MIMessageBox.Show(GetResource("strErrNameItem"), GetResource("strWarning"), MIMessageBoxButtons.YesNo, MIMessageBoxIcon.Information, GetResource("strDontAskMeAgain"), False)
                    Case Windows.Forms.DialogResult.Yes
                        If MIMessageBox.CheckBoxChecked Then
                            m_Good.Config.GoodDuplicateName = Setup.Configuration.CheckMatching.CheckMatchingOff
                            m_Good.Config.SaveChanges(m_Good.dbApp)
                        End If
                    Case Windows.Forms.DialogResult.No
                        If MIMessageBox.CheckBoxChecked Then
                            m_Good.Config.GoodDuplicateName = Setup.Configuration.CheckMatching.CheckMatchingSave
                            m_Good.Config.SaveChanges(m_Good.dbApp)
                        End If
                        Me.tabNomenclatures.SelectedIndex = 0
                        Me.tbName.SelectAll()
                        Me.tbName.Focus()
                        Return False
                End Select

            ElseIf m_Good.Config.GoodDuplicateName = Setup.Configuration.CheckMatching.CheckMatchingSave Then
                SetMDITempStatusWithColor(GetResource("strErrDuplicateNameItem"), Drawing.Color.Red)
                Me.tabNomenclatures.SelectedIndex = 0
                Me.tbName.SelectAll()
                Me.tbName.Focus()
                Return False
            End If
        End If


        ' Applies only to adds when the command line contains "mirkas".
        If Me.Action = ActionType.Add AndAlso Microsoft.VisualBasic.Command.ToLowerInvariant.Contains("mirkas") Then
            Dim g As TGood = Me.m_Good.Good
            ' A duplicated first barcode is cleared and replaced by a generated EAN. The new value
            ' is stored on a copy of the good, which is written back, and then everything is
            ' validated again.
            If m_Good.IsBarcodeDuplicated(Me.tbBarcode1.Text.TrimEnd(), Goods.TBarcodes.Barcode1, False) Then
                Me.tbBarcode1.Text = String.Empty
                Using b As New Barcodes(m_Good, Me.tbCode.Text)
                    b.GenerateEANBarcode(Me.tbBarcode1, False)
                End Using
                g.BarCode1 = Me.tbBarcode1.Text.Trim()
                Me.m_Good.Good = g

                Return ValidateData()
            End If
            Dim value As Long
            ' A code that is not a number parses to 0. Any code below the current maximum plus one
            ' is replaced. For example, with code "15" and a maximum of 20 the code becomes "21".
            ' On the second pass 21 is not below 21, so validation goes on.
            Long.TryParse(Me.m_Good.Good.Code, value)
            Dim newCode As Long = m_Good.GetMaxCode + 1
            If value < newCode Then
                g.Code = newCode.ToString
                Me.m_Good.Good = g
                Me.tbCode.Text = g.Code

                Return ValidateData()
            End If
        End If
        'Check all barcodes. If duplicate - show message
        If Not (m_Good.ValidateBarcodes(tbBarcode1, Nothing, tbBarcode2, Nothing, tbBarcode3, tabNomenclatures)) OrElse
           Not ValidateCatalogs() Then

            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns the localized "strAddErrorItem" text.
    ''' </summary>
    Protected Overrides Function AddErrorMessage() As String
        Return GetResource("strAddErrorItem")
    End Function

#End Region

End Class
End Namespace
