' A dialog for adding or editing one currency record (abbreviation, description and exchange
' rate), filling in hooks of NomenclaturesEditForm. FillEditFields copies the record in m_Currency
' into the text boxes, and ValidateFields copies them back. ValidateData then checks that the
' stored abbreviation is not used by another row in the table, so it relies on ValidateFields
' having run first. On load, record ID 1 gets a fixed rate of 1.0000 that cannot be edited, and
' layout is adjusted for some languages.
Imports Telbebex.Common
Imports Telbebex.Common.DigitalConverter
Imports Telbebex.Controls.MIMessageBox
Imports Telbebex.DatabaseObjects
Imports Telbebex.Resources.Dictionary
Imports Telbebex.Resources.MILocalizableForm

Imports Telbebex.Common.CommonModule

Namespace Nomenclatures
Public Class CurrencyEditForm

    Inherits NomenclaturesEditForm

#Region "Private Members"

	''' <summary>
	''' Record being edited; its an part is both the source of FillEditFields and the target of
	''' ValidateFields.
	''' </summary>
	Private m_Currency As Currency

#End Region

    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call
    End Sub

	Protected Overrides Function ValidateFields() As Boolean
		'Check Fields
		If tbCurrAbbrev.Text = String.Empty Then
            Telbebex.Controls.MIMessageBox.Show(GetResource("strEnterNameCurrency"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
    		' The first tab is selected so the abbreviation box is visible before it takes focus.
    		Me.tabNomenclatures.SelectedIndex = 0
	    	tbCurrAbbrev.Focus()
            Return False
        Else
            ' RTrim drops only trailing spaces; leading spaces are stored as typed.
            m_Currency.an.Currency = RTrim(tbCurrAbbrev.Text)
            m_Currency.an.Description = RTrim(tbDescription.Text)
            m_Currency.an.ExchangeRate = CDbl(tbCurrRate.Text)

            Return True
        End If
    End Function 'ValidateFields

    Protected Overrides Function ValidateData() As Boolean
        'Check Data
        Dim strAnd As String

        If Me.Action = ActionType.Edit Then
            ' When editing ID 5 this gives " AND ID <> 5", so the record's own unchanged
            ' abbreviation is not reported as a duplicate.
            strAnd = " AND ID <> " & CStr(m_Currency.NomenclatureID)
        Else
            strAnd = String.Empty
        End If

        ' A non-empty result means some other row already has this abbreviation; the value comes
        ' from ValidateFields.
        If CStr(m_Currency.DatabaseApplication.ExecuteScalar("SELECT Currency FROM " & m_Currency.TableName & " WHERE Currency = ?" & strAnd, m_Currency.an.Currency)) <> String.Empty Then
            Telbebex.Controls.MIMessageBox.Show(GetResource("strErrNameCurrency"), GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Error)
            Me.tabNomenclatures.SelectedIndex = 0
            Me.tbCurrAbbrev.SelectAll()
            Me.tbCurrAbbrev.Focus()
            Return False
        Else
            Return True
        End If
    
    End Function '//ValidateData

    Protected Overrides Function AddErrorMessage() As String
        Return GetResource("strAddErrorCurrency")
    End Function

    Protected Overrides Sub SerializationRestore()

        Serialization.Restore("CurrenciesEdit.dat", Me)

        ' The first tab is forced after restoring, whatever tab the saved state held.
        tabNomenclatures.SelectedIndex = 0

    End Sub '//SerializationRestore

    Protected Overrides Sub SerializationSave()

        Serialization.Save("CurrenciesEdit.dat", Me)

    End Sub '//SerializationSave

    Protected Overrides Sub FillEditFields()
        Me.tbCurrAbbrev.Text = m_Currency.an.Currency.Trim
        Me.tbDescription.Text = m_Currency.an.Description.Trim
        ' For example, a rate of 1.5 is shown as "1.50000" and 0.25 as "0.25000".
        Me.tbCurrRate.Text = Format(m_Currency.an.ExchangeRate, "#0.00000")
    End Sub

    Protected Overrides Sub InitHelp()

        'Help Init
        If Me.Action = ActionType.Add Then
            SetHelpKeyword(Me, GetResource("strHelpNewCurrency"))
        Else
            SetHelpKeyword(Me, GetResource("strHelpEditCurrency"))
        End If

    End Sub

    Protected Overrides Sub InitFormControls()
        ' Only new records get this title; edits keep the existing caption.
        If Action = ActionType.Add Then Me.Text = GetResource("strHelpNewCurrency")

    End Sub

    Private Sub LocalizeControlsByLanguage()
        Select Case Config.Language
            Case TLanguage.bgBulgarian
                ' For Bulgarian the rate label is made 26 px tall and moved up 3 px.
                Me.lblRate.Height = 26
                Me.lblRate.Location = New System.Drawing.Point(Me.lblRate.Location.X, Me.lblRate.Location.Y - 3)
            Case TLanguage.rsRussian
                ' For Russian both buttons are widened to 85 px, and Save moves 10 px left.
                Me.btnSave.Width = 85
                Me.btnCancel.Width = 85
                Me.btnSave.Location = New System.Drawing.Point(Me.btnSave.Location.X - 10, Me.btnSave.Location.Y)
                Me.btnCancel.Location = New System.Drawing.Point(Me.btnCancel.Location.X, Me.btnCancel.Location.Y)
            Case Else
        End Select
    End Sub

    Private Sub CurrenciesEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LocalizeControlsByLanguage()

        If Me.Action = ActionType.Add Then
            Me.tbCurrRate.Text = "1.0000"
        End If

        'Disabled rate change for the base currency
        If m_Currency.an.ID = 1 Then
            Me.tbCurrRate.Enabled = False
            Me.tbCurrRate.Text = "1.0000"
        End If
    End Sub

    Private Sub TbCurrRate_LostFocus(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The text of whichever TextBox raised the event is replaced with the FormatDigit result.
        CType(sender, TextBox).Text = FormatDigit(CType(sender, TextBox).Text, "8")
    End Sub

End Class
End Namespace
