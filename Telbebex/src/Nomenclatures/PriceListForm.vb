' Edits a good's purchase price, market price and one of nine price-group selling prices, along
' with the percentages that link them; it can also edit several goods at once. The constructor
' copies the first good of each non-empty list into a working array. Load fills the group list,
' shows the active good's prices and derives the three percentages from them. Key presses set
' flags recording which box the user typed in. Each TextChanged stores its number in the shared
' PriceListValues record and calls CalculatePrice, which rewrites the other boxes in the direction
' those flags choose. OK applies any pending edit and writes the goods back into slot 0 of the
' caller's lists.
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule

Namespace Nomenclatures
''' <summary>
''' Boxes that CalculatePrice rewrites raise TextChanged themselves, so most recalculations run
''' nested inside another call. The nested calls see the same mode flags, because only key presses
''' change those flags.
''' </summary>
Public Class PriceListForm
    Inherits Telbebex.Controls.MIForm  'System.Windows.Forms.Form

    Private onLoadForm As Boolean
    ''' <summary>
    ''' Supplies Config, which gives the price format string and the interface language.
    ''' </summary>
    Private m_Good As Goods
    ''' <summary>
    ''' Set by typing in the second or third percent box. In the left-direction branch of
    ''' CalculatePrice it decides whether the market markup (tbBox1) is recomputed.
    ''' </summary>
    Private CalcSum As Boolean
    ''' <summary>
    ''' True means prices flow from delivery to market to user price. False means the user price
    ''' comes straight from delivery through Percent3, and the market price is then derived from the
    ''' user price.
    ''' </summary>
    Private isRightDirection As Boolean
    ''' <summary>
    ''' True after a key press in the market price box. CalculatePrice then derives the percentages
    ''' from the typed price instead of rewriting it.
    ''' </summary>
    Private tbTradeChanged As Boolean
    ''' <summary>
    ''' True after a key press in the user price box. CalculatePrice then treats the user price as
    ''' the given value.
    ''' </summary>
    Private isPrecentUser As Boolean
    ''' <summary>
    ''' Stays True until FillPriceListForm finds a non-zero delivery price. While True,
    ''' CalculatePrice does nothing, so no percentage is computed against a zero base.
    ''' </summary>
    Private isNull As Boolean = True
    Private IsChanged As Boolean = False
    ''' <summary>
    ''' The caller's lists, indexed like _Good. A Nothing entry means that row is not being edited.
    ''' </summary>
    Private goodArrayList As List(Of TGood)()
    ''' <summary>
    ''' Working copies of slot 0 of each non-empty list. Apply changes these, and SaveOperation
    ''' copies them back.
    ''' </summary>
    Private _Good() As TGood
    ''' <summary>
    ''' A structure held in a field, so assignments such as _PriceListValues.MarPrice = x change the
    ''' field in place.
    ''' </summary>
    Private _PriceListValues As PriceListValues
    Private IsMultipleGoodsSelected As Boolean = False
    ''' <summary>
    ''' Index of the good shown and edited when only one good is selected.
    ''' </summary>
    Private ActiveRowIndex As Integer = 0
    ''' <summary>
    ''' While True, CalculatePrice only re-derives the percentages from the prices, and the
    ''' price-group handler ignores selection changes. It is True during Load and while a group
    ''' switch is being handled.
    ''' </summary>
    Private onStartUp As Boolean = True

    ''' <summary>
    ''' Sizes _Good like the caller's array and takes element 0 of each non-null list. Null entries
    ''' stay Nothing in _Good and are skipped everywhere later.
    ''' </summary>
    Public Sub New(ByVal Good As Goods, ByRef _goodsArrayList As List(Of TGood)())
        Dim cnt As Integer = 0
        m_Good = Good
        goodArrayList = _goodsArrayList
        ReDim _Good(_goodsArrayList.Length - 1)
        For i As Integer = 0 To _goodsArrayList.Length - 1
            _Good(i) = Nothing
            If _goodsArrayList(i) IsNot Nothing Then
                cnt = cnt + 1
                ' Overwritten on every non-null entry, so the last selected row becomes the active
                ' one.
                ActiveRowIndex = i
                _Good(i) = _goodsArrayList(i)(0)
            End If
        Next
        ' With two or more goods, the form edits only percentages and recomputes each good's
        ' prices from its own purchase price.
        If cnt > 1 Then
            IsMultipleGoodsSelected = True
        End If
        Me.InitializeComponent()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' SaveOperation runs before closing so any unapplied edit reaches the caller's lists.
        SaveOperation()
        Me.Close()
    End Sub

    Private Sub btnApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApply.Click
        ApplyOperation()
        ' Disabled again so a later OK does not apply the same values twice.
        btnApply.Enabled = False
    End Sub

    Private Sub PriceListForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        DoEvents()
        Busy(False)
    End Sub

    Private Sub PriceListForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Restores saved form state first; the layout and content steps below run after it.
            Serialization.Restore("PriceListForm.dat", Me)
            LocalizeControlsByLanguage()
            ' Setting SelectedIndex here raises SelectedIndexChanged, which returns at once
            ' because onStartUp is still True.
            FillCombo()
            ' Runs with onStartUp True, so the prices it loads produce percentages rather than new
            ' prices.
            FillPriceListForm()
            ' Starts disabled because filling the boxes from code raises no KeyPress. Apply is
            ' enabled only by real typing.
            btnApply.Enabled = False
            isRightDirection = True
            FillImageListIcons()
            chButtonDirection()
            ' From here on, typed values recalculate prices instead of percentages.
            onStartUp = False
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "PriceListForm.Load", "")
        End Try
    End Sub

    Private Sub PriceListForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Uses the same file name as Restore in Load, so the saved state is what the next opening
        ' restores.
        Serialization.Save("PriceListForm.dat", Me)
    End Sub

    ''' <summary>
    ''' KeyPress arrives before the typed character changes the text, so these flags are already set
    ''' when the following TextChanged calls CalculatePrice. Typing the market markup selects the
    ''' forward calculation from percentages.
    ''' </summary>
    Private Sub tbBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBox1.KeyPress
        isRightDirection = True
        isPrecentUser = False
        tbTradeChanged = False
        btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Leaves the direction as it was, so Percent2 is applied forward or backward depending on the
    ''' last direction chosen.
    ''' </summary>
    Private Sub tbBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBox2.KeyPress
        CalcSum = True
        tbTradeChanged = False
        isPrecentUser = False
        btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Switches to the left direction: the user price is computed from delivery through Percent3.
    ''' </summary>
    Private Sub tbBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBox3.KeyPress
        isRightDirection = False
        CalcSum = True
        tbTradeChanged = False
        isPrecentUser = False
        btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Forces the right direction with the market price as the given value.
    ''' </summary>
    Private Sub tbMarPrice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbMarPrice.KeyPress
        tbTradeChanged = True
        isPrecentUser = False
        isRightDirection = True
        btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Leaves the direction unchanged; the user price becomes the given value.
    ''' </summary>
    Private Sub tbUserPrice_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbUserPrice.KeyPress
        tbTradeChanged = False
        isPrecentUser = True
        btnApply.Enabled = True
    End Sub

    ''' <summary>
    ''' Text that is not numeric, such as an empty box, leaves the stored value and the other boxes
    ''' as they were. The four handlers below follow the same pattern.
    ''' </summary>
    Private Sub tbUserPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbUserPrice.TextChanged
        Dim doubleValue As Double = 0
        If IsNumeric(tbUserPrice.Text) Then
            doubleValue = CDbl(tbUserPrice.Text)
            _PriceListValues.UserPrice = doubleValue
            ReEvaluatePrices(doubleValue, tbUserPrice)
        End If
    End Sub

    Private Sub tbBox1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBox1.TextChanged
        Dim doubleValue As Double = 0
        If IsNumeric(tbBox1.Text) Then
            doubleValue = CDbl(tbBox1.Text)
            _PriceListValues.Percent1 = doubleValue
            ReEvaluatePrices(doubleValue, tbBox1)
        End If
    End Sub

    Private Sub tbBox2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBox2.TextChanged
        Dim doubleValue As Double = 0
        If IsNumeric(tbBox2.Text) Then
            doubleValue = CDbl(tbBox2.Text)
            _PriceListValues.Percent2 = doubleValue
            ReEvaluatePrices(doubleValue, tbBox2)
        End If
    End Sub

    Private Sub tbBox3_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBox3.TextChanged
        Dim doubleValue As Double = 0
        If IsNumeric(tbBox3.Text) Then
            doubleValue = CDbl(tbBox3.Text)
            _PriceListValues.Percent3 = doubleValue
            ReEvaluatePrices(doubleValue, tbBox3)
        End If
    End Sub

    Private Sub tbMarPrice_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbMarPrice.TextChanged
        Dim doubleValue As Double = 0
        If IsNumeric(tbMarPrice.Text) Then
            doubleValue = CDbl(tbMarPrice.Text)
            _PriceListValues.MarPrice = doubleValue
            ReEvaluatePrices(doubleValue, tbMarPrice)
        End If
    End Sub

    ''' <summary>
    ''' Marks negative input with the "strWarningPercent2" message, but still stores and uses the
    ''' value.
    ''' </summary>
    Private Sub ReEvaluatePrices(ByVal value As Double, ByVal tb As Controls.MITextBox)
        If value < 0 Then
            PartnersErr.SetError(tb, Resources.Dictionary.GetResource("strWarningPercent2"))
        Else
            PartnersErr.SetError(tb, "")
        End If

        ' Needs a non-zero market price as well as a loaded delivery price, since several
        ' percentages divide by MarPrice.
        If Not isNull And _PriceListValues.MarPrice <> 0 Then
            CalculatePrice()
        End If
    End Sub

    ''' <summary>
    ''' Shows the stored price of the newly chosen group and re-derives the percentages for it.
    ''' Typed percentages are not applied to it.
    ''' </summary>
    Private Sub cbPriceGroup_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPriceGroup.SelectedIndexChanged
        Dim doubleValue As Double = 0
        ' Skips the change raised by FillCombo during Load and any change raised while this
        ' handler is already running.
        If onStartUp Then
            Return
        End If
        ' Set for the duration of this handler so the TextChanged raised below goes to
        ' FillPercents instead of recomputing prices.
        onStartUp = True
        isRightDirection = True
        ' The + binds before &, so index 2 reads resource "strPriceGroup3".
        grpRetailPrice.Text = Resources.Dictionary.GetResource("strPriceGroup" & cbPriceGroup.SelectedIndex + 1)
        ' With several goods there is no single price to show, so only the Percent2 and Percent3
        ' state is reset.
        If IsMultipleGoodsSelected Then
            Clear()
            onStartUp = False
            Return
        End If

        ' When MarPrice is 0, this writes "0" into the market box.
        If _PriceListValues.MarPrice = 0 Then
            tbMarPrice.Text = CStr(_PriceListValues.MarPrice)
        End If

        ' Group index n maps to PriceOut(n+2): index 0 is PriceOut2 and index 8 is PriceOut10.
        ' PriceOut1 is the market price.
        Select Case cbPriceGroup.SelectedIndex
            Case 0
                ' Format returns a string that is converted back to Double, so the value is
                ' rounded to the configured price format.
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut2, m_Good.Config.StringFormatPrice)
            Case 1
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut3, m_Good.Config.StringFormatPrice)
            Case 2
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut4, m_Good.Config.StringFormatPrice)
            Case 3
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut5, m_Good.Config.StringFormatPrice)
            Case 4
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut6, m_Good.Config.StringFormatPrice)
            Case 5
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut7, m_Good.Config.StringFormatPrice)
            Case 6
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut8, m_Good.Config.StringFormatPrice)
            Case 7
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut9, m_Good.Config.StringFormatPrice)
            Case 8
                doubleValue = Format(_Good(ActiveRowIndex).PriceOut10, m_Good.Config.StringFormatPrice)
            Case Else
        End Select

        ' Stored directly as well, because the TextChanged from the next line only fires if the
        ' text actually changes.
        _PriceListValues.UserPrice = doubleValue
        tbUserPrice.Text = CStr(doubleValue)
        ' Runs FillPercents even when the text did not change, so the percentages always match the
        ' newly shown group price.
        CalculatePrice()
        onStartUp = False
    End Sub

    ''' <summary>
    ''' Recomputes the dependent boxes from the box the user last typed in. Each written box raises
    ''' TextChanged, which stores the new number into _PriceListValues before the next step reads
    ''' it.
    ''' </summary>
    Private Sub CalculatePrice()
        Dim doubleValue As Double = 0

        ' With several goods, or with no valid delivery price, the boxes are left alone; prices
        ' are then only computed in CalculateMultyGroups.
        If IsMultipleGoodsSelected Or _
            isNull Then
            Return
        End If

        chButtonDirection()

        ' During start-up and group switches, the prices are the source and only the percentages
        ' are derived.
        If onStartUp Then
            FillPercents()
            Return
        End If

        ' Right direction: the chain runs delivery to market via Percent1, then market to user via
        ' Percent2. Percent3 is only a result here.
        If (isRightDirection) Then
            If Not tbTradeChanged And Not isPrecentUser Then
                ' Example: delivery 100 and Percent1 20 give market 120; with Percent2 10 the user
                ' price is 132; tbBox3 becomes 100*(132/100)-100 = 32.00.
                doubleValue = CalculatePercent(_PriceListValues.DeliveryPrice, _PriceListValues.Percent1, True, False)
                tbMarPrice.Text = Format(doubleValue, m_Good.Config.StringFormatPrice)
                ' Reads MarPrice as just stored by tbMarPrice_TextChanged from the line above.
                ' That is why the assignment order matters.
                doubleValue = CalculatePercent(_PriceListValues.MarPrice, _PriceListValues.Percent2, True, False)
                tbUserPrice.Text = Format(doubleValue, m_Good.Config.StringFormatPrice)
                doubleValue = CalculatePercent(_PriceListValues.UserPrice, _PriceListValues.DeliveryPrice, False, True)
                tbBox3.Text = Format(doubleValue, "0.00")
            Else
                ' A typed market or user price is kept as entered, and only the percentages around
                ' it are refreshed.
                doubleValue = CalculatePercent(_PriceListValues.UserPrice, _PriceListValues.DeliveryPrice, False, True)
                tbBox3.Text = Format(doubleValue, "0.00")
                ' A new market price updates its markup over delivery and pushes Percent2 forward
                ' to the user price.
                If tbTradeChanged Then
                    doubleValue = CalculatePercent(_PriceListValues.MarPrice, _PriceListValues.DeliveryPrice, False, True)
                    tbBox1.Text = Format(doubleValue, "0.00")
                    doubleValue = CalculatePercent(_PriceListValues.MarPrice, _PriceListValues.Percent2, True, False)
                    tbUserPrice.Text = Format(doubleValue, m_Good.Config.StringFormatPrice)
                Else
                    ' A typed user price only changes the markup of the user price over the market
                    ' price.
                    doubleValue = CalculatePercent(_PriceListValues.UserPrice, _PriceListValues.MarPrice, False, True)
                    tbBox2.Text = Format(doubleValue, "0.00")
                End If
            End If
        Else
            ' Left direction: the user price comes from delivery via Percent3, and the market
            ' price is the user price reduced by Percent2.
            If Not tbTradeChanged And Not isPrecentUser Then
                ' Example: delivery 100, Percent3 32 gives user 132. Percent2 10 then gives market
                ' 132 - 13.2 = 118.8, and with CalcSum set tbBox1 becomes 18.80.
                doubleValue = CalculatePercent(_PriceListValues.DeliveryPrice, _PriceListValues.Percent3, True, False)
                tbUserPrice.Text = Format(doubleValue, m_Good.Config.StringFormatPrice)
                doubleValue = CalculatePercent(_PriceListValues.UserPrice, _PriceListValues.Percent2, False, False)
                tbMarPrice.Text = Format(doubleValue, m_Good.Config.StringFormatPrice)
                If CalcSum Then
                    doubleValue = CalculatePercent(_PriceListValues.MarPrice, _PriceListValues.DeliveryPrice, False, True)
                    tbBox1.Text = Format(doubleValue, "0.00")
                End If
            End If

            ' A typed user price in left mode refreshes Percent3's box, derives the market price
            ' from it by Percent2, then that market price's markup over delivery.
            If isPrecentUser Then
                doubleValue = CalculatePercent(_PriceListValues.UserPrice, _PriceListValues.DeliveryPrice, False, True)
                tbBox3.Text = Format(doubleValue, "0.00")
                doubleValue = CalculatePercent(_PriceListValues.UserPrice, _PriceListValues.Percent2, False, False)
                tbMarPrice.Text = Format(doubleValue, m_Good.Config.StringFormatPrice)
                doubleValue = CalculatePercent(_PriceListValues.MarPrice, _PriceListValues.DeliveryPrice, False, True)
                tbBox1.Text = Format(doubleValue, "0.00")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Derives all three percentages from the stored prices. Example: delivery 100, market 120,
    ''' user 132 give 20.00, 10.00 and 32.00.
    ''' </summary>
    Private Sub FillPercents()
        Dim value As Double = 0
        Try
            value = 100 * (_PriceListValues.MarPrice / _PriceListValues.DeliveryPrice) - 100
            tbBox1.Text = Format(value, "0.00")
            value = 100 * (_PriceListValues.UserPrice / _PriceListValues.MarPrice) - 100
            tbBox2.Text = Format(value, "0.00")
            value = 100 * (_PriceListValues.UserPrice / _PriceListValues.DeliveryPrice) - 100
            tbBox3.Text = Format(value, "0.00")
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Shows the arrow images for the current direction (pic1 to pic4 for right; pic5, pic6, Pic11,
    ''' Pic12 for left) and sets the caption of the percentage group to match.
    ''' </summary>
    Private Sub chButtonDirection()
        pic1.Visible = isRightDirection
        pic2.Visible = isRightDirection
        pic3.Visible = isRightDirection
        pic4.Visible = isRightDirection
        pic5.Visible = Not isRightDirection
        pic6.Visible = Not isRightDirection
        Pic11.Visible = Not isRightDirection
        Pic12.Visible = Not isRightDirection
        If isRightDirection Then
            GroupBox6.Text = Resources.Dictionary.GetResource("strPercentExtra")
        Else
            GroupBox6.Text = Resources.Dictionary.GetResource("strPercentDev")
        End If
    End Sub

    ''' <summary>
    ''' Nine entries, one for each of PriceOut2 to PriceOut10; the item index is the one the Select
    ''' Case blocks use.
    ''' </summary>
    Private Sub FillCombo()
        cbPriceGroup.Items.Clear()
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup1"))
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup2"))
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup3"))
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup4"))
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup5"))
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup6"))
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup7"))
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup8"))
        cbPriceGroup.Items.Add(Resources.Dictionary.GetResource("strPriceGroup9"))
        ' Selects the first group, the one FillPriceListForm shows as PriceOut2.
        cbPriceGroup.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' For language values 5–6 and 10–12, moves and resizes the price groups, boxes and arrows into
    ''' a different layout. Value 10 also widens two groups and shifts their arrows.
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()
        Dim curLanguage As Common.CommonModule.TLanguage = m_Good.Config.Language

        If (curLanguage >= 5 And curLanguage <= 6) _
            Or (curLanguage >= 10 And curLanguage <= 12) Then
            grpPriceIn.Height = 68
            GroupBox2.Height = 68
            GroupBox1.Height = 68
            grpWholesalePrice.Height = 68
            grpRetailPrice.Height = 68
            GroupBox6.Height = 68

            grpPriceIn.Location = New System.Drawing.Point(8, 6)
            GroupBox2.Location = New System.Drawing.Point(200, 6)
            grpWholesalePrice.Location = New System.Drawing.Point(398, 6)
            GroupBox1.Location = New System.Drawing.Point(8, 134)
            grpRetailPrice.Location = New System.Drawing.Point(200, 134)
            GroupBox6.Location = New System.Drawing.Point(398, 134)

            tbDelPrice.Location = New System.Drawing.Point(8, 34)
            tbBox1.Location = New System.Drawing.Point(8, 34)
            tbMarPrice.Location = New System.Drawing.Point(8, 34)
            tbBox3.Location = New System.Drawing.Point(8, 34)
            tbUserPrice.Location = New System.Drawing.Point(8, 34)
            tbBox2.Location = New System.Drawing.Point(8, 34)

            cbPriceGroup.Location = New System.Drawing.Point(192, 94)

            pic1.Location = New System.Drawing.Point(148, 27)
            pic2.Location = New System.Drawing.Point(348, 27)
            pic5.Location = New System.Drawing.Point(408, 91)
            pic3.Location = New System.Drawing.Point(408, 91)
            Pic11.Location = New System.Drawing.Point(408, 91)
            pic4.Location = New System.Drawing.Point(348, 155)
            Pic12.Location = New System.Drawing.Point(348, 155)
            pic6.Location = New System.Drawing.Point(148, 155)

            If (m_Good.Config.Language = 10) Then
                grpPriceIn.Width = 137
                GroupBox1.Width = 137
                pic1.Location = New System.Drawing.Point(155, 27)
                pic6.Location = New System.Drawing.Point(155, 155)
            End If
        End If
    End Sub

    ''' <summary>
    ''' With isVal1, adds value2 percent to value1: (100, 20) gives 120. With isVal2 only, returns
    ''' the percentage of value1 over value2: (120, 100) gives 20. With neither, subtracts value2
    ''' percent: (120, 20) gives 96.
    ''' </summary>
    Private Function CalculatePercent(ByVal value1 As Double, ByVal value2 As Double, ByVal isVal1 As Boolean, ByVal isVal2 As Boolean) As Double
        Dim retVal As Double = 0
        Try
            If isVal1 Then
                retVal = ((value1 * value2) / 100) + value1
            Else
                If isVal2 Then
                    retVal = 100 * (value1 / value2) - 100
                Else
                    retVal = value1 - ((value1 * value2) / 100)
                End If
            End If

            Return retVal
        Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "PriceListForm.CalculatePercent", "")
        End Try
        Return 0
    End Function

    Private Sub FillImageListIcons()
        ' Each name is a manifest resource of this assembly; a name that is not found is skipped.
        Dim arrDirection() As String = {"RightArrow.ico", "DownArrow.ico", "LeftArrow.ico", "UpArrow.ico"}
        Dim strFileIcon As String
        Dim stream As IO.Stream = Nothing

        For Each strFileIcon In arrDirection
            Try
                ' Returns Nothing when no resource has that name, and the If below then skips it.
                stream = Me.GetType().Assembly.GetManifestResourceStream(strFileIcon)
            Catch ex As Exception
                Telbebex.Controls.ErrorReport.ShowError(ex, "PriceListForm.FillImageListIcons", "")
            End Try

            If Not stream Is Nothing Then
                Dim bmp As Bitmap
                ' Copies the image into a new Bitmap so the stream can be closed while the image
                ' is still in use.
                Using img As System.Drawing.Image = System.Drawing.Image.FromStream(stream)
                    bmp = New Bitmap(img)
                End Using


                If strFileIcon = "LeftArrow.ico" Then
                    pic4.Image = bmp
                End If

                ' One bitmap instance is shared by four picture boxes.
                If strFileIcon = "RightArrow.ico" Then
                    pic1.Image = bmp
                    pic2.Image = bmp
                    pic6.Image = bmp
                    Pic12.Image = bmp
                End If

                If strFileIcon = "DownArrow.ico" Then
                    pic3.Image = bmp
                    pic5.Image = bmp
                End If

                If strFileIcon = "UpArrow.ico" Then
                    Pic11.Image = bmp
                End If

                stream.Close()
            End If
        Next
    End Sub

    ''' <summary>
    ''' Loads the active good's purchase, market and group-1 prices, or blanks them for several
    ''' goods. It then clears isNull and derives the percentages when a non-zero delivery price is
    ''' present.
    ''' </summary>
    Private Sub FillPriceListForm()
        If IsMultipleGoodsSelected Then
            tbDelPrice.Text = String.Empty
            tbMarPrice.Text = String.Empty
            tbUserPrice.Text = String.Empty
        Else
            ' Stored directly because tbDelPrice has no TextChanged handler here.
            _PriceListValues.DeliveryPrice = _Good(ActiveRowIndex).PriceIn
            tbDelPrice.Text = Format(_Good(ActiveRowIndex).PriceIn, m_Good.Config.StringFormatPrice).ToString
            tbMarPrice.Text = Format(_Good(ActiveRowIndex).PriceOut1, m_Good.Config.StringFormatPrice).ToString
            tbUserPrice.Text = Format(_Good(ActiveRowIndex).PriceOut2, m_Good.Config.StringFormatPrice).ToString
        End If

        ' With several goods the price boxes are locked, leaving only the percentages editable.
        grpPriceIn.Enabled = Not IsMultipleGoodsSelected
        grpRetailPrice.Enabled = Not IsMultipleGoodsSelected
        grpWholesalePrice.Enabled = Not IsMultipleGoodsSelected
        GroupBox1.Enabled = Not IsMultipleGoodsSelected

        ' OrElse keeps CDbl from running on an empty box. A zero delivery price leaves isNull
        ' True, which blocks all later calculation.
        If (tbDelPrice.Text = String.Empty) OrElse (CDbl(tbDelPrice.Text) = 0) Then
            tbBox1.Text = "0.00"
            tbBox2.Text = "0.00"
            If Not IsMultipleGoodsSelected Then tbBox3.Text = "0.00"
        Else
            ' When no market price exists yet, market and user prices start at the delivery price,
            ' so the derived percentages start at 0.00.
            If CDbl(tbMarPrice.Text) = 0 Then
                tbMarPrice.Text = Format(_Good(ActiveRowIndex).PriceIn, m_Good.Config.StringFormatPrice).ToString
                tbUserPrice.Text = Format(_Good(ActiveRowIndex).PriceIn, m_Good.Config.StringFormatPrice).ToString
            End If

            ' From here on, TextChanged handlers can call CalculatePrice.
            isNull = False
            CalculatePrice()
        End If

        ' Replaces the raw PriceIn with the value shown after formatting, so later percentages use
        ' the rounded figure.
        If IsNumeric(tbDelPrice.Text) Then
            _PriceListValues.DeliveryPrice = CDbl(tbDelPrice.Text)
        End If
    End Sub

    ''' <summary>
    ''' For several goods, resets Percent2 and Percent3 after a group change. The empty tbBox3 text
    ''' is not numeric, so its handler leaves Percent3 at 0.
    ''' </summary>
    Private Sub Clear()
        _PriceListValues.Percent2 = 0
        _PriceListValues.Percent3 = 0
        tbBox2.Text = "0.00"
        tbBox3.Text = ""
    End Sub

    ''' <summary>
    ''' Recomputes each selected good's market price and chosen group price from its own purchase
    ''' price. Example: PriceIn 50, Percent1 20 and Percent2 10 give PriceOut1 60 and a group price
    ''' of 66.
    ''' </summary>
    Private Sub CalculateMultyGroups()
        For i As Integer = 0 To _Good.Length - 1
            If (goodArrayList(i) IsNot Nothing) Then
                ' _PriceListValues serves as scratch space here, so it ends up holding the last
                ' good's prices.
                _PriceListValues.DeliveryPrice = _Good(i).PriceIn
                _Good(i).PriceOut1 = CalculatePercent(_PriceListValues.DeliveryPrice, _PriceListValues.Percent1, True, False)

                _PriceListValues.MarPrice = _Good(i).PriceOut1
                ' Uses the same index-to-PriceOut mapping as the group handler: index 0 writes
                ' PriceOut2.
                Select Case cbPriceGroup.SelectedIndex
                    Case 0
                        _Good(i).PriceOut2 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case 1
                        _Good(i).PriceOut3 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case 2
                        _Good(i).PriceOut4 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case 3
                        _Good(i).PriceOut5 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case 4
                        _Good(i).PriceOut6 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case 5
                        _Good(i).PriceOut7 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case 6
                        _Good(i).PriceOut8 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case 7
                        _Good(i).PriceOut9 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case 8
                        _Good(i).PriceOut10 = CalculatePercent(CDbl(_PriceListValues.MarPrice), _PriceListValues.Percent2, True, False)
                    Case Else
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' For several goods, prices are recomputed per good from the percentages. Otherwise the
    ''' displayed market and user prices are written as they stand.
    ''' </summary>
    Private Sub ApplyOperation()
        If IsMultipleGoodsSelected Then
            CalculateMultyGroups()
            Return
        End If

        ' Changes only the working array; the caller's lists receive the values in SaveOperation.
        For i As Integer = 0 To _Good.Length - 1
            If (goodArrayList(i) IsNot Nothing) Then
                _Good(i).PriceOut1 = _PriceListValues.MarPrice
                Select Case cbPriceGroup.SelectedIndex
                    Case 0
                        _Good(i).PriceOut2 = _PriceListValues.UserPrice
                    Case 1
                        _Good(i).PriceOut3 = _PriceListValues.UserPrice
                    Case 2
                        _Good(i).PriceOut4 = _PriceListValues.UserPrice
                    Case 3
                        _Good(i).PriceOut5 = _PriceListValues.UserPrice
                    Case 4
                        _Good(i).PriceOut6 = _PriceListValues.UserPrice
                    Case 5
                        _Good(i).PriceOut7 = _PriceListValues.UserPrice
                    Case 6
                        _Good(i).PriceOut8 = _PriceListValues.UserPrice
                    Case 7
                        _Good(i).PriceOut9 = _PriceListValues.UserPrice
                    Case 8
                        _Good(i).PriceOut10 = _PriceListValues.UserPrice
                    Case Else
                End Select
            End If
        Next
    End Sub

    ''' <summary>
    ''' Called by OK. If Apply is still enabled, there are unapplied edits, so they are applied
    ''' first.
    ''' </summary>
    Private Sub SaveOperation()
        If btnApply.Enabled Then ApplyOperation()

        For i As Integer = 0 To goodArrayList.Length - 1
            If goodArrayList(i) IsNot Nothing Then
                ' List(Of T) is a reference type, so this writes into the lists the caller passed
                ' to the constructor.
                goodArrayList(i)(0) = _Good(i)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Holds the three prices and three percentages CalculatePrice works on. Percent1 is market
    ''' over delivery, Percent2 is user over market, and Percent3 is user over delivery.
    ''' </summary>
    Private Structure PriceListValues
        Dim Percent1 As Double
        Dim Percent2 As Double
        Dim Percent3 As Double
        Dim DeliveryPrice As Double
        Dim MarPrice As Double
        Dim UserPrice As Double
    End Structure
End Class
End Namespace
