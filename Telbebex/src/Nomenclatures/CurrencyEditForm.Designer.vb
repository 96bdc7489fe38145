Namespace Nomenclatures
Partial Class CurrencyEditForm
    Inherits Telbebex.Nomenclatures.NomenclaturesEditForm

	'Form overrides dispose to clean up the component list.
	Protected Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing AndAlso components IsNot Nothing Then
			components.Dispose()
		End If
		MyBase.Dispose(disposing)
	End Sub
	Friend WithEvents tbpBasic As System.Windows.Forms.TabPage
	Friend WithEvents lblDescription As Telbebex.Controls.MILabel
	Friend WithEvents lblRate As Telbebex.Controls.MILabel
	Friend WithEvents lblCurrAbbrev As Telbebex.Controls.MILabel
	Friend WithEvents tbDescription As Telbebex.Controls.MITextBox
	Friend WithEvents tbCurrRate As Telbebex.Controls.MITextBox
	Friend WithEvents tbCurrAbbrev As Telbebex.Controls.MITextBox

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> _
	Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Me.tbpBasic = New System.Windows.Forms.TabPage()
		Me.lblDescription = New Telbebex.Controls.MILabel()
		Me.lblRate = New Telbebex.Controls.MILabel()
		Me.lblCurrAbbrev = New Telbebex.Controls.MILabel()
		Me.tbDescription = New Telbebex.Controls.MITextBox(Me.components)
		Me.tbCurrRate = New Telbebex.Controls.MITextBox(Me.components)
		Me.tbCurrAbbrev = New Telbebex.Controls.MITextBox(Me.components)
		Me.tbpGroups.SuspendLayout()
		Me.tabNomenclatures.SuspendLayout()
		Me.tbpBasic.SuspendLayout()
		Me.SuspendLayout()
		'
		'btnSave
		'
		Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.btnSave.Text = "NOT TRANSLATED"
		Me.btnSave.UseVisualStyleBackColor = False
		'
		'btnDeleteGroup
		'
		Me.btnDeleteGroup.Text = "NOT TRANSLATED"
		'
		'btnEditGroup
		'
		Me.btnEditGroup.Text = "NOT TRANSLATED"
		'
		'btnNewGroup
		'
		Me.btnNewGroup.Text = "NOT TRANSLATED"
		'
		'trvGroups
		'
		Me.trvGroups.LineColor = System.Drawing.Color.Black
		'
		'btnCancel
		'
		Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
		Me.btnCancel.Text = "NOT TRANSLATED"
		Me.btnCancel.UseVisualStyleBackColor = False
		'
		'tbpGroups
		'
		Me.tbpGroups.Text = "Групи"
		'
		'tabNomenclatures
		'
		Me.tabNomenclatures.Controls.Add(Me.tbpBasic)
		Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpBasic, 0)
		Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpGroups, 0)
		'
		'tbpBasic
		'
		Me.tbpBasic.Controls.Add(Me.lblDescription)
		Me.tbpBasic.Controls.Add(Me.lblRate)
		Me.tbpBasic.Controls.Add(Me.lblCurrAbbrev)
		Me.tbpBasic.Controls.Add(Me.tbDescription)
		Me.tbpBasic.Controls.Add(Me.tbCurrRate)
		Me.tbpBasic.Controls.Add(Me.tbCurrAbbrev)
		Me.tbpBasic.Location = New System.Drawing.Point(4, 22)
		Me.tbpBasic.Name = "tbpBasic"
		Me.tbpBasic.Size = New System.Drawing.Size(418, 199)
		Me.tbpBasic.TabIndex = 3
		Me.tbpBasic.Text = "Основна информация"
		'
		'lblDescription
		'
		Me.lblDescription.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblDescription.Location = New System.Drawing.Point(33, 114)
		Me.lblDescription.Name = "lblDescription"
		Me.lblDescription.Size = New System.Drawing.Size(129, 16)
		Me.lblDescription.TabIndex = 11
		Me.lblDescription.Text = "NOT TRANSLATED"
		'
		'lblRate
		'
		Me.lblRate.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblRate.Location = New System.Drawing.Point(33, 90)
		Me.lblRate.Name = "lblRate"
		Me.lblRate.Size = New System.Drawing.Size(129, 16)
		Me.lblRate.TabIndex = 10
		Me.lblRate.Text = "NOT TRANSLATED"
		'
		'lblCurrAbbrev
		'
		Me.lblCurrAbbrev.ImeMode = System.Windows.Forms.ImeMode.NoControl
		Me.lblCurrAbbrev.Location = New System.Drawing.Point(33, 66)
		Me.lblCurrAbbrev.Name = "lblCurrAbbrev"
		Me.lblCurrAbbrev.Size = New System.Drawing.Size(129, 16)
		Me.lblCurrAbbrev.TabIndex = 9
		Me.lblCurrAbbrev.Text = "NOT TRANSLATED"
		'
		'tbDescription
		'
		Me.tbDescription.Browse_Button = Nothing
		Me.tbDescription.BrowseButton = False
		Me.tbDescription.Cue = Nothing
		Me.tbDescription.EnableEmpty = False
		Me.tbDescription.IsOperational = False
		Me.tbDescription.Location = New System.Drawing.Point(165, 111)
		Me.tbDescription.MaxLength = 40
		Me.tbDescription.Name = "tbDescription"
		Me.tbDescription.NumbersOnly = False
		Me.tbDescription.Size = New System.Drawing.Size(222, 20)
		Me.tbDescription.TabIndex = 8
		'
		'tbCurrRate
		'
		Me.tbCurrRate.Browse_Button = Nothing
		Me.tbCurrRate.BrowseButton = False
		Me.tbCurrRate.Cue = Nothing
		Me.tbCurrRate.EnableEmpty = False
		Me.tbCurrRate.IsOperational = False
		Me.tbCurrRate.Location = New System.Drawing.Point(165, 87)
		Me.tbCurrRate.MaxLength = 10
		Me.tbCurrRate.Name = "tbCurrRate"
		Me.tbCurrRate.NumbersOnly = True
		Me.tbCurrRate.Size = New System.Drawing.Size(72, 20)
		Me.tbCurrRate.TabIndex = 7
		'
		'tbCurrAbbrev
		'
		Me.tbCurrAbbrev.Browse_Button = Nothing
		Me.tbCurrAbbrev.BrowseButton = False
		Me.tbCurrAbbrev.Cue = Nothing
		Me.tbCurrAbbrev.EnableEmpty = False
		Me.tbCurrAbbrev.IsOperational = False
		Me.tbCurrAbbrev.Location = New System.Drawing.Point(165, 63)
		Me.tbCurrAbbrev.MaxLength = 3
		Me.tbCurrAbbrev.Name = "tbCurrAbbrev"
		Me.tbCurrAbbrev.NumbersOnly = False
		Me.tbCurrAbbrev.Size = New System.Drawing.Size(72, 20)
		Me.tbCurrAbbrev.TabIndex = 6
		'
		'CurrencyEditForm
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(442, 290)
		Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.bg_BG
		Me.Name = "CurrencyEditForm"
		Me.Text = "NOT TRANSLATED"
		Telbebex.Resources.Dictionary.ApplyResources(Me)
		Me.tbpGroups.ResumeLayout(False)
		Me.tabNomenclatures.ResumeLayout(False)
		Me.tbpBasic.ResumeLayout(False)
		Me.tbpBasic.PerformLayout()
		Me.ResumeLayout(False)

	End Sub

End Class
End Namespace
