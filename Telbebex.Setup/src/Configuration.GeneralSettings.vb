' Exposes application settings as typed properties of Configuration, each keyed by a cfgItem entry
' and stored as text through one of two accessor pairs: GetNode/SaveNode for connection, user,
' locale, printing and update-check items, and GetFromDataset/SaveIntoDataset for document,
' pricing and display options. Getters convert the stored string with CType, and many of them
' catch the conversion failure and return a fallback. The two groups write booleans differently:
' node setters store CStr(True), which is "True", while dataset setters store CInt(True).ToString,
' which is "-1"; CType turns both back into True. A few setters also push the new value into
' program-wide state held by other classes.
Option Strict Off
Option Explicit On 

Imports System.Reflection
Imports System.IO

Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Dictionary.Dictionary
Imports Telbebex.CommonDatabase.Constants

Partial Public Class Configuration

    Public Property ActiveUserID() As Integer
        Get
            Try
                ' The stored text is converted with CType, so "5" gives 5, while text that is not
                ' a number raises InvalidCastException and falls through to the compiled default
                ' of the cfgItem entry.
                Return CType(GetNode(cfgItem.ActiveUserID), Integer)
            Catch e As InvalidCastException
                Return CType(cfgItem.ActiveUserID.Default, Integer)
            End Try
        End Get
        Set(ByVal Value As Integer)
            ' The store is written first, then the two program-wide indexes are updated, so they
            ' follow the active user only when it is changed through this setter.
            SaveNode(cfgItem.ActiveUserID, CStr(Value))
            ' Serialization.SerializationIndex and ElementStatePersistency.FolderIndex are kept in
            ' step with the saved user ID; the folder index receives the same number as text.
            Global.Telbebex.Common.Serialization.SerializationIndex = Value
            ElementStatePersistency.FolderIndex = CStr(Value)
        End Set
    End Property

    Public Property ServerName() As String
        Get
            Return GetNode(cfgItem.ServerName)
        End Get
        Set(ByVal Value As String)
            SaveNode(cfgItem.ServerName, Value)
        End Set
    End Property

    Public Property ReplicationServerName() As String
        Get
            Return GetNode(cfgItem.ReplicationServerName)
        End Get
        Set(ByVal Value As String)
            SaveNode(cfgItem.ReplicationServerName, Value)
        End Set
    End Property


    Public Property DatabaseName() As String
        Get
            Return GetNode(cfgItem.DatabaseName)
        End Get
        Set(ByVal Value As String)
            SaveNode(cfgItem.DatabaseName, Value)
        End Set
    End Property

    Public Property DatabasePath() As String
        Get
            Return GetNode(cfgItem.DatabasePath)
        End Get
        Set(ByVal Value As String)
            SaveNode(cfgItem.DatabasePath, Value)
        End Set
    End Property

    ''' <summary>
    ''' Unlike Language and Country, this getter has no Try, so a stored value that cannot be
    ''' converted to TDBAccessType raises InvalidCastException to the caller.
    ''' </summary>
    Public Property DatabaseType() As TDBAccessType
        Get
            Return CType(GetNode(cfgItem.DatabaseType), TDBAccessType)
        End Get
        Set(ByVal Value As TDBAccessType)
            ' CStr on an enum gives its underlying number, so the value is stored as digits, for
            ' example "2", and CType in the getter turns those digits back into the enum.
            SaveNode(cfgItem.DatabaseType, CStr(Value))
        End Set
    End Property

    Public Property UserName() As String
        Get
            Return GetNode(cfgItem.UserName)
        End Get
        Set(ByVal value As String)
            SaveNode(cfgItem.UserName, value)
        End Set
    End Property

    Public Property UserPassword() As String
        Get
            Return GetNode(cfgItem.UserPassword)
        End Get
        Set(ByVal value As String)
            SaveNode(cfgItem.UserPassword, value)
        End Set
    End Property


    Public Property SMTPServer() As String
        Get
            Return GetNode(cfgItem.SMTPServer)
        End Get
        Set(ByVal value As String)
            SaveNode(cfgItem.SMTPServer, value)
        End Set
    End Property


    Public Property Skin() As String
        Get
            Return GetNode(cfgItem.Skin)
        End Get
        Set(ByVal Value As String)
            SaveNode(cfgItem.Skin, Value)
        End Set
    End Property

    Public Property Language() As TLanguage
        Get
            Try
                Return CType(GetNode(cfgItem.Language), TLanguage)
            Catch e As InvalidCastException
                ' A value that cannot be converted yields the TLanguage member whose number is
                ' zero, not a cfgItem default.
                Return 0
            End Try
        End Get
        Set(ByVal Value As TLanguage)
            SaveNode(cfgItem.Language, CStr(Value))
        End Set
    End Property


    Public Property Country() As TCountry
        Get
            Try
                Return CType(GetNode(cfgItem.Country), TCountry)
            Catch e As InvalidCastException
                ' As with Language, a failed conversion yields the TCountry member numbered zero.
                Return 0
            End Try
        End Get
        Set(ByVal Value As TCountry)
            SaveNode(cfgItem.Country, CStr(Value))
        End Set
    End Property

    Public Property PrintController() As String
        Get
            Try
                Return GetNode(cfgItem.PrintController)
            Catch e As InvalidCastException
                Return ""
            End Try
        End Get
        Set(ByVal Value As String)
            SaveNode(cfgItem.PrintController, Value)
        End Set
    End Property

    ''' <summary>
    ''' Each boolean in the node group is written as "True" or "False" by CStr. On a failed
    ''' conversion it returns True outright rather than the cfgItem default, and the same holds for
    ''' UseThreading, SQLLog, HideDocumentFooter and CheckForUpdates.
    ''' </summary>
    Public Property UseTransactions() As Boolean
        Get
            Try
                Return CType(GetNode(cfgItem.UseTransactions), Boolean)
            Catch e As InvalidCastException
                Return True
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveNode(cfgItem.UseTransactions, CStr(Value))
        End Set
    End Property

    Public Property UseThreading() As Boolean
        Get
            Try
                Return CType(GetNode(cfgItem.UseThreading), Boolean)
            Catch e As InvalidCastException
                Return True
            End Try
        End Get
        Set(ByVal Value As Boolean)
            SaveNode(cfgItem.UseThreading, CStr(Value))
        End Set
    End Property

    Public Property SQLLog() As Boolean
        Get
            Try
                Return CType(GetNode(cfgItem.SQLLog), Boolean)
            Catch e As InvalidCastException
                Return True
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveNode(cfgItem.SQLLog, CStr(value))
        End Set
    End Property

    Public Property HideDocumentFooter() As Boolean
        Get
            Try
                Return CType(GetNode(cfgItem.HideDocumentFooter), Boolean)
            Catch e As InvalidCastException
                Return True
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveNode(cfgItem.HideDocumentFooter, CStr(value))
        End Set
    End Property

    ''' <summary>
    ''' The three Default* properties read whatever is saved in the node store under their keys.
    ''' They have no setter here, so this class cannot change them.
    ''' </summary>
    Public ReadOnly Property DefaultUserName() As String
        Get
            Return GetNode(cfgItem.DefaultUserName)
        End Get
    End Property

    Public ReadOnly Property DefaultUserPassword() As String
        Get
            Return GetNode(cfgItem.DefaultUserPassword)
        End Get
    End Property

    Public ReadOnly Property DefaultDatabaseName() As String
        Get
            Return GetNode(cfgItem.DefaultDatabaseName)
        End Get
    End Property

    Public ReadOnly Property DefaultDocsByObjects() As String
        Get
            ' The compiled default of the cfgItem entry is returned directly, without consulting
            ' either store.
            Return cfgItem.DocsByObjects.Default
        End Get
    End Property

    Public ReadOnly Property ApplicationPath() As String
        Get
            ' GetEntryAssembly is Nothing when the code is not started from a managed executable,
            ' as under an unmanaged host. In that case Application.StartupPath is not used and the
            ' install path is looked up in the registry instead.
            If Assembly.GetEntryAssembly IsNot Nothing Then
                Return Application.StartupPath
            Else
                Try
                    Dim PDefaultValue As String = "C:\"
                    Dim lcKey As Microsoft.Win32.RegistryKey
                    ' OpenSubKey returns Nothing when the key does not exist. The following
                    ' GetValue call then throws, and the Catch returns the same "C:\" fallback as
                    ' an absent "Install Bin Path" value does.
                    lcKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("Software\Telbebex\Warehouse Pro")
                    Return CObj(lcKey.GetValue("Install Bin Path", PDefaultValue)).ToString
                Catch ex As Exception
                    Return "C:\"
                End Try
            End If
        End Get
    End Property

    Public Property LastCheckDate() As Date
        Get
            Dim DateStr As String
            Try
                DateStr = CStr(GetNode(cfgItem.LastCheckDate))
                ' An empty or blank stored date is seeded with today's short date and saved, so
                ' the first read records the check date as today.
                If DateStr.Trim = String.Empty Then
                    SaveNode(cfgItem.LastCheckDate, Date.Now.ToShortDateString)
                End If
                ' The value is read back from the store rather than returned as Date.Now, so a
                ' freshly seeded date comes back as today at midnight, because the short date
                ' string carries no time. Text that cannot be parsed as a date reaches the Catch
                ' and yields the current date and time.
                Return CType(GetNode(cfgItem.LastCheckDate), Date)
            Catch e As InvalidCastException
                Return Date.Now
            End Try
        End Get
        Set(ByVal value As Date)
            ' CStr formats the date using the current culture, which is the same culture CType
            ' uses to parse it in the getter.
            SaveNode(cfgItem.LastCheckDate, CStr(value))
        End Set
    End Property

    Public Property CheckForUpdates() As Boolean
        Get
            Try
                Return CType(GetNode(cfgItem.CheckForUpdates), Boolean)
            Catch e As InvalidCastException
                Return True
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveNode(cfgItem.CheckForUpdates, CStr(value))
        End Set
    End Property

    Public Property SignOnOff() As String
        Get
            Return GetNode(cfgItem.SignOnOff)
        End Get
        Set(ByVal value As String)
            ' Only the exact strings "ON" and "OFF" are kept. Any other value, for example "YES"
            ' or an empty string, is replaced by the compiled default before saving.
            If Not (value = "ON" Or value = "OFF") Then value = cfgItem.SignOnOff.Default
            SaveNode(cfgItem.SignOnOff, value)
        End Set
    End Property

    ''' <summary>
    ''' Every getter in the dataset group catches any Exception, not just InvalidCastException. A
    ''' failure in GetFromDataset itself therefore also falls back to the compiled default.
    ''' </summary>
    Public Property AutoComplete() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.AutoComplete), Boolean)
            Catch e As Exception
                Return CType(cfgItem.AutoComplete.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' CInt(True) is -1 and CInt(False) is 0, so booleans in this group are stored as "-1"
            ' or "0", and CType turns any non-zero number back into True.
            SaveIntoDataset(cfgItem.AutoComplete, CInt(value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' The integer settings AutoBackup, MaxBackupCount and UserDiscount are stored as decimal text
    ''' with no range check; a negative or zero value is saved as given.
    ''' </summary>
    Public Property AutoBackup() As Integer
        Get
            Try
                Return CType(GetFromDataset(cfgItem.AutoBackup), Integer)
            Catch e As Exception
                Return CType(cfgItem.AutoBackup.Default, Integer)
            End Try
        End Get
        Set(ByVal value As Integer)
            SaveIntoDataset(cfgItem.AutoBackup, value.ToString)
        End Set
    End Property

    Public Property MaxBackupCount() As Integer
        Get
            Try
                Return CType(GetFromDataset(cfgItem.MaxBackupCount), Integer)
            Catch e As Exception
                Return CType(cfgItem.MaxBackupCount.Default, Integer)
            End Try
        End Get
        Set(ByVal value As Integer)
            SaveIntoDataset(cfgItem.MaxBackupCount, value.ToString)
        End Set
    End Property

    Public Property UserDiscount() As Integer
        Get
            Try
                Return CType(GetFromDataset(cfgItem.UserDiscount), Integer)
            Catch e As Exception
                Return CType(cfgItem.UserDiscount.Default, Integer)
            End Try
        End Get
        Set(ByVal value As Integer)
            SaveIntoDataset(cfgItem.UserDiscount, value.ToString)
        End Set
    End Property

    Public Property PriceFormat() As TNumericPrecision
        Get
            Try
                Return CType(GetFromDataset(cfgItem.PriceFormat), TNumericPrecision)
            Catch e As Exception
                Return CType(cfgItem.PriceFormat.Default, TNumericPrecision)
            End Try
        End Get
        Set(ByVal value As TNumericPrecision)
            ' Enums in this group are saved as their number through CByte, so a member of 2 is
            ' stored as "2". A member value outside 0 to 255 would raise OverflowException in the
            ' setter before anything is saved.
            SaveIntoDataset(cfgItem.PriceFormat, CByte(value).ToString)
        End Set
    End Property

    Public Property QttyFormat() As TNumericPrecision
        Get
            Try
                Return CType(GetFromDataset(cfgItem.QttyFormat), TNumericPrecision)
            Catch e As Exception
                Return CType(cfgItem.QttyFormat.Default, TNumericPrecision)
            End Try
        End Get
        Set(ByVal value As TNumericPrecision)
            SaveIntoDataset(cfgItem.QttyFormat, CByte(value).ToString)
        End Set
    End Property

    Public Property OperationsLockMode() As EnumLockModes
        Get
            Try
                Return CType(GetFromDataset(cfgItem.OperationsLockMode), EnumLockModes)
            Catch e As Exception
                Return CType(cfgItem.OperationsLockMode.Default, EnumLockModes)
            End Try
        End Get
        Set(ByVal value As EnumLockModes)
            ' CInt is used here instead of CByte, so EnumLockModes values are not limited to the
            ' byte range when saved.
            SaveIntoDataset(cfgItem.OperationsLockMode, CInt(value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' The property name differs from its key: it reads and writes cfgItem.LogAdvancedData.
    ''' </summary>
    Public Property MustLogAdvancedData() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.LogAdvancedData), Boolean)
            Catch e As Exception
                Return CType(cfgItem.LogAdvancedData.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.LogAdvancedData, CInt(value).ToString)
        End Set
    End Property

    Public Property Assistant() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.Assistant), Boolean)
            Catch e As Exception
                Return CType(cfgItem.Assistant.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.Assistant, CInt(value).ToString)
        End Set
    End Property

    Public Property Serialization() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.Serialization), Boolean)
            Catch e As Exception
                Return CType(cfgItem.Serialization.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            ' The setting is saved first, and the shared Serialization.IsSerializationEnabled flag
            ' is then set to match it, so serialization changes take effect without a reload.
            SaveIntoDataset(cfgItem.Serialization, CInt(value).ToString)
            Global.Telbebex.Common.Serialization.IsSerializationEnabled = value
        End Set
    End Property

    Public Property ShowStatusBar() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.ShowStatusBar), Boolean)
            Catch e As Exception
                Return CType(cfgItem.ShowStatusBar.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.ShowStatusBar, CInt(value).ToString)
        End Set
    End Property

    Public Property ShowToolbar() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.ShowToolbar), Boolean)
            Catch e As Exception
                Return CType(cfgItem.ShowToolbar.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.ShowToolbar, CInt(value).ToString)
        End Set
    End Property

    Public Property Wizard() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.Wizard), Boolean)
            Catch e As Exception
                Return CType(cfgItem.Wizard.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.Wizard, CInt(value).ToString)
        End Set
    End Property

    Public Property WarningSaveChages() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.WarningSaveChages), Boolean)
            Catch e As Exception
                Return CType(cfgItem.WarningSaveChages.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.WarningSaveChages, CInt(value).ToString)
        End Set
    End Property

    Public Property ColoredInvalidQtty() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.ColoredInvalidQtty), Boolean)
            Catch e As Exception
                Return CType(cfgItem.ColoredInvalidQtty.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.ColoredInvalidQtty, CInt(value).ToString)
        End Set
    End Property

    Public Property HideDeliveryPrices() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.HideDeliveryPrices), Boolean)
            Catch e As Exception
                Return CType(cfgItem.HideDeliveryPrices.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.HideDeliveryPrices, CInt(value).ToString)
        End Set
    End Property

    Public Property HideQuantityInGoods() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.HideQuantityInGoods), Boolean)
            Catch e As Exception
                Return CType(cfgItem.HideQuantityInGoods.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.HideQuantityInGoods, CInt(value).ToString)
        End Set
    End Property

    Public Property AllowSaleWithNoPrice() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.AllowSaleWithNoPrice), Boolean)
            Catch e As Exception
                Return CType(cfgItem.AllowSaleWithNoPrice.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.AllowSaleWithNoPrice, CInt(value).ToString)
        End Set
    End Property

    Public Property AllowChangeSalePrice() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.AllowChangeSalePrice), Boolean)
            Catch e As Exception
                Return CType(cfgItem.AllowChangeSalePrice.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.AllowChangeSalePrice, CInt(value).ToString)
        End Set
    End Property

    Public Property CodeSort() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.CodeSort), Boolean)
            Catch e As Exception
                Return CType(cfgItem.CodeSort.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.CodeSort, CInt(value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' Restriction, OperationType, PaymentMethod and RevisionPaymentType follow the same
    ''' byte-encoded enum pattern as PriceFormat. An unreadable stored value yields the compiled
    ''' default of the key.
    ''' </summary>
    Public Property Restriction() As TRestriction
        Get
            Try
                Return CType(GetFromDataset(cfgItem.Restriction), TRestriction)
            Catch e As Exception
                Return CType(cfgItem.Restriction.Default, TRestriction)
            End Try
        End Get
        Set(ByVal value As TRestriction)
            SaveIntoDataset(cfgItem.Restriction, CByte(value).ToString)
        End Set
    End Property

    Public Property OperationType() As TOperationType
        Get
            Try
                Return CType(GetFromDataset(cfgItem.OperationType), TOperationType)
            Catch e As Exception
                Return CType(cfgItem.OperationType.Default, TOperationType)
            End Try
        End Get
        Set(ByVal value As TOperationType)
            SaveIntoDataset(cfgItem.OperationType, CByte(value).ToString)
        End Set
    End Property

    Public Property PaymentMethod() As TPaymentMethod
        Get
            Try
                Return CType(GetFromDataset(cfgItem.PaymentMethod), TPaymentMethod)
            Catch e As Exception
                Return CType(cfgItem.PaymentMethod.Default, TPaymentMethod)
            End Try
        End Get
        Set(ByVal value As TPaymentMethod)
            SaveIntoDataset(cfgItem.PaymentMethod, CByte(value).ToString)
        End Set
    End Property

    Public Property RevisionPaymentType() As TRevisionPaymentType
        Get
            Try
                Return CType(GetFromDataset(cfgItem.RevisionPaymentType), TRevisionPaymentType)
            Catch e As Exception
                Return CType(cfgItem.RevisionPaymentType.Default, TRevisionPaymentType)
            End Try
        End Get
        Set(ByVal value As TRevisionPaymentType)
            SaveIntoDataset(cfgItem.RevisionPaymentType, CByte(value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' This boolean is saved as "-1" or "0" like the others in the dataset group, and an unreadable
    ''' or missing entry returns the compiled default of cfgItem.QuickInvoice.
    ''' </summary>
    Public Property QuickInvoice() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.QuickInvoice), Boolean)
            Catch e As Exception
                Return CType(cfgItem.QuickInvoice.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.QuickInvoice, CInt(value).ToString)
        End Set
    End Property

    ''' <summary>
    ''' This is the same dataset boolean pattern as QuickInvoice, keyed by cfgItem.TransferPriceOut.
    ''' </summary>
    Public Property TransferPriceOut() As Boolean
        Get
            Try
                Return CType(GetFromDataset(cfgItem.TransferPriceOut), Boolean)
            Catch e As Exception
                Return CType(cfgItem.TransferPriceOut.Default, Boolean)
            End Try
        End Get
        Set(ByVal value As Boolean)
            SaveIntoDataset(cfgItem.TransferPriceOut, CInt(value).ToString)
        End Set
    End Property

End Class
