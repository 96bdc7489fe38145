Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources

''' <summary>
''' What the settings dialog did when it closed: nothing, saved settings, or saved settings that
''' point the program at another database.
''' </summary>
Public Enum SaveDialogResult
    ''' <summary>
    ''' Cancelled is the only value the Apply handler upgrades, to Saved. Once DatabaseChanged is
    ''' set, a later Apply that changes no connection setting leaves it in place.
    ''' </summary>
    Cancelled
    Saved
    ''' <summary>
    ''' Set when SaveSettings reports changed connection fields, and always after btnNewBase_Click
    ''' creates a database.
    ''' </summary>
    DatabaseChanged
End Enum

''' <summary>
''' The settings shared by all users (the program-level ones, kept in App.config), as the dialog
''' edits them before they are saved.
''' </summary>
Public Structure TGlobalSettings
    ''' <summary>
    ''' ChangeDatabaseType casts the Database page's combo index straight to this type, so the
    ''' combo's item order must follow TDBAccessType.
    ''' </summary>
    Public DatabaseType As TDBAccessType
    Public DatabasePath As String
    Public ServerName As String
    Public ReplicationServerName As String
    Public DatabaseName As String
    Public UserName As String
    Public UserPassword As String
    Public SMTPServer As String
    Public EmailSetup As EmailSettings
    Public ScannerPort As String
    Public Skin As String
    Public Language As TLanguage
    Public Country As TCountry
    Public CheckForUpdates As Boolean
    Public AllowPMSsItemsSync As Boolean
End Structure

Partial Public Class SetupForm

#Region "Pages and users"

    ''' <summary>
    ''' One node for each settings page; the node's Tag is the page's group box.
    ''' </summary>
    Private Sub FillOptionsTreeView()
        ' The tree is rebuilt from scratch, so calling this again leaves no duplicate nodes.
        tvComponents.Nodes.Clear()
        ' The array order is the tree order. Every page is hidden here, and only AfterSelect shows
        ' one again.
        For Each page As MIGroupBox In New MIGroupBox() {gbKernelSettings, gbOperationSettings, gbVisualSettings, _
                                                         gbPrint, gbSpecialSettings, gbDatabase, gbOthers}
            page.Visible = False
            ' In restricted mode the Database page gets no node, so it stays hidden, because
            ' AfterSelect only touches pages reachable through a node.
            If m_restrictedMode AndAlso page Is gbDatabase Then Continue For
            tvComponents.Nodes.Add(New TreeNode(page.Text) With {.Tag = page})
        Next
    End Sub

    Private Sub tvComponents_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles tvComponents.AfterSelect
        For Each node As TreeNode In tvComponents.Nodes
            ' Shows the selected node's page and hides every other page that has a node. Each Tag
            ' must be a Control, as FillOptionsTreeView sets it.
            CType(node.Tag, Control).Visible = node Is e.Node
        Next
    End Sub

    ''' <summary>
    ''' The program's defaults (-2), the database's common settings (-1), then each user; in
    ''' restricted mode only the active user.
    ''' </summary>
    Private Sub FillUserItems()
        ' While FillingUsers is set, SelectedIndexChanged returns at once, so clearing and
        ' refilling the list never switches config.SelectedUserID.
        FillingUsers = True
        Dim items As New List(Of ListViewItem)
        If Not m_restrictedMode Then
            ' Tags -2 and -1 are passed to config.SelectedUserID exactly like real user ids. Image
            ' indexes 0, 1 and 2 pick the program, database and user icons.
            items.Add(New ListViewItem(Dictionary.GetResource("strProgramSettings"), 0) With {.Tag = -2})
            items.Add(New ListViewItem(Dictionary.GetResource("strDatabaseSettings"), 1) With {.Tag = -1})
        End If
        For Each row As DataRow In dsUsers.Tables("users").Rows
            ' In restricted mode a row is kept only when its ID equals config.ActiveUserID.
            If Not m_restrictedMode OrElse CInt(row("ID")) = config.ActiveUserID Then
                items.Add(New ListViewItem(CStr(row("Name")), 2) With {.Tag = CInt(row("ID"))})
            End If
        Next
        ' CreateContextMenu builds its clone targets from arrUserItems, so this method must run
        ' before it.
        arrUserItems = items.ToArray()
        lvUsersAndGroups.Items.Clear()
        lvUsersAndGroups.Items.AddRange(arrUserItems)
        FillingUsers = False
    End Sub

    Private Sub lvUsersAndGroups_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles lvUsersAndGroups.SelectedIndexChanged
        ' Clearing the selection also raises this event. With nothing selected, the current user
        ' and its loaded values are kept.
        If FillingUsers OrElse lvUsersAndGroups.SelectedItems.Count = 0 Then Exit Sub
        ' changingUser makes OnSettingsCombosChange ignore the control updates
        ' LoadUserConfigSettings makes, so showing a user's values does not write them back as
        ' edits.
        changingUser = True
        config.SelectedUserID = CInt(lvUsersAndGroups.SelectedItems(0).Tag)
        LoadUserConfigSettings()
        changingUser = False
    End Sub

    ''' <summary>
    ''' The list's menu: copy the selected user's settings to another user, or reset them.
    ''' </summary>
    Private Sub CreateContextMenu()
        cmClone.MenuItems.Clear()
        Dim cloneTo As New MenuItem(Dictionary.GetResource("strCloneSettingsTo"))
        For Each item As ListViewItem In arrUserItems
            ' Copied to a local on each pass, so each menu item's lambda captures its own target
            ' id.
            Dim destUserID As Integer = CInt(item.Tag)
            cloneTo.MenuItems.Add(item.Text, Sub()
                                                 If lvUsersAndGroups.SelectedItems.Count = 0 Then Exit Sub
                                                 ' The source is read from the selection when the
                                                 ' item is clicked, not when the menu was built.
                                                 ' Example: with user 5 selected, the
                                                 ' database-settings entry calls config.Clone(5, -1).
                                                 config.Clone(CInt(lvUsersAndGroups.SelectedItems(0).Tag), destUserID)
                                                 btnApplySelected.Enabled = True
                                             End Sub)
        Next
        cmClone.MenuItems.Add(cloneTo)
        cmClone.MenuItems.Add(Dictionary.GetResource("strSetDefaultSettings"), Sub()
                                                                                  If lvUsersAndGroups.SelectedItems.Count = 0 Then Exit Sub
                                                                                  ' Resets config.SelectedUserID rather than the
                                                                                  ' selected item's Tag. The selection check only
                                                                                  ' keeps the command from acting on an empty list.
                                                                                  config.SetDefault(config.SelectedUserID)
                                                                                  oldSelectedUser = 0
                                                                                  ' The reset values are reloaded under changingUser
                                                                                  ' so they do not count as edits, and Apply is
                                                                                  ' enabled explicitly below.
                                                                                  changingUser = True
                                                                                  LoadUserConfigSettings()
                                                                                  changingUser = False
                                                                                  btnApplySelected.Enabled = True
                                                                              End Sub)
    End Sub

#End Region

#Region "Additional columns"

    Private Sub CreateColumnsContextMenu()
        mnuColumns.Items.Clear()
        ' Each menu item's Tag holds one flag, and its text comes from the resource named "str"
        ' plus the flag's name, for example "strBarcode".
        For Each column As Configuration.TAdditionalColumns In New Configuration.TAdditionalColumns() { _
                Configuration.TAdditionalColumns.Code, Configuration.TAdditionalColumns.Barcode, _
                Configuration.TAdditionalColumns.Catalog, Configuration.TAdditionalColumns.Note}
            Dim item As New ToolStripMenuItem(Dictionary.GetResource("str" & column.ToString())) With {.Tag = column, .CheckOnClick = True}
            ' CheckOnClick flips Checked, and the resulting CheckedChanged rebuilds the whole mask
            ' in OnAdditionalColumnChecked.
            AddHandler item.CheckedChanged, AddressOf OnAdditionalColumnChecked
            mnuColumns.Items.Add(item)
        Next
        ' Sets the initial checks and button caption from the selected user's columns.
        UpdateAdditionalColumnsContextMenu()
    End Sub

    ''' <summary>
    ''' Checks the columns the selected user has and shows them on the button.
    ''' </summary>
    Private Sub UpdateAdditionalColumnsContextMenu()
        Dim columns As Configuration.TAdditionalColumns = config.AdditionalColumns
        Dim names As New List(Of String)
        ' Setting Checked raises CheckedChanged. Without this flag, each item would write a
        ' partial mask back to config and re-enter this method.
        isBtnAdditionalColumnsClicked = True
        For Each item As ToolStripMenuItem In mnuColumns.Items
            ' A bitwise test per item. Example: with columns = Code Or Note, the Code and Note
            ' items are checked and Barcode and Catalog are cleared.
            item.Checked = (columns And CType(item.Tag, Configuration.TAdditionalColumns)) <> 0
            If item.Checked Then names.Add(item.Text)
        Next
        isBtnAdditionalColumnsClicked = False
        ' With no column chosen the button shows disabledString. Otherwise it shows the checked
        ' items' texts joined by ", ".
        btnAdditionalColumns.Text = If(names.Count = 0, disabledString, String.Join(", ", names))
    End Sub

    Private Sub OnAdditionalColumnChecked(ByVal sender As Object, ByVal e As EventArgs)
        If isBtnAdditionalColumnsClicked Then Exit Sub
        ' Starts from None and ORs in each checked item's flag, so the stored mask always matches
        ' the menu as a whole.
        Dim columns As Configuration.TAdditionalColumns = Configuration.TAdditionalColumns.None
        For Each item As ToolStripMenuItem In mnuColumns.Items
            If item.Checked Then columns = columns Or CType(item.Tag, Configuration.TAdditionalColumns)
        Next
        config.AdditionalColumns = columns
        ' Refreshes the caption. The suppression flag keeps this from re-entering the handler.
        UpdateAdditionalColumnsContextMenu()
        btnApplySelected.Enabled = True
    End Sub

    Private Sub btnAdditionalColumns_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnAdditionalColumns.Click
        ' Opens the menu just below the button's bottom-left corner.
        mnuColumns.Show(btnAdditionalColumns, 0, btnAdditionalColumns.Height)
    End Sub

#End Region

#Region "Dependent settings"

    ''' <summary>
    ''' Lots are printed, and negative quantities or a complete stock-taking are possible, only as
    ''' the work method allows.
    ''' </summary>
    Private Sub ChangeLot()
        ' Compares the combo index with an enum value, so the combo order must follow TWorkMethod.
        ' Dividable_Lot and every method after it count as lot methods.
        Dim lot As Boolean = cbWorkMethod.SelectedIndex >= Configuration.TWorkMethod.Dividable_Lot
        chPrintLot.Enabled = lot
        ' Lot methods turn off the negative quantity and complete stock-taking choices.
        cbNegativeQtty.Enabled = Not lot
        cbCompleteRevision.Enabled = Not lot
    End Sub

    ''' <summary>
    ''' Invalid (negative) quantities are marked only where they can occur.
    ''' </summary>
    Private Sub ChangeNegativeQtty()
        ' Index 1 is the "yes" entry, since the change handler stores SelectedIndex * -1.
        cbColoredInvalidQtty.Enabled = cbNegativeQtty.SelectedIndex = 1
    End Sub

    ''' <summary>
    ''' A file database has a path; a server database has a server, a name and credentials.
    ''' </summary>
    Private Sub ChangeDatabaseType()
        ' SelectedIndex is -1 when nothing is chosen, and returning here avoids casting -1 to the
        ' enum.
        If cbDBType.SelectedIndex < 0 Then Exit Sub
        currentGlobalSettings.DatabaseType = CType(cbDBType.SelectedIndex, TDBAccessType)
        ' Only Access is a file database. Every other type enables the server, name and credential
        ' boxes instead.
        Dim isFile As Boolean = currentGlobalSettings.DatabaseType = TDBAccessType.Access
        tbDBPath.Enabled = isFile
        For Each ctrl As Control In New Control() {tbServerName, tbReplicationsServerName, tbDBName, tbUserName, tbPassword}
            ctrl.Enabled = Not isFile
        Next
        SetDefaultServerCredentials()
    End Sub

    ''' <summary>
    ''' An empty server or user name takes the database kind's default.
    ''' </summary>
    Private Sub SetDefaultServerCredentials()
        If currentGlobalSettings.DatabaseType = TDBAccessType.Access Then Exit Sub
        ' Only blank boxes are filled, so anything the user typed is kept.
        If tbServerName.Text.Trim() = String.Empty Then tbServerName.Text = config.ServerName
        If tbUserName.Text.Trim() = String.Empty Then tbUserName.Text = DefaultDBUserName
    End Sub

    ''' <summary>
    ''' True when the shared settings on screen differ from the saved ones.
    ''' </summary>
    Private Function GlobalSettingsChanged() As Boolean
        Dim saved As New TGlobalSettings
        ' Fills a fresh structure with the stored values on every call, so the comparison never
        ' uses a stale copy.
        GetGlobalSettings(saved)
        With currentGlobalSettings
            ' Any single differing field makes the result True. VB's string <> treats Nothing and
            ' "" as equal, so an unset field and an empty box do not count as a change.
            Return .DatabaseType <> saved.DatabaseType OrElse .DatabasePath <> saved.DatabasePath OrElse _
                   .ServerName <> saved.ServerName OrElse .ReplicationServerName <> saved.ReplicationServerName OrElse _
                   .DatabaseName <> saved.DatabaseName OrElse .UserName <> saved.UserName OrElse _
                   .UserPassword <> saved.UserPassword OrElse .SMTPServer <> saved.SMTPServer OrElse _
                   .EmailSetup <> config.EmailSetup OrElse .ScannerPort <> saved.ScannerPort OrElse .Skin <> saved.Skin OrElse _
                   .Language <> saved.Language OrElse .Country <> saved.Country OrElse _
                   .CheckForUpdates <> saved.CheckForUpdates OrElse .AllowPMSsItemsSync <> saved.AllowPMSsItemsSync
        End With
    End Function

    ''' <summary>
    ''' Writes the shared settings and the changed per-user ones. Returns whether the database
    ''' connection settings changed.
    ''' </summary>
    Private Function SaveSettings() As Boolean
        Dim databaseChanged As Boolean
        With currentGlobalSettings
            ' Worked out before anything is copied into config, because afterwards config would
            ' match and the change would be missed. Only the six connection fields count: changing
            ' only Skin saves but returns False.
            databaseChanged = .DatabaseType <> config.DatabaseType OrElse .DatabasePath <> config.DatabasePath OrElse _
                              .ServerName <> config.ServerName OrElse .DatabaseName <> config.DatabaseName OrElse _
                              .UserName <> config.UserName OrElse .UserPassword <> config.UserPassword
            ' Shared fields are copied only when at least one of them differs from the stored
            ' values.
            If GlobalSettingsChanged() Then
                config.DatabaseType = .DatabaseType
                config.DatabasePath = .DatabasePath
                config.ServerName = .ServerName
                config.ReplicationServerName = .ReplicationServerName
                config.DatabaseName = .DatabaseName
                config.UserName = .UserName
                config.UserPassword = .UserPassword
                config.SMTPServer = .SMTPServer
                config.EmailSetup = config.EmailSetup
                config.ScannerPort = .ScannerPort
                config.Skin = .Skin
                config.Language = .Language
                config.Country = .Country
                config.CheckForUpdates = .CheckForUpdates
                config.AllowPMSSItemsSynchronization = .AllowPMSsItemsSync
            End If
        End With
        ' Runs on every save, so per-user edits are written even when no shared setting changed.
        config.SaveChanges(dbApplication)
        ' Reloads the on-screen copy from the stored values, so GlobalSettingsChanged is False
        ' right after a save.
        GetGlobalSettings(currentGlobalSettings)
        Return databaseChanged
    End Function

#End Region

#Region "Form events"

    Private Sub SetupForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        ' Stays True while the dialog is open and is cleared in FormClosed, whichever button
        ' closed it.
        config.SetupMode = True
        For Each item As ListViewItem In lvUsersAndGroups.Items
            ' Selecting the current user's item raises SelectedIndexChanged, which loads that
            ' user's settings, since FillingUsers is not set here.
            item.Selected = CInt(item.Tag) = config.SelectedUserID
        Next
        tbEmail.Text = config.EmailSetup.Email
        tbEmailPassword.Text = config.EmailSetup.Password
        btnEmailTest.Enabled = config.EmailSetup.IsEmailValid
        pbAccept.Visible = False
        ' Selecting the first node shows its page through AfterSelect, because every page starts
        ' hidden.
        If tvComponents.Nodes.Count > 0 Then tvComponents.SelectedNode = tvComponents.Nodes(0)
        btnApplySelected.Enabled = False
        btnNewBase.Enabled = tbDBName.Text.Trim() <> String.Empty
        ' Set last: until then OnSettingsCombosChange ignores control events, so the values filled
        ' in during loading are not taken as edits.
        formLoaded = True
    End Sub

    Private Sub SetupForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Busy(False)
    End Sub

    Private Sub SetupForm_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        config.SetupMode = False
    End Sub

    Private Sub btnApplySelected_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnApplySelected.Click
        ' The single-line If splits in two. A connection change gives DatabaseChanged; otherwise
        ' only a Cancelled result becomes Saved, so an earlier DatabaseChanged survives.
        If SaveSettings() Then m_result = SaveDialogResult.DatabaseChanged Else If m_result = SaveDialogResult.Cancelled Then m_result = SaveDialogResult.Saved
        btnApplySelected.Enabled = False
    End Sub

    Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
        ' Runs the Apply logic even when the Apply button is disabled, and SaveSettings then
        ' writes the per-user settings again before the dialog closes.
        btnApplySelected_Click(sender, e)
        Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
        ' Drops pending per-user edits. Shared edits live only in currentGlobalSettings and are
        ' never copied into config on this path.
        config.DiscardChanges()
        Close()
    End Sub

    ''' <summary>
    ''' Opens the mail server settings and then checks the credentials against that server.
    ''' </summary>
    Private Sub btnEmailTest_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEmailTest.Click
        ' The mail dialog is closed and disposed before the credential check starts.
        Using frm As New EmailForm(config)
            frm.ShowDialog(Me)
        End Using
        Busy(True)
        config.EmailSetup.IsValidCredentials = Nothing
        ' The mark shows only when IsValidCredentials reads back True after being reset. Otherwise
        ' ErrorMessage is shown as a warning.
        pbAccept.Visible = config.EmailSetup.IsValidCredentials
        Busy(False)
        If Not pbAccept.Visible Then
            MIMessageBox.Show(config.EmailSetup.ErrorMessage, Dictionary.GetResource("strWarning"), _
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
        End If
        ' Apply is enabled again if either per-user or shared settings differ from their saved
        ' state.
        btnApplySelected.Enabled = config.HasChanges OrElse GlobalSettingsChanged()
    End Sub

    Private Sub btnTestConnection_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnTestConnection.Click
        Try
            Busy(True)
            ' Uses the on-screen connection settings rather than the saved ones, so a connection
            ' can be tried before Apply. The Using block closes the connection even when the query
            ' throws.
            Using db As Database = OpenDatabase(tbDBName.Text.Trim())
                db.ExecuteScalar("SELECT 1")
            End Using
            Busy(False)
            MIMessageBox.Show(Dictionary.GetResource("strConnectionSucceeded"), Text, _
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
        Catch ex As Exception
            Busy(False)
            MIMessageBox.Show(Dictionary.GetResource("strConnectionFailed") & vbNewLine & ex.Message, Text, _
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Makes a database of the name in the name box on the server of the Database page (or the
    ''' database file of the path box), with the country's VAT groups and currency, and points the
    ''' settings at it.
    ''' </summary>
    Private Sub btnNewBase_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewBase.Click
        ' Read once and used both for the server database and for the success message.
        Dim newName As String = tbDBName.Text.Trim()
        Try
            Busy(True)
            ' Written to config before the database is made, so the VAT groups and currency follow
            ' the country chosen on screen.
            config.Country = currentGlobalSettings.Country
            If currentGlobalSettings.DatabaseType = TDBAccessType.Access Then
                ' For Access the path box names the new file, and the name box only feeds the
                ' message.
                Dim db As Database = config.CreateNewDatabase(New DatabaseInfo With {.DatabaseType = Database.DatabaseTypes.Access, _
                                                                                     .DatabaseName = currentGlobalSettings.DatabasePath})
                If db Is Nothing Then Exit Sub
                config.SetVATGroupsByCountry_MSAccess(db)
            Else
                ' An empty database name connects to the server alone, because the new database
                ' does not exist yet.
                Using dbServer As Database = OpenDatabase(String.Empty)
                    config.CreateServerDatabase(dbServer, currentGlobalSettings.DatabaseType, newName, currentGlobalSettings.UserPassword)
                End Using
                ' The settings point at the new name only after creation has succeeded.
                currentGlobalSettings.DatabaseName = newName
            End If
            ' Saves at once, so the new connection is stored even without Apply, and the result is
            ' forced to DatabaseChanged.
            SaveSettings()
            m_result = SaveDialogResult.DatabaseChanged
            btnApplySelected.Enabled = False
            btnApplySelected.Enabled = False
            Busy(False)
            MIMessageBox.Show(String.Format(Dictionary.GetResource("strNewBaseCreated"), newName), Text, _
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Information)
        Catch ex As Exception
            Busy(False)
            SetMDIPercent(-1)
            ErrorReport.ShowError(ex, "SetupForm.btnNewBase_Click", Dictionary.GetResource("strNewBaseError"))
        End Try
    End Sub

    ''' <summary>
    ''' A connection with the Database page's settings, to the named database or to the server only.
    ''' </summary>
    Private Function OpenDatabase(ByVal databaseName As String) As Database
        ' Access opens by path alone. Every server type other than MySQL falls to the Case Else
        ' branch and connects as MSSQL.
        Select Case currentGlobalSettings.DatabaseType
            Case TDBAccessType.Access
                Return New Database(currentGlobalSettings.DatabasePath)
            Case TDBAccessType.MySQL
                Return New Database(currentGlobalSettings.ServerName, currentGlobalSettings.UserName, _
                                    currentGlobalSettings.UserPassword, databaseName, Database.DatabaseTypes.MySQL)
            Case Else
                Return New Database(currentGlobalSettings.ServerName, currentGlobalSettings.UserName, _
                                    currentGlobalSettings.UserPassword, databaseName, Database.DatabaseTypes.MSSQL)
        End Select
    End Function

    Private Sub tbDBName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbDBName.TextChanged
        ' A new database cannot be made without a name.
        btnNewBase.Enabled = tbDBName.Text.Trim() <> String.Empty
    End Sub

    Private Sub tbUserName_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbUserName.TextChanged
        ' A connection test needs a user name.
        btnTestConnection.Enabled = tbUserName.Text.Trim() <> String.Empty
    End Sub

    ''' <summary>
    ''' The discount takes digits and one decimal separator only.
    ''' </summary>
    Private Sub tbUserDiscountPercent_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles tbUserDiscountPercent.KeyPress
        ' Taken from the current culture, so it may be "." or ",".
        Dim separator As String = Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        ' Control keys such as Backspace, and every digit, always pass.
        If Char.IsControl(e.KeyChar) OrElse Char.IsDigit(e.KeyChar) Then Exit Sub
        ' Every other key is swallowed unless it is the separator and the text has none yet.
        ' Example: with the "," separator, "12" accepts "," but "12,5" rejects a second one.
        e.Handled = Not (e.KeyChar.ToString() = separator AndAlso Not tbUserDiscountPercent.Text.Contains(separator))
    End Sub

#End Region

End Class
