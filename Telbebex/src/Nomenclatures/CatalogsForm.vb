' Shows twelve text boxes that edit one packed catalog string, exposed through Catalog3, and
' either relabels them for lot locations or treats six of them as numeric fields in Hikovi mode.
' On Load the string is cut into 15-character fields, split and copied into the boxes in a fixed
' order. In Hikovi mode the Leave handlers and the close handler clamp and reformat the numeric
' boxes. FormClosing runs the duplicate-catalog check and can keep the form open. Only when
' closing goes ahead does FormClosed rebuild Catalog3 from all twelve boxes.
Imports Telbebex.Common
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Controls
Imports Telbebex.WarehousePro.Entities
Imports Telbebex.Setup.Configuration
Imports Telbebex.Common.Delegates

Namespace Nomenclatures
Public Class CatalogsForm

    ''' <summary>
    ''' Backing store for Catalog3; callers set it before showing the form and read it back after
    ''' closing.
    ''' </summary>
    Private _catalog3 As String

    ''' <summary>
    ''' With this constructor forLotLocation stays False and m_Good stays Nothing, so
    ''' ValidateCatalogs always returns True.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
    End Sub


    Private forLotLocation As Boolean
    ''' <summary>
    ''' Set in Load from the window title; every numeric handler below does nothing unless it is
    ''' True.
    ''' </summary>
    Private isHikovi As Boolean
    ''' <summary>
    ''' Supplies the duplicate-check setting and lookup; when it is Nothing, no duplicate check is
    ''' done.
    ''' </summary>
    Private m_Good As Goods

    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="meantForLotLocation">For lot location double click</param>
    ''' <param name="good"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal meantForLotLocation As Boolean,
                   Optional ByVal good As Goods = Nothing)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        forLotLocation = meantForLotLocation

        m_Good = good

        ' This runs after InitializeComponent so the labels it retitles already exist.
        If meantForLotLocation Then
            AdaptUIControlsForLotLocation()
        End If
    End Sub

    Public Property Catalog3 As String
        Get
            ' A Nothing value is replaced with an empty string and stored, so Load can take Length
            ' and call Insert without a null check.
            If String.IsNullOrEmpty(_catalog3) Then
                _catalog3 = String.Empty
            End If
            Return _catalog3
        End Get
        Set(value As String)
            _catalog3 = value
        End Set
    End Property


    Private Sub CatalogsForm_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' These are the same rules the Leave handlers use, applied to all six numeric boxes before
        ' the string is built, so the saved values do not depend on which boxes were left.
        If Me.isHikovi Then
            Dim valueDouble As Double

            'Validations for 'HIKOVI' form back trim when we save the changes
            'In case of the ParseDouble for the text box controls needs to be applied validations
            If Not Double.TryParse(tbMetro.Text, valueDouble) OrElse valueDouble > 999.9 OrElse valueDouble < 0 Then
                Me.tbMetro.Text = "0"
            Else
                Me.tbMetro.Text = Format(valueDouble, "##0.#")
            End If

            If Not Double.TryParse(tbBilla.Text, valueDouble) OrElse valueDouble > 999.9 OrElse valueDouble < 0 Then
                Me.tbBilla.Text = "0"
            Else
                Me.tbBilla.Text = Format(valueDouble, "##0.#")
            End If

            ' The third box keeps five decimals within 0 to 9.99999, e.g. 1.5 gives "1.50000";
            ' anything else resets to "0.00000".
            If Not Double.TryParse(tbKaufland.Text, valueDouble) OrElse valueDouble > 9.99999 OrElse valueDouble < 0 Then
                Me.tbKaufland.Text = "0.00000"
            Else
                Me.tbKaufland.Text = Format(valueDouble, "0.00000")
            End If

            If Not Double.TryParse(tbHit.Text, valueDouble) OrElse valueDouble > 999.99999 OrElse valueDouble < 0 Then
                Me.tbHit.Text = "0.00000"
            Else
                Me.tbHit.Text = Format(valueDouble, "##0.00000")
            End If

            ' These two boxes have no upper bound; Math.Round uses banker's rounding by default,
            ' so 2.5 gives "2" and 3.5 gives "4".
            If Not Double.TryParse(tbKarfur.Text, valueDouble) OrElse valueDouble < 0 Then
                Me.tbKarfur.Text = "0"
            Else
                Me.tbKarfur.Text = Math.Round(valueDouble, 0).ToString()
            End If

            If Not Double.TryParse(tbBaumaks.Text, valueDouble) OrElse valueDouble < 0 Then
                Me.tbBaumaks.Text = "0"
            Else
                Me.tbBaumaks.Text = Math.Round(valueDouble, 0).ToString()
            End If
        End If

        ' Runs in every mode, and only when FormClosing was not cancelled, so Catalog3 holds the
        ' edited values once the form has closed.
        Me.Catalog3 = ItemsService.GetCatalog3ChainFormattedString(tbMetro.Text,
                                                                   tbBilla.Text,
                                                                   tbKaufland.Text,
                                                                   tbKarfur.Text,
                                                                   tbBaumaks.Text,
                                                                   tbHit.Text,
                                                                   tbPiccadilly.Text,
                                                                   tbPlus.Text,
                                                                   tbMaxima.Text,
                                                                   tbMercator.Text,
                                                                   tbBricolage.Text,
                                                                   tbPraktiker.Text)
    End Sub

    Private Sub CatalogsForm_Load(ByVal sender As Object,
                                  ByVal e As EventArgs) Handles MyBase.Load

        ' An exact comparison with the form's title text; any other title leaves Hikovi mode off.
        Me.isHikovi = (Me.Text = "Параметри на плочките")

        ' The upper bound is evaluated once, so commas go in every 16 positions of the growing
        ' string, which cuts it into 15-character fields. For example, a 30-character string gets
        ' one comma at index 15, giving two 15-character parts. An empty string gets none.
        For i As Integer = 15 To (Catalog3.Length - 1) Step 16
            Catalog3 = Catalog3.Insert(i, ",")
        Next

        ' Commas already present in the stored text also split fields here; an empty Catalog3
        ' gives one empty element.
        Dim values As String() = Catalog3.Split(","c)

        ' The index picks the box. Elements beyond the twelfth are ignored, and boxes with no
        ' matching element keep their designer text.
        For i As Integer = 0 To values.Length - 1
            Select Case i
                Case 0
                    tbMetro.Text = values(i).Trim()
                Case 1
                    tbBilla.Text = values(i).Trim()
                Case 2
                    tbKaufland.Text = values(i).Trim()
                Case 3
                    tbKarfur.Text = values(i).Trim()
                Case 4
                    tbBaumaks.Text = values(i).Trim()
                Case 5
                    tbHit.Text = values(i).Trim()
                Case 6
                    tbPiccadilly.Text = values(i).Trim()
                Case 7
                    tbPlus.Text = values(i).Trim()
                Case 8
                    tbMaxima.Text = values(i).Trim()
                Case 9
                    tbMercator.Text = values(i).Trim()
                Case 10
                    tbBricolage.Text = values(i).Trim()
                Case 11
                    tbPraktiker.Text = values(i).Trim()
            End Select
        Next

        If Me.isHikovi Then
            'Adapt the UI and validations in case of Hikovi
            AdaptUIControlsForHikovi()
        End If

    End Sub

    ''' <summary>
    ''' In Hikovi mode the fourth and fifth boxes reject '.' and '-' keystrokes, which keeps them to
    ''' whole, non-negative numbers.
    ''' </summary>
    Private Sub tbBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbBaumaks.KeyPress, tbKarfur.KeyPress
        If Me.isHikovi Then
            If CStr(e.KeyChar) = "." OrElse CStr(e.KeyChar) = "-" Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub tbSize_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbBilla.Leave, tbMetro.Leave
        If Me.isHikovi Then
            'Accept only numeric values
            Dim currentTextBox As MITextBox = CType(sender, MITextBox)
            Dim valueDouble As Double

            ' The first two boxes share the 0 to 999.9 range and one-decimal format used on close.
            If Not Double.TryParse(currentTextBox.Text, valueDouble) OrElse valueDouble > 999.9 OrElse valueDouble < 0 Then
                currentTextBox.Text = "0"
            Else
                currentTextBox.Text = Format(valueDouble, "##0.#")
            End If
        End If
    End Sub

    Private Sub tbTileArea_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKaufland.Leave
        If Me.isHikovi Then
            'Accept only numeric values
            Dim valueDouble As Double

            ' The third box uses the same range as on close; out-of-range or unparsable text
            ' resets it to "0.00000".
            If Not Double.TryParse(tbKaufland.Text, valueDouble) OrElse valueDouble > 9.99999 OrElse valueDouble < 0 Then
                Me.tbKaufland.Text = "0.00000"
            Else
                Me.tbKaufland.Text = Format(valueDouble, "0.00000")
            End If
        End If
    End Sub

    Private Sub tbPalletArea_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHit.Leave
        If Me.isHikovi Then
            'Accept only numeric values
            Dim valueDouble As Double
            ' The sixth box allows up to 999.99999 and is always shown with five decimals.
            If Not Double.TryParse(tbHit.Text, valueDouble) OrElse valueDouble > 999.99999 OrElse valueDouble < 0 Then
                Me.tbHit.Text = "0.00000"
            Else
                Me.tbHit.Text = Format(valueDouble, "##0.00000")
            End If
        End If
    End Sub

    Private Sub tbBox_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbKarfur.Leave, tbBaumaks.Leave
        If Me.isHikovi Then
            'Accept only numeric values
            Dim currentTextBox As MITextBox = CType(sender, MITextBox)
            Dim valueDouble As Double
            ' Negative or unparsable input becomes "0"; any other value is rounded to a whole
            ' number.
            If Not Double.TryParse(currentTextBox.Text, valueDouble) OrElse valueDouble < 0 Then
                currentTextBox.Text = "0"
            Else
                currentTextBox.Text = Math.Round(valueDouble, 0).ToString()
            End If
        End If
    End Sub


    ''' <summary>
    ''' Runs before FormClosed; setting Cancel keeps the form open and skips the rebuild of
    ''' Catalog3.
    ''' </summary>
    Private Sub CatalogsForm_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing

        ' The box order matches the field order used in Load and FormClosed.
        Dim arrayCatalogs As MITextBox() = New MITextBox() {tbMetro,
                                                       tbBilla,
                                                       tbKaufland,
                                                       tbKarfur,
                                                       tbBaumaks,
                                                       tbHit,
                                                       tbPiccadilly,
                                                       tbPlus,
                                                       tbMaxima,
                                                       tbMercator,
                                                       tbBricolage,
                                                       tbPraktiker}

        If Not ValidateCatalogs(arrayCatalogs) Then

            e.Cancel = True
        End If

    End Sub

#Region "Methods"
    ''' <summary>
    ''' Changes the catalog's text for Lot Location
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AdaptUIControlsForLotLocation()

        ' Each label takes the lot-location resource whose suffix is its position, from 1 to 12.
        lbMetro.Text = GetResource("strLotLocation1")
        lbBilla.Text = GetResource("strLotLocation2")
        lbKaufland.Text = GetResource("strLotLocation3")
        lbKarfur.Text = GetResource("strLotLocation4")
        lbBaumaks.Text = GetResource("strLotLocation5")
        lbHit.Text = GetResource("strLotLocation6")
        lbPiccadilly.Text = GetResource("strLotLocation7")
        lbPlus.Text = GetResource("strLotLocation8")
        lbMaxima.Text = GetResource("strLotLocation9")
        lbMercator.Text = GetResource("strLotLocation10")
        lbBricolage.Text = GetResource("strLotLocation11")
        lbPraktiker.Text = GetResource("strLotLocation12")


    End Sub

    ''' <summary>
    ''' Changes the catalog's validations in case of Hikovi
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub AdaptUIControlsForHikovi()
        ' Each MaxLength is the width of the largest value the matching Leave rule accepts:
        ' "999.9" is 5 characters, "9.99999" is 7 and "999.99999" is 9.
        Me.tbMetro.TextAlign = HorizontalAlignment.Right
        Me.tbMetro.NumbersOnly = True
        Me.tbMetro.MaxLength = 5

        Me.tbBilla.TextAlign = HorizontalAlignment.Right
        Me.tbBilla.NumbersOnly = True
        Me.tbBilla.MaxLength = 5

        Me.tbKaufland.TextAlign = HorizontalAlignment.Right
        Me.tbKaufland.NumbersOnly = True
        Me.tbKaufland.MaxLength = 7

        ' The fourth and fifth boxes get no MaxLength here, matching their rule, which has no
        ' upper bound.
        Me.tbKarfur.TextAlign = HorizontalAlignment.Right
        Me.tbKarfur.NumbersOnly = True

        Me.tbBaumaks.TextAlign = HorizontalAlignment.Right
        Me.tbBaumaks.NumbersOnly = True

        Me.tbHit.TextAlign = HorizontalAlignment.Right
        Me.tbHit.NumbersOnly = True
        Me.tbHit.MaxLength = 9
    End Sub


    ''' <summary>
    ''' Validates catalogs depending on the settings in configuration
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function ValidateCatalogs(ByRef arrayCatalogs As MITextBox()) As Boolean

        ' The check is skipped in Hikovi mode, in lot-location mode, without a good, or when the
        ' setting is DontCheck.
        If Me.isHikovi OrElse Me.forLotLocation OrElse m_Good Is Nothing OrElse m_Good.Config.GoodDuplicateCatalog = CheckMatching.DontCheck Then

            Return True

        Else

            Dim messageString As String = String.Empty

            For Each item As Controls.MITextBox In arrayCatalogs

                ' Every box is checked against other goods, with the current good's ID passed to
                ' the lookup.
                If m_Good.IsCatalogDuplicated(item.Text.Trim(), m_Good.Good.ID) Then

                    messageString = GetResource("strErrCatalog")

                    ' In Ask mode a Yes answer lets the box through, and the loop goes on to the
                    ' next one.
                    If m_Good.Config.GoodDuplicateCatalog = CheckMatching.Ask Then

                        Dim dr As MIMessageBox.DialogResult = MIMessageBox.Show(messageString,
                                                                                GetResource("strWarning"),
                                                                                MIMessageBox.MIMessageBoxButtons.YesNo,
                                                                                MIMessageBox.MIMessageBoxIcon.None,
                                                                                GetResource("strDontAskMeAgain"),
                                                                                False)

                        ' Yes with the "don't ask again" box ticked saves DontCheck. Later
                        ' duplicates in this loop then match neither branch and are accepted.
                        If dr = MIMessageBox.DialogResult.Yes AndAlso MIMessageBox.CheckBoxChecked Then
                            m_Good.Config.GoodDuplicateCatalog = CheckMatching.DontCheck
                            m_Good.Config.SaveChanges(m_Good.dbApp)

                        ElseIf dr = MIMessageBox.DialogResult.No Then
                            ' No with the box ticked saves Prevent for future checks. Either way,
                            ' the offending box gets focus and closing is cancelled.
                            If MIMessageBox.CheckBoxChecked Then
                                m_Good.Config.GoodDuplicateCatalog = CheckMatching.Prevent
                                m_Good.Config.SaveChanges(m_Good.dbApp)
                            End If

                            item.SelectAll()
                            item.Focus()
                            Return False
                        End If


                    ElseIf m_Good.Config.GoodDuplicateCatalog = CheckMatching.Prevent Then

                        ' Prevent mode shows a red status message instead of a dialog and stops at
                        ' the first duplicate box.
                        SetMDITempStatusWithColor.Invoke(GetResource("strErrDuplicateCatalog"), Drawing.Color.Red)
                        item.SelectAll()
                        item.Focus()
                        Return False

                    End If
                End If
            Next
            ' Reached when no box was rejected, including duplicates that were accepted through
            ' Yes.
            Return True
        End If

    End Function

#End Region

End Class
End Namespace
