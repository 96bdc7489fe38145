Partial Class SetupForm
  Inherits Telbebex.Controls.MIForm

  Friend WithEvents lblCheckForUpdates As Telbebex.Controls.MILabel
  Friend WithEvents lblLanguage As Telbebex.Controls.MILabel
  Friend WithEvents btnNewBase As Telbebex.Controls.MIButton
  Friend WithEvents lblDatabasePath As Telbebex.Controls.MILabel
  Friend WithEvents tbDBPath As Telbebex.Controls.MITextBox
  Friend WithEvents cbAdditionalColumns As Telbebex.Controls.MIComboBox
  Friend WithEvents btnAdditionalColumns As Telbebex.Controls.MITouchButton
  Friend WithEvents lblAdditionalColumns As Telbebex.Controls.MILabel
  Friend WithEvents cbPriceRulesPreview As Telbebex.Controls.MIComboBox
  Friend WithEvents cbPriceRulesActive As Telbebex.Controls.MIComboBox
  Friend WithEvents lblPriceRulesActive As Telbebex.Controls.MILabel
  Friend WithEvents lblPriceRulesPreview As Telbebex.Controls.MILabel
  Friend WithEvents lblDocsLimitation As Telbebex.Controls.MILabel
  Friend WithEvents cbDocsLimitation As Telbebex.Controls.MIComboBox
  Friend WithEvents cbCountry As Telbebex.Controls.MIComboBox
  Friend WithEvents lblCountry As Telbebex.Controls.MILabel
  Friend WithEvents cbMaxBackupCount As Telbebex.Controls.MIComboBox
  Friend WithEvents lblMaxBackupCount As Telbebex.Controls.MILabel
  Friend WithEvents lblAllowSaleWithNoPrice As Telbebex.Controls.MILabel
  Friend WithEvents cmbAllowSaleWithNoPrice As Telbebex.Controls.MIComboBox
  Friend WithEvents lblAllowChangeSalePrice As Telbebex.Controls.MILabel
  Friend WithEvents cmbAllowChangeSalePrice As Telbebex.Controls.MIComboBox
End Class
