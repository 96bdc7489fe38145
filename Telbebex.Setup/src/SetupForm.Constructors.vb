' Builds the setup form in one of two ways: a bare constructor that only sets up the controls and
' the clone menu, and a full one that takes the configuration, two databases, a permission code
' and a user level. The full constructor maps the permission code to an access level and stacks
' the settings group boxes at one point. It then loads users from the replication database, fills
' the options tree, hooks change handlers, and fills the combos and user items in a fixed order.
' Disposal releases the user dataset along with the form's components.
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Telbebex.CommonControls
Imports Telbebex.Data
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Modules
Imports System.Data.OleDb
Imports Telbebex.Properties
Imports System.Net.Mail
Partial Public Class SetupForm
    Inherits MIForm
#Region "Desing Code"
#End Region

    Public Sub New()
        InitializeComponent()
        lvUsersAndGroups.ContextMenu = cmClone
    End Sub

    Public Sub New(ByRef currentConfig As Configuration, ByVal dbAppl As Database, ByVal dbRepl As Database, ByVal PermissionsString As String, ByVal UserLevel As Integer)
        InitializeComponent()
        CommonModule.SetMDIStatus.Invoke(Dictionary.GetResource("strLoadConfigurations"))
        config = currentConfig
        lvUsersAndGroups.ContextMenu = cmClone
        dbApplication = dbAppl
        dbReplication = dbRepl

        ' Each code from "0001" to "0005" picks one access level; any other string gives NoAccess.
        Select Case PermissionsString
            Case "0001"
                m_dbperm = TDBAccessType.ReadAccess
            Case "0002"
                m_dbperm = TDBAccessType.WriteAccess
            Case "0003"
                m_dbperm = TDBAccessType.ModifyAccess
            Case "0004"
                m_dbperm = TDBAccessType.DeleteAccess
            Case "0005"
                m_dbperm = TDBAccessType.FullAccess
            Case Else
                m_dbperm = TDBAccessType.NoAccess
        End Select

        ' A level of 0 or 1 turns on restricted mode; 2 and above leave it as it was.
        If UserLevel < 2 Then m_restrictedMode = True

        ' Every settings group box gets this same point, so they lie on top of one another.
        gbKernelSettings.Location = New Point(174, 17)
        gbOperationSettings.Location = gbKernelSettings.Location
        gbVisualSettings.Location = gbKernelSettings.Location
        gbPrint.Location = gbKernelSettings.Location
        gbSpecialSettings.Location = gbKernelSettings.Location
        gbDatabase.Location = gbKernelSettings.Location
        gbOthers.Location = gbKernelSettings.Location

        Try
            ' Only rows with Deleted=0 are read, sorted by IsVeryUsed descending and then by Name.
            dsUsers = dbReplication.ExecuteDataset("SELECT * FROM users WHERE Deleted=0 ORDER BY IsVeryUsed DESC, Name", "users")
        Catch ex As DatabaseConnectionException
            ' With no database yet, only the program's and the database's settings are listed, so
            ' that a database can be chosen or made.
            dsUsers = New DataSet()
            ' Adding the table keeps a "users" table present, just as after a successful query.
            dsUsers.Tables.Add("users")
        End Try
        FillOptionsTreeView()

        ' Only group boxes placed directly on the form, and their direct children, get the change
        ' handler; controls nested deeper are not hooked.
        For Each ctrl As Control In Me.Controls
            If TypeOf ctrl Is MIGroupBox Then
                For Each childCtrl As Control In ctrl.Controls
                    If TypeOf childCtrl Is MIComboBox Then AddHandler CType(childCtrl, MIComboBox).SelectedIndexChanged, AddressOf OnSettingsCombosChange
                    If TypeOf childCtrl Is MITextBox Then AddHandler CType(childCtrl, MITextBox).TextChanged, AddressOf OnSettingsCombosChange
                Next
            End If
        Next

        FillCombos()
        FillUserItems()
        LoadUserConfigSettings()
        CreateContextMenu()
        CreateColumnsContextMenu()
        ' Keeps the work method and VAT price as they stood when the form opened.
        oldWotkMethod = config.WorkMethod
        oldVatPriceValue = config.VATPrice
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If components IsNot Nothing Then
                components.Dispose()
                If dsUsers IsNot Nothing Then dsUsers.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
