Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits Telbebex.Nomenclatures.NomenclaturesEditForm

    Friend WithEvents cbType As Controls.MIComboBox
    Friend WithEvents lblPriceOut1 As Controls.MILabel
    Friend WithEvents tbPriceOut1 As Controls.MITextBox
    Friend WithEvents lblPriceOut2 As Controls.MILabel
    Friend WithEvents tbPriceOut2 As Controls.MITextBox
    Friend WithEvents lblPriceOut3 As Controls.MILabel
    Friend WithEvents tbPriceOut6 As Controls.MITextBox
    Friend WithEvents lblPriceOut4 As Controls.MILabel
    Friend WithEvents tbPriceOut7 As Controls.MITextBox
    Friend WithEvents lblPriceOut5 As Controls.MILabel
    Friend WithEvents tbPriceOut3 As Controls.MITextBox
    Friend WithEvents lblPriceOut6 As Controls.MILabel
    Friend WithEvents tbPriceOut4 As Controls.MITextBox
    Friend WithEvents lblPriceOut9 As Controls.MILabel
    Friend WithEvents tbPriceOut5 As Controls.MITextBox
    Friend WithEvents lblPriceOut7 As Controls.MILabel
    Friend WithEvents tbPriceOut10 As Controls.MITextBox
    Friend WithEvents lblPriceOut10 As Controls.MILabel
    Friend WithEvents tbPriceOut9 As Controls.MITextBox
    Friend WithEvents lblPriceOut8 As Controls.MILabel
    Friend WithEvents tbPriceOut8 As Controls.MITextBox
    Friend WithEvents chbAutoGenerate As Controls.MICheckBox
    Friend WithEvents cbVATGroup As Controls.MIComboBox
    Friend WithEvents lblVATGroup As Controls.MILabel
    Friend WithEvents btnPrintBarcodes As Controls.MIButton
    Friend WithEvents lblState As Controls.MILabel
    Friend WithEvents cmbState As Controls.MIComboBox
    Friend WithEvents lblPrintName As Controls.MILabel
    Friend WithEvents tbPrintName As Controls.MITextBox
    Friend WithEvents btnGenerateBarcode As Controls.MIButton
    Friend WithEvents btnGenerateCatalog As Controls.MIButton
    Friend WithEvents btnNutritionCalc As Controls.MIButton
    Friend WithEvents chbLabeledItem As Controls.MICheckBox
    Friend WithEvents btnCopyPrice As Controls.MIButton
End Class
End Namespace
