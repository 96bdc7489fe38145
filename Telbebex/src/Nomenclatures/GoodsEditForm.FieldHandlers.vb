' Event handlers for the goods edit form keep dependent fields in step with what the user enters.
' Ticking the labeled-item box rewrites one fixed-width slot of the Catalog3 chain text. Choosing
' a product type shows or hides the linked-item box, and while isLoaded is False the box is filled
' from operations on this good. F4, Enter or a double-click on that box opens a goods picker that
' accepts only another good of service type. The handlers share the form's m_Good and isLoaded
' state.
Imports System.Text.RegularExpressions

Imports Telbebex.WarehousePro.Entities
Imports Telbebex.Common
Imports Telbebex.Resources
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits Telbebex.Nomenclatures.NomenclaturesEditForm

#Region "DECLARATIONS"

    Protected Delegate Sub SetCodeDelegate(maxFreeCode As String)

#End Region

#Region "EVENT HANDLERS"

    Private Sub chbLabeledItem_CheckedChanged(sender As Object, e As EventArgs) _
        Handles chbLabeledItem.CheckedChanged

        ' The Catalog3 text is read as twelve 15-character slots, and the slot at 136–150 holds
        ' the labeled flag. When the box is ticked and that slot is blank or "1", the chain is
        ' rebuilt with "2" there and the other eleven slots unchanged.
        If chbLabeledItem.Checked And ((Mid(tbCatalog3.Text, 136, 15).Trim.Length = 0) OrElse Mid(tbCatalog3.Text, 136, 15).Trim = "1") Then
            tbCatalog3.Text = ItemsService.GetCatalog3ChainFormattedString(Mid(tbCatalog3.Text, 1, 15), Mid(tbCatalog3.Text, 16, 15), Mid(tbCatalog3.Text, 31, 15), Mid(tbCatalog3.Text, 46, 15),
                                                                Mid(tbCatalog3.Text, 61, 15), Mid(tbCatalog3.Text, 76, 15), Mid(tbCatalog3.Text, 91, 15), Mid(tbCatalog3.Text, 106, 15),
                                                                Mid(tbCatalog3.Text, 121, 15),
                                                                "2",
                                                                Mid(tbCatalog3.Text, 151, 15), Mid(tbCatalog3.Text, 166, 15))
        End If

        ' Unticking clears the flag slot only when its digits read exactly "2". Any other value in
        ' that slot is left as it is.
        If chbLabeledItem.Checked = False And CommonModule.GetDigitsOnly(Mid(tbCatalog3.Text, 136, 15).Trim) = "2" Then
            tbCatalog3.Text = ItemsService.GetCatalog3ChainFormattedString(Mid(tbCatalog3.Text, 1, 15), Mid(tbCatalog3.Text, 16, 15), Mid(tbCatalog3.Text, 31, 15), Mid(tbCatalog3.Text, 46, 15),
                                                                Mid(tbCatalog3.Text, 61, 15), Mid(tbCatalog3.Text, 76, 15), Mid(tbCatalog3.Text, 91, 15), Mid(tbCatalog3.Text, 106, 15),
                                                                Mid(tbCatalog3.Text, 121, 15),
                                                                "", Mid(tbCatalog3.Text, 151, 15), Mid(tbCatalog3.Text, 166, 15))
        End If
    End Sub

    Private Sub TextBox_LostFocus(sender As Object, e As EventArgs)
        ' The decimal count is the length of the format string once "0." is removed. For example,
        ' "0.00" leaves "00", which gives 2. Boxes whose name contains "price" in any case use the
        ' price format; all others use the quantity format.
        CType(sender, TextBox).Text = DigitalConverter.FormatDigit(CType(sender, TextBox).Text, IIf(CType(sender, TextBox).Name.ToLower.Contains("price"), Config.StringFormatPrice.Replace("0.", String.Empty).Length, Config.StringFormatQuantity.Replace("0.", String.Empty).Length))
    End Sub

    ''' <summary>
    ''' Открыть сайт с Биржы при двойном клике на описание
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub tbDescription_MouseDoubleClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles tbDescription.MouseDoubleClick
        Dim textBox As MITextBox = TryCast(sender, MITextBox)
        Dim regex As Regex = New Regex("^http[s]?[:][/][/]")
        If (regex.IsMatch(textBox.Text.Trim.ToLower)) Then
            Process.Start(textBox.Text.Trim)
        End If
    End Sub

    ''' <summary>
    ''' Обрабатывает смену выбора среди типов товара\услуги
    ''' </summary>
    ''' <param name="sender">Объект-отправитель события.</param>
    ''' <param name="e">Объект, содержащий данные о событии.</param>
    ''' <remarks></remarks>
    Private Sub cbType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cbType.SelectedIndexChanged
        If cbType.SelectedIndex <> -1 Then
            Dim myTable As DataTable
            ' The linked-item box and its label are shown only for the CutService type.
            If CInt(CType(cbType.SelectedItem, Common.ComboItem).Type) = CInt(GoodType.CutService) Then
                tbLinkedGood.Visible = True
                lblLinkedItem.Visible = True
                If Not isLoaded Then
                    ' The query takes the Acct of one type-21 operation on this good and returns
                    ' goods from type-20 operations with that Acct. With several rows, the last
                    ' one stays in the box. With none, the box is unchanged. A null name shows as
                    ' empty text.
                    myTable = m_Good.DatabaseReplication.ExecuteDataset("SELECT g.Name, g.ID AS LinkedGoodID FROM operations o LEFT JOIN goods g ON g.ID = o.GoodID WHERE o.Opertype = 20 AND o.Acct = (SELECT TOP 1 o2.Acct FROM operations o2 WHERE o2.GoodID = ? AND o2.Opertype = 21)", m_Good.Good.ID).Tables(0).Copy
                    For Each myRow As DataRow In myTable.Rows
                        tbLinkedGood.Text = myRow("Name").ToString
                        tbLinkedGood.Tag = myRow("LinkedGoodID").ToString
                    Next
                End If
            Else
                tbLinkedGood.Visible = False
                lblLinkedItem.Visible = False
            End If
            ' Because of the isLoaded check, opening a saved good does not overwrite its unit; the
            ' litre unit is set only after loading.
            If isLoaded AndAlso Config.Country = TCountry.Russia AndAlso CInt(CType(cbType.SelectedItem, Common.ComboItem).Type) = CInt(GoodType.Liquid) Then
                cbMeasure1.Text = Dictionary.GetResource("strMeasureLitre")
            End If
        End If
    End Sub

    Private Sub tbLinkedGood_KeyDown(sender As Object, e As KeyEventArgs) Handles tbLinkedGood.KeyDown
        If e.KeyCode = Keys.F4 OrElse e.KeyCode = Keys.Enter Then
            CommonModule.Busy(True)
            Dim linkedGoods As Goods = New Goods(m_Good.DatabaseApplication, m_Good.DatabaseReplication, m_Good.Config)
            linkedGoods.Load()
            linkedGoods.Find(tbLinkedGood.Text, False)
            Dim goodsForm As New GoodsForm(linkedGoods, False, True)
            goodsForm.ShowDialog()
            If goodsForm.DialogResult = DialogResult.OK Then
                ' Picking the good itself or any type other than Service shows a warning with the
                ' chosen name in quotes, and the box keeps its previous value.
                If m_Good.Good.ID = linkedGoods.Good.ID OrElse linkedGoods.Good.Type <> GoodType.Service Then
                    MIMessageBox.Show(String.Format(Dictionary.GetResource("strLinkedItemErrorType"), String.Format("""{0}""", linkedGoods.Good.Name)), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.Ok, MIMessageBox.MIMessageBoxIcon.Exclamation)
                Else
                    tbLinkedGood.Text = linkedGoods.Good.Name
                    ' As with the load query, Text takes the name and Tag takes the ID.
                    tbLinkedGood.Tag = linkedGoods.Good.ID
                End If
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here.
            goodsForm.Dispose()
        End If
    End Sub

    Private Sub tbLinkedGood_DoubleClick(sender As Object, e As EventArgs) Handles tbLinkedGood.DoubleClick
        ' A double-click reuses the F4 path, with the form itself passed as sender.
        tbLinkedGood_KeyDown(Me, New KeyEventArgs(Keys.F4))
    End Sub

#End Region

End Class
End Namespace
