' Declares the state of a settings form built on MIForm: private fields for a dialog result,
' global settings, user data, two database objects, a map of strings keyed by database type and
' several Boolean flags, followed by the Friend WithEvents controls placed on the form. No methods
' are declared, so none of these members is read or written here, and each starts at its type's
' default value except the ArrayList, which is created with the form. Fields declared with Dim at
' class level are Private, as are those marked Private, so only SetupForm code can reach them. The
' controls are Friend and visible across the assembly.
Imports Telbebex.Common

Partial Public Class SetupForm
    Inherits Telbebex.Controls.MIForm

#Region " Variables & Constants "

    ''' <summary>
    ''' Dim at class level makes this field Private; it stays Nothing until code assigns a
    ''' BindingSource, so any member access before then throws NullReferenceException.
    ''' </summary>
    Dim m_EmailBindingSource As BindingSource

    ''' <summary>
    ''' Holds the default value of SaveDialogResult until it is assigned.
    ''' </summary>
    Private m_result As SaveDialogResult
    Private currentGlobalSettings As TGlobalSettings
    ''' <summary>
    ''' Starts as False because Boolean fields default to False in Visual Basic.
    ''' </summary>
    Private m_restrictedMode As Boolean
    ' current user's (widh fields "Use limited setup" checked) system theme.
    Private m_themes As New ArrayList

    ''' <summary>
    ''' Holds the default value of TDBAccessType until it is assigned.
    ''' </summary>
    Private m_dbperm As TDBAccessType
    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Private oldSelectedUser As Integer
    ''' <summary>
    ''' Nothing until a DataSet is assigned, so reading its Tables before that throws
    ''' NullReferenceException.
    ''' </summary>
    Private dsUsers As DataSet
    ''' <summary>
    ''' Declared without bounds, so the array is Nothing and reading Length or an element throws
    ''' until an array is assigned or ReDim is run.
    ''' </summary>
    Private arrUserItems() As ListViewItem
    ' was formLoaded from Import
    Private formLoaded As Boolean
    ' user changed
    Private changingUser As Boolean
    ' work method
    Private oldWotkMethod As Configuration.TWorkMethod
    ''' <summary>
    ''' Starts as False until assigned.
    ''' </summary>
    Private oldVatPriceValue As Boolean

    ''' <summary>
    ''' Starts as False until assigned.
    ''' </summary>
    Private FillingUsers As Boolean

    ' current user
    Dim config As Configuration

    ''' <summary>
    ''' Dim makes this Private; it is Nothing until a Database instance is assigned.
    ''' </summary>
    Dim dbApplication As Telbebex.Data.Database
    ''' <summary>
    ''' A second, separate Database reference, also Nothing until assigned.
    ''' </summary>
    Dim dbReplication As Telbebex.Data.Database

    ''' <summary>
    ''' The field is declared but not created, so it must be assigned a New Dictionary before use.
    ''' The keys are DatabaseTypes values, so it holds at most one String per database type. Add
    ''' with an existing key throws ArgumentException, and reading a missing key through the indexer
    ''' throws KeyNotFoundException.
    ''' </summary>
    Private DefaultConnectionDictionary As Dictionary(Of Telbebex.Data.Database.DatabaseTypes, String)

    ''' <summary>
    ''' Starts at 0 until assigned.
    ''' </summary>
    Private oldSelectedIndex As Integer
    ''' <summary>
    ''' Starts as False until assigned.
    ''' </summary>
    Private isBtnAdditionalColumnsClicked As Boolean
    ''' <summary>
    ''' A compile-time constant, so its value cannot change at run time. The leading and trailing
    ''' spaces are part of it, and an equality test against a trimmed string will not match.
    ''' </summary>
    Private Const disabledString As String = " - - - "

#End Region

    ''' <summary>
    ''' WithEvents lets methods of this class handle this control's events through Handles clauses.
    ''' Assigning another control to the field moves those handlers from the old instance to the new
    ''' one.
    ''' </summary>
    Friend WithEvents cbAllowPMSSSync As Telbebex.Controls.MIComboBox
    Friend WithEvents lblAllowPMSSSync As Telbebex.Controls.MILabel
    Friend WithEvents btnEmailTest As Telbebex.Controls.MIButton
    Friend WithEvents tbEmailPassword As Telbebex.Controls.MITextBox
    Friend WithEvents lblEmailPassword As Telbebex.Controls.MILabel
    Friend WithEvents tbEmail As Telbebex.Controls.MITextBox
    Friend WithEvents lblEmail As Telbebex.Controls.MILabel
    ''' <summary>
    ''' An ErrorProvider shows an icon with a message beside any control that is passed to its
    ''' SetError method.
    ''' </summary>
    Friend WithEvents EmailErrorProvider As System.Windows.Forms.ErrorProvider
    ''' <summary>
    ''' A Private flag declared among the controls; it starts as False until assigned.
    ''' </summary>
    Private componentsChanging As Boolean
    Friend WithEvents pbAccept As System.Windows.Forms.PictureBox
    Friend WithEvents cbScanner As Telbebex.Controls.MIComboBox
    Friend WithEvents tbSmartPrinterAddress As Telbebex.Controls.MITextBox
    Friend WithEvents lblSmartPrinterAddress As Telbebex.Controls.MILabel
    Friend WithEvents lblScanner As Telbebex.Controls.MILabel

    ''' <summary>
    ''' Nothing until assigned. An IContainer disposes every component added to it when the
    ''' container itself is disposed.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' A classic ContextMenu. It is a different type from the ContextMenuStrip on the next line, so
    ''' code that uses both must treat their MenuItem and ToolStripItem collections separately.
    ''' </summary>
    Friend WithEvents cmClone As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuColumns As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tvComponents As System.Windows.Forms.TreeView
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    ''' <summary>
    ''' An ImageList holds the images that controls such as a TreeView refer to by index or key.
    ''' </summary>
    Friend WithEvents ilTreeViewImages As System.Windows.Forms.ImageList
    Friend WithEvents gbVisualSettings As Telbebex.Controls.MIGroupBox
    Friend WithEvents cbWizard As Telbebex.Controls.MIComboBox
    Friend WithEvents cbWarningSaveChages As Telbebex.Controls.MIComboBox
    Friend WithEvents cbColoredInvalidQtty As Telbebex.Controls.MIComboBox
    Friend WithEvents gbPrint As Telbebex.Controls.MIGroupBox
    Friend WithEvents cbDocumentsCopies As Telbebex.Controls.MIComboBox
    Friend WithEvents cbClientDisplayInfo As Telbebex.Controls.MIComboBox
    Friend WithEvents cbFPPPrint As Telbebex.Controls.MIComboBox
    Friend WithEvents cbPrintPreview As Telbebex.Controls.MIComboBox
    Friend WithEvents cbHideDeliveryPricesInGoods As Telbebex.Controls.MIComboBox
    Friend WithEvents cbHideQuantityInGoods As Telbebex.Controls.MIComboBox
    Friend WithEvents gbSpecialSettings As Telbebex.Controls.MIGroupBox
    Friend WithEvents gbKernelSettings As Telbebex.Controls.MIGroupBox
    Friend WithEvents gbOperationSettings As Telbebex.Controls.MIGroupBox
    Friend WithEvents cbPaymentMethod As Telbebex.Controls.MIComboBox
    ''' <summary>
    ''' A second ImageList, separate from ilTreeViewImages, so each can keep its own image indexes.
    ''' </summary>
    Friend WithEvents ilUsersAndGroups As System.Windows.Forms.ImageList
    ''' <summary>
    ''' Items in this ListView can be built from ListViewItem objects like those held in
    ''' arrUserItems.
    ''' </summary>
    Friend WithEvents lvUsersAndGroups As System.Windows.Forms.ListView
    Friend WithEvents lblMenus As Telbebex.Controls.MILabel
    ''' <summary>
    ''' Only a control reference; nothing in these declarations masks or stores the text typed into
    ''' it.
    ''' </summary>
    Friend WithEvents tbPassword As Telbebex.Controls.MITextBox
    Friend WithEvents tbUserName As Telbebex.Controls.MITextBox
    Friend WithEvents tbServerName As Telbebex.Controls.MITextBox
    Friend WithEvents cbDBType As Telbebex.Controls.MIComboBox
    Friend WithEvents tbDBName As Telbebex.Controls.MITextBox
    Friend WithEvents cbSerialization As Telbebex.Controls.MIComboBox
    Friend WithEvents cbToolbar As Telbebex.Controls.MIComboBox
    Friend WithEvents cbStatusbar As Telbebex.Controls.MIComboBox
    Friend WithEvents cbAssistant As Telbebex.Controls.MIComboBox
    Friend WithEvents lblDBName As Telbebex.Controls.MILabel
    Friend WithEvents lblPassword As Telbebex.Controls.MILabel
    Friend WithEvents lblName As Telbebex.Controls.MILabel
    Friend WithEvents lblServer As Telbebex.Controls.MILabel
    Friend WithEvents lblDBType As Telbebex.Controls.MILabel
    Friend WithEvents btnApplySelected As Telbebex.Controls.MIButton
    Friend WithEvents btnSave As Telbebex.Controls.MIButton
    Friend WithEvents cbStandartPrinter As Telbebex.Controls.MIComboBox
    Friend WithEvents cbAutoComplete As Telbebex.Controls.MIComboBox
    Friend WithEvents cbRestriction As Telbebex.Controls.MIComboBox
    Friend WithEvents cbWorkMethod As Telbebex.Controls.MIComboBox
    Friend WithEvents cbAutoProduce As Telbebex.Controls.MIComboBox
    Friend WithEvents cbNegativeQtty As Telbebex.Controls.MIComboBox
    Friend WithEvents cbRevisionPayment As Telbebex.Controls.MIComboBox
    Friend WithEvents cbAutoBackup As Telbebex.Controls.MIComboBox
    Friend WithEvents tbUserDiscountPercent As Telbebex.Controls.MITextBox
    Friend WithEvents cbDocStyle As Telbebex.Controls.MIComboBox
    Friend WithEvents lblUsers As Telbebex.Controls.MILabel
    Friend WithEvents cbQttyFormat As Telbebex.Controls.MIComboBox
    Friend WithEvents cbDefaultQtty As Telbebex.Controls.MIComboBox
    Friend WithEvents cbPriceFormat As Telbebex.Controls.MIComboBox
    Friend WithEvents lblAutoComplete As Telbebex.Controls.MILabel
    Friend WithEvents cbCodeSort As Telbebex.Controls.MIComboBox
    Friend WithEvents lblCodeSort As Telbebex.Controls.MILabel
    Friend WithEvents tbReplicationsServerName As Telbebex.Controls.MITextBox
    Friend WithEvents lblLocalServer As Telbebex.Controls.MILabel
    ''' <summary>
    ''' A single ToolTip component can attach hint text to many controls through its SetToolTip
    ''' method.
    ''' </summary>
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents btnTestConnection As Telbebex.Controls.MIButton
    Friend WithEvents cbDelInvoice As Telbebex.Controls.MIComboBox
    Friend WithEvents lblDelInvoice As Telbebex.Controls.MILabel
    Friend WithEvents lblVat As Telbebex.Controls.MILabel
    Friend WithEvents cbVATRegistration As Telbebex.Controls.MIComboBox
    Friend WithEvents cbVATPrice As Telbebex.Controls.MIComboBox
    Friend WithEvents lblTransferPriceOut As Telbebex.Controls.MILabel
    Friend WithEvents lblWriteOffByPriceOut As Telbebex.Controls.MILabel
    Friend WithEvents cbTransferPriceOut As Telbebex.Controls.MIComboBox
    Friend WithEvents cbWriteOffByPriceOut As Telbebex.Controls.MIComboBox
    Friend WithEvents cbPrintZeroPay As Telbebex.Controls.MIComboBox
    Friend WithEvents lblPrintZeroPay As Telbebex.Controls.MILabel
    Friend WithEvents lblDocsVisualStyle As Telbebex.Controls.MILabel
    Friend WithEvents lblWorkMethod As Telbebex.Controls.MILabel
    Friend WithEvents lblVATRegistration As Telbebex.Controls.MILabel
    Friend WithEvents lblSpecialInterface As Telbebex.Controls.MILabel
    Friend WithEvents lblShowStatusBar As Telbebex.Controls.MILabel
    Friend WithEvents lblShowToolbar As Telbebex.Controls.MILabel
    Friend WithEvents lblSerialization As Telbebex.Controls.MILabel
    Friend WithEvents lblAssistant As Telbebex.Controls.MILabel
    Friend WithEvents lblMarkInvalidValues As Telbebex.Controls.MILabel
    Friend WithEvents lblSaveWarning As Telbebex.Controls.MILabel
    Friend WithEvents lblTipOfTheDay As Telbebex.Controls.MILabel
    Friend WithEvents lblHideGoodsPriceIn As Telbebex.Controls.MILabel
    Friend WithEvents lblHideGoodsQtty As Telbebex.Controls.MILabel
    Friend WithEvents lblPrint As Telbebex.Controls.MILabel
    Friend WithEvents lblDocsCopiesCount As Telbebex.Controls.MILabel
    Friend WithEvents lblPrintToDisplay As Telbebex.Controls.MILabel
    Friend WithEvents lblPrintToCashDevice As Telbebex.Controls.MILabel
    Friend WithEvents lblPrintPreview As Telbebex.Controls.MILabel
    Friend WithEvents lblAutoProduce As Telbebex.Controls.MILabel
    Friend WithEvents lblWorkWithNegativeQtty As Telbebex.Controls.MILabel
    Friend WithEvents lblQttyFormat As Telbebex.Controls.MILabel
    Friend WithEvents lblDefaultQtty As Telbebex.Controls.MILabel
    Friend WithEvents lblOperationsLockMode As Telbebex.Controls.MILabel
    Friend WithEvents cmbOperationsLockMode As Telbebex.Controls.MIComboBox
    Friend WithEvents lblGroupPayment As Telbebex.Controls.MILabel
    Friend WithEvents cbGroupPayment As Telbebex.Controls.MIComboBox
    Friend WithEvents lblLogAdvanceData As Telbebex.Controls.MILabel
    Friend WithEvents cmbLogAdvancedData As Telbebex.Controls.MIComboBox
    Friend WithEvents lblPriceFormat As Telbebex.Controls.MILabel
    Friend WithEvents lblRevisionPaymentType As Telbebex.Controls.MILabel
    Friend WithEvents lblPaymentMode As Telbebex.Controls.MILabel
    Friend WithEvents lblAutoBackup As Telbebex.Controls.MILabel
    Friend WithEvents lblMaxDiscount As Telbebex.Controls.MILabel
    ''' <summary>
    ''' A ColumnHeader appears in a ListView only after it is added to that view's Columns
    ''' collection.
    ''' </summary>
    Friend WithEvents clnUsersAndGroups As System.Windows.Forms.ColumnHeader
    Friend WithEvents lblPrintLot As Telbebex.Controls.MILabel
    Friend WithEvents chPrintLot As Telbebex.Controls.MIComboBox
    Friend WithEvents cbDocsbyObjects As Telbebex.Controls.MIComboBox
    Friend WithEvents lblDocsbyObjects As Telbebex.Controls.MILabel
    Friend WithEvents lblDiscountMethod As Telbebex.Controls.MILabel
    Friend WithEvents cbDiscountMethod As Telbebex.Controls.MIComboBox
    Friend WithEvents gbDatabase As Telbebex.Controls.MIGroupBox
    Friend WithEvents lblMixedPayment As Telbebex.Controls.MILabel
    Friend WithEvents cbMixedPayment As Telbebex.Controls.MIComboBox
    Friend WithEvents lblCompleteRevision As Telbebex.Controls.MILabel
    Friend WithEvents cbCompleteRevision As Telbebex.Controls.MIComboBox
    Friend WithEvents gbOthers As Telbebex.Controls.MIGroupBox
    Friend WithEvents lblVisualStyle As Telbebex.Controls.MILabel
    Friend WithEvents tbSMTPServer As Telbebex.Controls.MITextBox
    Friend WithEvents lblSMTPServer As Telbebex.Controls.MILabel
    Friend WithEvents cbLanguage As Telbebex.Controls.MIComboBox
    Friend WithEvents cbCheckForUpdates As Telbebex.Controls.MIComboBox
    ''' <summary>
    ''' Declared last among the controls; like every WithEvents field above, it is Nothing until a
    ''' control is assigned to it.
    ''' </summary>
    Friend WithEvents cbTheme As Telbebex.Controls.MIComboBox

End Class
