' Copies the goods edit form's control values into the good being edited, fills the measure, type,
' VAT and state combos those values come from, and runs follow-up actions once the good is saved.
' ValidateFields reads cbType, cbVATGroup and cmbState by position, so the fill methods must have
' populated those combos first, and the state indices it maps must match the order FillStateCombo
' adds its items. The fill methods pass database connection, space and corruption exceptions on to
' their caller. They report any other error through ErrorReport and select the first item.
' m_Good.Good is the shared record: ValidateFields writes it, and AfterSave reads its type and ID.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls

Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits NomenclaturesEditForm

    ''' <summary>
    ''' Validates the control values
    ''' </summary>
    Protected Overrides Function ValidateFields() As Boolean
        Busy(True)
        ' The name is the only field that blocks saving. When it is empty, the form switches to
        ' the first tab and focuses the name box before returning False, so the user lands on the
        ' missing value.
        If tbName.Text = String.Empty Then
            MIMessageBox.Show(Resources.Dictionary.GetResource("strEnterNameItem"),
                            Resources.Dictionary.GetResource("strWarning"),
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            tabNomenclatures.SelectedIndex = 0
            tbName.Focus()
            Return False
        End If

        Dim gd = m_Good.Good
        ' A blank print name takes the name. It is written back into the text box so the user sees
        ' the value that gets stored.
        If tbPrintName.Text.Trim = String.Empty Then
            tbPrintName.Text = tbName.Text
        End If
        gd.Code = tbCode.Text.Trim
        gd.Name = tbName.Text.Trim
        gd.DisplayName = tbPrintName.Text.Trim
        gd.BarCode1 = tbBarcode1.Text.Trim
        gd.BarCode2 = tbBarcode2.Text.Trim
        gd.BarCode3 = tbBarcode3.Text.Trim
        gd.Catalog1 = tbCatalog1.Text.Trim
        gd.Catalog2 = tbCatalog2.Text.Trim
        gd.Catalog3 = tbCatalog3.Text
        gd.Measure1 = cbMeasure1.Text.TrimEnd()
        gd.Measure2 = cbMeasure2.Text.TrimEnd()
        ' Only a new good has its purchase price reset to 0. An edited good keeps the PriceIn it
        ' already had.
        If Action = ActionType.Add Then
            gd.PriceIn = 0
        End If
        ' Each of the ten sale price boxes that is blank is set to "0" before its text is copied
        ' into the good, so no price is taken from an empty box and the form shows what was
        ' stored.
        If tbPriceOut1.Text.Trim = String.Empty Then
            tbPriceOut1.Text = "0"
        End If
        If tbPriceOut2.Text.Trim = String.Empty Then
            tbPriceOut2.Text = "0"
        End If
        If tbPriceOut3.Text.Trim = String.Empty Then
            tbPriceOut3.Text = "0"
        End If
        If tbPriceOut4.Text.Trim = String.Empty Then
            tbPriceOut4.Text = "0"
        End If
        If tbPriceOut5.Text.Trim = String.Empty Then
            tbPriceOut5.Text = "0"
        End If
        If tbPriceOut6.Text.Trim = String.Empty Then
            tbPriceOut6.Text = "0"
        End If
        If tbPriceOut7.Text.Trim = String.Empty Then
            tbPriceOut7.Text = "0"
        End If
        If tbPriceOut8.Text.Trim = String.Empty Then
            tbPriceOut8.Text = "0"
        End If
        If tbPriceOut9.Text.Trim = String.Empty Then
            tbPriceOut9.Text = "0"
        End If
        If tbPriceOut10.Text.Trim = String.Empty Then
            tbPriceOut10.Text = "0"
        End If
        gd.PriceOut1 = tbPriceOut1.Text
        gd.PriceOut2 = tbPriceOut2.Text
        gd.PriceOut3 = tbPriceOut3.Text
        gd.PriceOut4 = tbPriceOut4.Text
        gd.PriceOut5 = tbPriceOut5.Text
        gd.PriceOut6 = tbPriceOut6.Text
        gd.PriceOut7 = tbPriceOut7.Text
        gd.PriceOut8 = tbPriceOut8.Text
        gd.PriceOut9 = tbPriceOut9.Text
        gd.PriceOut10 = tbPriceOut10.Text
        gd.Description = tbDescription.Text

        If tbRatio.Text = String.Empty Then
            tbRatio.Text = "1"
        End If

        Try
            gd.Ratio = Convert.ToDouble(tbRatio.Text)

            If tbMinQtty.Text = String.Empty Then
                tbMinQtty.Text = "0"
            End If
            gd.MinQtty = tbMinQtty.Text
            If tbNominalQtty.Text = String.Empty Then
                tbNominalQtty.Text = "0"
            End If
            gd.NominalQtty = tbNominalQtty.Text
            ' Keeps minimum and nominal quantities consistent. If min is 5 and nominal is 0,
            ' nominal becomes 5. If nominal is 10 and min is 0, min becomes 10. If min is 8 and
            ' nominal is 3, they are swapped to min 3 and nominal 8. In each case the text boxes
            ' are updated to match the good.
            If (gd.MinQtty <> 0 AndAlso gd.NominalQtty = 0) Then
                gd.NominalQtty = gd.MinQtty
                tbNominalQtty.Text = tbMinQtty.Text
            ElseIf (gd.NominalQtty <> 0 AndAlso gd.MinQtty = 0) Then
                gd.MinQtty = gd.NominalQtty
                tbMinQtty.Text = tbNominalQtty.Text
            ElseIf (gd.NominalQtty < gd.MinQtty) Then
                Dim temp As Double
                temp = gd.NominalQtty
                gd.NominalQtty = gd.MinQtty
                gd.MinQtty = temp
                tbNominalQtty.Text = gd.NominalQtty.ToString
                tbMinQtty.Text = gd.MinQtty.ToString
            End If

            ' Standard is set before the combo is read, so it is the result whenever the selected
            ' item's type is not a GoodType value.
            gd.Type = GoodType.Standard
            Dim typeItem = CType(cbType.Items(cbType.SelectedIndex), ComboItem)
            ' Only values defined in GoodType are accepted; anything else keeps Standard. With
            ' no selection, the index is -1 and the lookup throws into the general Catch below.
            If [Enum].IsDefined(GetType(GoodType), CType(typeItem.Type, Integer)) Then
                gd.Type = CType(CInt(typeItem.Type), GoodType)
            End If

            ' The VAT group ID comes from the selected ComboItem's Value, which FillVATCombo
            ' filled with the vatgroups ID. GetVATValue then looks up the rate for that ID. With
            ' no selection, SelectedItem is Nothing and the access throws into the general Catch.
            gd.VATGroupID = CType(cbVATGroup.SelectedItem, ComboItem).Value
            gd.VATValue = GetVATValue(gd.VATGroupID)

            ' The indices follow the order in FillStateCombo: 0 available, 1 frequently used, 2
            ' discontinued. Any other index, such as -1, leaves both flags as they already were.
            Select Case cmbState.SelectedIndex
                Case 0 'available
                    gd.IsVeryUsed = False
                    gd.Discontinued = False
                Case 1 'Very used
                    gd.IsVeryUsed = True
                    gd.Discontinued = False
                Case 2 ' not available
                    gd.IsVeryUsed = False
                    gd.Discontinued = True
            End Select

            ' When the groups tab is on the form, the group comes from the tag of the selected
            ' tree node. Otherwise a new good gets no group and is not a recipe, while an edited
            ' good keeps its group.
            If (tabNomenclatures.Contains(GetGroupsTabPage())) Then
                gd.GroupID = m_Groups.GetGroupID(trvGroups.SelectedNode.Tag.ToString)
            Else
                If Action = ActionType.Add Then
                    gd.GroupID = -1 'no group
                    gd.IsRecipe = False
                End If
            End If
            ' A group ID of 0 is normalised to -1, so from here on "no group" is stored as -1.
            If gd.GroupID = 0 Then
                gd.GroupID = -1
            End If

            ' A package recipe needs a linked good in tbLinkedGood.Tag; without one the type falls
            ' back to Standard and AfterSave creates no recipe.
            If gd.Type = GoodType.PackageRecipe Then
                If String.IsNullOrEmpty(tbLinkedGood.Tag) Then
                    gd.Type = GoodType.Standard
                Else
                    gd.IsRecipe = True
                End If
            End If
        Catch ex As DatabaseConnectionException
            ' Each database-specific Catch shows a localized message, reports the error, zeroes
            ' the quantities and PriceIn on gd, and returns False. The general Catch does the same
            ' without the message box.
            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"),
                            Resources.Dictionary.GetResource("strWarning"),
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "GoodsEditForm.ValidateFields", "")
            gd.NominalQtty = 0
            gd.MinQtty = 0
            gd.PriceIn = 0
            Return False
        Catch ex As DatabaseNoSpaceException
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"),
                            Resources.Dictionary.GetResource("strWarning"),
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "GoodsEditForm.ValidateFields", "")
            gd.NominalQtty = 0
            gd.MinQtty = 0
            gd.PriceIn = 0
            Return False
        Catch ex As DatabaseCorruptedException
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"),
                            Resources.Dictionary.GetResource("strWarning"),
                            MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "GoodsEditForm.ValidateFields", "")
            gd.NominalQtty = 0
            gd.MinQtty = 0
            gd.PriceIn = 0
            Return False
        Catch ex As Exception
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "GoodsEditForm.ValidateFields", "")
            gd.NominalQtty = 0
            gd.MinQtty = 0
            gd.PriceIn = 0
            Return False
        End Try

        ' The good is assigned back only when every step above completed; every Catch returns
        ' before reaching this line.
        m_Good.Good = gd

        Return True
    End Function

    Protected Overrides Sub AfterSave()
        ' HINT: print barcodes window
        If Command().ToLowerInvariant.Contains("mirkas") Then
            PrintBarcode()
        End If
        ' A packing recipe is created only for a package-recipe good that has a linked good in
        ' tbLinkedGood.Tag and only when a handler is registered. It receives the saved good's ID
        ' and the tag converted with CInt, which throws if the tag is not numeric.
        If m_Good.Good.Type = GoodType.PackageRecipe AndAlso
            (Not String.IsNullOrEmpty(tbLinkedGood.Tag)) AndAlso
            Not Delegates.CreatePackingRecipe Is Nothing Then _
            Delegates.CreatePackingRecipe(m_Good.Good.ID, CInt(tbLinkedGood.Tag))
    End Sub

    ''' <summary>
    ''' Localizes the form controls texts by the selected language
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()
        ' Adjusts the layout for languages whose captions need more room: labels are made taller
        ' to fit wrapped text, and buttons are widened.
        Select Case m_Good.Config.Language
            Case TLanguage.Mongolian
                lblMeasure1.Height = 26
            Case TLanguage.Georgian
                ' The left edge is taken before the widths change. The three group buttons are
                ' then widened to 85 and all placed 3 pixels left of the original position of the
                ' new-group button.
                Dim x = btnNewGroup.Location.X - 3

                btnNewGroup.Width = 85
                btnEditGroup.Width = 85
                btnDeleteGroup.Width = 85

                lblMeasure1.Height = 26
                lblRatio.Height = 26
                lblMeasure2.Height = 26

                btnNewGroup.Location = New Point(x, btnNewGroup.Location.Y)
                btnEditGroup.Location = New Point(x, btnEditGroup.Location.Y)
                btnDeleteGroup.Location = New Point(x, btnDeleteGroup.Location.Y)
            Case TLanguage.Uzbek
                btnSave.Width = 85
                btnCancel.Width = 85

                ' After being widened to 85, the save button is shifted 10 pixels left.
                btnSave.Location = New Point(btnSave.Location.X - 10, btnSave.Location.Y)
                btnCancel.Location = New Point(btnCancel.Location.X, btnCancel.Location.Y)
        End Select

        ' The copy-price button's caption is set from a Unicode code point for every language.
        btnCopyPrice.Text = Convert.ToChar(&H25BC).ToString
    End Sub

    ''' <summary>
    ''' Fills the base (first set of categories: pieces, kg, litres, etc) measure combo box 
    ''' </summary>
    ''' <param name="cbMeasure">measure combo box</param>
    Private Sub FillBaseMeasureCombo(ByRef cbMeasure As MIComboBox, ByVal selIndex As Integer)
        Dim sql As String
        Dim rsMeasures As IDataReader = Nothing

        ' The list starts with three fixed localized units, then the country-specific extras. It
        ' is followed by every distinct stored Measure1 or Measure2 value that is not a single
        ' space, skipping any text already in the list (exact string match through IndexOf).
        cbMeasure.Items.Clear()
        cbMeasure.Items.Add(Resources.Dictionary.GetResource("strMeasureNumber"))
        cbMeasure.Items.Add(Resources.Dictionary.GetResource("strMeasureKg"))
        cbMeasure.Items.Add(Resources.Dictionary.GetResource("strMeasureLitre"))
        AddCountryDependentMeasures(cbMeasure.Items, Config.Country)

        ' UNION also removes duplicates between the two columns, so a unit stored in both appears
        ' once in the result.
        sql = "  SELECT Measure1 FROM goods WHERE Measure1 <> ' ' GROUP BY Measure1" & _
                " UNION " & _
                " SELECT Measure2 FROM goods WHERE Measure2 <> ' ' GROUP BY Measure2"

        Try
            rsMeasures = m_Good.DatabaseReplication.ExecuteReader(sql)
            While rsMeasures.Read
                If cbMeasure.Items.IndexOf(rsMeasures.Item(0).ToString) < 0 Then
                    cbMeasure.Items.Add(rsMeasures.Item(0))
                End If
            End While

        Catch ex As DatabaseConnectionException
            ' Database connection, space and corruption errors go to the caller. Any other error
            ' is reported and the first item is selected. Finally closes the reader on every path,
            ' including these rethrows.
            Throw ex
        Catch ex As DatabaseNoSpaceException
            Throw ex
        Catch ex As DatabaseCorruptedException
            Throw ex
        Catch ex As Exception
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "EditForm.FillBaseMeasureCombo", "")
            If cbMeasure.Items.Count > 0 Then
                cbMeasure.SelectedIndex = 0
            End If
        Finally
            If rsMeasures IsNot Nothing Then
                rsMeasures.Close()
                rsMeasures.Dispose()
            End If
        End Try
    End Sub

    Private Sub AddCountryDependentMeasures( _
        ByRef items As ComboBox.ObjectCollection, _
        ByVal country As TCountry _
    )
        ' Only Belarus adds extra units. Any other country gets just the three base units from the
        ' caller.
        Select Case country
            Case TCountry.Belarus
                items.Add(Resources.Dictionary.GetResource("strMeasureGram"))
                items.Add(Resources.Dictionary.GetResource("strMeasureTon"))
                items.Add(Resources.Dictionary.GetResource("strMeasureCentimeter"))
                items.Add(Resources.Dictionary.GetResource("strMeasureMeter"))
                items.Add(Resources.Dictionary.GetResource("strMeasureKilometer"))
                items.Add(Resources.Dictionary.GetResource("strMeasureSquareMeter"))
                items.Add(Resources.Dictionary.GetResource("strMeasureSquareCentimeter"))
                items.Add(Resources.Dictionary.GetResource("strMeasureCubicMeter"))
                items.Add(Resources.Dictionary.GetResource("strMeasureMilliliters"))
                items.Add(Resources.Dictionary.GetResource("strMeasurePack"))
                items.Add(Resources.Dictionary.GetResource("strMeasureOther"))
        End Select
    End Sub

    ''' <summary>
    ''' Fills the extra measures combo - placeholders for units (pack, box, etc.)
    ''' </summary>
    ''' <param name="cbMeasure">measure combo box</param>
    Private Sub FillExtraMeasureCombo(ByRef cbMeasure As MIComboBox, ByVal selIndex As Integer)
        Dim sql As String
        Dim rsMeasures As IDataReader = Nothing

        ' Five packaging units come first. The query below matches the base combo's query, so
        ' units stored in either column appear in both combos.
        cbMeasure.Items.Clear()
        cbMeasure.Items.Add(Resources.Dictionary.GetResource("strMeasurePack"))
        cbMeasure.Items.Add(Resources.Dictionary.GetResource("strMeasureBox"))
        cbMeasure.Items.Add(Resources.Dictionary.GetResource("strMeasurePacking"))
        cbMeasure.Items.Add(Resources.Dictionary.GetResource("strMeasurePackage"))
        cbMeasure.Items.Add(Resources.Dictionary.GetResource("strMeasureCashbox"))

        sql = "  SELECT Measure1 FROM goods WHERE Measure1 <> ' ' GROUP BY Measure1" & _
              " UNION " & _
              " SELECT Measure2 FROM goods WHERE Measure2 <> ' ' GROUP BY Measure2"

        Try
            rsMeasures = m_Good.DatabaseReplication.ExecuteReader(sql)
            While rsMeasures.Read
                If cbMeasure.Items.IndexOf(rsMeasures.Item(0).ToString) < 0 Then
                    cbMeasure.Items.Add(rsMeasures.Item(0))
                End If
            End While
        Catch ex As DatabaseConnectionException
            Throw ex
        Catch ex As DatabaseNoSpaceException
            Throw ex
        Catch ex As DatabaseCorruptedException
            Throw ex
        Catch ex As Exception
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "EditForm.FillExtraMeasureCombo", "")
            If cbMeasure.Items.Count > 0 Then
                cbMeasure.SelectedIndex = 0
            End If
        Finally
            If rsMeasures IsNot Nothing Then
                rsMeasures.Close()
                rsMeasures.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the good type combo
    ''' </summary>
    ''' <param name="selIndex">index to be selected as default</param>
    Private Sub FillTypeCombo(ByVal selIndex As Integer)
        Dim type As ComboItem
        Try
            cbType.Items.Clear()
            ' Adds one item per GoodType value in the order GetValues returns them. The caption
            ' resource key is "strType" plus the enum name; for example, GoodType.Standard uses
            ' "strTypeStandard". Type holds the integer as text, which ValidateFields converts
            ' back into a GoodType.
            For Each t As Integer In [Enum].GetValues(GetType(GoodType))
                type = New ComboItem() With
                       {.Name = Resources.Dictionary.GetResource(String.Format("strType{0}",
                                                                               CType(t, GoodType).ToString)),
                        .Type = CStr(t)}
                cbType.Items.Add(type)
            Next
            ' An index past the end falls back to the first type.
            If selIndex > (cbType.Items.Count - 1) Then
                selIndex = 0
            End If
            cbType.SelectedIndex = selIndex

        Catch ex As Exception
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "EditForm.FillTypeCombo ", "")
            cbType.SelectedIndex = 0
        End Try
    End Sub

    ''' <summary>
    ''' Fills the VAT group combo
    ''' </summary>
    ''' <param name="selIndex">index to be selected as default</param>
    Private Sub FillVATCombo(ByVal selIndex As Integer)
        Dim sql As String
        Dim rsVAT As IDataReader = Nothing
        sql = "SELECT ID, Name, VATValue FROM vatgroups"

        Try
            rsVAT = m_Good.DatabaseReplication.ExecuteReader(sql)
            cbVATGroup.Items.Clear()
            While rsVAT.Read
                ' Each VAT row becomes an item whose Value is the group ID and whose text shows
                ' the rate. For example, a group named Reduced with VATValue 10 is shown as
                ' "Reduced (10%)". Data is always empty.
                Dim ID = CInt(rsVAT.Item("ID"))
                Dim Name = CStr(rsVAT.Item("Name"))
                Dim Value = CStr(rsVAT.Item("VATValue"))

                Dim Text = Name & " (" & Value & "%)"
                Dim Data = ""
                cbVATGroup.Items.Add(New ComboItem(ID, Text, Data))
            End While
            ' An out-of-range index falls back to 0. A selection is made only when rows exist, so
            ' an empty vatgroups table leaves no selection, and ValidateFields then fails at the
            ' VAT step.
            If selIndex > (cbVATGroup.Items.Count - 1) Then
                selIndex = 0
            End If
            If cbVATGroup.Items.Count > 0 Then
                cbVATGroup.SelectedIndex = selIndex
            End If
        Catch ex As DatabaseConnectionException
            Throw ex
        Catch ex As DatabaseNoSpaceException
            Throw ex
        Catch ex As DatabaseCorruptedException
            Throw ex
        Catch ex As Exception
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "EditForm.FillVATCombo", "")
            If cbVATGroup.Items.Count > 0 Then
                cbVATGroup.SelectedIndex = 0
            End If
        Finally
            If rsVAT IsNot Nothing Then
                rsVAT.Close()
                rsVAT.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Fills the state combo 
    ''' </summary>
    Private Sub FillStateCombo()
        ' The order of these three items defines the indices that ValidateFields maps to
        ' IsVeryUsed and Discontinued. The combo is not cleared first, so each call appends
        ' another three items.
        cmbState.Items.Add(Resources.Dictionary.GetResource("strStateAvailable"))
        cmbState.Items.Add(Resources.Dictionary.GetResource("strStateFrequentlyUsedItem"))
        cmbState.Items.Add(Resources.Dictionary.GetResource("strStateDiscontinued"))
        cmbState.SelectedIndex = 0
    End Sub

End Class
End Namespace
