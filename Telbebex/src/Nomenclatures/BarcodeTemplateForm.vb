Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Nomenclatures

    ''' <summary>
    ''' Makes a barcode template for the good with code CodeIdentifier: the digits are fixed (the
    ''' good's code among them), W the weight, $ the price, L the lot, N the serial number, S the
    ''' storage place, PD/PM/PY(YY) and ED/EM/EY(YY) the production and expiry dates, C the check
    ''' digit. OK gives the checked template in Template.
    ''' </summary>
    Public Class BarcodeTemplateForm
        Inherits MIForm

        Friend WithEvents lblTemplate As MILabel
        Friend WithEvents cmbTemplate As MIComboBox
        Friend WithEvents lblTemplateHelp As MILabel
        Friend WithEvents btnOK As MIButton
        Friend WithEvents btnCancel As MIButton

        ''' <summary>
        ''' Read only by the Load handler, so setting CodeIdentifier after the form has loaded does
        ''' not change the offered layouts.
        ''' </summary>
        Private m_CodeIdentifier As String = String.Empty
        ''' <summary>
        ''' Stays empty unless OK passes validation, and Cancel leaves it as it was.
        ''' </summary>
        Private m_Template As String = String.Empty

        Public Sub New()
            InitializeComponent()
        End Sub

        Public Property CodeIdentifier() As String
            Get
                Return m_CodeIdentifier
            End Get
            Set(ByVal value As String)
                ' Nothing is stored as an empty string, so the Load handler can call Trim on it
                ' without a null check.
                m_CodeIdentifier = If(value, String.Empty)
            End Set
        End Property

        Public ReadOnly Property Template() As String
            Get
                Return m_Template
            End Get
        End Property

        ''' <summary>
        ''' The usual layouts, filled with the good's code (five digits, "00001" without a numeric
        ''' code).
        ''' </summary>
        Private Sub BarcodeTemplateForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Fallback used when the identifier is blank or MINumericParse rejects it.
            Dim code As String = "00001"
            Dim number As Double
            If MINumericParse(m_CodeIdentifier, number) AndAlso m_CodeIdentifier.Trim() <> String.Empty Then
                ' Pads on the left and keeps the first five characters, e.g. "42" gives "00042"
                ' and "1234567" gives "12345".
                code = m_CodeIdentifier.Trim().PadLeft(5, "0"c).Substring(0, 5)
            End If
            cmbTemplate.Items.Clear()
            cmbTemplate.Items.Add("28" & code & "WW.WWWC")
            cmbTemplate.Items.Add("27" & code & "$$$.$$C")
            cmbTemplate.Items.Add("29" & code & "WWWWWC")
            ' Preselects the first layout, but the combo box still lets the user type any other
            ' template.
            cmbTemplate.SelectedIndex = 0
            SetHelpKeyword(Me, Dictionary.GetResource("strHelpManageBarcodes"))
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            ' Trimming and upper-casing happen before validation, so a typed "28 ...wwc" is
            ' checked and stored in upper case.
            Dim template As String = cmbTemplate.Text.Trim().ToUpperInvariant()
            Dim result As TemplateValidationError = BarcodeSearchProvider.ValidateTemplate(template)
            If result <> TemplateValidationError.None Then
                ' The message key is "strTemplateError" followed by the enum member's name, so
                ' each error value needs a matching resource.
                MIMessageBox.Show(Dictionary.GetResource("strTemplateError" & result.ToString()), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                ' Keeps the dialog open with the text selected for correction, and Template keeps
                ' its earlier value.
                cmbTemplate.Focus()
                cmbTemplate.SelectAll()
                Exit Sub
            End If
            m_Template = template
            ' Callers should read Template only when the dialog returns OK.
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub InitializeComponent()
            Me.lblTemplate = New MILabel
            Me.cmbTemplate = New MIComboBox
            Me.lblTemplateHelp = New MILabel
            Me.btnOK = New MIButton
            Me.btnCancel = New MIButton
            Me.SuspendLayout()
            Me.lblTemplate.Location = New Point(12, 15)
            Me.lblTemplate.Name = "lblTemplate"
            Me.lblTemplate.Size = New Size(80, 16)
            Me.lblTemplate.Text = "NOT TRANSLATED"
            Me.cmbTemplate.Location = New Point(96, 12)
            Me.cmbTemplate.MaxLength = 50
            Me.cmbTemplate.Name = "cmbTemplate"
            Me.cmbTemplate.Size = New Size(236, 21)
            Me.cmbTemplate.TabIndex = 0
            Me.lblTemplateHelp.Location = New Point(12, 42)
            Me.lblTemplateHelp.Name = "lblTemplateHelp"
            Me.lblTemplateHelp.Size = New Size(320, 80)
            Me.lblTemplateHelp.Text = "NOT TRANSLATED"
            Me.btnOK.Location = New Point(176, 130)
            Me.btnOK.Name = "btnOK"
            Me.btnOK.Size = New Size(75, 23)
            Me.btnOK.TabIndex = 1
            Me.btnOK.Text = "NOT TRANSLATED"
            Me.btnCancel.DialogResult = DialogResult.Cancel
            Me.btnCancel.Location = New Point(257, 130)
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Size = New Size(75, 23)
            Me.btnCancel.TabIndex = 2
            Me.btnCancel.Text = "NOT TRANSLATED"
            Me.AcceptButton = Me.btnOK
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New Size(344, 164)
            Me.Controls.Add(Me.lblTemplate)
            Me.Controls.Add(Me.cmbTemplate)
            Me.Controls.Add(Me.lblTemplateHelp)
            Me.Controls.Add(Me.btnOK)
            Me.Controls.Add(Me.btnCancel)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "BarcodeTemplateForm"
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "NOT TRANSLATED"
            Dictionary.ApplyResources(Me)
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
