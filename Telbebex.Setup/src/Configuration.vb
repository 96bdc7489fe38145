' Builds and holds the application's settings. It makes sure a loadable XML configuration file
' exists, regenerating it when loading fails, and then records each setting's key, default value
' and level in cfgItem. Settings with numeric keys at User or Database level are also registered
' as rows of the "Current" table in dsConfig. Program-level settings keyed by names get no such
' row. The properties read and write single settings through GetNode and SaveNode using those
' descriptors, so InitConfigurationItems must run first, and both constructors ensure it does.
Imports System.Data
Imports Telbebex.Common
Imports System.Xml
Imports System.Globalization
Imports System.IO
Imports Telbebex.DatabaseConnection
Imports System.Windows.Forms
Imports Telbebex.Database
Imports System.Collections.Generic
Partial Public Class Configuration
    Private Const CFGKeyName As String = "configkey"
    ''' <summary>
    ''' DataSet named "Configuration" whose "Current" table is rebuilt by InitConfigurationItems and
    ''' filled through AddRow. HasChanges reports this DataSet's pending edits, but only in setup
    ''' mode.
    ''' </summary>
    Private dsConfig As New DataSet("Configuration")
    ''' <summary>
    ''' Key, default and level for every setting, filled once during construction and then handed to
    ''' GetNode and SaveNode by the properties. A property can only rely on an item that
    ''' InitConfigurationItems has assigned.
    ''' </summary>
    Private cfgItem As ConfigItems
    'filename that holds config file
    Private m_ConfigFileName As String = String.Empty
    ''' <summary>
    ''' Path of a file named "StartUp" in the application data folder. Both constructors set it
    ''' before calling InitConfigurationItems, which ends by calling DeleteStartUpFile.
    ''' </summary>
    Private fileStartUp As String = String.Empty

    'if within setup mode allow updating config values
    Private m_setupMode As Boolean = False

    'holds selected user id
    Private m_selectedUserID As Integer = 1

    'holds data from config file
    Private configHash As Hashtable

    ' Resource manager
    Private RM As New System.Resources.ResourceManager("Setup", GetType(SetupForm).Assembly)

    Private m_ScannerPort As String
    Private m_EmailSetup As EmailSettings

    ''' <summary>
    ''' Database configuration
    ''' </summary>
    Public Sub New()
        ' The default configuration lives in "App.config" beside other application data. The path
        ' must be set before InitConfigurationItems, because that method checks, creates and
        ' unlocks exactly this file.
        m_ConfigFileName = IO.Path.Combine(CommonModule.GetApplicationDataPath, "App.config")
        fileStartUp = IO.Path.Combine(CommonModule.GetApplicationDataPath, "StartUp")
        configHash = New Hashtable
        ' Called last so that both file paths and the hashtable already exist when the file is
        ' validated and the descriptors are built.
        InitConfigurationItems()
    End Sub
    ''' <summary>
    ''' Special configuration
    ''' </summary>
    Public Sub New(ByVal configFile As String)
        ' The caller's path is used exactly as given, with no existence check of its own;
        ' InitConfigurationItems creates the file if it is absent. The StartUp file still stays in
        ' the application data folder whatever configFile is.
        m_ConfigFileName = configFile
        fileStartUp = IO.Path.Combine(CommonModule.GetApplicationDataPath, "StartUp")
        configHash = New Hashtable
        InitConfigurationItems()
    End Sub
    ''' <summary>
    ''' Initialize base configuration items
    ''' </summary>
    Private Sub InitConfigurationItems()
        ' A missing file is produced by CreateAppConfig at ConfigFileName before anything else
        ' touches it.
        If Not File.Exists(ConfigFileName) Then
            CreateAppConfig()
        Else
            ' The document is loaded only to prove it parses, and the parsed result is thrown
            ' away. Any exception from Load, not just malformed XML, deletes the file and
            ' regenerates it, so every value stored in it is lost and replaced by what
            ' CreateAppConfig writes.
            Try
                Dim doc As New XmlDocument
                doc.Load(ConfigFileName)
            Catch ex As Exception
                IO.File.Delete(ConfigFileName)
                CreateAppConfig()
            End Try
        End If

        ' Uncheck file as read only
        If (File.GetAttributes(ConfigFileName) And FileAttributes.ReadOnly) = FileAttributes.ReadOnly Then
            ' Setting Normal replaces the whole attribute set, so flags such as hidden or archive
            ' are cleared along with read-only. With read-only set, later writes to the file would
            ' fail.
            File.SetAttributes(ConfigFileName, FileAttributes.Normal)
        End If

        If dsConfig.Tables.IndexOf("Current") > 0 Then
            dsConfig.Tables.Remove("Current")
        End If
        ' The columns are first added untyped and then retyped. ADO.NET allows this only while a
        ' column holds no data, so these steps must stay before the first AddRow. A row that lacks
        ' a value gets Index 0, Level User and an empty Default.
        dsConfig.Tables.Add("Current")
        dsConfig.Tables("Current").Columns.Add("Index")
        dsConfig.Tables("Current").Columns("Index").DataType = Type.GetType("System.Int32")
        dsConfig.Tables("Current").Columns("Index").DefaultValue = 0
        dsConfig.Tables("Current").Columns.Add("Level")
        dsConfig.Tables("Current").Columns("Level").DataType = Type.GetType("System.Int32")
        ' Level is an Int32 column, so the enum member is stored as its underlying integer.
        dsConfig.Tables("Current").Columns("Level").DefaultValue = TConfigurationLevel.User
        dsConfig.Tables("Current").Columns.Add("Default")
        dsConfig.Tables("Current").Columns("Default").DataType = Type.GetType("System.String")
        dsConfig.Tables("Current").Columns("Default").DefaultValue = String.Empty

        ' Database
        cfgItem.DatabaseType.Index = "databasetype"
        cfgItem.DatabaseType.Default = "0"
        ' Program-level items like this one are never passed to AddRow, so they have no row in the
        ' Current table; they exist only as descriptors in cfgItem.
        cfgItem.DatabaseType.Level = TConfigurationLevel.Program

        cfgItem.DatabasePath.Index = "databasepath"
        ' The default database file sits in the same application data folder as App.config.
        cfgItem.DatabasePath.Default = _
            IO.Path.Combine(CommonModule.GetApplicationDataPath, "telbebex.mdb")
        cfgItem.DatabasePath.Level = TConfigurationLevel.Program

        cfgItem.ServerName.Index = "servername"
        cfgItem.ServerName.Default = "localhost"
        cfgItem.ServerName.Level = TConfigurationLevel.Program

        cfgItem.ReplicationServerName.Index = "replicationservername"
        cfgItem.ReplicationServerName.Default = String.Empty
        cfgItem.ReplicationServerName.Level = TConfigurationLevel.Program

        cfgItem.DatabaseName.Index = "databasename"
        cfgItem.DatabaseName.Default = "Telbebex"
        cfgItem.DatabaseName.Level = TConfigurationLevel.Program

        cfgItem.UserName.Index = "username"
        cfgItem.UserName.Default = String.Empty
        cfgItem.UserName.Level = TConfigurationLevel.Program

        cfgItem.UserPassword.Index = "userpassword"
        cfgItem.UserPassword.Default = String.Empty
        cfgItem.UserPassword.Level = TConfigurationLevel.Program

        cfgItem.ActiveUserID.Index = "ActiveUserID"
        ' The default of "1" matches the initial value of m_selectedUserID.
        cfgItem.ActiveUserID.Default = "1"
        cfgItem.ActiveUserID.Level = TConfigurationLevel.Program

        ' Email settings
        cfgItem.SMTPServer.Index = "SMTPServer"
        cfgItem.SMTPServer.Default = String.Empty
        cfgItem.SMTPServer.Level = TConfigurationLevel.Program

        ' OnOff on start
        cfgItem.SignOnOff.Index = "SignOnOff"
        ' This setting stores the text "OFF", not the "-1"/"0" integer form used by the boolean
        ' settings.
        cfgItem.SignOnOff.Default = "OFF"
        cfgItem.SignOnOff.Level = TConfigurationLevel.Program

        ' print controller program
        cfgItem.PrintController.Index = "PrintController"
        cfgItem.PrintController.Default = String.Empty
        cfgItem.PrintController.Level = TConfigurationLevel.Program

        'Detemine if transactions will be used in database update or not
        cfgItem.UseTransactions.Index = "UseTransactions"
        ' "-1" is the Visual Basic integer form of True (CInt(True) is -1), so transactions
        ' default to on, while UseThreading's "0" defaults to off.
        cfgItem.UseTransactions.Default = "-1"
        cfgItem.UseTransactions.Level = TConfigurationLevel.Program

        'Detemine if threading will be used in database update or not
        cfgItem.UseThreading.Index = "UseThreading"
        cfgItem.UseThreading.Default = "0"
        cfgItem.UseThreading.Level = TConfigurationLevel.Program

        cfgItem.SQLLog.Index = "SQLLog"
        cfgItem.SQLLog.Default = "0"
        cfgItem.SQLLog.Level = TConfigurationLevel.Program

        cfgItem.CheckForUpdates.Index = "CheckForUpdates"
        cfgItem.CheckForUpdates.Default = "-1"
        cfgItem.CheckForUpdates.Level = TConfigurationLevel.Program

        cfgItem.LastCheckDate.Index = "LastCheckDate"
        cfgItem.LastCheckDate.Default = String.Empty
        cfgItem.LastCheckDate.Level = TConfigurationLevel.Program

        'Skin name
        cfgItem.Skin.Index = "Skin"
        cfgItem.Skin.Default = "Standard"
        cfgItem.Skin.Level = TConfigurationLevel.Program

        'Language number
        cfgItem.Language.Index = "Language"
        ' The default depends on the machine. A current culture of en-US yields
        ' TwoLetterISOLanguageName "en", and that string is mapped by
        ' CommonModule.GetLanguageByTwoLetterISOLanguageName, so two installations can get
        ' different defaults.
        cfgItem.Language.Default = CommonModule.GetLanguageByTwoLetterISOLanguageName( _
            System.Globalization.CultureInfo.CurrentCulture.TwoLetterISOLanguageName)
        cfgItem.Language.Level = TConfigurationLevel.Program

        'Check for program instance
        cfgItem.InstanceCheck.Index = "InstanceCheck"
        cfgItem.InstanceCheck.Default = "-1"
        cfgItem.InstanceCheck.Level = TConfigurationLevel.Program

        'Oracle Server Identifier (SID)
        cfgItem.OracleSID.Index = "OracleSID"
        cfgItem.OracleSID.Default = "microinv"
        cfgItem.OracleSID.Level = TConfigurationLevel.Program

        cfgItem.Country.Index = "Country"
        cfgItem.Country.Default = "0"
        cfgItem.Country.Level = TConfigurationLevel.Program

        'Do not print document footer
        cfgItem.HideDocumentFooter.Index = "HideDocumentFooter"
        cfgItem.HideDocumentFooter.Default = "0"
        cfgItem.HideDocumentFooter.Level = TConfigurationLevel.Program

        'Restoration
        cfgItem.DefaultUserName.Index = "defaultusername"
        cfgItem.DefaultUserName.Default = "sa"
        cfgItem.DefaultUserName.Level = TConfigurationLevel.Program

        cfgItem.DefaultUserPassword.Index = "defaultuserpassword"
        cfgItem.DefaultUserPassword.Default = String.Empty
        cfgItem.DefaultUserPassword.Level = TConfigurationLevel.Program

        cfgItem.DefaultDatabaseName.Index = "defaultdatabasename"
        cfgItem.DefaultDatabaseName.Default = "telbebex"
        cfgItem.DefaultDatabaseName.Level = TConfigurationLevel.Program

        'Synchronization
        cfgItem.AllowPMSSItemsSynchronization.Index = "AllowPMSSItemsSynchronization"
        cfgItem.AllowPMSSItemsSynchronization.Default = "-1"
        cfgItem.AllowPMSSItemsSynchronization.Level = TConfigurationLevel.Program

        ' The key string "WorkStationLockedObject" differs from the member name
        ' WorkStationLockedObjectID. GetNode and SaveNode use the key string, so that is the name
        ' to search for in the file.
        cfgItem.WorkStationLockedObjectID.Index = "WorkStationLockedObject"
        cfgItem.WorkStationLockedObjectID.Default = "0"
        cfgItem.WorkStationLockedObjectID.Level = TConfigurationLevel.Program

        ' Auto produce of parts
        cfgItem.AutoProduce.Index = "1"
        ' From here on most keys are numeric strings, each distinct within this method. They match
        ' the Int32 Index column of the Current table that these items are added to.
        cfgItem.AutoProduce.Default = "1"
        cfgItem.AutoProduce.Level = TConfigurationLevel.Database
        ' Each AddRow call comes after all three fields of its item have been assigned. Moving the
        ' call above any assignment would register an incomplete descriptor.
        AddRow(cfgItem.AutoProduce)

        ' Display info in remote client
        cfgItem.ClientDisplayInfo.Index = "3"
        cfgItem.ClientDisplayInfo.Default = "0"
        ' User-level and Database-level items alike go through AddRow; only the Level value stored
        ' with the row tells them apart.
        cfgItem.ClientDisplayInfo.Level = TConfigurationLevel.User
        AddRow(cfgItem.ClientDisplayInfo)

        ' Document quantity field is colored in red, if value is invalid
        cfgItem.ColoredInvalidQtty.Index = "4"
        cfgItem.ColoredInvalidQtty.Default = "-1"
        cfgItem.ColoredInvalidQtty.Level = TConfigurationLevel.User
        AddRow(cfgItem.ColoredInvalidQtty)

        ' Number of extra copies of each document
        cfgItem.DocumentsCopies.Index = "5"
        cfgItem.DocumentsCopies.Default = "0"
        cfgItem.DocumentsCopies.Level = TConfigurationLevel.User
        AddRow(cfgItem.DocumentsCopies)

        ' Print source for fiscal printer
        cfgItem.FPPrintSource.Index = "7"
        cfgItem.FPPrintSource.Default = "0"
        cfgItem.FPPrintSource.Level = TConfigurationLevel.User
        AddRow(cfgItem.FPPrintSource)

        ' Hide delivery prices for partner
        cfgItem.HideDeliveryPrices.Index = "8"
        cfgItem.HideDeliveryPrices.Default = "0"
        cfgItem.HideDeliveryPrices.Level = TConfigurationLevel.User
        AddRow(cfgItem.HideDeliveryPrices)

        ' Hide quantity in goods
        cfgItem.HideQuantityInGoods.Index = "10"
        cfgItem.HideQuantityInGoods.Default = "0"
        cfgItem.HideQuantityInGoods.Level = TConfigurationLevel.User
        AddRow(cfgItem.HideQuantityInGoods)

        ' Quantity figure in report is formatted in red, if negative
        cfgItem.NegativeQtty.Index = "12"
        cfgItem.NegativeQtty.Default = "-1"
        ' Database level marks settings shared by the database rather than chosen per user, as
        ' with NegativeQtty, VATPrice, WorkMethod and VATPercent.
        cfgItem.NegativeQtty.Level = TConfigurationLevel.Database
        AddRow(cfgItem.NegativeQtty)

        ' Operation type by default
        cfgItem.OperationType.Index = "13"
        cfgItem.OperationType.Default = "0"
        cfgItem.OperationType.Level = TConfigurationLevel.User
        AddRow(cfgItem.OperationType)

        ' Payment method by default
        cfgItem.PaymentMethod.Index = "14"
        cfgItem.PaymentMethod.Default = "2"
        cfgItem.PaymentMethod.Level = TConfigurationLevel.User
        AddRow(cfgItem.PaymentMethod)

        ' Price format
        cfgItem.PriceFormat.Index = "15"
        cfgItem.PriceFormat.Default = "0"
        cfgItem.PriceFormat.Level = TConfigurationLevel.User
        AddRow(cfgItem.PriceFormat)

        ' Show print preview before sending the document to printer
        cfgItem.PrintPreview.Index = "16"
        cfgItem.PrintPreview.Default = "-1"
        cfgItem.PrintPreview.Level = TConfigurationLevel.User
        AddRow(cfgItem.PrintPreview)

        ' Quantity format
        cfgItem.QttyFormat.Index = "17"
        cfgItem.QttyFormat.Default = "0"
        cfgItem.QttyFormat.Level = TConfigurationLevel.User
        AddRow(cfgItem.QttyFormat)

        ' Restriction of goodcode and partnercode duplicates
        cfgItem.Restriction.Index = "18"
        cfgItem.Restriction.Default = "0"
        cfgItem.Restriction.Level = TConfigurationLevel.User
        AddRow(cfgItem.Restriction)

        ' Price with VAT
        cfgItem.VATPrice.Index = "20"
        cfgItem.VATPrice.Default = "0"
        cfgItem.VATPrice.Level = TConfigurationLevel.Database
        AddRow(cfgItem.VATPrice)

        ' Show warning box on save changes
        cfgItem.WarningSaveChages.Index = "21"
        cfgItem.WarningSaveChages.Default = "-1"
        cfgItem.WarningSaveChages.Level = TConfigurationLevel.User
        AddRow(cfgItem.WarningSaveChages)

        ' Show wizard by default for documents
        cfgItem.Wizard.Index = "22"
        cfgItem.Wizard.Default = "-1"
        cfgItem.Wizard.Level = TConfigurationLevel.User
        AddRow(cfgItem.Wizard)

        ' Work method
        cfgItem.WorkMethod.Index = "23"
        cfgItem.WorkMethod.Default = "0"
        cfgItem.WorkMethod.Level = TConfigurationLevel.Database
        AddRow(cfgItem.WorkMethod)

        ' Show status bar
        cfgItem.ShowStatusBar.Index = "24"
        cfgItem.ShowStatusBar.Default = "-1"
        cfgItem.ShowStatusBar.Level = TConfigurationLevel.User
        AddRow(cfgItem.ShowStatusBar)

        ' Show toolbar
        cfgItem.ShowToolbar.Index = "25"
        cfgItem.ShowToolbar.Default = "-1"
        cfgItem.ShowToolbar.Level = TConfigurationLevel.User
        AddRow(cfgItem.ShowToolbar)

        ' Show assistant
        cfgItem.Assistant.Index = "26"
        cfgItem.Assistant.Default = "-1"
        cfgItem.Assistant.Level = TConfigurationLevel.User
        AddRow(cfgItem.Assistant)

        ' Goods serialization
        cfgItem.Serialization.Index = "27"
        cfgItem.Serialization.Default = "-1"
        cfgItem.Serialization.Level = TConfigurationLevel.User
        AddRow(cfgItem.Serialization)

        ' Standard print document
        cfgItem.StandartPrint.Index = "29"
        cfgItem.StandartPrint.Default = "1"
        cfgItem.StandartPrint.Level = TConfigurationLevel.User
        AddRow(cfgItem.StandartPrint)

        ' Auto complete commentary
        cfgItem.AutoComplete.Index = "30"
        cfgItem.AutoComplete.Default = "-1"
        cfgItem.AutoComplete.Level = TConfigurationLevel.User
        AddRow(cfgItem.AutoComplete)

        ' Retail payment type on revision
        cfgItem.RevisionPaymentType.Index = "34"
        cfgItem.RevisionPaymentType.Default = "1"
        cfgItem.RevisionPaymentType.Level = TConfigurationLevel.User
        AddRow(cfgItem.RevisionPaymentType)

        ' Auto backup interval
        cfgItem.AutoBackup.Index = "35"
        ' Read as milliseconds, 3600000 / 1000 = 3600 seconds, which is the one hour the comment
        ' names.
        cfgItem.AutoBackup.Default = "3600000" ' 1 hour
        cfgItem.AutoBackup.Level = TConfigurationLevel.User
        AddRow(cfgItem.AutoBackup)

        ' User discount
        cfgItem.UserDiscount.Index = "36"
        cfgItem.UserDiscount.Default = "100"
        cfgItem.UserDiscount.Level = TConfigurationLevel.User
        AddRow(cfgItem.UserDiscount)

        ' Document style (lots)
        cfgItem.DocStyle.Index = "38"
        cfgItem.DocStyle.Default = "0"
        cfgItem.DocStyle.Level = TConfigurationLevel.User
        AddRow(cfgItem.DocStyle)

        ' Internal database VAT prise and quantity format
        cfgItem.InnerFormat.Index = "39"
        ' The stored value "0" is a format selector, not the digit count; the trailing comment
        ' gives its meaning as 2 digits.
        cfgItem.InnerFormat.Default = "0" ' 2 digits
        cfgItem.InnerFormat.Level = TConfigurationLevel.Database
        AddRow(cfgItem.InnerFormat)

        'Default VAT percent (for database)
        cfgItem.VATPercent.Index = "40"
        ' Stored as a whole-number percent string, so "20" stands for 20%, not 0.20.
        cfgItem.VATPercent.Default = "20" '20%
        cfgItem.VATPercent.Level = TConfigurationLevel.Database
        AddRow(cfgItem.VATPercent)

        ' Recording deletion confirmation
        cfgItem.DropConfirmation.Index = "41"
        cfgItem.DropConfirmation.Default = "0"
        cfgItem.DropConfirmation.Level = TConfigurationLevel.User
        AddRow(cfgItem.DropConfirmation)

        ' Code sort type
        cfgItem.CodeSort.Index = "42"
        cfgItem.CodeSort.Default = "0"
        cfgItem.CodeSort.Level = TConfigurationLevel.User
        AddRow(cfgItem.CodeSort)

        ' Quick invoice
        cfgItem.QuickInvoice.Index = "43"
        cfgItem.QuickInvoice.Default = "0"
        cfgItem.QuickInvoice.Level = TConfigurationLevel.User
        AddRow(cfgItem.QuickInvoice)


        ' Transfer price out
        cfgItem.TransferPriceOut.Index = "44"
        cfgItem.TransferPriceOut.Default = "0"
        cfgItem.TransferPriceOut.Level = TConfigurationLevel.User
        AddRow(cfgItem.TransferPriceOut)

        ' Print zero payment
        cfgItem.PrintZeroPayment.Index = "45"
        cfgItem.PrintZeroPayment.Default = "-1"
        cfgItem.PrintZeroPayment.Level = TConfigurationLevel.User
        AddRow(cfgItem.PrintZeroPayment)

        ' Print lot number
        cfgItem.PrintLot.Index = "46"
        cfgItem.PrintLot.Default = "0"
        cfgItem.PrintLot.Level = TConfigurationLevel.User
        AddRow(cfgItem.PrintLot)

        'Show users in table by objects
        cfgItem.UsersByObjects.Index = "47"
        cfgItem.UsersByObjects.Default = "0"
        cfgItem.UsersByObjects.Level = TConfigurationLevel.User
        AddRow(cfgItem.UsersByObjects)

        'Documents search by objects
        cfgItem.DocsByObjects.Index = "48"
        cfgItem.DocsByObjects.Default = "0"
        cfgItem.DocsByObjects.Level = TConfigurationLevel.Database
        AddRow(cfgItem.DocsByObjects)

        'Users searched by registration object
        cfgItem.UsersByRegObjects.Index = "49"
        cfgItem.UsersByRegObjects.Default = "0"
        cfgItem.UsersByRegObjects.Level = TConfigurationLevel.User
        AddRow(cfgItem.UsersByRegObjects)

        'Calculation from price with VAT or price without VAT
        cfgItem.DiscountCalculation.Index = "50"
        cfgItem.DiscountCalculation.Default = "0"
        cfgItem.DiscountCalculation.Level = TConfigurationLevel.User
        AddRow(cfgItem.DiscountCalculation)

        'Mixed payments
        cfgItem.MixedPayment.Index = "51"
        cfgItem.MixedPayment.Default = "0"
        cfgItem.MixedPayment.Level = TConfigurationLevel.User
        AddRow(cfgItem.MixedPayment)

        'Complete revision
        cfgItem.CompleteRevision.Index = "52"
        cfgItem.CompleteRevision.Default = "0"
        cfgItem.CompleteRevision.Level = TConfigurationLevel.User
        AddRow(cfgItem.CompleteRevision)

        ' Marginality and maximum discounts
        cfgItem.AdditionalColumns.Index = "53"
        cfgItem.AdditionalColumns.Default = "0"
        cfgItem.AdditionalColumns.Level = TConfigurationLevel.User
        AddRow(cfgItem.AdditionalColumns)

        ' Price list filters by rules
        cfgItem.PriceRulesActive.Index = "54"
        cfgItem.PriceRulesActive.Default = "-1"
        cfgItem.PriceRulesActive.Level = TConfigurationLevel.User
        AddRow(cfgItem.PriceRulesActive)

        ' Price list rules preview
        cfgItem.PriceRulesPreview.Index = "55"
        cfgItem.PriceRulesPreview.Default = "-1"
        cfgItem.PriceRulesPreview.Level = TConfigurationLevel.User
        AddRow(cfgItem.PriceRulesPreview)

        ' VAT registration
        cfgItem.VATRegistration.Index = "56"
        cfgItem.VATRegistration.Default = "-1"
        cfgItem.VATRegistration.Level = TConfigurationLevel.Database
        AddRow(cfgItem.VATRegistration)

        'Limited password protected documents
        cfgItem.LimitedDocuments.Index = "57"
        cfgItem.LimitedDocuments.Default = "0"
        cfgItem.LimitedDocuments.Level = TConfigurationLevel.User
        AddRow(cfgItem.LimitedDocuments)

        'Use small icons on toolbars
        cfgItem.UseToolBarSmallIcons.Index = "58"
        cfgItem.UseToolBarSmallIcons.Default = "0"
        cfgItem.UseToolBarSmallIcons.Level = TConfigurationLevel.User
        AddRow(cfgItem.UseToolBarSmallIcons)

        'Setting maximum backup copies count at deleting
        cfgItem.MaxBackupCount.Index = "59"
        ' Stored as a decimal string; 50 is the count the setting holds by default.
        cfgItem.MaxBackupCount.Default = "50"
        cfgItem.MaxBackupCount.Level = TConfigurationLevel.User
        AddRow(cfgItem.MaxBackupCount)

        'Allow sale if price out is not defined
        cfgItem.AllowSaleWithNoPrice.Index = "60"
        cfgItem.AllowSaleWithNoPrice.Default = "-1"
        cfgItem.AllowSaleWithNoPrice.Level = TConfigurationLevel.User
        AddRow(cfgItem.AllowSaleWithNoPrice)

        'Allow changing of price in sale
        cfgItem.AllowChangeSalePrice.Index = "61"
        cfgItem.AllowChangeSalePrice.Default = "-1"
        cfgItem.AllowChangeSalePrice.Level = TConfigurationLevel.User
        AddRow(cfgItem.AllowChangeSalePrice)

        'Operations lock regime
        cfgItem.OperationsLockMode.Index = "66"
        cfgItem.OperationsLockMode.Default = "0"
        cfgItem.OperationsLockMode.Level = TConfigurationLevel.User
        AddRow(cfgItem.OperationsLockMode)

        'Stock document with date prices
        cfgItem.WriteOffByPriceOut.Index = "70"
        cfgItem.WriteOffByPriceOut.Default = "0"
        cfgItem.WriteOffByPriceOut.Level = TConfigurationLevel.User
        AddRow(cfgItem.WriteOffByPriceOut)

        'Log advanced data
        cfgItem.LogAdvancedData.Index = "71"
        cfgItem.LogAdvancedData.Default = "0"
        cfgItem.LogAdvancedData.Level = TConfigurationLevel.Database
        AddRow(cfgItem.LogAdvancedData)

        ' Replication
        cfgItem.LastSynchronizedItemnID.Index = "72"
        cfgItem.LastSynchronizedItemnID.Default = "0"
        cfgItem.LastSynchronizedItemnID.Level = TConfigurationLevel.Database
        AddRow(cfgItem.LastSynchronizedItemnID)

        cfgItem.DatabaseGUID.Index = "73"
        cfgItem.DatabaseGUID.Default = "0"
        cfgItem.DatabaseGUID.Level = TConfigurationLevel.Database
        AddRow(cfgItem.DatabaseGUID)

        cfgItem.GoodNameDuplicate.Index = "74"
        cfgItem.GoodNameDuplicate.Default = "0"
        cfgItem.GoodNameDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.GoodNameDuplicate)

        cfgItem.GoodCodeDuplicate.Index = "75"
        cfgItem.GoodCodeDuplicate.Default = "0"
        cfgItem.GoodCodeDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.GoodCodeDuplicate)

        cfgItem.GoodBarcodeDuplicate.Index = "76"
        cfgItem.GoodBarcodeDuplicate.Default = "0"
        cfgItem.GoodBarcodeDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.GoodBarcodeDuplicate)

        cfgItem.GoodCatalogDuplicate.Index = "77"
        cfgItem.GoodCatalogDuplicate.Default = "0"
        cfgItem.GoodCatalogDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.GoodCatalogDuplicate)

        cfgItem.PartnerNameDuplicate.Index = "78"
        cfgItem.PartnerNameDuplicate.Default = "0"
        cfgItem.PartnerNameDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.PartnerNameDuplicate)

        cfgItem.PartnerCodeDuplicate.Index = "79"
        cfgItem.PartnerCodeDuplicate.Default = "0"
        cfgItem.PartnerCodeDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.PartnerCodeDuplicate)

        cfgItem.PartnerTaxNoDuplicate.Index = "80"
        cfgItem.PartnerTaxNoDuplicate.Default = "0"
        cfgItem.PartnerTaxNoDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.PartnerTaxNoDuplicate)

        cfgItem.PartnerBulstatDuplicate.Index = "81"
        cfgItem.PartnerBulstatDuplicate.Default = "0"
        cfgItem.PartnerBulstatDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.PartnerBulstatDuplicate)

        cfgItem.ObjectCodeDuplicate.Index = "82"
        cfgItem.ObjectCodeDuplicate.Default = "0"
        cfgItem.ObjectCodeDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.ObjectCodeDuplicate)

        cfgItem.UserNameDuplicate.Index = "83"
        cfgItem.UserNameDuplicate.Default = "0"
        cfgItem.UserNameDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.UserNameDuplicate)

        cfgItem.UserCodeDuplicate.Index = "84"
        cfgItem.UserCodeDuplicate.Default = "0"
        cfgItem.UserCodeDuplicate.Level = TConfigurationLevel.User
        AddRow(cfgItem.UserCodeDuplicate)

        cfgItem.IsNotAssistantForm.Index = "85"
        cfgItem.IsNotAssistantForm.Default = "0"
        cfgItem.IsNotAssistantForm.Level = TConfigurationLevel.User
        AddRow(cfgItem.IsNotAssistantForm)

        cfgItem.SmartPrinterAddress.Index = "86"
        cfgItem.SmartPrinterAddress.Default = "http://localhost:8000"
        cfgItem.SmartPrinterAddress.Level = TConfigurationLevel.User
        AddRow(cfgItem.SmartPrinterAddress)

        cfgItem.GroupPayment.Index = "87"
        cfgItem.GroupPayment.Default = "0"
        cfgItem.GroupPayment.Level = TConfigurationLevel.User
        AddRow(cfgItem.GroupPayment)


        ' Version and the named items after it are declared after the numeric block, but, like the
        ' other Program-level items, they get no AddRow call and no table row.
        cfgItem.Version.Index = "Version"
        cfgItem.Version.Default = "3.05"
        cfgItem.Version.Level = TConfigurationLevel.Program
        cfgItem.PrintLandscape.Index = "PrintLandscape"
        cfgItem.PrintLandscape.Default = "0"
        cfgItem.PrintLandscape.Level = TConfigurationLevel.Program

        cfgItem.ReportPrintFilters.Index = "ReportPrintFilters"
        cfgItem.ReportPrintFilters.Default = "0"
        cfgItem.ReportPrintFilters.Level = TConfigurationLevel.Program

        cfgItem.EmailSetup.Index = "EmailSetup"
        cfgItem.EmailSetup.Default = String.Empty
        cfgItem.EmailSetup.Level = TConfigurationLevel.Program

        cfgItem.ScannerPort.Index = "ScannerPort"
        cfgItem.ScannerPort.Default = String.Empty
        cfgItem.ScannerPort.Level = TConfigurationLevel.Program

        ' Quantity be registered as default
        cfgItem.DefaultQtty.Index = "88"
        cfgItem.DefaultQtty.Default = "0"
        cfgItem.DefaultQtty.Level = TConfigurationLevel.User
        ' DefaultQtty with key "88" is the last item registered in the Current table.
        AddRow(cfgItem.DefaultQtty)

        ' Runs only after every descriptor, including the culture-based Language default, has been
        ' assigned. DeleteStartUpFile follows it as the final step of construction.
        SetStartUpLanguage()
        DeleteStartUpFile()
    End Sub


#Region "Configuration properties with special features"

    Public Property Version() As String
        Get
            ' Returns whatever GetNode yields for the Version descriptor, with no conversion or
            ' fallback.
            Return GetNode(cfgItem.Version)
        End Get
        Set(ByVal value As String)
            SaveNode(cfgItem.Version, value)
        End Set
    End Property

    Public Property PrintLandscape() As Boolean
        Get
            ' The GetNode result is converted to Boolean: a stored "0" becomes False and "-1"
            ' becomes True. Unlike InstanceCheck there is no fallback, so a value that cannot
            ' convert raises InvalidCastException to the caller.
            Return GetNode(cfgItem.PrintLandscape)
        End Get
        Set(ByVal value As Boolean)
            ' The Boolean is passed to SaveNode as it is. InstanceCheck and
            ' AllowPMSSItemsSynchronization convert to the "-1"/"0" string form before saving.
            SaveNode(cfgItem.PrintLandscape, value)
        End Set
    End Property

    Public Property ReportPrintFilters() As Boolean
        Get
            Return GetNode(cfgItem.ReportPrintFilters)
        End Get
        Set(ByVal value As Boolean)
            SaveNode(cfgItem.ReportPrintFilters, value)
        End Set
    End Property

    Public Property InstanceCheck() As Boolean
        Get
            Try
                ' A stored value that cannot be read as Boolean, such as an arbitrary word, raises
                ' InvalidCastException. The getter then returns the default "-1", which converts
                ' to True.
                Return GetNode(cfgItem.InstanceCheck)
            Catch ex As InvalidCastException
                Return cfgItem.InstanceCheck.Default
            End Try

        End Get
        Set(ByVal value As Boolean)
            ' CInt(True) is -1 and CInt(False) is 0, so the file receives "-1" or "0", the same
            ' form as the declared default.
            SaveNode(cfgItem.InstanceCheck, CInt(value).ToString())
        End Set
    End Property

    Public Property AllowPMSSItemsSynchronization() As Boolean
        Get
            Try
                ' Same fallback as InstanceCheck. Because the default is "-1", an unreadable
                ' stored value makes this property report True.
                Return GetNode(cfgItem.AllowPMSSItemsSynchronization)
            Catch ex As InvalidCastException
                Return cfgItem.AllowPMSSItemsSynchronization.Default
            End Try

        End Get
        Set(ByVal value As Boolean)
            ' Stores "-1" for True and "0" for False, keeping the file in the form the default
            ' uses.
            SaveNode(cfgItem.AllowPMSSItemsSynchronization, CInt(value).ToString())
        End Set
    End Property

#End Region


#Region "Support standard routines"

    Public ReadOnly Property HasChanges() As Boolean
        Get
            ' Outside setup mode this always reports False, even if dsConfig holds edits. In setup
            ' mode it reports DataSet.HasChanges, meaning any added, modified or deleted rows not
            ' yet accepted.
            If m_setupMode Then
                Return dsConfig.HasChanges()
            End If
            Return False
        End Get
    End Property

    Public Property ConfigFileName() As String
        Get
            Return m_ConfigFileName
        End Get
        Set(ByVal value As String)
            ' Only the stored path changes. InitConfigurationItems is not rerun, so the new file
            ' is not checked, created or made writable by this setter.
            m_ConfigFileName = value
        End Set
    End Property

#End Region

End Class
