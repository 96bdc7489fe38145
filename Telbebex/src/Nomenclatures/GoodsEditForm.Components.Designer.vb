Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits NomenclaturesEditForm
    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tbpBasic = New System.Windows.Forms.TabPage
        Me.lblPrintName = New Telbebex.Controls.MILabel
        Me.tbPrintName = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblState = New Telbebex.Controls.MILabel
        Me.cmbState = New Telbebex.Controls.MIComboBox
        Me.btnPrintBarcodes = New Telbebex.Controls.MIButton
        Me.btnGenerateBarcode = New Telbebex.Controls.MIButton
        Me.btnGenerateCatalog = New Telbebex.Controls.MIButton
        Me.chbAutoGenerate = New Telbebex.Controls.MICheckBox
        Me.tbCatalog3 = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCatalog2 = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbBarcode3 = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbBarcode2 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDescription = New Telbebex.Controls.MILabel
        Me.lblCatalog = New Telbebex.Controls.MILabel
        Me.lblBarcode = New Telbebex.Controls.MILabel
        Me.lblName = New Telbebex.Controls.MILabel
        Me.lblCode = New Telbebex.Controls.MILabel
        Me.tbDescription = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCatalog1 = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbBarcode1 = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbName = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCode = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbpAdditional = New System.Windows.Forms.TabPage
        Me.lblLinkedItem = New Telbebex.Controls.MILabel
        Me.tbLinkedGood = New Telbebex.Controls.MITextBox(Me.components)
        Me.chbLabeledItem = New Telbebex.Controls.MICheckBox
        Me.btnNutritionCalc = New Telbebex.Controls.MIButton
        Me.cbVATGroup = New Telbebex.Controls.MIComboBox
        Me.lblVATGroup = New Telbebex.Controls.MILabel
        Me.tbNominalQtty = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbMinQtty = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbRatio = New Telbebex.Controls.MITextBox(Me.components)
        Me.cbType = New Telbebex.Controls.MIComboBox
        Me.cbMeasure2 = New Telbebex.Controls.MIComboBox
        Me.cbMeasure1 = New Telbebex.Controls.MIComboBox
        Me.lblNominalQtty = New Telbebex.Controls.MILabel
        Me.lblMinQtty = New Telbebex.Controls.MILabel
        Me.lblMeasure1 = New Telbebex.Controls.MILabel
        Me.lblGoodType = New Telbebex.Controls.MILabel
        Me.lblRatio = New Telbebex.Controls.MILabel
        Me.lblMeasure2 = New Telbebex.Controls.MILabel
        Me.tbpPrices = New System.Windows.Forms.TabPage
        Me.btnCopyPrice = New Telbebex.Controls.MIButton
        Me.lblPriceOut8 = New Telbebex.Controls.MILabel
        Me.tbPriceOut8 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut10 = New Telbebex.Controls.MILabel
        Me.tbPriceOut9 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut7 = New Telbebex.Controls.MILabel
        Me.tbPriceOut10 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut9 = New Telbebex.Controls.MILabel
        Me.tbPriceOut5 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut6 = New Telbebex.Controls.MILabel
        Me.tbPriceOut4 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut5 = New Telbebex.Controls.MILabel
        Me.tbPriceOut3 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut4 = New Telbebex.Controls.MILabel
        Me.tbPriceOut7 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut3 = New Telbebex.Controls.MILabel
        Me.tbPriceOut6 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut2 = New Telbebex.Controls.MILabel
        Me.tbPriceOut2 = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPriceOut1 = New Telbebex.Controls.MILabel
        Me.tbPriceOut1 = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbpGroups.SuspendLayout()
        Me.tabNomenclatures.SuspendLayout()
        Me.tbpBasic.SuspendLayout()
        Me.tbpAdditional.SuspendLayout()
        Me.tbpPrices.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnSave.Location = New System.Drawing.Point(155, 258)
        Me.btnSave.TabIndex = 26
        Me.btnSave.Text = "NOT TRANSLATED"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnDeleteGroup
        '
        Me.btnDeleteGroup.Location = New System.Drawing.Point(360, 64)
        Me.btnDeleteGroup.Text = "NOT TRANSLATED"
        '
        'btnEditGroup
        '
        Me.btnEditGroup.Location = New System.Drawing.Point(360, 36)
        Me.btnEditGroup.Text = "NOT TRANSLATED"
        '
        'btnNewGroup
        '
        Me.btnNewGroup.Location = New System.Drawing.Point(360, 8)
        Me.btnNewGroup.Text = "NOT TRANSLATED"
        '
        'trvGroups
        '
        Me.trvGroups.LineColor = System.Drawing.Color.Black
        Me.trvGroups.Size = New System.Drawing.Size(346, 204)
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.btnCancel.Location = New System.Drawing.Point(233, 258)
        Me.btnCancel.TabIndex = 27
        Me.btnCancel.Text = "NOT TRANSLATED"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'tbpGroups
        '
        Me.tbpGroups.Size = New System.Drawing.Size(444, 220)
        Me.tbpGroups.Text = "Групи"
        '
        'tabNomenclatures
        '
        Me.tabNomenclatures.Controls.Add(Me.tbpBasic)
        Me.tabNomenclatures.Controls.Add(Me.tbpAdditional)
        Me.tabNomenclatures.Controls.Add(Me.tbpPrices)
        Me.tabNomenclatures.Size = New System.Drawing.Size(452, 246)
        Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpPrices, 0)
        Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpAdditional, 0)
        Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpBasic, 0)
        Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpGroups, 0)
        '
        'tbpBasic
        '
        Me.tbpBasic.Controls.Add(Me.lblPrintName)
        Me.tbpBasic.Controls.Add(Me.tbPrintName)
        Me.tbpBasic.Controls.Add(Me.lblState)
        Me.tbpBasic.Controls.Add(Me.cmbState)
        Me.tbpBasic.Controls.Add(Me.btnPrintBarcodes)
        Me.tbpBasic.Controls.Add(Me.btnGenerateBarcode)
        Me.tbpBasic.Controls.Add(Me.btnGenerateCatalog)
        Me.tbpBasic.Controls.Add(Me.chbAutoGenerate)
        Me.tbpBasic.Controls.Add(Me.tbCatalog3)
        Me.tbpBasic.Controls.Add(Me.tbCatalog2)
        Me.tbpBasic.Controls.Add(Me.tbBarcode3)
        Me.tbpBasic.Controls.Add(Me.tbBarcode2)
        Me.tbpBasic.Controls.Add(Me.lblDescription)
        Me.tbpBasic.Controls.Add(Me.lblCatalog)
        Me.tbpBasic.Controls.Add(Me.lblBarcode)
        Me.tbpBasic.Controls.Add(Me.lblName)
        Me.tbpBasic.Controls.Add(Me.lblCode)
        Me.tbpBasic.Controls.Add(Me.tbDescription)
        Me.tbpBasic.Controls.Add(Me.tbCatalog1)
        Me.tbpBasic.Controls.Add(Me.tbBarcode1)
        Me.tbpBasic.Controls.Add(Me.tbName)
        Me.tbpBasic.Controls.Add(Me.tbCode)
        Me.tbpBasic.Location = New System.Drawing.Point(4, 22)
        Me.tbpBasic.Name = "tbpBasic"
        Me.tbpBasic.Size = New System.Drawing.Size(444, 220)
        Me.tbpBasic.TabIndex = 3
        Me.tbpBasic.Text = "Основна"
        '
        'lblPrintName
        '
        Me.lblPrintName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPrintName.Location = New System.Drawing.Point(6, 58)
        Me.lblPrintName.Name = "lblPrintName"
        Me.lblPrintName.Size = New System.Drawing.Size(100, 32)
        Me.lblPrintName.TabIndex = 43
        Me.lblPrintName.Text = "NOT TRANSLATED"
        Me.lblPrintName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbPrintName
        '
        Me.tbPrintName.Browse_Button = Nothing
        Me.tbPrintName.BrowseButton = False
        Me.tbPrintName.Cue = Nothing
        Me.tbPrintName.EnableEmpty = False
        Me.tbPrintName.IsOperational = False
        Me.tbPrintName.Location = New System.Drawing.Point(110, 64)
        Me.tbPrintName.MaxLength = 255
        Me.tbPrintName.Name = "tbPrintName"
        Me.tbPrintName.NumbersOnly = False
        Me.tbPrintName.Size = New System.Drawing.Size(325, 20)
        Me.tbPrintName.TabIndex = 2
        '
        'lblState
        '
        Me.lblState.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblState.Location = New System.Drawing.Point(6, 161)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(100, 16)
        Me.lblState.TabIndex = 41
        Me.lblState.Text = "NOT TRANSLATED"
        '
        'cmbState
        '
        Me.cmbState.BackColor = System.Drawing.Color.White
        Me.cmbState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbState.ForeColor = System.Drawing.Color.Black
        Me.cmbState.ItemHeight = 13
        Me.cmbState.Location = New System.Drawing.Point(110, 160)
        Me.cmbState.MaxLength = 255
        Me.cmbState.Name = "cmbState"
        Me.cmbState.Size = New System.Drawing.Size(325, 21)
        Me.cmbState.TabIndex = 11
        '
        'btnPrintBarcodes
        '
        Me.btnPrintBarcodes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnPrintBarcodes.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnPrintBarcodes.IsComboButton = False
        Me.btnPrintBarcodes.Location = New System.Drawing.Point(110, 183)
        Me.btnPrintBarcodes.Name = "btnPrintBarcodes"
        Me.btnPrintBarcodes.Size = New System.Drawing.Size(325, 24)
        Me.btnPrintBarcodes.TabIndex = 11
        Me.btnPrintBarcodes.Text = "NOT TRANSLATED"
        Me.btnPrintBarcodes.Visible = False
        '
        'btnGenerateBarcode
        '
        Me.btnGenerateBarcode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGenerateBarcode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnGenerateBarcode.IsComboButton = False
        Me.btnGenerateBarcode.Location = New System.Drawing.Point(412, 88)
        Me.btnGenerateBarcode.Name = "btnGenerateBarcode"
        Me.btnGenerateBarcode.Size = New System.Drawing.Size(24, 20)
        Me.btnGenerateBarcode.TabIndex = 6
        Me.btnGenerateBarcode.Text = "NOT TRANSLATED"
        '
        'btnGenerateCatalog
        '
        Me.btnGenerateCatalog.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGenerateCatalog.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnGenerateCatalog.IsComboButton = False
        Me.btnGenerateCatalog.Location = New System.Drawing.Point(412, 112)
        Me.btnGenerateCatalog.Name = "btnGenerateCatalog"
        Me.btnGenerateCatalog.Size = New System.Drawing.Size(24, 20)
        Me.btnGenerateCatalog.TabIndex = 10
        Me.btnGenerateCatalog.Text = "NOT TRANSLATED"
        '
        'chbAutoGenerate
        '
        Me.chbAutoGenerate.AutoSize = True
        Me.chbAutoGenerate.Location = New System.Drawing.Point(215, 19)
        Me.chbAutoGenerate.Name = "chbAutoGenerate"
        Me.chbAutoGenerate.Size = New System.Drawing.Size(124, 17)
        Me.chbAutoGenerate.TabIndex = 12
        Me.chbAutoGenerate.Text = "NOT TRANSLATED"
        Me.chbAutoGenerate.UseVisualStyleBackColor = True
        '
        'tbCatalog3
        '
        Me.tbCatalog3.Browse_Button = Nothing
        Me.tbCatalog3.BrowseButton = False
        Me.tbCatalog3.Cue = Nothing
        Me.tbCatalog3.EnableEmpty = False
        Me.tbCatalog3.IsOperational = False
        Me.tbCatalog3.Location = New System.Drawing.Point(327, 112)
        Me.tbCatalog3.MaxLength = 255
        Me.tbCatalog3.Name = "tbCatalog3"
        Me.tbCatalog3.NumbersOnly = False
        Me.tbCatalog3.Size = New System.Drawing.Size(84, 20)
        Me.tbCatalog3.TabIndex = 9
        '
        'tbCatalog2
        '
        Me.tbCatalog2.Browse_Button = Nothing
        Me.tbCatalog2.BrowseButton = False
        Me.tbCatalog2.Cue = Nothing
        Me.tbCatalog2.EnableEmpty = False
        Me.tbCatalog2.IsOperational = False
        Me.tbCatalog2.Location = New System.Drawing.Point(211, 112)
        Me.tbCatalog2.MaxLength = 255
        Me.tbCatalog2.Name = "tbCatalog2"
        Me.tbCatalog2.NumbersOnly = False
        Me.tbCatalog2.Size = New System.Drawing.Size(114, 20)
        Me.tbCatalog2.TabIndex = 8
        '
        'tbBarcode3
        '
        Me.tbBarcode3.Browse_Button = Nothing
        Me.tbBarcode3.BrowseButton = False
        Me.tbBarcode3.Cue = Nothing
        Me.tbBarcode3.EnableEmpty = False
        Me.tbBarcode3.IsOperational = False
        Me.tbBarcode3.Location = New System.Drawing.Point(327, 88)
        Me.tbBarcode3.MaxLength = 255
        Me.tbBarcode3.Name = "tbBarcode3"
        Me.tbBarcode3.NumbersOnly = False
        Me.tbBarcode3.Size = New System.Drawing.Size(84, 20)
        Me.tbBarcode3.TabIndex = 5
        '
        'tbBarcode2
        '
        Me.tbBarcode2.Browse_Button = Nothing
        Me.tbBarcode2.BrowseButton = False
        Me.tbBarcode2.Cue = Nothing
        Me.tbBarcode2.EnableEmpty = False
        Me.tbBarcode2.IsOperational = False
        Me.tbBarcode2.Location = New System.Drawing.Point(211, 88)
        Me.tbBarcode2.MaxLength = 255
        Me.tbBarcode2.Name = "tbBarcode2"
        Me.tbBarcode2.NumbersOnly = False
        Me.tbBarcode2.Size = New System.Drawing.Size(114, 20)
        Me.tbBarcode2.TabIndex = 4
        '
        'lblDescription
        '
        Me.lblDescription.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDescription.Location = New System.Drawing.Point(6, 138)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(100, 16)
        Me.lblDescription.TabIndex = 39
        Me.lblDescription.Text = "NOT TRANSLATED"
        '
        'lblCatalog
        '
        Me.lblCatalog.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCatalog.Location = New System.Drawing.Point(6, 114)
        Me.lblCatalog.Name = "lblCatalog"
        Me.lblCatalog.Size = New System.Drawing.Size(100, 16)
        Me.lblCatalog.TabIndex = 38
        Me.lblCatalog.Text = "NOT TRANSLATED"
        '
        'lblBarcode
        '
        Me.lblBarcode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBarcode.Location = New System.Drawing.Point(6, 90)
        Me.lblBarcode.Name = "lblBarcode"
        Me.lblBarcode.Size = New System.Drawing.Size(100, 16)
        Me.lblBarcode.TabIndex = 37
        Me.lblBarcode.Text = "NOT TRANSLATED"
        '
        'lblName
        '
        Me.lblName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblName.Location = New System.Drawing.Point(6, 42)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(100, 16)
        Me.lblName.TabIndex = 36
        Me.lblName.Text = "NOT TRANSLATED"
        '
        'lblCode
        '
        Me.lblCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCode.Location = New System.Drawing.Point(6, 18)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(100, 16)
        Me.lblCode.TabIndex = 35
        Me.lblCode.Text = "NOT TRANSLATED"
        '
        'tbDescription
        '
        Me.tbDescription.Browse_Button = Nothing
        Me.tbDescription.BrowseButton = False
        Me.tbDescription.Cue = Nothing
        Me.tbDescription.EnableEmpty = False
        Me.tbDescription.IsOperational = False
        Me.tbDescription.Location = New System.Drawing.Point(110, 136)
        Me.tbDescription.MaxLength = 255
        Me.tbDescription.Name = "tbDescription"
        Me.tbDescription.NumbersOnly = False
        Me.tbDescription.Size = New System.Drawing.Size(325, 20)
        Me.tbDescription.TabIndex = 10
        '
        'tbCatalog1
        '
        Me.tbCatalog1.Browse_Button = Nothing
        Me.tbCatalog1.BrowseButton = False
        Me.tbCatalog1.Cue = Nothing
        Me.tbCatalog1.EnableEmpty = False
        Me.tbCatalog1.IsOperational = False
        Me.tbCatalog1.Location = New System.Drawing.Point(110, 112)
        Me.tbCatalog1.MaxLength = 255
        Me.tbCatalog1.Name = "tbCatalog1"
        Me.tbCatalog1.NumbersOnly = False
        Me.tbCatalog1.Size = New System.Drawing.Size(98, 20)
        Me.tbCatalog1.TabIndex = 7
        '
        'tbBarcode1
        '
        Me.tbBarcode1.Browse_Button = Nothing
        Me.tbBarcode1.BrowseButton = False
        Me.tbBarcode1.Cue = Nothing
        Me.tbBarcode1.EnableEmpty = False
        Me.tbBarcode1.IsOperational = False
        Me.tbBarcode1.Location = New System.Drawing.Point(110, 88)
        Me.tbBarcode1.MaxLength = 255
        Me.tbBarcode1.Name = "tbBarcode1"
        Me.tbBarcode1.NumbersOnly = False
        Me.tbBarcode1.Size = New System.Drawing.Size(98, 20)
        Me.tbBarcode1.TabIndex = 3
        '
        'tbName
        '
        Me.tbName.Browse_Button = Nothing
        Me.tbName.BrowseButton = False
        Me.tbName.Cue = Nothing
        Me.tbName.EnableEmpty = False
        Me.tbName.IsOperational = False
        Me.tbName.Location = New System.Drawing.Point(110, 40)
        Me.tbName.MaxLength = 255
        Me.tbName.Name = "tbName"
        Me.tbName.NumbersOnly = False
        Me.tbName.Size = New System.Drawing.Size(325, 20)
        Me.tbName.TabIndex = 1
        '
        'tbCode
        '
        Me.tbCode.Browse_Button = Nothing
        Me.tbCode.BrowseButton = False
        Me.tbCode.Cue = Nothing
        Me.tbCode.EnableEmpty = False
        Me.tbCode.IsOperational = False
        Me.tbCode.Location = New System.Drawing.Point(110, 16)
        Me.tbCode.MaxLength = 255
        Me.tbCode.Name = "tbCode"
        Me.tbCode.NumbersOnly = False
        Me.tbCode.Size = New System.Drawing.Size(99, 20)
        Me.tbCode.TabIndex = 0
        '
        'tbpAdditional
        '
        Me.tbpAdditional.Controls.Add(Me.lblLinkedItem)
        Me.tbpAdditional.Controls.Add(Me.tbLinkedGood)
        Me.tbpAdditional.Controls.Add(Me.chbLabeledItem)
        Me.tbpAdditional.Controls.Add(Me.btnNutritionCalc)
        Me.tbpAdditional.Controls.Add(Me.cbVATGroup)
        Me.tbpAdditional.Controls.Add(Me.lblVATGroup)
        Me.tbpAdditional.Controls.Add(Me.tbNominalQtty)
        Me.tbpAdditional.Controls.Add(Me.tbMinQtty)
        Me.tbpAdditional.Controls.Add(Me.tbRatio)
        Me.tbpAdditional.Controls.Add(Me.cbType)
        Me.tbpAdditional.Controls.Add(Me.cbMeasure2)
        Me.tbpAdditional.Controls.Add(Me.cbMeasure1)
        Me.tbpAdditional.Controls.Add(Me.lblNominalQtty)
        Me.tbpAdditional.Controls.Add(Me.lblMinQtty)
        Me.tbpAdditional.Controls.Add(Me.lblMeasure1)
        Me.tbpAdditional.Controls.Add(Me.lblGoodType)
        Me.tbpAdditional.Controls.Add(Me.lblRatio)
        Me.tbpAdditional.Controls.Add(Me.lblMeasure2)
        Me.tbpAdditional.Location = New System.Drawing.Point(4, 22)
        Me.tbpAdditional.Name = "tbpAdditional"
        Me.tbpAdditional.Size = New System.Drawing.Size(444, 220)
        Me.tbpAdditional.TabIndex = 4
        Me.tbpAdditional.Text = "Допълнителна"
        '
        'lblLinkedItem
        '
        Me.lblLinkedItem.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLinkedItem.Location = New System.Drawing.Point(6, 188)
        Me.lblLinkedItem.Name = "lblLinkedItem"
        Me.lblLinkedItem.Size = New System.Drawing.Size(150, 16)
        Me.lblLinkedItem.TabIndex = 59
        Me.lblLinkedItem.Text = "NOT TRANSLATED"
        Me.lblLinkedItem.Visible = False
        '
        'tbLinkedGood
        '
        Me.tbLinkedGood.AcceptsReturn = True
        Me.tbLinkedGood.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbLinkedGood.BrowseButton = True
        Me.tbLinkedGood.Cue = Nothing
        Me.tbLinkedGood.EnableEmpty = False
        Me.tbLinkedGood.IsOperational = False
        Me.tbLinkedGood.Location = New System.Drawing.Point(160, 186)
        Me.tbLinkedGood.Name = "tbLinkedGood"
        Me.tbLinkedGood.NumbersOnly = False
        Me.tbLinkedGood.Size = New System.Drawing.Size(275, 20)
        Me.tbLinkedGood.TabIndex = 58
        Me.tbLinkedGood.Visible = False
        '
        'chbLabeledItem
        '
        Me.chbLabeledItem.AutoSize = True
        Me.chbLabeledItem.Location = New System.Drawing.Point(276, 17)
        Me.chbLabeledItem.Name = "chbLabeledItem"
        Me.chbLabeledItem.Size = New System.Drawing.Size(124, 17)
        Me.chbLabeledItem.TabIndex = 57
        Me.chbLabeledItem.Text = "NOT TRANSLATED"
        Me.chbLabeledItem.UseVisualStyleBackColor = True
        Me.chbLabeledItem.Visible = False
        '
        'btnNutritionCalc
        '
        Me.btnNutritionCalc.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNutritionCalc.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNutritionCalc.IsComboButton = False
        Me.btnNutritionCalc.Location = New System.Drawing.Point(160, 186)
        Me.btnNutritionCalc.Name = "btnNutritionCalc"
        Me.btnNutritionCalc.Size = New System.Drawing.Size(275, 24)
        Me.btnNutritionCalc.TabIndex = 56
        Me.btnNutritionCalc.Text = "NOT TRANSLATED"
        Me.btnNutritionCalc.Visible = False
        '
        'cbVATGroup
        '
        Me.cbVATGroup.BackColor = System.Drawing.Color.White
        Me.cbVATGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVATGroup.ForeColor = System.Drawing.Color.Black
        Me.cbVATGroup.ItemHeight = 13
        Me.cbVATGroup.Location = New System.Drawing.Point(160, 161)
        Me.cbVATGroup.Name = "cbVATGroup"
        Me.cbVATGroup.Size = New System.Drawing.Size(275, 21)
        Me.cbVATGroup.TabIndex = 17
        '
        'lblVATGroup
        '
        Me.lblVATGroup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVATGroup.Location = New System.Drawing.Point(6, 162)
        Me.lblVATGroup.Name = "lblVATGroup"
        Me.lblVATGroup.Size = New System.Drawing.Size(150, 16)
        Me.lblVATGroup.TabIndex = 55
        Me.lblVATGroup.Text = "NOT TRANSLATED"
        '
        'tbNominalQtty
        '
        Me.tbNominalQtty.Browse_Button = Nothing
        Me.tbNominalQtty.BrowseButton = False
        Me.tbNominalQtty.Cue = Nothing
        Me.tbNominalQtty.EnableEmpty = False
        Me.tbNominalQtty.IsOperational = False
        Me.tbNominalQtty.Location = New System.Drawing.Point(160, 114)
        Me.tbNominalQtty.MaxLength = 255
        Me.tbNominalQtty.Name = "tbNominalQtty"
        Me.tbNominalQtty.NumbersOnly = True
        Me.tbNominalQtty.Size = New System.Drawing.Size(90, 20)
        Me.tbNominalQtty.TabIndex = 15
        Me.tbNominalQtty.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbMinQtty
        '
        Me.tbMinQtty.Browse_Button = Nothing
        Me.tbMinQtty.BrowseButton = False
        Me.tbMinQtty.Cue = Nothing
        Me.tbMinQtty.EnableEmpty = False
        Me.tbMinQtty.IsOperational = False
        Me.tbMinQtty.Location = New System.Drawing.Point(160, 90)
        Me.tbMinQtty.MaxLength = 255
        Me.tbMinQtty.Name = "tbMinQtty"
        Me.tbMinQtty.NumbersOnly = True
        Me.tbMinQtty.Size = New System.Drawing.Size(90, 20)
        Me.tbMinQtty.TabIndex = 14
        Me.tbMinQtty.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbRatio
        '
        Me.tbRatio.Browse_Button = Nothing
        Me.tbRatio.BrowseButton = False
        Me.tbRatio.Cue = Nothing
        Me.tbRatio.EnableEmpty = False
        Me.tbRatio.IsOperational = False
        Me.tbRatio.Location = New System.Drawing.Point(160, 41)
        Me.tbRatio.MaxLength = 255
        Me.tbRatio.Name = "tbRatio"
        Me.tbRatio.NumbersOnly = True
        Me.tbRatio.Size = New System.Drawing.Size(90, 20)
        Me.tbRatio.TabIndex = 12
        Me.tbRatio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cbType
        '
        Me.cbType.BackColor = System.Drawing.Color.White
        Me.cbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbType.ForeColor = System.Drawing.Color.Black
        Me.cbType.ItemHeight = 13
        Me.cbType.Location = New System.Drawing.Point(160, 138)
        Me.cbType.Name = "cbType"
        Me.cbType.Size = New System.Drawing.Size(275, 21)
        Me.cbType.TabIndex = 16
        '
        'cbMeasure2
        '
        Me.cbMeasure2.BackColor = System.Drawing.Color.White
        Me.cbMeasure2.ForeColor = System.Drawing.Color.Black
        Me.cbMeasure2.ItemHeight = 13
        Me.cbMeasure2.Location = New System.Drawing.Point(160, 65)
        Me.cbMeasure2.Name = "cbMeasure2"
        Me.cbMeasure2.Size = New System.Drawing.Size(90, 21)
        Me.cbMeasure2.TabIndex = 13
        '
        'cbMeasure1
        '
        Me.cbMeasure1.BackColor = System.Drawing.Color.White
        Me.cbMeasure1.ForeColor = System.Drawing.Color.Black
        Me.cbMeasure1.ItemHeight = 13
        Me.cbMeasure1.Location = New System.Drawing.Point(160, 16)
        Me.cbMeasure1.Name = "cbMeasure1"
        Me.cbMeasure1.Size = New System.Drawing.Size(90, 21)
        Me.cbMeasure1.TabIndex = 11
        '
        'lblNominalQtty
        '
        Me.lblNominalQtty.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblNominalQtty.Location = New System.Drawing.Point(6, 116)
        Me.lblNominalQtty.Name = "lblNominalQtty"
        Me.lblNominalQtty.Size = New System.Drawing.Size(150, 16)
        Me.lblNominalQtty.TabIndex = 48
        Me.lblNominalQtty.Text = "NOT TRANSLATED"
        '
        'lblMinQtty
        '
        Me.lblMinQtty.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMinQtty.Location = New System.Drawing.Point(6, 92)
        Me.lblMinQtty.Name = "lblMinQtty"
        Me.lblMinQtty.Size = New System.Drawing.Size(150, 16)
        Me.lblMinQtty.TabIndex = 47
        Me.lblMinQtty.Text = "NOT TRANSLATED"
        '
        'lblMeasure1
        '
        Me.lblMeasure1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMeasure1.Location = New System.Drawing.Point(6, 18)
        Me.lblMeasure1.Name = "lblMeasure1"
        Me.lblMeasure1.Size = New System.Drawing.Size(150, 16)
        Me.lblMeasure1.TabIndex = 43
        Me.lblMeasure1.Text = "NOT TRANSLATED"
        '
        'lblGoodType
        '
        Me.lblGoodType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblGoodType.Location = New System.Drawing.Point(6, 139)
        Me.lblGoodType.Name = "lblGoodType"
        Me.lblGoodType.Size = New System.Drawing.Size(150, 16)
        Me.lblGoodType.TabIndex = 46
        Me.lblGoodType.Text = "NOT TRANSLATED"
        '
        'lblRatio
        '
        Me.lblRatio.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRatio.Location = New System.Drawing.Point(6, 43)
        Me.lblRatio.Name = "lblRatio"
        Me.lblRatio.Size = New System.Drawing.Size(150, 16)
        Me.lblRatio.TabIndex = 45
        Me.lblRatio.Text = "NOT TRANSLATED"
        '
        'lblMeasure2
        '
        Me.lblMeasure2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMeasure2.Location = New System.Drawing.Point(6, 67)
        Me.lblMeasure2.Name = "lblMeasure2"
        Me.lblMeasure2.Size = New System.Drawing.Size(150, 16)
        Me.lblMeasure2.TabIndex = 44
        Me.lblMeasure2.Text = "NOT TRANSLATED"
        '
        'tbpPrices
        '
        Me.tbpPrices.Controls.Add(Me.btnCopyPrice)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut8)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut8)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut10)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut9)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut7)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut10)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut9)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut5)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut6)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut4)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut5)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut3)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut4)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut7)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut3)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut6)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut2)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut2)
        Me.tbpPrices.Controls.Add(Me.lblPriceOut1)
        Me.tbpPrices.Controls.Add(Me.tbPriceOut1)
        Me.tbpPrices.Location = New System.Drawing.Point(4, 22)
        Me.tbpPrices.Name = "tbpPrices"
        Me.tbpPrices.Size = New System.Drawing.Size(418, 199)
        Me.tbpPrices.TabIndex = 5
        Me.tbpPrices.Text = "Цени"
        '
        'btnCopyPrice
        '
        Me.btnCopyPrice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCopyPrice.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCopyPrice.IsComboButton = False
        Me.btnCopyPrice.Location = New System.Drawing.Point(186, 55)
        Me.btnCopyPrice.Name = "btnCopyPrice"
        Me.btnCopyPrice.Size = New System.Drawing.Size(24, 20)
        Me.btnCopyPrice.TabIndex = 56
        Me.btnCopyPrice.Text = "NOT TRANSLATED"
        '
        'lblPriceOut8
        '
        Me.lblPriceOut8.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut8.Location = New System.Drawing.Point(261, 105)
        Me.lblPriceOut8.Name = "lblPriceOut8"
        Me.lblPriceOut8.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut8.TabIndex = 55
        Me.lblPriceOut8.Text = "NOT TRANSLATED"
        '
        'tbPriceOut8
        '
        Me.tbPriceOut8.Browse_Button = Nothing
        Me.tbPriceOut8.BrowseButton = False
        Me.tbPriceOut8.Cue = Nothing
        Me.tbPriceOut8.EnableEmpty = False
        Me.tbPriceOut8.IsOperational = False
        Me.tbPriceOut8.Location = New System.Drawing.Point(375, 103)
        Me.tbPriceOut8.MaxLength = 255
        Me.tbPriceOut8.Name = "tbPriceOut8"
        Me.tbPriceOut8.NumbersOnly = True
        Me.tbPriceOut8.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut8.TabIndex = 22
        Me.tbPriceOut8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut10
        '
        Me.lblPriceOut10.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut10.Location = New System.Drawing.Point(261, 153)
        Me.lblPriceOut10.Name = "lblPriceOut10"
        Me.lblPriceOut10.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut10.TabIndex = 53
        Me.lblPriceOut10.Text = "NOT TRANSLATED"
        '
        'tbPriceOut9
        '
        Me.tbPriceOut9.Browse_Button = Nothing
        Me.tbPriceOut9.BrowseButton = False
        Me.tbPriceOut9.Cue = Nothing
        Me.tbPriceOut9.EnableEmpty = False
        Me.tbPriceOut9.IsOperational = False
        Me.tbPriceOut9.Location = New System.Drawing.Point(375, 127)
        Me.tbPriceOut9.MaxLength = 255
        Me.tbPriceOut9.Name = "tbPriceOut9"
        Me.tbPriceOut9.NumbersOnly = True
        Me.tbPriceOut9.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut9.TabIndex = 23
        Me.tbPriceOut9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut7
        '
        Me.lblPriceOut7.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut7.Location = New System.Drawing.Point(261, 81)
        Me.lblPriceOut7.Name = "lblPriceOut7"
        Me.lblPriceOut7.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut7.TabIndex = 51
        Me.lblPriceOut7.Text = "NOT TRANSLATED"
        '
        'tbPriceOut10
        '
        Me.tbPriceOut10.Browse_Button = Nothing
        Me.tbPriceOut10.BrowseButton = False
        Me.tbPriceOut10.Cue = Nothing
        Me.tbPriceOut10.EnableEmpty = False
        Me.tbPriceOut10.IsOperational = False
        Me.tbPriceOut10.Location = New System.Drawing.Point(375, 151)
        Me.tbPriceOut10.MaxLength = 255
        Me.tbPriceOut10.Name = "tbPriceOut10"
        Me.tbPriceOut10.NumbersOnly = True
        Me.tbPriceOut10.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut10.TabIndex = 24
        Me.tbPriceOut10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut9
        '
        Me.lblPriceOut9.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut9.Location = New System.Drawing.Point(261, 129)
        Me.lblPriceOut9.Name = "lblPriceOut9"
        Me.lblPriceOut9.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut9.TabIndex = 49
        Me.lblPriceOut9.Text = "NOT TRANSLATED"
        '
        'tbPriceOut5
        '
        Me.tbPriceOut5.Browse_Button = Nothing
        Me.tbPriceOut5.BrowseButton = False
        Me.tbPriceOut5.Cue = Nothing
        Me.tbPriceOut5.EnableEmpty = False
        Me.tbPriceOut5.IsOperational = False
        Me.tbPriceOut5.Location = New System.Drawing.Point(120, 151)
        Me.tbPriceOut5.MaxLength = 255
        Me.tbPriceOut5.Name = "tbPriceOut5"
        Me.tbPriceOut5.NumbersOnly = True
        Me.tbPriceOut5.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut5.TabIndex = 19
        Me.tbPriceOut5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut6
        '
        Me.lblPriceOut6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut6.Location = New System.Drawing.Point(261, 57)
        Me.lblPriceOut6.Name = "lblPriceOut6"
        Me.lblPriceOut6.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut6.TabIndex = 47
        Me.lblPriceOut6.Text = "NOT TRANSLATED"
        '
        'tbPriceOut4
        '
        Me.tbPriceOut4.Browse_Button = Nothing
        Me.tbPriceOut4.BrowseButton = False
        Me.tbPriceOut4.Cue = Nothing
        Me.tbPriceOut4.EnableEmpty = False
        Me.tbPriceOut4.IsOperational = False
        Me.tbPriceOut4.Location = New System.Drawing.Point(120, 127)
        Me.tbPriceOut4.MaxLength = 255
        Me.tbPriceOut4.Name = "tbPriceOut4"
        Me.tbPriceOut4.NumbersOnly = True
        Me.tbPriceOut4.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut4.TabIndex = 18
        Me.tbPriceOut4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut5
        '
        Me.lblPriceOut5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut5.Location = New System.Drawing.Point(6, 153)
        Me.lblPriceOut5.Name = "lblPriceOut5"
        Me.lblPriceOut5.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut5.TabIndex = 45
        Me.lblPriceOut5.Text = "NOT TRANSLATED"
        '
        'tbPriceOut3
        '
        Me.tbPriceOut3.Browse_Button = Nothing
        Me.tbPriceOut3.BrowseButton = False
        Me.tbPriceOut3.Cue = Nothing
        Me.tbPriceOut3.EnableEmpty = False
        Me.tbPriceOut3.IsOperational = False
        Me.tbPriceOut3.Location = New System.Drawing.Point(120, 103)
        Me.tbPriceOut3.MaxLength = 255
        Me.tbPriceOut3.Name = "tbPriceOut3"
        Me.tbPriceOut3.NumbersOnly = True
        Me.tbPriceOut3.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut3.TabIndex = 17
        Me.tbPriceOut3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut4
        '
        Me.lblPriceOut4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut4.Location = New System.Drawing.Point(6, 129)
        Me.lblPriceOut4.Name = "lblPriceOut4"
        Me.lblPriceOut4.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut4.TabIndex = 43
        Me.lblPriceOut4.Text = "NOT TRANSLATED"
        '
        'tbPriceOut7
        '
        Me.tbPriceOut7.Browse_Button = Nothing
        Me.tbPriceOut7.BrowseButton = False
        Me.tbPriceOut7.Cue = Nothing
        Me.tbPriceOut7.EnableEmpty = False
        Me.tbPriceOut7.IsOperational = False
        Me.tbPriceOut7.Location = New System.Drawing.Point(375, 79)
        Me.tbPriceOut7.MaxLength = 255
        Me.tbPriceOut7.Name = "tbPriceOut7"
        Me.tbPriceOut7.NumbersOnly = True
        Me.tbPriceOut7.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut7.TabIndex = 21
        Me.tbPriceOut7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut3
        '
        Me.lblPriceOut3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut3.Location = New System.Drawing.Point(6, 105)
        Me.lblPriceOut3.Name = "lblPriceOut3"
        Me.lblPriceOut3.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut3.TabIndex = 41
        Me.lblPriceOut3.Text = "NOT TRANSLATED"
        '
        'tbPriceOut6
        '
        Me.tbPriceOut6.Browse_Button = Nothing
        Me.tbPriceOut6.BrowseButton = False
        Me.tbPriceOut6.Cue = Nothing
        Me.tbPriceOut6.EnableEmpty = False
        Me.tbPriceOut6.IsOperational = False
        Me.tbPriceOut6.Location = New System.Drawing.Point(375, 55)
        Me.tbPriceOut6.MaxLength = 255
        Me.tbPriceOut6.Name = "tbPriceOut6"
        Me.tbPriceOut6.NumbersOnly = True
        Me.tbPriceOut6.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut6.TabIndex = 20
        Me.tbPriceOut6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut2
        '
        Me.lblPriceOut2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut2.Location = New System.Drawing.Point(6, 57)
        Me.lblPriceOut2.Name = "lblPriceOut2"
        Me.lblPriceOut2.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut2.TabIndex = 39
        Me.lblPriceOut2.Text = "NOT TRANSLATED"
        '
        'tbPriceOut2
        '
        Me.tbPriceOut2.Browse_Button = Nothing
        Me.tbPriceOut2.BrowseButton = False
        Me.tbPriceOut2.Cue = Nothing
        Me.tbPriceOut2.EnableEmpty = False
        Me.tbPriceOut2.IsOperational = False
        Me.tbPriceOut2.Location = New System.Drawing.Point(120, 55)
        Me.tbPriceOut2.MaxLength = 255
        Me.tbPriceOut2.Name = "tbPriceOut2"
        Me.tbPriceOut2.NumbersOnly = True
        Me.tbPriceOut2.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut2.TabIndex = 15
        Me.tbPriceOut2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblPriceOut1
        '
        Me.lblPriceOut1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceOut1.Location = New System.Drawing.Point(6, 81)
        Me.lblPriceOut1.Name = "lblPriceOut1"
        Me.lblPriceOut1.Size = New System.Drawing.Size(110, 16)
        Me.lblPriceOut1.TabIndex = 37
        Me.lblPriceOut1.Text = "NOT TRANSLATED"
        '
        'tbPriceOut1
        '
        Me.tbPriceOut1.Browse_Button = Nothing
        Me.tbPriceOut1.BrowseButton = False
        Me.tbPriceOut1.Cue = Nothing
        Me.tbPriceOut1.EnableEmpty = False
        Me.tbPriceOut1.IsOperational = False
        Me.tbPriceOut1.Location = New System.Drawing.Point(120, 79)
        Me.tbPriceOut1.MaxLength = 255
        Me.tbPriceOut1.Name = "tbPriceOut1"
        Me.tbPriceOut1.NumbersOnly = True
        Me.tbPriceOut1.Size = New System.Drawing.Size(60, 20)
        Me.tbPriceOut1.TabIndex = 16
        Me.tbPriceOut1.Text = "0"
        Me.tbPriceOut1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GoodsEditForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(464, 290)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.Name = "GoodsEditForm"
        Me.Text = "NOT TRANSLATED"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.tbpGroups.ResumeLayout(False)
        Me.tabNomenclatures.ResumeLayout(False)
        Me.tbpBasic.ResumeLayout(False)
        Me.tbpBasic.PerformLayout()
        Me.tbpAdditional.ResumeLayout(False)
        Me.tbpAdditional.PerformLayout()
        Me.tbpPrices.ResumeLayout(False)
        Me.tbpPrices.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
