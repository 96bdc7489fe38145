Imports Telbebex.CommonLibrary
Imports Telbebex.CommonLibrary.Cryptography
Imports Telbebex.DBManager
Imports Telbebex.Resources
Imports Telbebex.Printing

Imports Telbebex.Controls

Partial Public Class SetupForm
    Inherits Telbebex.Controls.MIForm

#Region " Windows Form Designer generated code "


    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SetupForm))
        Me.tvComponents = New System.Windows.Forms.TreeView()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.lblMenus = New Telbebex.Controls.MILabel()
        Me.ilTreeViewImages = New System.Windows.Forms.ImageList(Me.components)
        Me.btnApplySelected = New Telbebex.Controls.MIButton()
        Me.gbVisualSettings = New Telbebex.Controls.MIGroupBox()
        Me.cbDocsLimitation = New Telbebex.Controls.MIComboBox()
        Me.lblDocsLimitation = New Telbebex.Controls.MILabel()
        Me.cbCodeSort = New Telbebex.Controls.MIComboBox()
        Me.lblCodeSort = New Telbebex.Controls.MILabel()
        Me.cbRestriction = New Telbebex.Controls.MIComboBox()
        Me.lblSpecialInterface = New Telbebex.Controls.MILabel()
        Me.cbStatusbar = New Telbebex.Controls.MIComboBox()
        Me.lblShowStatusBar = New Telbebex.Controls.MILabel()
        Me.cbToolbar = New Telbebex.Controls.MIComboBox()
        Me.lblShowToolbar = New Telbebex.Controls.MILabel()
        Me.cbSerialization = New Telbebex.Controls.MIComboBox()
        Me.lblSerialization = New Telbebex.Controls.MILabel()
        Me.cbAssistant = New Telbebex.Controls.MIComboBox()
        Me.lblAssistant = New Telbebex.Controls.MILabel()
        Me.cbColoredInvalidQtty = New Telbebex.Controls.MIComboBox()
        Me.cbWarningSaveChages = New Telbebex.Controls.MIComboBox()
        Me.cbWizard = New Telbebex.Controls.MIComboBox()
        Me.lblMarkInvalidValues = New Telbebex.Controls.MILabel()
        Me.lblSaveWarning = New Telbebex.Controls.MILabel()
        Me.lblTipOfTheDay = New Telbebex.Controls.MILabel()
        Me.lblAdditionalColumns = New Telbebex.Controls.MILabel()
        Me.cbAdditionalColumns = New Telbebex.Controls.MIComboBox()
        Me.btnAdditionalColumns = New Telbebex.Controls.MITouchButton()
        Me.cbHideDeliveryPricesInGoods = New Telbebex.Controls.MIComboBox()
        Me.cbHideQuantityInGoods = New Telbebex.Controls.MIComboBox()
        Me.lblHideGoodsPriceIn = New Telbebex.Controls.MILabel()
        Me.lblHideGoodsQtty = New Telbebex.Controls.MILabel()
        Me.gbPrint = New Telbebex.Controls.MIGroupBox()
        Me.tbSmartPrinterAddress = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblSmartPrinterAddress = New Telbebex.Controls.MILabel()
        Me.lblPrint = New Telbebex.Controls.MILabel()
        Me.chPrintLot = New Telbebex.Controls.MIComboBox()
        Me.lblPrintLot = New Telbebex.Controls.MILabel()
        Me.lblPrintZeroPay = New Telbebex.Controls.MILabel()
        Me.cbPrintZeroPay = New Telbebex.Controls.MIComboBox()
        Me.cbDocStyle = New Telbebex.Controls.MIComboBox()
        Me.lblDocsVisualStyle = New Telbebex.Controls.MILabel()
        Me.cbStandartPrinter = New Telbebex.Controls.MIComboBox()
        Me.cbDocumentsCopies = New Telbebex.Controls.MIComboBox()
        Me.cbClientDisplayInfo = New Telbebex.Controls.MIComboBox()
        Me.cbFPPPrint = New Telbebex.Controls.MIComboBox()
        Me.cbPrintPreview = New Telbebex.Controls.MIComboBox()
        Me.lblDocsCopiesCount = New Telbebex.Controls.MILabel()
        Me.lblPrintToDisplay = New Telbebex.Controls.MILabel()
        Me.lblPrintToCashDevice = New Telbebex.Controls.MILabel()
        Me.lblPrintPreview = New Telbebex.Controls.MILabel()
        Me.gbSpecialSettings = New Telbebex.Controls.MIGroupBox()
        Me.cbDocsbyObjects = New Telbebex.Controls.MIComboBox()
        Me.lblDocsbyObjects = New Telbebex.Controls.MILabel()
        Me.lblVat = New Telbebex.Controls.MILabel()
        Me.cbVATRegistration = New Telbebex.Controls.MIComboBox()
        Me.lblVATRegistration = New Telbebex.Controls.MILabel()
        Me.cbVATPrice = New Telbebex.Controls.MIComboBox()
        Me.lblAutoProduce = New Telbebex.Controls.MILabel()
        Me.cbWorkMethod = New Telbebex.Controls.MIComboBox()
        Me.lblWorkWithNegativeQtty = New Telbebex.Controls.MILabel()
        Me.cbNegativeQtty = New Telbebex.Controls.MIComboBox()
        Me.cbAutoProduce = New Telbebex.Controls.MIComboBox()
        Me.lblWorkMethod = New Telbebex.Controls.MILabel()
        Me.lblLogAdvanceData = New Telbebex.Controls.MILabel()
        Me.cmbLogAdvancedData = New Telbebex.Controls.MIComboBox()
        Me.lblDBType = New Telbebex.Controls.MILabel()
        Me.btnTestConnection = New Telbebex.Controls.MIButton()
        Me.tbReplicationsServerName = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblLocalServer = New Telbebex.Controls.MILabel()
        Me.tbDBName = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDBName = New Telbebex.Controls.MILabel()
        Me.tbPassword = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbUserName = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbServerName = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPassword = New Telbebex.Controls.MILabel()
        Me.lblName = New Telbebex.Controls.MILabel()
        Me.lblServer = New Telbebex.Controls.MILabel()
        Me.cbDBType = New Telbebex.Controls.MIComboBox()
        Me.gbKernelSettings = New Telbebex.Controls.MIGroupBox()
        Me.cbMaxBackupCount = New Telbebex.Controls.MIComboBox()
        Me.lblMaxBackupCount = New Telbebex.Controls.MILabel()
        Me.lblPriceFormat = New Telbebex.Controls.MILabel()
        Me.lblMaxDiscount = New Telbebex.Controls.MILabel()
        Me.lblAutoComplete = New Telbebex.Controls.MILabel()
        Me.cbQttyFormat = New Telbebex.Controls.MIComboBox()
        Me.cbDefaultQtty = New Telbebex.Controls.MIComboBox()
        Me.cbPriceFormat = New Telbebex.Controls.MIComboBox()
        Me.lblQttyFormat = New Telbebex.Controls.MILabel()
        Me.lblDefaultQtty = New Telbebex.Controls.MILabel()
        Me.lblOperationsLockMode = New Telbebex.Controls.MILabel()
        Me.cmbOperationsLockMode = New Telbebex.Controls.MIComboBox()
        Me.lblGroupPayment = New Telbebex.Controls.MILabel()
        Me.cbGroupPayment = New Telbebex.Controls.MIComboBox()
        Me.tbUserDiscountPercent = New Telbebex.Controls.MITextBox(Me.components)
        Me.cbAutoBackup = New Telbebex.Controls.MIComboBox()
        Me.lblAutoBackup = New Telbebex.Controls.MILabel()
        Me.cbAutoComplete = New Telbebex.Controls.MIComboBox()
        Me.gbOperationSettings = New Telbebex.Controls.MIGroupBox()
        Me.lblPriceRulesPreview = New Telbebex.Controls.MILabel()
        Me.lblPriceRulesActive = New Telbebex.Controls.MILabel()
        Me.cbPriceRulesPreview = New Telbebex.Controls.MIComboBox()
        Me.cbPriceRulesActive = New Telbebex.Controls.MIComboBox()
        Me.cbCompleteRevision = New Telbebex.Controls.MIComboBox()
        Me.lblCompleteRevision = New Telbebex.Controls.MILabel()
        Me.cbMixedPayment = New Telbebex.Controls.MIComboBox()
        Me.lblMixedPayment = New Telbebex.Controls.MILabel()
        Me.lblDiscountMethod = New Telbebex.Controls.MILabel()
        Me.cbDiscountMethod = New Telbebex.Controls.MIComboBox()
        Me.lblPaymentMode = New Telbebex.Controls.MILabel()
        Me.cbTransferPriceOut = New Telbebex.Controls.MIComboBox()
        Me.cbWriteOffByPriceOut = New Telbebex.Controls.MIComboBox()
        Me.lblTransferPriceOut = New Telbebex.Controls.MILabel()
        Me.lblWriteOffByPriceOut = New Telbebex.Controls.MILabel()
        Me.lblDelInvoice = New Telbebex.Controls.MILabel()
        Me.cbDelInvoice = New Telbebex.Controls.MIComboBox()
        Me.cbRevisionPayment = New Telbebex.Controls.MIComboBox()
        Me.lblRevisionPaymentType = New Telbebex.Controls.MILabel()
        Me.cbPaymentMethod = New Telbebex.Controls.MIComboBox()
        Me.lblAllowSaleWithNoPrice = New Telbebex.Controls.MILabel()
        Me.cmbAllowSaleWithNoPrice = New Telbebex.Controls.MIComboBox()
        Me.lblAllowChangeSalePrice = New Telbebex.Controls.MILabel()
        Me.cmbAllowChangeSalePrice = New Telbebex.Controls.MIComboBox()
        Me.ilUsersAndGroups = New System.Windows.Forms.ImageList(Me.components)
        Me.lvUsersAndGroups = New System.Windows.Forms.ListView()
        Me.clnUsersAndGroups = New System.Windows.Forms.ColumnHeader()
        Me.cmClone = New System.Windows.Forms.ContextMenu()
        Me.mnuColumns = New System.Windows.Forms.ContextMenuStrip()
        Me.btnSave = New Telbebex.Controls.MIButton()
        Me.lblUsers = New Telbebex.Controls.MILabel()
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.cbCountry = New Telbebex.Controls.MIComboBox()
        Me.cbCheckForUpdates = New Telbebex.Controls.MIComboBox()
        Me.cbTheme = New Telbebex.Controls.MIComboBox()
        Me.cbLanguage = New Telbebex.Controls.MIComboBox()
        Me.gbDatabase = New Telbebex.Controls.MIGroupBox()
        Me.lblDatabasePath = New Telbebex.Controls.MILabel()
        Me.tbDBPath = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnNewBase = New Telbebex.Controls.MIButton()
        Me.gbOthers = New Telbebex.Controls.MIGroupBox()
        Me.cbScanner = New Telbebex.Controls.MIComboBox()
        Me.lblScanner = New Telbebex.Controls.MILabel()
        Me.pbAccept = New System.Windows.Forms.PictureBox()
        Me.btnEmailTest = New Telbebex.Controls.MIButton()
        Me.tbEmailPassword = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblEmailPassword = New Telbebex.Controls.MILabel()
        Me.tbEmail = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblEmail = New Telbebex.Controls.MILabel()
        Me.cbAllowPMSSSync = New Telbebex.Controls.MIComboBox()
        Me.lblAllowPMSSSync = New Telbebex.Controls.MILabel()
        Me.lblCountry = New Telbebex.Controls.MILabel()
        Me.lblCheckForUpdates = New Telbebex.Controls.MILabel()
        Me.lblLanguage = New Telbebex.Controls.MILabel()
        Me.lblVisualStyle = New Telbebex.Controls.MILabel()
        Me.tbSMTPServer = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblSMTPServer = New Telbebex.Controls.MILabel()
        Me.EmailErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.gbVisualSettings.SuspendLayout()
        Me.gbPrint.SuspendLayout()
        Me.gbSpecialSettings.SuspendLayout()
        Me.gbKernelSettings.SuspendLayout()
        Me.gbOperationSettings.SuspendLayout()
        Me.gbDatabase.SuspendLayout()
        Me.gbOthers.SuspendLayout()
        CType(Me.pbAccept, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EmailErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tvComponents
        '
        Me.tvComponents.HideSelection = False
        Me.tvComponents.Indent = 19
        Me.tvComponents.ItemHeight = 32
        Me.tvComponents.Location = New System.Drawing.Point(6, 228)
        Me.tvComponents.Name = "tvComponents"
        Me.tvComponents.ShowLines = False
        Me.tvComponents.ShowPlusMinus = False
        Me.tvComponents.ShowRootLines = False
        Me.tvComponents.Size = New System.Drawing.Size(160, 364)
        Me.tvComponents.TabIndex = 1
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(513, 54)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 101
        Me.btnCancel.Text = "Отказ"
        '
        'lblMenus
        '
        Me.lblMenus.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMenus.Location = New System.Drawing.Point(6, 210)
        Me.lblMenus.Name = "lblMenus"
        Me.lblMenus.Size = New System.Drawing.Size(162, 15)
        Me.lblMenus.TabIndex = 7
        Me.lblMenus.Text = "Категории"
        '
        'ilTreeViewImages
        '
        Me.ilTreeViewImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.ilTreeViewImages.ImageSize = New System.Drawing.Size(32, 32)
        Me.ilTreeViewImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'btnApplySelected
        '
        Me.btnApplySelected.Enabled = False
        Me.btnApplySelected.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApplySelected.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApplySelected.IsComboButton = False
        Me.btnApplySelected.Location = New System.Drawing.Point(513, 81)
        Me.btnApplySelected.Name = "btnApplySelected"
        Me.btnApplySelected.Size = New System.Drawing.Size(75, 23)
        Me.btnApplySelected.TabIndex = 102
        Me.btnApplySelected.Text = "Приложи"
        '
        'gbVisualSettings
        '
        Me.gbVisualSettings.Controls.Add(Me.cbDocsLimitation)
        Me.gbVisualSettings.Controls.Add(Me.lblDocsLimitation)
        Me.gbVisualSettings.Controls.Add(Me.cbCodeSort)
        Me.gbVisualSettings.Controls.Add(Me.lblCodeSort)
        Me.gbVisualSettings.Controls.Add(Me.cbRestriction)
        Me.gbVisualSettings.Controls.Add(Me.lblSpecialInterface)
        Me.gbVisualSettings.Controls.Add(Me.cbStatusbar)
        Me.gbVisualSettings.Controls.Add(Me.lblShowStatusBar)
        Me.gbVisualSettings.Controls.Add(Me.cbToolbar)
        Me.gbVisualSettings.Controls.Add(Me.lblShowToolbar)
        Me.gbVisualSettings.Controls.Add(Me.cbSerialization)
        Me.gbVisualSettings.Controls.Add(Me.lblSerialization)
        Me.gbVisualSettings.Controls.Add(Me.cbAssistant)
        Me.gbVisualSettings.Controls.Add(Me.lblAssistant)
        Me.gbVisualSettings.Controls.Add(Me.cbColoredInvalidQtty)
        Me.gbVisualSettings.Controls.Add(Me.cbWarningSaveChages)
        Me.gbVisualSettings.Controls.Add(Me.cbWizard)
        Me.gbVisualSettings.Controls.Add(Me.lblMarkInvalidValues)
        Me.gbVisualSettings.Controls.Add(Me.lblSaveWarning)
        Me.gbVisualSettings.Controls.Add(Me.lblTipOfTheDay)
        Me.gbVisualSettings.Controls.Add(Me.lblAdditionalColumns)
        Me.gbVisualSettings.Controls.Add(Me.cbAdditionalColumns)
        Me.gbVisualSettings.Controls.Add(Me.btnAdditionalColumns)
        Me.gbVisualSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbVisualSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.gbVisualSettings.Location = New System.Drawing.Point(500, 180)
        Me.gbVisualSettings.Name = "gbVisualSettings"
        Me.gbVisualSettings.Size = New System.Drawing.Size(333, 576)
        Me.gbVisualSettings.TabIndex = 99
        Me.gbVisualSettings.TabStop = False
        Me.gbVisualSettings.Text = "Визуални настройки"
        Me.gbVisualSettings.Visible = False
        '
        'cbDocsLimitation
        '
        Me.cbDocsLimitation.BackColor = System.Drawing.SystemColors.Window
        Me.cbDocsLimitation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDocsLimitation.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbDocsLimitation.ItemHeight = 13
        Me.cbDocsLimitation.Location = New System.Drawing.Point(228, 381)
        Me.cbDocsLimitation.Name = "cbDocsLimitation"
        Me.cbDocsLimitation.Size = New System.Drawing.Size(96, 21)
        Me.cbDocsLimitation.TabIndex = 19
        Me.cbDocsLimitation.Visible = False
        '
        'lblDocsLimitation
        '
        Me.lblDocsLimitation.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDocsLimitation.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblDocsLimitation.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDocsLimitation.Location = New System.Drawing.Point(6, 381)
        Me.lblDocsLimitation.Name = "lblDocsLimitation"
        Me.lblDocsLimitation.Size = New System.Drawing.Size(222, 21)
        Me.lblDocsLimitation.TabIndex = 85
        Me.lblDocsLimitation.Text = "Ограничение броя на документите"
        Me.lblDocsLimitation.Visible = False
        '
        'cbCodeSort
        '
        Me.cbCodeSort.BackColor = System.Drawing.SystemColors.Window
        Me.cbCodeSort.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCodeSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbCodeSort.ItemHeight = 13
        Me.cbCodeSort.Location = New System.Drawing.Point(230, 342)
        Me.cbCodeSort.Name = "cbCodeSort"
        Me.cbCodeSort.Size = New System.Drawing.Size(96, 21)
        Me.cbCodeSort.TabIndex = 18
        '
        'lblCodeSort
        '
        Me.lblCodeSort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCodeSort.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.lblCodeSort.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCodeSort.Location = New System.Drawing.Point(6, 342)
        Me.lblCodeSort.Name = "lblCodeSort"
        Me.lblCodeSort.Size = New System.Drawing.Size(222, 21)
        Me.lblCodeSort.TabIndex = 84
        Me.lblCodeSort.Text = "Сортиране по цифров код"
        '
        'cbRestriction
        '
        Me.cbRestriction.BackColor = System.Drawing.SystemColors.Window
        Me.cbRestriction.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRestriction.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbRestriction.ItemHeight = 13
        Me.cbRestriction.Location = New System.Drawing.Point(230, 303)
        Me.cbRestriction.Name = "cbRestriction"
        Me.cbRestriction.Size = New System.Drawing.Size(96, 21)
        Me.cbRestriction.TabIndex = 15
        '
        'lblSpecialInterface
        '
        Me.lblSpecialInterface.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSpecialInterface.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblSpecialInterface.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSpecialInterface.Location = New System.Drawing.Point(6, 303)
        Me.lblSpecialInterface.Name = "lblSpecialInterface"
        Me.lblSpecialInterface.Size = New System.Drawing.Size(222, 33)
        Me.lblSpecialInterface.TabIndex = 83
        Me.lblSpecialInterface.Text = "Интерфейс на специализираните модули"
        '
        'cbStatusbar
        '
        Me.cbStatusbar.BackColor = System.Drawing.SystemColors.Window
        Me.cbStatusbar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStatusbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbStatusbar.ItemHeight = 13
        Me.cbStatusbar.Location = New System.Drawing.Point(230, 147)
        Me.cbStatusbar.Name = "cbStatusbar"
        Me.cbStatusbar.Size = New System.Drawing.Size(96, 21)
        Me.cbStatusbar.TabIndex = 11
        '
        'lblShowStatusBar
        '
        Me.lblShowStatusBar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblShowStatusBar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblShowStatusBar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblShowStatusBar.Location = New System.Drawing.Point(6, 147)
        Me.lblShowStatusBar.Name = "lblShowStatusBar"
        Me.lblShowStatusBar.Size = New System.Drawing.Size(222, 21)
        Me.lblShowStatusBar.TabIndex = 81
        Me.lblShowStatusBar.Text = "Лента на състоянието"
        '
        'cbToolbar
        '
        Me.cbToolbar.BackColor = System.Drawing.SystemColors.Window
        Me.cbToolbar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbToolbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbToolbar.ItemHeight = 13
        Me.cbToolbar.Location = New System.Drawing.Point(230, 108)
        Me.cbToolbar.Name = "cbToolbar"
        Me.cbToolbar.Size = New System.Drawing.Size(96, 21)
        Me.cbToolbar.TabIndex = 10
        '
        'lblShowToolbar
        '
        Me.lblShowToolbar.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblShowToolbar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblShowToolbar.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblShowToolbar.Location = New System.Drawing.Point(6, 108)
        Me.lblShowToolbar.Name = "lblShowToolbar"
        Me.lblShowToolbar.Size = New System.Drawing.Size(222, 21)
        Me.lblShowToolbar.TabIndex = 79
        Me.lblShowToolbar.Text = "Лента с бутони"
        '
        'cbSerialization
        '
        Me.cbSerialization.BackColor = System.Drawing.SystemColors.Window
        Me.cbSerialization.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSerialization.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbSerialization.ItemHeight = 13
        Me.cbSerialization.Location = New System.Drawing.Point(230, 186)
        Me.cbSerialization.Name = "cbSerialization"
        Me.cbSerialization.Size = New System.Drawing.Size(96, 21)
        Me.cbSerialization.TabIndex = 12
        '
        'lblSerialization
        '
        Me.lblSerialization.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSerialization.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblSerialization.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSerialization.Location = New System.Drawing.Point(6, 186)
        Me.lblSerialization.Name = "lblSerialization"
        Me.lblSerialization.Size = New System.Drawing.Size(222, 33)
        Me.lblSerialization.TabIndex = 77
        Me.lblSerialization.Text = "Запомняне състоянието на прозорците"
        '
        'cbAssistant
        '
        Me.cbAssistant.BackColor = System.Drawing.SystemColors.Window
        Me.cbAssistant.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAssistant.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbAssistant.ItemHeight = 13
        Me.cbAssistant.Location = New System.Drawing.Point(230, 30)
        Me.cbAssistant.Name = "cbAssistant"
        Me.cbAssistant.Size = New System.Drawing.Size(96, 21)
        Me.cbAssistant.TabIndex = 8
        '
        'lblAssistant
        '
        Me.lblAssistant.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAssistant.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblAssistant.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAssistant.Location = New System.Drawing.Point(6, 30)
        Me.lblAssistant.Name = "lblAssistant"
        Me.lblAssistant.Size = New System.Drawing.Size(222, 21)
        Me.lblAssistant.TabIndex = 75
        Me.lblAssistant.Text = "Асистент"
        '
        'cbColoredInvalidQtty
        '
        Me.cbColoredInvalidQtty.BackColor = System.Drawing.SystemColors.Window
        Me.cbColoredInvalidQtty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbColoredInvalidQtty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbColoredInvalidQtty.ItemHeight = 13
        Me.cbColoredInvalidQtty.Location = New System.Drawing.Point(230, 264)
        Me.cbColoredInvalidQtty.Name = "cbColoredInvalidQtty"
        Me.cbColoredInvalidQtty.Size = New System.Drawing.Size(96, 21)
        Me.cbColoredInvalidQtty.TabIndex = 14
        '
        'cbWarningSaveChages
        '
        Me.cbWarningSaveChages.BackColor = System.Drawing.SystemColors.Window
        Me.cbWarningSaveChages.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWarningSaveChages.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbWarningSaveChages.ItemHeight = 13
        Me.cbWarningSaveChages.Location = New System.Drawing.Point(230, 225)
        Me.cbWarningSaveChages.Name = "cbWarningSaveChages"
        Me.cbWarningSaveChages.Size = New System.Drawing.Size(96, 21)
        Me.cbWarningSaveChages.TabIndex = 13
        '
        'cbWizard
        '
        Me.cbWizard.BackColor = System.Drawing.SystemColors.Window
        Me.cbWizard.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWizard.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbWizard.ItemHeight = 13
        Me.cbWizard.Location = New System.Drawing.Point(230, 69)
        Me.cbWizard.Name = "cbWizard"
        Me.cbWizard.Size = New System.Drawing.Size(96, 21)
        Me.cbWizard.TabIndex = 9
        '
        'lblMarkInvalidValues
        '
        Me.lblMarkInvalidValues.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMarkInvalidValues.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblMarkInvalidValues.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMarkInvalidValues.Location = New System.Drawing.Point(6, 264)
        Me.lblMarkInvalidValues.Name = "lblMarkInvalidValues"
        Me.lblMarkInvalidValues.Size = New System.Drawing.Size(222, 33)
        Me.lblMarkInvalidValues.TabIndex = 72
        Me.lblMarkInvalidValues.Text = "Маркиране в червено на невалидни стойности"
        '
        'lblSaveWarning
        '
        Me.lblSaveWarning.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSaveWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblSaveWarning.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSaveWarning.Location = New System.Drawing.Point(6, 225)
        Me.lblSaveWarning.Name = "lblSaveWarning"
        Me.lblSaveWarning.Size = New System.Drawing.Size(222, 33)
        Me.lblSaveWarning.TabIndex = 67
        Me.lblSaveWarning.Text = "Предупреждение за съхраняване на данните"
        '
        'lblTipOfTheDay
        '
        Me.lblTipOfTheDay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTipOfTheDay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblTipOfTheDay.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTipOfTheDay.Location = New System.Drawing.Point(6, 69)
        Me.lblTipOfTheDay.Name = "lblTipOfTheDay"
        Me.lblTipOfTheDay.Size = New System.Drawing.Size(222, 18)
        Me.lblTipOfTheDay.TabIndex = 66
        Me.lblTipOfTheDay.Text = "Съвет за деня"
        '
        'lblAdditionalColumns
        '
        Me.lblAdditionalColumns.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAdditionalColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblAdditionalColumns.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAdditionalColumns.Location = New System.Drawing.Point(6, 381)
        Me.lblAdditionalColumns.Name = "lblAdditionalColumns"
        Me.lblAdditionalColumns.Size = New System.Drawing.Size(141, 37)
        Me.lblAdditionalColumns.TabIndex = 84
        Me.lblAdditionalColumns.Text = "Допълнителни колони в операциите"
        '
        'cbAdditionalColumns
        '
        Me.cbAdditionalColumns.BackColor = System.Drawing.SystemColors.Window
        Me.cbAdditionalColumns.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAdditionalColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbAdditionalColumns.ItemHeight = 13
        Me.cbAdditionalColumns.Visible = False
        Me.cbAdditionalColumns.Location = New System.Drawing.Point(160, 381)
        Me.cbAdditionalColumns.Name = "cbAdditionalColumns"
        Me.cbAdditionalColumns.Size = New System.Drawing.Size(166, 21)
        Me.cbAdditionalColumns.TabIndex = 27
        '
        'btnAdditionalColumns
        '
        Me.btnAdditionalColumns.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.btnAdditionalColumns.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnAdditionalColumns.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnAdditionalColumns.Location = New System.Drawing.Point(159, 380)
        Me.btnAdditionalColumns.Name = "btnAdditionalColumns"
        Me.btnAdditionalColumns.Size = New System.Drawing.Size(168, 23)
        Me.btnAdditionalColumns.TabIndex = 51
        Me.btnAdditionalColumns.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnAdditionalColumns.Trimming = System.Drawing.StringTrimming.EllipsisCharacter
        Me.btnAdditionalColumns.Padding = New System.Windows.Forms.Padding(3)
        Me.btnAdditionalColumns.Text = disabledString
        '
        'cbHideDeliveryPricesInGoods
        '
        Me.cbHideDeliveryPricesInGoods.BackColor = System.Drawing.SystemColors.Window
        Me.cbHideDeliveryPricesInGoods.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHideDeliveryPricesInGoods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbHideDeliveryPricesInGoods.ItemHeight = 13
        Me.cbHideDeliveryPricesInGoods.Location = New System.Drawing.Point(230, 420)
        Me.cbHideDeliveryPricesInGoods.Name = "cbHideDeliveryPricesInGoods"
        Me.cbHideDeliveryPricesInGoods.Size = New System.Drawing.Size(96, 21)
        Me.cbHideDeliveryPricesInGoods.TabIndex = 30
        '
        'cbHideQuantityInGoods
        '
        Me.cbHideQuantityInGoods.BackColor = System.Drawing.SystemColors.Window
        Me.cbHideQuantityInGoods.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbHideQuantityInGoods.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbHideQuantityInGoods.ItemHeight = 13
        Me.cbHideQuantityInGoods.Location = New System.Drawing.Point(230, 459)
        Me.cbHideQuantityInGoods.Name = "cbHideQuantityInGoods"
        Me.cbHideQuantityInGoods.Size = New System.Drawing.Size(96, 21)
        Me.cbHideQuantityInGoods.TabIndex = 31
        '
        'lblHideGoodsPriceIn
        '
        Me.lblHideGoodsPriceIn.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHideGoodsPriceIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblHideGoodsPriceIn.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHideGoodsPriceIn.Location = New System.Drawing.Point(6, 420)
        Me.lblHideGoodsPriceIn.Name = "lblHideGoodsPriceIn"
        Me.lblHideGoodsPriceIn.Size = New System.Drawing.Size(222, 21)
        Me.lblHideGoodsPriceIn.TabIndex = 66
        Me.lblHideGoodsPriceIn.Text = "Скриване на доставните цени"
        '
        'lblHideGoodsQtty
        '
        Me.lblHideGoodsQtty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblHideGoodsQtty.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblHideGoodsQtty.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblHideGoodsQtty.Location = New System.Drawing.Point(6, 459)
        Me.lblHideGoodsQtty.Name = "lblHideGoodsQtty"
        Me.lblHideGoodsQtty.Size = New System.Drawing.Size(222, 33)
        Me.lblHideGoodsQtty.TabIndex = 64
        Me.lblHideGoodsQtty.Text = "Скриване на количествата в таблицата със стоките"
        '
        'gbPrint
        '
        Me.gbPrint.Controls.Add(Me.tbSmartPrinterAddress)
        Me.gbPrint.Controls.Add(Me.lblSmartPrinterAddress)
        Me.gbPrint.Controls.Add(Me.lblPrint)
        Me.gbPrint.Controls.Add(Me.chPrintLot)
        Me.gbPrint.Controls.Add(Me.lblPrintLot)
        Me.gbPrint.Controls.Add(Me.lblPrintZeroPay)
        Me.gbPrint.Controls.Add(Me.cbPrintZeroPay)
        Me.gbPrint.Controls.Add(Me.cbDocStyle)
        Me.gbPrint.Controls.Add(Me.lblDocsVisualStyle)
        Me.gbPrint.Controls.Add(Me.cbStandartPrinter)
        Me.gbPrint.Controls.Add(Me.cbDocumentsCopies)
        Me.gbPrint.Controls.Add(Me.cbClientDisplayInfo)
        Me.gbPrint.Controls.Add(Me.cbFPPPrint)
        Me.gbPrint.Controls.Add(Me.cbPrintPreview)
        Me.gbPrint.Controls.Add(Me.lblDocsCopiesCount)
        Me.gbPrint.Controls.Add(Me.lblPrintToDisplay)
        Me.gbPrint.Controls.Add(Me.lblPrintToCashDevice)
        Me.gbPrint.Controls.Add(Me.lblPrintPreview)
        Me.gbPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.gbPrint.Location = New System.Drawing.Point(500, 240)
        Me.gbPrint.Name = "gbPrint"
        Me.gbPrint.Size = New System.Drawing.Size(333, 576)
        Me.gbPrint.TabIndex = 99
        Me.gbPrint.TabStop = False
        Me.gbPrint.Text = "Настройки за печат"
        Me.gbPrint.Visible = False
        '
        'tbSmartPrinterAddress
        '
        Me.tbSmartPrinterAddress.BrowseButton = True
        Me.tbSmartPrinterAddress.EnableEmpty = False
        Me.tbSmartPrinterAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbSmartPrinterAddress.IsOperational = False
        Me.tbSmartPrinterAddress.Location = New System.Drawing.Point(162, 106)
        Me.tbSmartPrinterAddress.Name = "tbSmartPrinterAddress"
        Me.tbSmartPrinterAddress.NumbersOnly = False
        Me.tbSmartPrinterAddress.Size = New System.Drawing.Size(164, 20)
        Me.tbSmartPrinterAddress.TabIndex = 32
        '
        'lblSmartPrinterAddress
        '
        Me.lblSmartPrinterAddress.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSmartPrinterAddress.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblSmartPrinterAddress.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSmartPrinterAddress.Location = New System.Drawing.Point(6, 108)
        Me.lblSmartPrinterAddress.Name = "lblSmartPrinterAddress"
        Me.lblSmartPrinterAddress.Size = New System.Drawing.Size(150, 21)
        Me.lblSmartPrinterAddress.TabIndex = 80
        Me.lblSmartPrinterAddress.Text = "Smart Printer Адрес"
        '
        'lblPrint
        '
        Me.lblPrint.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPrint.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPrint.Location = New System.Drawing.Point(6, 30)
        Me.lblPrint.Name = "lblPrint"
        Me.lblPrint.Size = New System.Drawing.Size(222, 21)
        Me.lblPrint.TabIndex = 74
        Me.lblPrint.Text = "Печат към стандартен принтер"
        '
        'chPrintLot
        '
        Me.chPrintLot.BackColor = System.Drawing.SystemColors.Window
        Me.chPrintLot.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.chPrintLot.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.chPrintLot.ItemHeight = 13
        Me.chPrintLot.Location = New System.Drawing.Point(230, 225)
        Me.chPrintLot.Name = "chPrintLot"
        Me.chPrintLot.Size = New System.Drawing.Size(96, 21)
        Me.chPrintLot.TabIndex = 37
        '
        'lblPrintLot
        '
        Me.lblPrintLot.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPrintLot.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPrintLot.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPrintLot.Location = New System.Drawing.Point(6, 225)
        Me.lblPrintLot.Name = "lblPrintLot"
        Me.lblPrintLot.Size = New System.Drawing.Size(222, 21)
        Me.lblPrintLot.TabIndex = 79
        Me.lblPrintLot.Text = "Печат на партиден лист"
        '
        'lblPrintZeroPay
        '
        Me.lblPrintZeroPay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPrintZeroPay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPrintZeroPay.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPrintZeroPay.Location = New System.Drawing.Point(6, 147)
        Me.lblPrintZeroPay.Name = "lblPrintZeroPay"
        Me.lblPrintZeroPay.Size = New System.Drawing.Size(222, 33)
        Me.lblPrintZeroPay.TabIndex = 78
        Me.lblPrintZeroPay.Text = "Печат на касова бележка без плащане"
        '
        'cbPrintZeroPay
        '
        Me.cbPrintZeroPay.BackColor = System.Drawing.SystemColors.Window
        Me.cbPrintZeroPay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrintZeroPay.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbPrintZeroPay.ItemHeight = 13
        Me.cbPrintZeroPay.Location = New System.Drawing.Point(230, 147)
        Me.cbPrintZeroPay.Name = "cbPrintZeroPay"
        Me.cbPrintZeroPay.Size = New System.Drawing.Size(96, 21)
        Me.cbPrintZeroPay.TabIndex = 35
        '
        'cbDocStyle
        '
        Me.cbDocStyle.BackColor = System.Drawing.SystemColors.Window
        Me.cbDocStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDocStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbDocStyle.ItemHeight = 13
        Me.cbDocStyle.Location = New System.Drawing.Point(173, 303)
        Me.cbDocStyle.Name = "cbDocStyle"
        Me.cbDocStyle.Size = New System.Drawing.Size(153, 21)
        Me.cbDocStyle.TabIndex = 39
        Me.cbDocStyle.Visible = False
        '
        'lblDocsVisualStyle
        '
        Me.lblDocsVisualStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDocsVisualStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDocsVisualStyle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDocsVisualStyle.Location = New System.Drawing.Point(6, 303)
        Me.lblDocsVisualStyle.Name = "lblDocsVisualStyle"
        Me.lblDocsVisualStyle.Size = New System.Drawing.Size(161, 33)
        Me.lblDocsVisualStyle.TabIndex = 76
        Me.lblDocsVisualStyle.Text = "Визуален стил на документите"
        Me.lblDocsVisualStyle.Visible = False
        '
        'cbStandartPrinter
        '
        Me.cbStandartPrinter.BackColor = System.Drawing.SystemColors.Window
        Me.cbStandartPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbStandartPrinter.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbStandartPrinter.ItemHeight = 13
        Me.cbStandartPrinter.Location = New System.Drawing.Point(230, 30)
        Me.cbStandartPrinter.Name = "cbStandartPrinter"
        Me.cbStandartPrinter.Size = New System.Drawing.Size(96, 21)
        Me.cbStandartPrinter.TabIndex = 28
        '
        'cbDocumentsCopies
        '
        Me.cbDocumentsCopies.BackColor = System.Drawing.SystemColors.Window
        Me.cbDocumentsCopies.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDocumentsCopies.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbDocumentsCopies.ItemHeight = 13
        Me.cbDocumentsCopies.Location = New System.Drawing.Point(230, 264)
        Me.cbDocumentsCopies.Name = "cbDocumentsCopies"
        Me.cbDocumentsCopies.Size = New System.Drawing.Size(96, 21)
        Me.cbDocumentsCopies.TabIndex = 38
        Me.cbDocumentsCopies.Visible = False
        '
        'cbClientDisplayInfo
        '
        Me.cbClientDisplayInfo.BackColor = System.Drawing.SystemColors.Window
        Me.cbClientDisplayInfo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbClientDisplayInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbClientDisplayInfo.ItemHeight = 13
        Me.cbClientDisplayInfo.Location = New System.Drawing.Point(230, 186)
        Me.cbClientDisplayInfo.Name = "cbClientDisplayInfo"
        Me.cbClientDisplayInfo.Size = New System.Drawing.Size(96, 21)
        Me.cbClientDisplayInfo.TabIndex = 36
        '
        'cbFPPPrint
        '
        Me.cbFPPPrint.BackColor = System.Drawing.SystemColors.Window
        Me.cbFPPPrint.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbFPPPrint.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbFPPPrint.ItemHeight = 13
        Me.cbFPPPrint.Location = New System.Drawing.Point(162, 69)
        Me.cbFPPPrint.Name = "cbFPPPrint"
        Me.cbFPPPrint.Size = New System.Drawing.Size(164, 21)
        Me.cbFPPPrint.TabIndex = 30
        '
        'cbPrintPreview
        '
        Me.cbPrintPreview.BackColor = System.Drawing.SystemColors.Window
        Me.cbPrintPreview.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPrintPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbPrintPreview.ItemHeight = 13
        Me.cbPrintPreview.Location = New System.Drawing.Point(230, 69)
        Me.cbPrintPreview.Name = "cbPrintPreview"
        Me.cbPrintPreview.Size = New System.Drawing.Size(96, 21)
        Me.cbPrintPreview.TabIndex = 29
        Me.cbPrintPreview.Visible = False
        '
        'lblDocsCopiesCount
        '
        Me.lblDocsCopiesCount.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDocsCopiesCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDocsCopiesCount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDocsCopiesCount.Location = New System.Drawing.Point(6, 264)
        Me.lblDocsCopiesCount.Name = "lblDocsCopiesCount"
        Me.lblDocsCopiesCount.Size = New System.Drawing.Size(222, 21)
        Me.lblDocsCopiesCount.TabIndex = 71
        Me.lblDocsCopiesCount.Text = "Брой копия на документите"
        Me.lblDocsCopiesCount.Visible = False
        '
        'lblPrintToDisplay
        '
        Me.lblPrintToDisplay.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPrintToDisplay.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPrintToDisplay.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPrintToDisplay.Location = New System.Drawing.Point(6, 186)
        Me.lblPrintToDisplay.Name = "lblPrintToDisplay"
        Me.lblPrintToDisplay.Size = New System.Drawing.Size(222, 33)
        Me.lblPrintToDisplay.TabIndex = 69
        Me.lblPrintToDisplay.Text = "Изпращане на данните към клиентски дисплей"
        '
        'lblPrintToCashDevice
        '
        Me.lblPrintToCashDevice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPrintToCashDevice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPrintToCashDevice.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPrintToCashDevice.Location = New System.Drawing.Point(6, 69)
        Me.lblPrintToCashDevice.Name = "lblPrintToCashDevice"
        Me.lblPrintToCashDevice.Size = New System.Drawing.Size(154, 34)
        Me.lblPrintToCashDevice.TabIndex = 66
        Me.lblPrintToCashDevice.Text = "Изпращане на данните към касов апарат"
        '
        'lblPrintPreview
        '
        Me.lblPrintPreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPrintPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPrintPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPrintPreview.Location = New System.Drawing.Point(6, 69)
        Me.lblPrintPreview.Name = "lblPrintPreview"
        Me.lblPrintPreview.Size = New System.Drawing.Size(222, 33)
        Me.lblPrintPreview.TabIndex = 64
        Me.lblPrintPreview.Text = "Преглед на документите преди печат на принтер"
        Me.lblPrintPreview.Visible = False
        '
        'gbSpecialSettings
        '
        Me.gbSpecialSettings.Controls.Add(Me.cbDocsbyObjects)
        Me.gbSpecialSettings.Controls.Add(Me.lblDocsbyObjects)
        Me.gbSpecialSettings.Controls.Add(Me.lblVat)
        Me.gbSpecialSettings.Controls.Add(Me.cbVATRegistration)
        Me.gbSpecialSettings.Controls.Add(Me.lblVATRegistration)
        Me.gbSpecialSettings.Controls.Add(Me.cbVATPrice)
        Me.gbSpecialSettings.Controls.Add(Me.lblAutoProduce)
        Me.gbSpecialSettings.Controls.Add(Me.cbWorkMethod)
        Me.gbSpecialSettings.Controls.Add(Me.lblWorkWithNegativeQtty)
        Me.gbSpecialSettings.Controls.Add(Me.cbNegativeQtty)
        Me.gbSpecialSettings.Controls.Add(Me.cbAutoProduce)
        Me.gbSpecialSettings.Controls.Add(Me.lblWorkMethod)
        Me.gbSpecialSettings.Controls.Add(Me.lblLogAdvanceData)
        Me.gbSpecialSettings.Controls.Add(Me.cmbLogAdvancedData)
        Me.gbSpecialSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbSpecialSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.gbSpecialSettings.Location = New System.Drawing.Point(500, 270)
        Me.gbSpecialSettings.Name = "gbSpecialSettings"
        Me.gbSpecialSettings.Size = New System.Drawing.Size(333, 576)
        Me.gbSpecialSettings.TabIndex = 99
        Me.gbSpecialSettings.TabStop = False
        Me.gbSpecialSettings.Text = "Специални настройки"
        Me.gbSpecialSettings.Visible = False
        '
        'cbDocsbyObjects
        '
        Me.cbDocsbyObjects.BackColor = System.Drawing.SystemColors.Window
        Me.cbDocsbyObjects.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDocsbyObjects.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbDocsbyObjects.ItemHeight = 13
        Me.cbDocsbyObjects.Location = New System.Drawing.Point(230, 225)
        Me.cbDocsbyObjects.Name = "cbDocsbyObjects"
        Me.cbDocsbyObjects.Size = New System.Drawing.Size(96, 21)
        Me.cbDocsbyObjects.TabIndex = 41
        '
        'lblDocsbyObjects
        '
        Me.lblDocsbyObjects.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDocsbyObjects.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDocsbyObjects.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDocsbyObjects.Location = New System.Drawing.Point(6, 224)
        Me.lblDocsbyObjects.Name = "lblDocsbyObjects"
        Me.lblDocsbyObjects.Size = New System.Drawing.Size(222, 30)
        Me.lblDocsbyObjects.TabIndex = 130
        Me.lblDocsbyObjects.Text = "Номерация на докумeнтите по обекти"
        '
        'lblVat
        '
        Me.lblVat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblVat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblVat.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVat.Location = New System.Drawing.Point(6, 147)
        Me.lblVat.Name = "lblVat"
        Me.lblVat.Size = New System.Drawing.Size(176, 18)
        Me.lblVat.TabIndex = 96
        Me.lblVat.Text = "Цените са с включено ДДС"
        '
        'cbVATRegistration
        '
        Me.cbVATRegistration.BackColor = System.Drawing.SystemColors.Window
        Me.cbVATRegistration.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVATRegistration.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbVATRegistration.ItemHeight = 13
        Me.cbVATRegistration.Location = New System.Drawing.Point(230, 186)
        Me.cbVATRegistration.Name = "cbVATRegistration"
        Me.cbVATRegistration.Size = New System.Drawing.Size(96, 21)
        Me.cbVATRegistration.TabIndex = 40
        '
        'lblVATRegistration
        '
        Me.lblVATRegistration.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblVATRegistration.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblVATRegistration.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVATRegistration.Location = New System.Drawing.Point(6, 186)
        Me.lblVATRegistration.Name = "lblVATRegistration"
        Me.lblVATRegistration.Size = New System.Drawing.Size(222, 18)
        Me.lblVATRegistration.TabIndex = 128
        Me.lblVATRegistration.Text = "Регистрация по ЗДДС"
        '
        'cbVATPrice
        '
        Me.cbVATPrice.BackColor = System.Drawing.SystemColors.Window
        Me.cbVATPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbVATPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbVATPrice.ItemHeight = 13
        Me.cbVATPrice.Location = New System.Drawing.Point(230, 147)
        Me.cbVATPrice.Name = "cbVATPrice"
        Me.cbVATPrice.Size = New System.Drawing.Size(96, 21)
        Me.cbVATPrice.TabIndex = 39
        '
        'lblAutoProduce
        '
        Me.lblAutoProduce.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAutoProduce.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblAutoProduce.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAutoProduce.Location = New System.Drawing.Point(6, 108)
        Me.lblAutoProduce.Name = "lblAutoProduce"
        Me.lblAutoProduce.Size = New System.Drawing.Size(222, 18)
        Me.lblAutoProduce.TabIndex = 66
        Me.lblAutoProduce.Text = "Автоматично производство"
        '
        'cbWorkMethod
        '
        Me.cbWorkMethod.BackColor = System.Drawing.SystemColors.Window
        Me.cbWorkMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWorkMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbWorkMethod.ItemHeight = 13
        Me.cbWorkMethod.Location = New System.Drawing.Point(117, 30)
        Me.cbWorkMethod.Name = "cbWorkMethod"
        Me.cbWorkMethod.Size = New System.Drawing.Size(209, 21)
        Me.cbWorkMethod.TabIndex = 36
        '
        'lblWorkWithNegativeQtty
        '
        Me.lblWorkWithNegativeQtty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWorkWithNegativeQtty.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblWorkWithNegativeQtty.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWorkWithNegativeQtty.Location = New System.Drawing.Point(6, 69)
        Me.lblWorkWithNegativeQtty.Name = "lblWorkWithNegativeQtty"
        Me.lblWorkWithNegativeQtty.Size = New System.Drawing.Size(222, 18)
        Me.lblWorkWithNegativeQtty.TabIndex = 64
        Me.lblWorkWithNegativeQtty.Text = "Работа с отрицателни количества"
        '
        'cbNegativeQtty
        '
        Me.cbNegativeQtty.BackColor = System.Drawing.SystemColors.Window
        Me.cbNegativeQtty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbNegativeQtty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbNegativeQtty.ItemHeight = 13
        Me.cbNegativeQtty.Location = New System.Drawing.Point(230, 69)
        Me.cbNegativeQtty.Name = "cbNegativeQtty"
        Me.cbNegativeQtty.Size = New System.Drawing.Size(96, 21)
        Me.cbNegativeQtty.TabIndex = 37
        '
        'cbAutoProduce
        '
        Me.cbAutoProduce.BackColor = System.Drawing.SystemColors.Window
        Me.cbAutoProduce.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAutoProduce.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbAutoProduce.ItemHeight = 13
        Me.cbAutoProduce.Location = New System.Drawing.Point(230, 108)
        Me.cbAutoProduce.Name = "cbAutoProduce"
        Me.cbAutoProduce.Size = New System.Drawing.Size(96, 21)
        Me.cbAutoProduce.TabIndex = 38
        '
        'lblWorkMethod
        '
        Me.lblWorkMethod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWorkMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblWorkMethod.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWorkMethod.Location = New System.Drawing.Point(6, 30)
        Me.lblWorkMethod.Name = "lblWorkMethod"
        Me.lblWorkMethod.Size = New System.Drawing.Size(112, 18)
        Me.lblWorkMethod.TabIndex = 71
        Me.lblWorkMethod.Text = "Метод на работа"
        '
        'lblLogAdvanceData
        '
        Me.lblLogAdvanceData.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLogAdvanceData.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblLogAdvanceData.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLogAdvanceData.Location = New System.Drawing.Point(6, 264)
        Me.lblLogAdvanceData.Name = "lblLogAdvanceData"
        Me.lblLogAdvanceData.Size = New System.Drawing.Size(218, 32)
        Me.lblLogAdvanceData.TabIndex = 131
        Me.lblLogAdvanceData.Text = "Разширен Дневник на приложението"
        Me.lblLogAdvanceData.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbLogAdvancedData
        '
        Me.cmbLogAdvancedData.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLogAdvancedData.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLogAdvancedData.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbLogAdvancedData.ItemHeight = 13
        Me.cmbLogAdvancedData.Location = New System.Drawing.Point(230, 264)
        Me.cmbLogAdvancedData.Name = "cmbLogAdvancedData"
        Me.cmbLogAdvancedData.Size = New System.Drawing.Size(96, 21)
        Me.cmbLogAdvancedData.TabIndex = 8
        '
        'lblDBType
        '
        Me.lblDBType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDBType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDBType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDBType.Location = New System.Drawing.Point(6, 30)
        Me.lblDBType.Name = "lblDBType"
        Me.lblDBType.Size = New System.Drawing.Size(129, 33)
        Me.lblDBType.TabIndex = 72
        Me.lblDBType.Text = "Тип на базата данни"
        '
        'btnTestConnection
        '
        Me.btnTestConnection.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnTestConnection.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnTestConnection.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnTestConnection.IsComboButton = False
        Me.btnTestConnection.Location = New System.Drawing.Point(169, 303)
        Me.btnTestConnection.Name = "btnTestConnection"
        Me.btnTestConnection.Size = New System.Drawing.Size(157, 23)
        Me.btnTestConnection.TabIndex = 51
        Me.btnTestConnection.Text = "Тест на връзката"
        '
        'tbReplicationsServerName
        '
        Me.tbReplicationsServerName.BrowseButton = False
        Me.tbReplicationsServerName.EnableEmpty = False
        Me.tbReplicationsServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbReplicationsServerName.IsOperational = False
        Me.tbReplicationsServerName.Location = New System.Drawing.Point(138, 147)
        Me.tbReplicationsServerName.Name = "tbReplicationsServerName"
        Me.tbReplicationsServerName.NumbersOnly = False
        Me.tbReplicationsServerName.Size = New System.Drawing.Size(188, 20)
        Me.tbReplicationsServerName.TabIndex = 46
        '
        'lblLocalServer
        '
        Me.lblLocalServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLocalServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblLocalServer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLocalServer.Location = New System.Drawing.Point(6, 147)
        Me.lblLocalServer.Name = "lblLocalServer"
        Me.lblLocalServer.Size = New System.Drawing.Size(126, 21)
        Me.lblLocalServer.TabIndex = 92
        Me.lblLocalServer.Text = "Репл. сървър"
        '
        'tbDBName
        '
        Me.tbDBName.BrowseButton = True
        Me.tbDBName.EnableEmpty = False
        Me.tbDBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbDBName.IsOperational = False
        Me.tbDBName.Location = New System.Drawing.Point(138, 186)
        Me.tbDBName.Name = "tbDBName"
        Me.tbDBName.NumbersOnly = False
        Me.tbDBName.Size = New System.Drawing.Size(188, 20)
        Me.tbDBName.TabIndex = 47
        '
        'lblDBName
        '
        Me.lblDBName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDBName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDBName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDBName.Location = New System.Drawing.Point(6, 186)
        Me.lblDBName.Name = "lblDBName"
        Me.lblDBName.Size = New System.Drawing.Size(126, 33)
        Me.lblDBName.TabIndex = 82
        Me.lblDBName.Text = "Име на базата"
        '
        'tbPassword
        '
        Me.tbPassword.BrowseButton = False
        Me.tbPassword.EnableEmpty = False
        Me.tbPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbPassword.IsOperational = False
        Me.tbPassword.Location = New System.Drawing.Point(138, 264)
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.NumbersOnly = False
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(188, 20)
        Me.tbPassword.TabIndex = 49
        '
        'tbUserName
        '
        Me.tbUserName.BrowseButton = False
        Me.tbUserName.EnableEmpty = False
        Me.tbUserName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbUserName.IsOperational = False
        Me.tbUserName.Location = New System.Drawing.Point(138, 225)
        Me.tbUserName.Name = "tbUserName"
        Me.tbUserName.NumbersOnly = False
        Me.tbUserName.Size = New System.Drawing.Size(188, 20)
        Me.tbUserName.TabIndex = 48
        '
        'tbServerName
        '
        Me.tbServerName.BrowseButton = False
        Me.tbServerName.EnableEmpty = False
        Me.tbServerName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbServerName.IsOperational = False
        Me.tbServerName.Location = New System.Drawing.Point(138, 108)
        Me.tbServerName.Name = "tbServerName"
        Me.tbServerName.NumbersOnly = False
        Me.tbServerName.Size = New System.Drawing.Size(188, 20)
        Me.tbServerName.TabIndex = 45
        '
        'lblPassword
        '
        Me.lblPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPassword.Location = New System.Drawing.Point(6, 264)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(126, 21)
        Me.lblPassword.TabIndex = 78
        Me.lblPassword.Text = "Парола"
        '
        'lblName
        '
        Me.lblName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblName.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblName.Location = New System.Drawing.Point(6, 225)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(126, 21)
        Me.lblName.TabIndex = 76
        Me.lblName.Text = "Име"
        '
        'lblServer
        '
        Me.lblServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblServer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblServer.Location = New System.Drawing.Point(6, 108)
        Me.lblServer.Name = "lblServer"
        Me.lblServer.Size = New System.Drawing.Size(126, 21)
        Me.lblServer.TabIndex = 74
        Me.lblServer.Text = "Сървър"
        '
        'cbDBType
        '
        Me.cbDBType.BackColor = System.Drawing.SystemColors.Window
        Me.cbDBType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDBType.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbDBType.ItemHeight = 13
        Me.cbDBType.Location = New System.Drawing.Point(138, 30)
        Me.cbDBType.Name = "cbDBType"
        Me.cbDBType.Size = New System.Drawing.Size(188, 21)
        Me.cbDBType.TabIndex = 43
        '
        'gbKernelSettings
        '
        Me.gbKernelSettings.BackColor = System.Drawing.SystemColors.Control
        Me.gbKernelSettings.Controls.Add(Me.cbMaxBackupCount)
        Me.gbKernelSettings.Controls.Add(Me.lblMaxBackupCount)
        Me.gbKernelSettings.Controls.Add(Me.lblPriceFormat)
        Me.gbKernelSettings.Controls.Add(Me.lblMaxDiscount)
        Me.gbKernelSettings.Controls.Add(Me.lblAutoComplete)
        Me.gbKernelSettings.Controls.Add(Me.cbQttyFormat)
        Me.gbKernelSettings.Controls.Add(Me.cbDefaultQtty)
        Me.gbKernelSettings.Controls.Add(Me.cbPriceFormat)
        Me.gbKernelSettings.Controls.Add(Me.lblQttyFormat)
        Me.gbKernelSettings.Controls.Add(Me.lblDefaultQtty)
        Me.gbKernelSettings.Controls.Add(Me.lblOperationsLockMode)
        Me.gbKernelSettings.Controls.Add(Me.cmbOperationsLockMode)
        Me.gbKernelSettings.Controls.Add(Me.tbUserDiscountPercent)
        Me.gbKernelSettings.Controls.Add(Me.cbAutoBackup)
        Me.gbKernelSettings.Controls.Add(Me.lblAutoBackup)
        Me.gbKernelSettings.Controls.Add(Me.cbAutoComplete)
        Me.gbKernelSettings.Controls.Add(Me.lblGroupPayment)
        Me.gbKernelSettings.Controls.Add(Me.cbGroupPayment)
        Me.gbKernelSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbKernelSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.gbKernelSettings.Location = New System.Drawing.Point(500, 150)
        Me.gbKernelSettings.Name = "gbKernelSettings"
        Me.gbKernelSettings.Size = New System.Drawing.Size(333, 576)
        Me.gbKernelSettings.TabIndex = 137
        Me.gbKernelSettings.TabStop = False
        Me.gbKernelSettings.Text = "Основни настройки"
        Me.gbKernelSettings.Visible = False
        '
        'cbMaxBackupCount
        '
        Me.cbMaxBackupCount.BackColor = System.Drawing.SystemColors.Window
        Me.cbMaxBackupCount.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMaxBackupCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbMaxBackupCount.ItemHeight = 13
        Me.cbMaxBackupCount.Location = New System.Drawing.Point(230, 108)
        Me.cbMaxBackupCount.Name = "cbMaxBackupCount"
        Me.cbMaxBackupCount.Size = New System.Drawing.Size(96, 21)
        Me.cbMaxBackupCount.TabIndex = 4
        '
        'lblMaxBackupCount
        '
        Me.lblMaxBackupCount.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMaxBackupCount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblMaxBackupCount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMaxBackupCount.Location = New System.Drawing.Point(6, 108)
        Me.lblMaxBackupCount.Name = "lblMaxBackupCount"
        Me.lblMaxBackupCount.Size = New System.Drawing.Size(216, 18)
        Me.lblMaxBackupCount.TabIndex = 99
        Me.lblMaxBackupCount.Text = "Макс. брой архиви"
        '
        'lblPriceFormat
        '
        Me.lblPriceFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPriceFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPriceFormat.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceFormat.Location = New System.Drawing.Point(6, 186)
        Me.lblPriceFormat.Name = "lblPriceFormat"
        Me.lblPriceFormat.Size = New System.Drawing.Size(216, 21)
        Me.lblPriceFormat.TabIndex = 90
        Me.lblPriceFormat.Text = "Формат на цените"
        '
        'lblMaxDiscount
        '
        Me.lblMaxDiscount.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMaxDiscount.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblMaxDiscount.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMaxDiscount.Location = New System.Drawing.Point(6, 146)
        Me.lblMaxDiscount.Name = "lblMaxDiscount"
        Me.lblMaxDiscount.Size = New System.Drawing.Size(216, 32)
        Me.lblMaxDiscount.TabIndex = 100
        Me.lblMaxDiscount.Text = "Максимална Т.О. за потребител(%)"
        Me.lblMaxDiscount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblAutoComplete
        '
        Me.lblAutoComplete.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAutoComplete.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblAutoComplete.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAutoComplete.Location = New System.Drawing.Point(6, 30)
        Me.lblAutoComplete.Name = "lblAutoComplete"
        Me.lblAutoComplete.Size = New System.Drawing.Size(216, 18)
        Me.lblAutoComplete.TabIndex = 97
        Me.lblAutoComplete.Text = "Автоматично допълване на думите"
        '
        'cbQttyFormat
        '
        Me.cbQttyFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cbQttyFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbQttyFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbQttyFormat.ItemHeight = 13
        Me.cbQttyFormat.Location = New System.Drawing.Point(230, 225)
        Me.cbQttyFormat.Name = "cbQttyFormat"
        Me.cbQttyFormat.Size = New System.Drawing.Size(96, 21)
        Me.cbQttyFormat.TabIndex = 7
        '
        'cbDefaultQtty
        '
        Me.cbDefaultQtty.BackColor = System.Drawing.SystemColors.Window
        Me.cbDefaultQtty.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDefaultQtty.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbDefaultQtty.ItemHeight = 13
        Me.cbDefaultQtty.Location = New System.Drawing.Point(230, 264)
        Me.cbDefaultQtty.Name = "cbDefaultQtty"
        Me.cbDefaultQtty.Size = New System.Drawing.Size(96, 21)
        Me.cbDefaultQtty.TabIndex = 8
        '
        'cbPriceFormat
        '
        Me.cbPriceFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cbPriceFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPriceFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbPriceFormat.ItemHeight = 13
        Me.cbPriceFormat.Location = New System.Drawing.Point(230, 186)
        Me.cbPriceFormat.Name = "cbPriceFormat"
        Me.cbPriceFormat.Size = New System.Drawing.Size(96, 21)
        Me.cbPriceFormat.TabIndex = 6
        '
        'lblQttyFormat
        '
        Me.lblQttyFormat.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblQttyFormat.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblQttyFormat.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblQttyFormat.Location = New System.Drawing.Point(6, 225)
        Me.lblQttyFormat.Name = "lblQttyFormat"
        Me.lblQttyFormat.Size = New System.Drawing.Size(216, 21)
        Me.lblQttyFormat.TabIndex = 91
        Me.lblQttyFormat.Text = "Формат на количествата"
        '
        'lblDefaultQtty
        '
        Me.lblDefaultQtty.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDefaultQtty.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDefaultQtty.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDefaultQtty.Location = New System.Drawing.Point(6, 264)
        Me.lblDefaultQtty.Name = "lblDefaultQtty"
        Me.lblDefaultQtty.Size = New System.Drawing.Size(216, 21)
        Me.lblDefaultQtty.TabIndex = 92
        Me.lblDefaultQtty.Text = "Количество по подразбиране"
        '
        'lblOperationsLockMode
        '
        Me.lblOperationsLockMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblOperationsLockMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblOperationsLockMode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblOperationsLockMode.Location = New System.Drawing.Point(6, 303)
        Me.lblOperationsLockMode.Name = "lblOperationsLockMode"
        Me.lblOperationsLockMode.Size = New System.Drawing.Size(162, 30)
        Me.lblOperationsLockMode.TabIndex = 101
        Me.lblOperationsLockMode.Text = "Ограничаване на период"
        '
        'cmbOperationsLockMode
        '
        Me.cmbOperationsLockMode.BackColor = System.Drawing.SystemColors.Window
        Me.cmbOperationsLockMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbOperationsLockMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbOperationsLockMode.ItemHeight = 13
        Me.cmbOperationsLockMode.Location = New System.Drawing.Point(170, 303)
        Me.cmbOperationsLockMode.Name = "cmbOperationsLockMode"
        Me.cmbOperationsLockMode.Size = New System.Drawing.Size(156, 21)
        Me.cmbOperationsLockMode.TabIndex = 7
        '
        'lblGroupPayment
        '
        Me.lblGroupPayment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblGroupPayment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblGroupPayment.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblGroupPayment.Location = New System.Drawing.Point(6, 342)
        Me.lblGroupPayment.Name = "lblGroupPayment"
        Me.lblGroupPayment.Size = New System.Drawing.Size(162, 21)
        Me.lblGroupPayment.TabIndex = 102
        Me.lblGroupPayment.Text = "Комбинирано плащане"
        Me.lblGroupPayment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbGroupPayment
        '
        Me.cbGroupPayment.BackColor = System.Drawing.SystemColors.Window
        Me.cbGroupPayment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbGroupPayment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbGroupPayment.ItemHeight = 13
        Me.cbGroupPayment.Location = New System.Drawing.Point(170, 342)
        Me.cbGroupPayment.Name = "cbGroupPayment"
        Me.cbGroupPayment.Size = New System.Drawing.Size(156, 21)
        Me.cbGroupPayment.TabIndex = 8
        '
        'tbUserDiscountPercent
        '
        Me.tbUserDiscountPercent.BrowseButton = False
        Me.tbUserDiscountPercent.EnableEmpty = True
        Me.tbUserDiscountPercent.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbUserDiscountPercent.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbUserDiscountPercent.IsOperational = False
        Me.tbUserDiscountPercent.Location = New System.Drawing.Point(230, 147)
        Me.tbUserDiscountPercent.Name = "tbUserDiscountPercent"
        Me.tbUserDiscountPercent.NumbersOnly = True
        Me.tbUserDiscountPercent.Size = New System.Drawing.Size(96, 20)
        Me.tbUserDiscountPercent.TabIndex = 5
        '
        'cbAutoBackup
        '
        Me.cbAutoBackup.BackColor = System.Drawing.SystemColors.Window
        Me.cbAutoBackup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAutoBackup.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbAutoBackup.ItemHeight = 13
        Me.cbAutoBackup.Location = New System.Drawing.Point(230, 69)
        Me.cbAutoBackup.Name = "cbAutoBackup"
        Me.cbAutoBackup.Size = New System.Drawing.Size(96, 21)
        Me.cbAutoBackup.TabIndex = 3
        '
        'lblAutoBackup
        '
        Me.lblAutoBackup.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAutoBackup.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblAutoBackup.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAutoBackup.Location = New System.Drawing.Point(6, 69)
        Me.lblAutoBackup.Name = "lblAutoBackup"
        Me.lblAutoBackup.Size = New System.Drawing.Size(216, 18)
        Me.lblAutoBackup.TabIndex = 82
        Me.lblAutoBackup.Text = "Автоматично архивиране"
        '
        'cbAutoComplete
        '
        Me.cbAutoComplete.BackColor = System.Drawing.SystemColors.Window
        Me.cbAutoComplete.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAutoComplete.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbAutoComplete.ItemHeight = 13
        Me.cbAutoComplete.Location = New System.Drawing.Point(230, 30)
        Me.cbAutoComplete.Name = "cbAutoComplete"
        Me.cbAutoComplete.Size = New System.Drawing.Size(96, 21)
        Me.cbAutoComplete.TabIndex = 2
        '
        'gbOperationSettings
        '
        Me.gbOperationSettings.Controls.Add(Me.lblPriceRulesPreview)
        Me.gbOperationSettings.Controls.Add(Me.lblPriceRulesActive)
        Me.gbOperationSettings.Controls.Add(Me.cbPriceRulesPreview)
        Me.gbOperationSettings.Controls.Add(Me.cbPriceRulesActive)
        Me.gbOperationSettings.Controls.Add(Me.cbCompleteRevision)
        Me.gbOperationSettings.Controls.Add(Me.lblCompleteRevision)
        Me.gbOperationSettings.Controls.Add(Me.cbMixedPayment)
        Me.gbOperationSettings.Controls.Add(Me.lblMixedPayment)
        Me.gbOperationSettings.Controls.Add(Me.lblDiscountMethod)
        Me.gbOperationSettings.Controls.Add(Me.cbDiscountMethod)
        Me.gbOperationSettings.Controls.Add(Me.lblPaymentMode)
        Me.gbOperationSettings.Controls.Add(Me.cbTransferPriceOut)
        Me.gbOperationSettings.Controls.Add(Me.cbWriteOffByPriceOut)
        Me.gbOperationSettings.Controls.Add(Me.lblTransferPriceOut)
        Me.gbOperationSettings.Controls.Add(Me.lblWriteOffByPriceOut)
        Me.gbOperationSettings.Controls.Add(Me.lblDelInvoice)
        Me.gbOperationSettings.Controls.Add(Me.cbDelInvoice)
        Me.gbOperationSettings.Controls.Add(Me.cbRevisionPayment)
        Me.gbOperationSettings.Controls.Add(Me.lblRevisionPaymentType)
        Me.gbOperationSettings.Controls.Add(Me.cbPaymentMethod)
        Me.gbOperationSettings.Controls.Add(Me.cbHideDeliveryPricesInGoods)
        Me.gbOperationSettings.Controls.Add(Me.cbHideQuantityInGoods)
        Me.gbOperationSettings.Controls.Add(Me.lblHideGoodsPriceIn)
        Me.gbOperationSettings.Controls.Add(Me.lblHideGoodsQtty)
        Me.gbOperationSettings.Controls.Add(Me.lblAllowSaleWithNoPrice)
        Me.gbOperationSettings.Controls.Add(Me.cmbAllowSaleWithNoPrice)
        Me.gbOperationSettings.Controls.Add(Me.lblAllowChangeSalePrice)
        Me.gbOperationSettings.Controls.Add(Me.cmbAllowChangeSalePrice)
        Me.gbOperationSettings.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbOperationSettings.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.gbOperationSettings.Location = New System.Drawing.Point(500, 210)
        Me.gbOperationSettings.Name = "gbOperationSettings"
        Me.gbOperationSettings.Size = New System.Drawing.Size(333, 576)
        Me.gbOperationSettings.TabIndex = 99
        Me.gbOperationSettings.TabStop = False
        Me.gbOperationSettings.Text = "Настройки за операциите"
        Me.gbOperationSettings.Visible = False
        '
        'lblPriceRulesPreview
        '
        Me.lblPriceRulesPreview.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPriceRulesPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPriceRulesPreview.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceRulesPreview.Location = New System.Drawing.Point(6, 381)
        Me.lblPriceRulesPreview.Name = "lblPriceRulesPreview"
        Me.lblPriceRulesPreview.Size = New System.Drawing.Size(222, 21)
        Me.lblPriceRulesPreview.TabIndex = 86
        Me.lblPriceRulesPreview.Text = "Преглед на ценовите правила"
        '
        'lblPriceRulesActive
        '
        Me.lblPriceRulesActive.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPriceRulesActive.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPriceRulesActive.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPriceRulesActive.Location = New System.Drawing.Point(6, 342)
        Me.lblPriceRulesActive.Name = "lblPriceRulesActive"
        Me.lblPriceRulesActive.Size = New System.Drawing.Size(222, 21)
        Me.lblPriceRulesActive.TabIndex = 85
        Me.lblPriceRulesActive.Text = "Работа с ценови правила"
        '
        'cbPriceRulesPreview
        '
        Me.cbPriceRulesPreview.BackColor = System.Drawing.SystemColors.Window
        Me.cbPriceRulesPreview.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPriceRulesPreview.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbPriceRulesPreview.ItemHeight = 13
        Me.cbPriceRulesPreview.Location = New System.Drawing.Point(230, 381)
        Me.cbPriceRulesPreview.Name = "cbPriceRulesPreview"
        Me.cbPriceRulesPreview.Size = New System.Drawing.Size(96, 21)
        Me.cbPriceRulesPreview.TabIndex = 29
        '
        'cbPriceRulesActive
        '
        Me.cbPriceRulesActive.BackColor = System.Drawing.SystemColors.Window
        Me.cbPriceRulesActive.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPriceRulesActive.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbPriceRulesActive.ItemHeight = 13
        Me.cbPriceRulesActive.Location = New System.Drawing.Point(230, 342)
        Me.cbPriceRulesActive.Name = "cbPriceRulesActive"
        Me.cbPriceRulesActive.Size = New System.Drawing.Size(96, 21)
        Me.cbPriceRulesActive.TabIndex = 28
        '
        'cbCompleteRevision
        '
        Me.cbCompleteRevision.BackColor = System.Drawing.SystemColors.Window
        Me.cbCompleteRevision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCompleteRevision.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbCompleteRevision.ItemHeight = 13
        Me.cbCompleteRevision.Location = New System.Drawing.Point(230, 303)
        Me.cbCompleteRevision.Name = "cbCompleteRevision"
        Me.cbCompleteRevision.Size = New System.Drawing.Size(96, 21)
        Me.cbCompleteRevision.TabIndex = 26
        '
        'lblCompleteRevision
        '
        Me.lblCompleteRevision.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCompleteRevision.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblCompleteRevision.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCompleteRevision.Location = New System.Drawing.Point(6, 303)
        Me.lblCompleteRevision.Name = "lblCompleteRevision"
        Me.lblCompleteRevision.Size = New System.Drawing.Size(222, 21)
        Me.lblCompleteRevision.TabIndex = 83
        Me.lblCompleteRevision.Text = "Пълна ревизия"
        '
        'cbMixedPayment
        '
        Me.cbMixedPayment.BackColor = System.Drawing.SystemColors.Window
        Me.cbMixedPayment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbMixedPayment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbMixedPayment.ItemHeight = 13
        Me.cbMixedPayment.Location = New System.Drawing.Point(230, 264)
        Me.cbMixedPayment.Name = "cbMixedPayment"
        Me.cbMixedPayment.Size = New System.Drawing.Size(96, 21)
        Me.cbMixedPayment.TabIndex = 25
        '
        'lblMixedPayment
        '
        Me.lblMixedPayment.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblMixedPayment.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblMixedPayment.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblMixedPayment.Location = New System.Drawing.Point(6, 264)
        Me.lblMixedPayment.Name = "lblMixedPayment"
        Me.lblMixedPayment.Size = New System.Drawing.Size(222, 21)
        Me.lblMixedPayment.TabIndex = 82
        Me.lblMixedPayment.Text = "Комбинирано плащане"
        '
        'lblDiscountMethod
        '
        Me.lblDiscountMethod.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDiscountMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDiscountMethod.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDiscountMethod.Location = New System.Drawing.Point(6, 225)
        Me.lblDiscountMethod.Name = "lblDiscountMethod"
        Me.lblDiscountMethod.Size = New System.Drawing.Size(222, 21)
        Me.lblDiscountMethod.TabIndex = 80
        Me.lblDiscountMethod.Text = "Метод за изчисляване на отстъпката"
        '
        'cbDiscountMethod
        '
        Me.cbDiscountMethod.BackColor = System.Drawing.SystemColors.Window
        Me.cbDiscountMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDiscountMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbDiscountMethod.ItemHeight = 13
        Me.cbDiscountMethod.Location = New System.Drawing.Point(230, 225)
        Me.cbDiscountMethod.Name = "cbDiscountMethod"
        Me.cbDiscountMethod.Size = New System.Drawing.Size(96, 21)
        Me.cbDiscountMethod.TabIndex = 24
        '
        'lblPaymentMode
        '
        Me.lblPaymentMode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblPaymentMode.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblPaymentMode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPaymentMode.Location = New System.Drawing.Point(6, 30)
        Me.lblPaymentMode.Name = "lblPaymentMode"
        Me.lblPaymentMode.Size = New System.Drawing.Size(81, 33)
        Me.lblPaymentMode.TabIndex = 66
        Me.lblPaymentMode.Text = "Метод на разплащане"
        '
        'cbTransferPriceOut
        '
        Me.cbTransferPriceOut.BackColor = System.Drawing.SystemColors.Window
        Me.cbTransferPriceOut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTransferPriceOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbTransferPriceOut.ItemHeight = 13
        Me.cbTransferPriceOut.Location = New System.Drawing.Point(230, 108)
        Me.cbTransferPriceOut.Name = "cbTransferPriceOut"
        Me.cbTransferPriceOut.Size = New System.Drawing.Size(96, 21)
        Me.cbTransferPriceOut.TabIndex = 22
        '
        'cbWriteOffByPriceOut
        '
        Me.cbWriteOffByPriceOut.BackColor = System.Drawing.SystemColors.Window
        Me.cbWriteOffByPriceOut.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbWriteOffByPriceOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbWriteOffByPriceOut.ItemHeight = 13
        Me.cbWriteOffByPriceOut.Location = New System.Drawing.Point(230, 147)
        Me.cbWriteOffByPriceOut.Name = "cbWriteOffByPriceOut"
        Me.cbWriteOffByPriceOut.Size = New System.Drawing.Size(96, 21)
        Me.cbWriteOffByPriceOut.TabIndex = 23
        '
        'lblTransferPriceOut
        '
        Me.lblTransferPriceOut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTransferPriceOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblTransferPriceOut.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblTransferPriceOut.Location = New System.Drawing.Point(6, 108)
        Me.lblTransferPriceOut.Name = "lblTransferPriceOut"
        Me.lblTransferPriceOut.Size = New System.Drawing.Size(222, 40)
        Me.lblTransferPriceOut.TabIndex = 76
        Me.lblTransferPriceOut.Text = "Печат на документ за трансфер по продажни цени"
        '
        'lblWriteOffByPriceOut
        '
        Me.lblWriteOffByPriceOut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblWriteOffByPriceOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblWriteOffByPriceOut.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblWriteOffByPriceOut.Location = New System.Drawing.Point(6, 147)
        Me.lblWriteOffByPriceOut.Name = "lblWriteOffByPriceOut"
        Me.lblWriteOffByPriceOut.Size = New System.Drawing.Size(222, 40)
        Me.lblWriteOffByPriceOut.TabIndex = 87
        Me.lblWriteOffByPriceOut.Text = "Печат на документ за изписване по продажни цени"
        '
        'lblDelInvoice
        '
        Me.lblDelInvoice.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDelInvoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDelInvoice.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDelInvoice.Location = New System.Drawing.Point(6, 186)
        Me.lblDelInvoice.Name = "lblDelInvoice"
        Me.lblDelInvoice.Size = New System.Drawing.Size(222, 21)
        Me.lblDelInvoice.TabIndex = 75
        Me.lblDelInvoice.Text = "Бързо фактуриране"
        '
        'cbDelInvoice
        '
        Me.cbDelInvoice.BackColor = System.Drawing.SystemColors.Window
        Me.cbDelInvoice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbDelInvoice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbDelInvoice.ItemHeight = 13
        Me.cbDelInvoice.Location = New System.Drawing.Point(230, 186)
        Me.cbDelInvoice.Name = "cbDelInvoice"
        Me.cbDelInvoice.Size = New System.Drawing.Size(96, 21)
        Me.cbDelInvoice.TabIndex = 23
        '
        'cbRevisionPayment
        '
        Me.cbRevisionPayment.BackColor = System.Drawing.SystemColors.Window
        Me.cbRevisionPayment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRevisionPayment.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbRevisionPayment.ItemHeight = 13
        Me.cbRevisionPayment.Location = New System.Drawing.Point(160, 69)
        Me.cbRevisionPayment.Name = "cbRevisionPayment"
        Me.cbRevisionPayment.Size = New System.Drawing.Size(166, 21)
        Me.cbRevisionPayment.TabIndex = 21
        '
        'lblRevisionPaymentType
        '
        Me.lblRevisionPaymentType.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblRevisionPaymentType.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblRevisionPaymentType.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRevisionPaymentType.Location = New System.Drawing.Point(6, 69)
        Me.lblRevisionPaymentType.Name = "lblRevisionPaymentType"
        Me.lblRevisionPaymentType.Size = New System.Drawing.Size(141, 33)
        Me.lblRevisionPaymentType.TabIndex = 71
        Me.lblRevisionPaymentType.Text = "Метод на плащане при ревизия"
        '
        'cbPaymentMethod
        '
        Me.cbPaymentMethod.BackColor = System.Drawing.SystemColors.Window
        Me.cbPaymentMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPaymentMethod.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbPaymentMethod.ItemHeight = 13
        Me.cbPaymentMethod.Location = New System.Drawing.Point(87, 30)
        Me.cbPaymentMethod.Name = "cbPaymentMethod"
        Me.cbPaymentMethod.Size = New System.Drawing.Size(239, 21)
        Me.cbPaymentMethod.TabIndex = 20
        '
        'lblAllowSaleWithNoPrice
        '
        Me.lblAllowSaleWithNoPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblAllowSaleWithNoPrice.Location = New System.Drawing.Point(6, 498)
        Me.lblAllowSaleWithNoPrice.Name = "lblAllowSaleWithNoPrice"
        Me.lblAllowSaleWithNoPrice.Size = New System.Drawing.Size(160, 36)
        Me.lblAllowSaleWithNoPrice.TabIndex = 88
        Me.lblAllowSaleWithNoPrice.Text = "Продажба с нулева цена"
        '
        'cmbAllowSaleWithNoPrice
        '
        Me.cmbAllowSaleWithNoPrice.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAllowSaleWithNoPrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAllowSaleWithNoPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbAllowSaleWithNoPrice.ItemHeight = 13
        Me.cmbAllowSaleWithNoPrice.Location = New System.Drawing.Point(230, 498)
        Me.cmbAllowSaleWithNoPrice.Name = "cmbAllowSaleWithNoPrice"
        Me.cmbAllowSaleWithNoPrice.Size = New System.Drawing.Size(96, 21)
        Me.cmbAllowSaleWithNoPrice.TabIndex = 89
        '
        'lblAllowChangeSalePrice
        '
        Me.lblAllowChangeSalePrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblAllowChangeSalePrice.Location = New System.Drawing.Point(6, 538)
        Me.lblAllowChangeSalePrice.Name = "lblAllowChangeSalePrice"
        Me.lblAllowChangeSalePrice.Size = New System.Drawing.Size(160, 36)
        Me.lblAllowChangeSalePrice.TabIndex = 90
        Me.lblAllowChangeSalePrice.Text = "Смяна на продажната цена"
        '
        'cmbAllowChangeSalePrice
        '
        Me.cmbAllowChangeSalePrice.BackColor = System.Drawing.SystemColors.Window
        Me.cmbAllowChangeSalePrice.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAllowChangeSalePrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cmbAllowChangeSalePrice.ItemHeight = 13
        Me.cmbAllowChangeSalePrice.Location = New System.Drawing.Point(230, 538)
        Me.cmbAllowChangeSalePrice.Name = "cmbAllowChangeSalePrice"
        Me.cmbAllowChangeSalePrice.Size = New System.Drawing.Size(96, 21)
        Me.cmbAllowChangeSalePrice.TabIndex = 91
        '
        'ilUsersAndGroups
        '
        Me.ilUsersAndGroups.ImageStream = CType(resources.GetObject("ilUsersAndGroups.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ilUsersAndGroups.TransparentColor = System.Drawing.Color.Transparent
        Me.ilUsersAndGroups.Images.SetKeyName(0, "")
        Me.ilUsersAndGroups.Images.SetKeyName(1, "")
        Me.ilUsersAndGroups.Images.SetKeyName(2, "")
        Me.ilUsersAndGroups.Images.SetKeyName(3, "")
        '
        'lvUsersAndGroups
        '
        Me.lvUsersAndGroups.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clnUsersAndGroups})
        Me.lvUsersAndGroups.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvUsersAndGroups.HideSelection = False
        Me.lvUsersAndGroups.Location = New System.Drawing.Point(6, 24)
        Me.lvUsersAndGroups.MultiSelect = False
        Me.lvUsersAndGroups.Name = "lvUsersAndGroups"
        Me.lvUsersAndGroups.Size = New System.Drawing.Size(160, 174)
        Me.lvUsersAndGroups.SmallImageList = Me.ilUsersAndGroups
        Me.lvUsersAndGroups.TabIndex = 0
        Me.lvUsersAndGroups.UseCompatibleStateImageBehavior = False
        Me.lvUsersAndGroups.View = System.Windows.Forms.View.Details
        '
        'clnUsersAndGroups
        '
        Me.clnUsersAndGroups.Width = 156
        '
        'btnSave
        '
        Me.btnSave.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnSave.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnSave.IsComboButton = False
        Me.btnSave.Location = New System.Drawing.Point(513, 27)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(75, 23)
        Me.btnSave.TabIndex = 100
        Me.btnSave.Text = "Запис"
        '
        'lblUsers
        '
        Me.lblUsers.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUsers.Location = New System.Drawing.Point(6, 9)
        Me.lblUsers.Name = "lblUsers"
        Me.lblUsers.Size = New System.Drawing.Size(162, 15)
        Me.lblUsers.TabIndex = 6
        Me.lblUsers.Text = "Потребители"
        '
        'cbCountry
        '
        Me.cbCountry.BackColor = System.Drawing.SystemColors.Window
        Me.cbCountry.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCountry.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbCountry.ItemHeight = 13
        Me.cbCountry.Location = New System.Drawing.Point(138, 69)
        Me.cbCountry.MaxDropDownItems = 30
        Me.cbCountry.Name = "cbCountry"
        Me.cbCountry.Size = New System.Drawing.Size(188, 21)
        Me.cbCountry.TabIndex = 51
        '
        'cbCheckForUpdates
        '
        Me.cbCheckForUpdates.BackColor = System.Drawing.SystemColors.Window
        Me.cbCheckForUpdates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbCheckForUpdates.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbCheckForUpdates.ItemHeight = 13
        Me.cbCheckForUpdates.Location = New System.Drawing.Point(230, 225)
        Me.cbCheckForUpdates.Name = "cbCheckForUpdates"
        Me.cbCheckForUpdates.Size = New System.Drawing.Size(96, 21)
        Me.cbCheckForUpdates.TabIndex = 56
        '
        'cbTheme
        '
        Me.cbTheme.BackColor = System.Drawing.SystemColors.Window
        Me.cbTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTheme.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbTheme.ItemHeight = 13
        Me.cbTheme.Location = New System.Drawing.Point(138, 108)
        Me.cbTheme.Name = "cbTheme"
        Me.cbTheme.Size = New System.Drawing.Size(188, 21)
        Me.cbTheme.TabIndex = 52
        '
        'cbLanguage
        '
        Me.cbLanguage.BackColor = System.Drawing.SystemColors.Window
        Me.cbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbLanguage.ItemHeight = 13
        Me.cbLanguage.Location = New System.Drawing.Point(138, 30)
        Me.cbLanguage.MaxDropDownItems = 30
        Me.cbLanguage.Name = "cbLanguage"
        Me.cbLanguage.Size = New System.Drawing.Size(188, 21)
        Me.cbLanguage.TabIndex = 50
        '
        'gbDatabase
        '
        Me.gbDatabase.Controls.Add(Me.lblDatabasePath)
        Me.gbDatabase.Controls.Add(Me.tbDBPath)
        Me.gbDatabase.Controls.Add(Me.btnNewBase)
        Me.gbDatabase.Controls.Add(Me.tbServerName)
        Me.gbDatabase.Controls.Add(Me.lblServer)
        Me.gbDatabase.Controls.Add(Me.lblName)
        Me.gbDatabase.Controls.Add(Me.lblPassword)
        Me.gbDatabase.Controls.Add(Me.tbUserName)
        Me.gbDatabase.Controls.Add(Me.tbPassword)
        Me.gbDatabase.Controls.Add(Me.btnTestConnection)
        Me.gbDatabase.Controls.Add(Me.lblDBName)
        Me.gbDatabase.Controls.Add(Me.tbReplicationsServerName)
        Me.gbDatabase.Controls.Add(Me.tbDBName)
        Me.gbDatabase.Controls.Add(Me.lblLocalServer)
        Me.gbDatabase.Controls.Add(Me.cbDBType)
        Me.gbDatabase.Controls.Add(Me.lblDBType)
        Me.gbDatabase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbDatabase.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.gbDatabase.Location = New System.Drawing.Point(500, 300)
        Me.gbDatabase.Name = "gbDatabase"
        Me.gbDatabase.Size = New System.Drawing.Size(333, 576)
        Me.gbDatabase.TabIndex = 135
        Me.gbDatabase.TabStop = False
        Me.gbDatabase.Text = "Настройки за връзка с базата данни"
        Me.gbDatabase.Visible = False
        '
        'lblDatabasePath
        '
        Me.lblDatabasePath.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblDatabasePath.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblDatabasePath.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblDatabasePath.Location = New System.Drawing.Point(6, 69)
        Me.lblDatabasePath.Name = "lblDatabasePath"
        Me.lblDatabasePath.Size = New System.Drawing.Size(126, 33)
        Me.lblDatabasePath.TabIndex = 94
        Me.lblDatabasePath.Text = "Път до базата данни"
        '
        'tbDBPath
        '
        Me.tbDBPath.BrowseButton = True
        Me.tbDBPath.EnableEmpty = False
        Me.tbDBPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbDBPath.IsOperational = False
        Me.tbDBPath.Location = New System.Drawing.Point(138, 69)
        Me.tbDBPath.Name = "tbDBPath"
        Me.tbDBPath.NumbersOnly = False
        Me.tbDBPath.Size = New System.Drawing.Size(188, 20)
        Me.tbDBPath.TabIndex = 44
        '
        'btnNewBase
        '
        Me.btnNewBase.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnNewBase.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.btnNewBase.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnNewBase.IsComboButton = False
        Me.btnNewBase.Location = New System.Drawing.Point(6, 303)
        Me.btnNewBase.Name = "btnNewBase"
        Me.btnNewBase.Size = New System.Drawing.Size(157, 23)
        Me.btnNewBase.TabIndex = 50
        Me.btnNewBase.Text = "Нова база"
        '
        'gbOthers
        '
        Me.gbOthers.BackColor = System.Drawing.SystemColors.Control
        Me.gbOthers.Controls.Add(Me.cbScanner)
        Me.gbOthers.Controls.Add(Me.lblScanner)
        Me.gbOthers.Controls.Add(Me.pbAccept)
        Me.gbOthers.Controls.Add(Me.btnEmailTest)
        Me.gbOthers.Controls.Add(Me.tbEmailPassword)
        Me.gbOthers.Controls.Add(Me.lblEmailPassword)
        Me.gbOthers.Controls.Add(Me.tbEmail)
        Me.gbOthers.Controls.Add(Me.lblEmail)
        Me.gbOthers.Controls.Add(Me.cbAllowPMSSSync)
        Me.gbOthers.Controls.Add(Me.lblAllowPMSSSync)
        Me.gbOthers.Controls.Add(Me.cbCountry)
        Me.gbOthers.Controls.Add(Me.lblCountry)
        Me.gbOthers.Controls.Add(Me.cbCheckForUpdates)
        Me.gbOthers.Controls.Add(Me.cbTheme)
        Me.gbOthers.Controls.Add(Me.lblCheckForUpdates)
        Me.gbOthers.Controls.Add(Me.lblLanguage)
        Me.gbOthers.Controls.Add(Me.cbLanguage)
        Me.gbOthers.Controls.Add(Me.lblVisualStyle)
        Me.gbOthers.Controls.Add(Me.tbSMTPServer)
        Me.gbOthers.Controls.Add(Me.lblSMTPServer)
        Me.gbOthers.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.gbOthers.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold)
        Me.gbOthers.Location = New System.Drawing.Point(500, 330)
        Me.gbOthers.Name = "gbOthers"
        Me.gbOthers.Size = New System.Drawing.Size(333, 576)
        Me.gbOthers.TabIndex = 136
        Me.gbOthers.TabStop = False
        Me.gbOthers.Text = "Други настройки"
        Me.gbOthers.Visible = False
        '
        'cbScanner
        '
        Me.cbScanner.BackColor = System.Drawing.SystemColors.Window
        Me.cbScanner.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbScanner.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbScanner.ItemHeight = 13
        Me.cbScanner.Location = New System.Drawing.Point(230, 303)
        Me.cbScanner.Name = "cbScanner"
        Me.cbScanner.Size = New System.Drawing.Size(96, 21)
        Me.cbScanner.TabIndex = 149
        '
        'lblScanner
        '
        Me.lblScanner.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblScanner.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblScanner.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblScanner.Location = New System.Drawing.Point(6, 303)
        Me.lblScanner.Name = "lblScanner"
        Me.lblScanner.Size = New System.Drawing.Size(222, 18)
        Me.lblScanner.TabIndex = 150
        Me.lblScanner.Text = "Скенер"
        '
        'pbAccept
        '
        Me.pbAccept.Image = Global.Resources.accept
        Me.pbAccept.Location = New System.Drawing.Point(119, 148)
        Me.pbAccept.Name = "pbAccept"
        Me.pbAccept.Size = New System.Drawing.Size(16, 16)
        Me.pbAccept.TabIndex = 148
        Me.pbAccept.TabStop = False
        '
        'btnEmailTest
        '
        Me.btnEmailTest.Enabled = False
        Me.btnEmailTest.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnEmailTest.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.btnEmailTest.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnEmailTest.IsComboButton = False
        Me.btnEmailTest.Location = New System.Drawing.Point(266, 184)
        Me.btnEmailTest.Name = "btnEmailTest"
        Me.btnEmailTest.Size = New System.Drawing.Size(61, 23)
        Me.btnEmailTest.TabIndex = 55
        Me.btnEmailTest.Text = "Тест"
        '
        'tbEmailPassword
        '
        Me.tbEmailPassword.BrowseButton = False
        Me.tbEmailPassword.EnableEmpty = False
        Me.tbEmailPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbEmailPassword.IsOperational = False
        Me.tbEmailPassword.Location = New System.Drawing.Point(138, 186)
        Me.tbEmailPassword.Name = "tbEmailPassword"
        Me.tbEmailPassword.NumbersOnly = False
        Me.tbEmailPassword.Size = New System.Drawing.Size(122, 20)
        Me.tbEmailPassword.TabIndex = 54
        Me.tbEmailPassword.UseSystemPasswordChar = True
        '
        'lblEmailPassword
        '
        Me.lblEmailPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEmailPassword.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblEmailPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEmailPassword.Location = New System.Drawing.Point(6, 186)
        Me.lblEmailPassword.Name = "lblEmailPassword"
        Me.lblEmailPassword.Size = New System.Drawing.Size(126, 21)
        Me.lblEmailPassword.TabIndex = 146
        Me.lblEmailPassword.Text = "Парола"
        '
        'tbEmail
        '
        Me.tbEmail.BrowseButton = True
        Me.tbEmail.EnableEmpty = False
        Me.tbEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbEmail.IsOperational = False
        Me.tbEmail.Location = New System.Drawing.Point(138, 147)
        Me.tbEmail.Name = "tbEmail"
        Me.tbEmail.NumbersOnly = False
        Me.tbEmail.Size = New System.Drawing.Size(188, 20)
        Me.tbEmail.TabIndex = 53
        '
        'lblEmail
        '
        Me.lblEmail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEmail.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblEmail.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblEmail.Location = New System.Drawing.Point(6, 147)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(109, 21)
        Me.lblEmail.TabIndex = 144
        Me.lblEmail.Text = "E-mail адрес"
        '
        'cbAllowPMSSSync
        '
        Me.cbAllowPMSSSync.BackColor = System.Drawing.SystemColors.Window
        Me.cbAllowPMSSSync.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbAllowPMSSSync.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.cbAllowPMSSSync.ItemHeight = 13
        Me.cbAllowPMSSSync.Location = New System.Drawing.Point(230, 264)
        Me.cbAllowPMSSSync.Name = "cbAllowPMSSSync"
        Me.cbAllowPMSSSync.Size = New System.Drawing.Size(96, 21)
        Me.cbAllowPMSSSync.TabIndex = 136
        '
        'lblAllowPMSSSync
        '
        Me.lblAllowPMSSSync.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblAllowPMSSSync.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblAllowPMSSSync.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAllowPMSSSync.Location = New System.Drawing.Point(6, 264)
        Me.lblAllowPMSSSync.Name = "lblAllowPMSSSync"
        Me.lblAllowPMSSSync.Size = New System.Drawing.Size(222, 18)
        Me.lblAllowPMSSSync.TabIndex = 137
        Me.lblAllowPMSSSync.Text = "Синхронизация на номенклатури"
        '
        'lblCountry
        '
        Me.lblCountry.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCountry.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblCountry.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCountry.Location = New System.Drawing.Point(6, 69)
        Me.lblCountry.Name = "lblCountry"
        Me.lblCountry.Size = New System.Drawing.Size(126, 18)
        Me.lblCountry.TabIndex = 135
        Me.lblCountry.Text = "Държава"
        '
        'lblCheckForUpdates
        '
        Me.lblCheckForUpdates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblCheckForUpdates.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblCheckForUpdates.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCheckForUpdates.Location = New System.Drawing.Point(6, 225)
        Me.lblCheckForUpdates.Name = "lblCheckForUpdates"
        Me.lblCheckForUpdates.Size = New System.Drawing.Size(222, 18)
        Me.lblCheckForUpdates.TabIndex = 134
        Me.lblCheckForUpdates.Text = "Проверка за нови версии"
        '
        'lblLanguage
        '
        Me.lblLanguage.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblLanguage.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblLanguage.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblLanguage.Location = New System.Drawing.Point(6, 30)
        Me.lblLanguage.Name = "lblLanguage"
        Me.lblLanguage.Size = New System.Drawing.Size(126, 18)
        Me.lblLanguage.TabIndex = 133
        Me.lblLanguage.Text = "Език"
        '
        'lblVisualStyle
        '
        Me.lblVisualStyle.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblVisualStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblVisualStyle.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblVisualStyle.Location = New System.Drawing.Point(6, 108)
        Me.lblVisualStyle.Name = "lblVisualStyle"
        Me.lblVisualStyle.Size = New System.Drawing.Size(134, 18)
        Me.lblVisualStyle.TabIndex = 90
        Me.lblVisualStyle.Text = "Визуален стил"
        '
        'tbSMTPServer
        '
        Me.tbSMTPServer.BrowseButton = False
        Me.tbSMTPServer.EnableEmpty = False
        Me.tbSMTPServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.tbSMTPServer.IsOperational = False
        Me.tbSMTPServer.Location = New System.Drawing.Point(138, 389)
        Me.tbSMTPServer.Name = "tbSMTPServer"
        Me.tbSMTPServer.NumbersOnly = False
        Me.tbSMTPServer.Size = New System.Drawing.Size(188, 20)
        Me.tbSMTPServer.TabIndex = 143
        Me.tbSMTPServer.Visible = False
        '
        'lblSMTPServer
        '
        Me.lblSMTPServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSMTPServer.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!)
        Me.lblSMTPServer.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblSMTPServer.Location = New System.Drawing.Point(6, 389)
        Me.lblSMTPServer.Name = "lblSMTPServer"
        Me.lblSMTPServer.Size = New System.Drawing.Size(126, 21)
        Me.lblSMTPServer.TabIndex = 88
        Me.lblSMTPServer.Text = "SMTP сървър"
        Me.lblSMTPServer.Visible = False
        '
        'EmailErrorProvider
        '
        Me.EmailErrorProvider.ContainerControl = Me
        Me.EmailErrorProvider.Icon = CType(resources.GetObject("EmailErrorProvider.Icon"), System.Drawing.Icon)
        '
        'SetupForm
        '
        Me.AcceptButton = Me.btnSave
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(594, 615)
        Me.Controls.Add(Me.gbOthers)
        Me.Controls.Add(Me.gbDatabase)
        Me.Controls.Add(Me.gbSpecialSettings)
        Me.Controls.Add(Me.gbPrint)
        Me.Controls.Add(Me.gbOperationSettings)
        Me.Controls.Add(Me.gbVisualSettings)
        Me.Controls.Add(Me.lblUsers)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lvUsersAndGroups)
        Me.Controls.Add(Me.btnApplySelected)
        Me.Controls.Add(Me.lblMenus)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tvComponents)
        Me.Controls.Add(Me.gbKernelSettings)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(600, 640)
        Me.Name = "SetupForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Настройки"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.gbVisualSettings.ResumeLayout(False)
        Me.gbPrint.ResumeLayout(False)
        Me.gbPrint.PerformLayout()
        Me.gbSpecialSettings.ResumeLayout(False)
        Me.gbKernelSettings.ResumeLayout(False)
        Me.gbKernelSettings.PerformLayout()
        Me.gbOperationSettings.ResumeLayout(False)
        Me.gbDatabase.ResumeLayout(False)
        Me.gbDatabase.PerformLayout()
        Me.gbOthers.ResumeLayout(False)
        Me.gbOthers.PerformLayout()
        CType(Me.pbAccept, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EmailErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
