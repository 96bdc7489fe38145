' Shows the users list as a grid bound to a DataView that the Users object in m_user supplies, and
' fills in the hooks that NomenclaturesForm calls for columns, searching, sorting, editing,
' deleting and group drag and drop. m_user is shared by almost every method: it holds the loaded
' rows, the sort column and the current user, and each method loads the row it needs into it
' before reading m_user.User. The sort radio buttons rewrite the DataView sort string and then
' move the currency manager back to the same user. Context menu actions are confirmed on the UI
' thread and then applied to each selected user on a background task. The window layout, sort
' string and filter options are saved to and restored from User.dat, and the layout is adjusted
' per interface language.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Setup
Imports Telbebex.Setup.Configuration
Imports Telbebex.Common.CommonModule
Imports System.Threading
Imports System.Threading.Tasks

Namespace Nomenclatures
''' <summary>
''' List form for users; it needs a Users instance from one of the first two constructors for nearly
''' every member to work.
''' </summary>
Public Class UsersForm : Inherits NomenclaturesForm
    ''' <summary>
    ''' Shared with the edit form and used as the cursor into the user rows, so its current User is
    ''' whatever the last LoadNomenclature or Find call left there.
    ''' </summary>
    Private m_user As Users

    ''' <summary>
    ''' Created by InitEditForm and handed to the base form through the EditForm property.
    ''' </summary>
    Private m_UsersEditForm As NomenclaturesEditForm

    ''' <summary>
    ''' True while Load restores chbShowAll, so chbShowAll_CheckedChanged does not reload the data
    ''' during that restore.
    ''' </summary>
    Dim showAllFlag As Boolean

    ''' <summary>
    ''' Never placed on the form; it only carries the DataView sort string through
    ''' Serialization.Save and Restore, which work on controls.
    ''' </summary>
    Dim tbSort As New TextBox

#Region "Constructor"
    ''' <summary>
    ''' Used when the list is opened for picking users: multiSelection switches grid row multiselect
    ''' and inOperation is kept for the base form.
    ''' </summary>
    Public Sub New(ByVal UserClass As Users, ByVal multiSelection As Boolean, ByVal inOperation As Boolean)

        ' The main call
        InitializeComponent()

        dgView.MultiSelect = multiSelection

        Me.InvokedFromOperation = inOperation

        Me.NomenclatureClass = UserClass
        m_user = UserClass

        MenuPermission = "mnuEditUsers"

    End Sub

    ''' <summary>
    ''' Same as the first constructor but leaves the grid's MultiSelect setting and
    ''' InvokedFromOperation as the designer set them.
    ''' </summary>
    Public Sub New(ByVal UserClass As Users)

        ' The main call
        InitializeComponent()

        Me.NomenclatureClass = UserClass
        m_user = UserClass

        MenuPermission = "mnuEditUsers"
    End Sub

    ''' <summary>
    ''' Sets no Users instance, so m_user stays Nothing and any member that reads it fails on this
    ''' path.
    ''' </summary>
    Public Sub New()

        ' The main call
        InitializeComponent()

    End Sub
#End Region

    ''' <summary>
    ''' Column order matters: SortByColumn maps indexes 0, 1 and 2 to these three columns, and the
    ''' fill weights 10, 40 and 20 split the spare width in those proportions.
    ''' </summary>
    Protected Overrides Sub CreateNomenclatureColumns()
        ' Add code column
        Dim ColumnCode As New MIDataGridViewTextBoxColumn
        With ColumnCode
            .HeaderText = Dictionary.GetResource("strCode")
            .DataPropertyName = "Code"
            .MinimumWidth = 50
            .FillWeight = 10
        End With
        dgView.Columns.Add(ColumnCode)

        ' Add name column
        Dim ColumnName As New MIDataGridViewTextBoxColumn
        With ColumnName
            .HeaderText = Dictionary.GetResource("strViewName")
            .DataPropertyName = "Name"
            .FillWeight = 40
        End With
        dgView.Columns.Add(ColumnName)

        ' Add user level column
        Dim ColumnUserLevel As New MIDataGridViewTextBoxColumn
        With ColumnUserLevel
            .HeaderText = Dictionary.GetResource("strUserLevel")
            ' The grid shows cUserLevel, while sorting works on the UserLevel column of the same
            ' view.
            .DataPropertyName = "cUserLevel"
            .MinimumWidth = 80
            .FillWeight = 20
        End With
        Me.dgView.Columns.Add(ColumnUserLevel)
    End Sub

    ''' <summary>
    ''' Greys out the text of rows marked Deleted, with a separate shade when the row is selected so
    ''' it stays visible against the selection colour; other rows keep the default style.
    ''' </summary>
    Protected Overrides Sub FormatCellValues(ByVal e As DataGridViewCellFormattingEventArgs)
        ' Reads the flag straight from the bound DataRowView, so the view must contain a Deleted
        ' column.
        If CBool(DirectCast(dgView.Rows(e.RowIndex).DataBoundItem, DataRowView)("Deleted")) Then
            If dgView.Rows(e.RowIndex).Selected Then
                e.CellStyle.ForeColor = Color.FromArgb(217, 218, 223) ' Selection color above forecolor
            Else
                e.CellStyle.ForeColor = Color.FromArgb(199, 196, 196) ' background color
            End If
        End If
    End Sub

#Region "Advanced search columns define"

    ''' <summary>
    ''' Builds the four columns offered by the advanced search, with Name matching DataPropertyName
    ''' so the search can refer to each column by its field name.
    ''' </summary>
    Protected Overrides Sub SetAdvancedSearchColumns()
        ' Code
        Dim advancedSearchColumns As ArrayList = New ArrayList()
        Dim ColumCode As New MIDataGridViewTextBoxColumn
        With ColumCode
            .Name = "Code"
            .DataPropertyName = "Code"
            .HeaderText = Dictionary.GetResource("strCode")
            .Width = 60
        End With
        advancedSearchColumns.Add(ColumCode)

        ' Name
        Dim ColumName As New MIDataGridViewTextBoxColumn
        With ColumName
            .Name = "Name"
            .DataPropertyName = "Name"
            .HeaderText = Dictionary.GetResource("strSortName")
            .Width = 200
        End With
        advancedSearchColumns.Add(ColumName)

        ' Short name
        Dim ColumShortName As New MIDataGridViewTextBoxColumn
        With ColumShortName
            .Name = "Name2"
            .DataPropertyName = "Name2"
            .HeaderText = Dictionary.GetResource("strColumnDisplayNameShort")
            .Width = 200
        End With
        advancedSearchColumns.Add(ColumShortName)

        ' add third id
        Dim ColumTrID As New MIDataGridViewTextBoxColumn
        With ColumTrID
            .Name = "CardNumber"
            .DataPropertyName = "CardNumber"
            .HeaderText = Dictionary.GetResource("lblCardNo.Text")
            .Width = 200
        End With
        advancedSearchColumns.Add(ColumTrID)
        ' Set the columns
        colsAdvancedSearch = DirectCast(advancedSearchColumns.ToArray(GetType(DataGridViewColumn)), DataGridViewColumn())
    End Sub
#End Region

#Region "Form public, protected and private methods"

    ''' <summary>
    ''' edit is passed through to UsersEditForm to choose between editing the loaded user and
    ''' creating a new one; the groups come from the base form's GroupsClass.
    ''' </summary>
    Protected Overrides Sub InitEditForm(ByVal edit As Boolean)
        m_UsersEditForm = New Telbebex.Nomenclatures.UsersEditForm(m_user, GroupsClass, edit)
    End Sub
    ''' <summary>
    ''' Walks the selected rows from last to first, loads each one into m_user by its row index and
    ''' adds the resulting User, so the list comes out in reverse SelectedRows order.
    ''' </summary>
    Protected Overrides Sub GetSelectedNomenclatures()
        ' Clear the selected nomenclatures list
        SelectedNomenclatures.Clear()

        ' Cycle through the selected nomenclatures
        For i As Integer = dgView.SelectedRows.Count - 1 To 0 Step -1
            'Load user
            m_user.LoadNomenclature(dgView.SelectedRows.Item(i).Cells(0).RowIndex)

            ' Add user to the selected nomenclatures list
            SelectedNomenclatures.Add(m_user.User)
        Next
    End Sub
    ''' <summary>
    ''' The user with ID 1 is treated as the service user; the result is True as soon as any
    ''' selected row has that ID and False for an empty selection.
    ''' </summary>
    Protected Overrides Function CheckForServiceNomenclature() As Boolean
        For Each Row As DataGridViewRow In dgView.SelectedRows
            If CInt(DirectCast(Row.DataBoundItem, System.Data.DataRowView)("ID")) = 1 Then
                Return True
            End If
        Next
        Return False
    End Function
    Protected Overrides Function DeleteQuestion() As String
        Return Dictionary.GetResource("strDeleteUserQuestion")
    End Function
    Protected Overrides Function HelpKeyword() As String
        Return Dictionary.GetResource("strUsersToolbar")
    End Function
    Protected Overrides Function DeleteServiceAllert() As String
        Return Dictionary.GetResource("strServiceErrorUser")
    End Function
    Protected Overrides Function IsUsedAllert() As String
        Return Dictionary.GetResource("strUserIsUsed")
    End Function
    Protected Overrides Function DropConfirmationQuestion() As String
        Return Dictionary.GetResource("strDropConfirmationUser")
    End Function
    Protected Overrides Sub InitHelp()
        SetHelpKeyword(Me, Dictionary.GetResource("strUsersToolbar"))
    End Sub
    ''' <summary>
    ''' The control list and its order must match SerializationSave, since both read and write the
    ''' same file, User.dat.
    ''' </summary>
    Protected Overrides Sub SerializationRestore()
        Telbebex.Common.Serialization.Restore("User.dat", _
                                   Me, tbSort, chbFilter, rdbByName, rdbByCode, rdbByUserLevel, _
                                   chbGroups, chbShowAll, trvGroups, spGroups)
    End Sub

    Protected Overrides Sub SerializationSave()
        ' Stores the current sort string in the hidden tbSort so it is saved with the controls and
        ' reapplied on Load.
        tbSort.Text = CType(dgView.DataSource, DataView).Sort

        'корекция при по-малък размер от определения

        Dim language As TLanguage = m_user.Config.Language
        ' Takes back the 10 pixels that LocalizeControlsByLanguage adds for these two languages,
        ' so the stored width is the unwidened one and does not grow on each open and close.
        If language = TLanguage.Bulgarian OrElse language = TLanguage.Macedonian Then
            Me.Width = Me.Width - 10
        End If


        Telbebex.Common.Serialization.Save("User.dat", _
                               Me, tbSort, chbFilter, rdbByName, rdbByCode, rdbByUserLevel, _
                               chbGroups, chbShowAll, trvGroups, spGroups)
    End Sub
    ''' <summary>
    ''' The drag data is an Integer array of user IDs; each one is moved to the group whose name is
    ''' in the target node's Tag.
    ''' </summary>
    Protected Overrides Sub ChangeGroupOnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs, ByVal targetNode As System.Windows.Forms.TreeNode)
        Dim draggedNodes() As Integer = DirectCast(e.Data.GetData(GetType(Integer())), Integer())

        For Each i As Integer In draggedNodes
            m_user.ChangeGroup(i, Me.GroupsClass.GetGroupID(targetNode.Tag.ToString))
        Next
    End Sub
    ''' <summary>
    ''' Indexes follow CreateNomenclatureColumns; any other index leaves the sort unchanged, and
    ''' SetSorting then fires the matching radio button handler that applies the sort.
    ''' </summary>
    Protected Overrides Sub SortByColumn(ByVal ColumnIndex As Integer, Optional ByVal columnNmae As String = "")
        Select Case ColumnIndex
            Case 0 ' code
                m_user.SortColumn = "Code"
                SetSorting()
            Case 1 ' name
                m_user.SortColumn = "Name"
                SetSorting()
            Case 2 ' user level'
                m_user.SortColumn = "UserLevel"
                SetSorting()
        End Select
    End Sub


    ''' <summary>
    ''' Extends the base menu with three submenus; each ComboItem carries the menu enum name as its
    ''' Type, which ContextMenu_Click parses back to choose the action.
    ''' </summary>
    Protected Overrides Function GetContextMenu() As System.Collections.Generic.Dictionary(Of TNomenclatureContextMenu, System.Collections.Generic.List(Of Telbebex.Common.ComboItem))
        Dim menu As Dictionary(Of TNomenclatureContextMenu, List(Of ComboItem)) = MyBase.GetContextMenu()
        ' Object IDs come first, led by a localized item with value 0; the registration submenu is
        ' built the same way with a default item.
        menu.Add(TNomenclatureContextMenu.BindUserToObjects, GetMenuItems("SELECT ID, Name FROM objects ORDER BY IsVeryUsed, Name", "strAll", TNomenclatureContextMenu.BindUserToObjects))
        menu.Add(TNomenclatureContextMenu.BindUserToRegistationObject, GetMenuItems("SELECT ID, Company FROM registration ORDER BY IsDefault, Company", "strDefault", TNomenclatureContextMenu.BindUserToRegistationObject))
        Dim states As New List(Of ComboItem)
        ' Values 0 and 1 become False and True when ContextMenu_Click converts them with CBool for
        ' IsVeryUsed.
        states.Add(New ComboItem(0, Dictionary.GetResource("strStateEnabledUser"), TNomenclatureContextMenu.ChangeUserStatus.ToString()))
        states.Add(New ComboItem(1, Dictionary.GetResource("strStateFrequentlyUsedUser"), TNomenclatureContextMenu.ChangeUserStatus.ToString()))
        menu.Add(TNomenclatureContextMenu.ChangeUserStatus, states)
        Return menu
    End Function

    ''' <summary>
    ''' The rows of the query (ID, name) after a first item of ID 0, as the edit form's combos list
    ''' them.
    ''' </summary>
    Private Function GetMenuItems(ByVal sql As String, ByVal firstKey As String, ByVal action As TNomenclatureContextMenu) As List(Of ComboItem)
        Dim items As New List(Of ComboItem)
        ' The leading item has value 0, so choosing it passes 0 to the binding call.
        items.Add(New ComboItem(0, Dictionary.GetResource(firstKey), action.ToString()))
        ' The Using block closes the reader even if a row fails to convert.
        Using reader As IDataReader = m_user.DatabaseReplication.ExecuteReader(sql)
            While reader.Read()
                ' Column 0 must convert to Integer and column 1 gives the display text, so each
                ' query must select ID first and name second.
                items.Add(New ComboItem(CInt(reader(0)), reader(1).ToString(), action.ToString()))
            End While
        End Using
        Return items
    End Function

#End Region

#Region "Sort by radio buttons events"

    ''' <summary>
    ''' Setting Checked to False and then True forces a CheckedChanged event even when the button
    ''' was already checked, so the sort is always reapplied.
    ''' </summary>
    Protected Overrides Sub SetSorting()

        Select Case m_user.SortColumn.ToLowerInvariant
            Case "code"
                rdbByCode.Checked = False
                rdbByCode.Checked = True
            Case "name"
                rdbByName.Checked = False
                rdbByName.Checked = True
            Case "userlevel"
                rdbByUserLevel.Checked = False
                rdbByUserLevel.Checked = True
        End Select


    End Sub

    ''' <summary>
    ''' Runs only for user clicks with a current row and a checked button; AvoidSort is set while
    ''' the base form loads the data.
    ''' </summary>
    Private Sub rdbByName_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbByName.CheckedChanged
        ' Check if the sort is requested not from LoadNomenclatures(), because at the end there is need to be CM changed
        If Not AvoidSort AndAlso Not dgView.CurrentRow Is Nothing AndAlso rdbByName.Checked Then
            CommonModule.Busy(True)
            ' The ID is captured before the sort changes, because the row index of the same user
            ' changes with the new order.
            Dim currentID As Integer = m_user.GetID(dgView.CurrentRow.Index)

            ' name sort
            m_user.SortColumn = "Name"
            ' A second click on the same button flips the direction: if the view is already sorted
            ' "IsVeryUsed, Name, ..." it becomes "IsVeryUsed, Name DESC, ..."; any other sort
            ' becomes ascending by name. IsVeryUsed stays the first key either way.
            If CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, Name, CodeSort, Code, UserLevel, ID" Then
                CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, Name DESC, CodeSort, Code, UserLevel, ID"
            Else
                CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, Name, CodeSort, Code, UserLevel, ID"
            End If
            ' Finds the remembered user in the new order and moves the currency manager to that
            ' position so the selection follows the user.
            m_user.Find(currentID)
            CM.Position = m_user.CMPosition

            CommonModule.Busy(False)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the name sort: ascending by CodeSort unless the view already has exactly
    ''' this ascending string.
    ''' </summary>
    Private Sub rdbByCode_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbByCode.CheckedChanged
        ' Check if the sort is requested not from LoadNomenclatures(), because at the end there is need to be CM changed
        If Not AvoidSort AndAlso Not dgView.CurrentRow Is Nothing AndAlso rdbByCode.Checked Then
            CommonModule.Busy(True)
            Dim currentID As Integer = m_user.GetID(dgView.CurrentRow.Index)

            'Set sort
            m_user.SortColumn = "Code"

            'Create sort string
            If CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, CodeSort, Code, Name, UserLevel, ID" Then
                ' Only the CodeSort key is reversed; Code and the remaining keys keep ascending
                ' order as tie breakers.
                CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, CodeSort DESC, Code, Name, UserLevel, ID"
            Else
                CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, CodeSort, Code, Name, UserLevel, ID"
            End If
            m_user.Find(currentID)
            CM.Position = m_user.CMPosition

            CommonModule.Busy(False)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the other two sorts, keyed on UserLevel with code and name as tie breakers.
    ''' </summary>
    Private Sub rdbByUserLevel_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rdbByUserLevel.CheckedChanged
        ' Check if the sort is requested not from LoadNomenclatures(), because at the end there is need to be CM changed
        If Not AvoidSort AndAlso Not dgView.CurrentRow Is Nothing AndAlso rdbByUserLevel.Checked Then
            CommonModule.Busy(True)
            Dim currentID As Integer = m_user.GetID(dgView.CurrentRow.Index)

            'Set sort
            m_user.SortColumn = "UserLevel"

            'Create sort string
            If CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, UserLevel, CodeSort, Code, Name, ID" Then
                ' Only the UserLevel key is reversed, so users at one level keep their ascending
                ' code order.
                CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, UserLevel DESC, CodeSort, Code, Name, ID"
            Else
                CType(dgView.DataSource, DataView).Sort = "IsVeryUsed, UserLevel, CodeSort, Code, Name, ID"
            End If
            m_user.Find(currentID)
            CM.Position = m_user.CMPosition

            CommonModule.Busy(False)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Adjusts the layout for the language, then restores the show-all state and the saved sort
    ''' without reloading the data.
    ''' </summary>
    Private Sub GoodsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LocalizeControlsByLanguage()
        ' Blocks chbShowAll_CheckedChanged while the checkbox is set from m_user.ShowAllItems.
        showAllFlag = True
        chbShowAll.Checked = m_user.ShowAllItems
        ' tbSort holds the sort string restored from User.dat; if that string is empty, the view's
        ' sort is cleared.
        CType(dgView.DataSource, DataView).Sort = tbSort.Text
        showAllFlag = False
    End Sub

    ''' <summary>
    ''' Reloads the users with or without the hidden ones and rebinds the grid; the busy cursor is
    ''' shown even when the reload is skipped.
    ''' </summary>
    Private Sub chbShowAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbShowAll.CheckedChanged
        'Set busy cursor
        CommonModule.Busy(True)

        If Not showAllFlag Then
            If chbShowAll.Checked Then
                m_user.Load(True)

            Else
                m_user.Load(False)
            End If
            dgView.DataSource = m_user.GetDataSource ' Load the users datasource to the datagrid
            ' The data source is a new object after the reload, so the currency manager is taken
            ' again from the BindingContext; the old one would still point at the previous list.
            Me.m_CM = DirectCast(Me.dgView.BindingContext(Me.dgView.DataSource), CurrencyManager) ' new currency manager


        End If

        'Hide busy cursor
        CommonModule.Busy(False)

    End Sub

    ''' <summary>
    ''' Only menu items whose Tag is a ComboItem are handled here; other items do nothing in this
    ''' override.
    ''' </summary>
    Protected Overrides Sub ContextMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Cast the sender to the appropriate toolbar menu item
        Dim itemContextMenu As MIToolStripMenuItem = CType(sender, MIToolStripMenuItem)

        If Not itemContextMenu.Tag Is Nothing AndAlso TypeOf itemContextMenu.Tag Is ComboItem Then

            Dim contextMenuType As TNomenclatureContextMenu

            ' If the Type text does not parse, contextMenuType keeps its default value and the
            ' Select Case picks whatever member that value matches.
            [Enum].TryParse(DirectCast(itemContextMenu.Tag, ComboItem).Type, contextMenuType)

            Select Case contextMenuType
                Case TNomenclatureContextMenu.BindUserToObjects
                    ContextMenuActionAsync(Function(user)
                                               ' These bindings are written through Config, and the
                                               ' user is returned unchanged; no Edit action is
                                               ' passed, so the user record itself is not saved.
                                               m_user.Config.SetObjectID(user.ID, CType(itemContextMenu.Tag, ComboItem).Value)
                                               Return user
                                           End Function, Nothing, Dictionary.GetResource("strChangeUserBindToObjectsOfMultipleRows"))
                Case TNomenclatureContextMenu.BindUserToRegistationObject
                    ContextMenuActionAsync(Function(user)
                                               m_user.Config.SetObjectregID(user.ID, CType(itemContextMenu.Tag, ComboItem).Value)
                                               Return user
                                           End Function, Nothing, Dictionary.GetResource("strChangeUserRegistrationObjectOfMultipleRows"))
                Case TNomenclatureContextMenu.ChangeUserStatus
                    ContextMenuActionAsync(Function(user)
                                               ' The chosen value, 0 or 1, becomes the IsVeryUsed
                                               ' flag; m_user.Edit then stores the changed user.
                                               user.IsVeryUsed = CBool(CType(itemContextMenu.Tag, ComboItem).Value)
                                               ' The password is passed through Users.EncryptText
                                               ' before Edit stores the user.
                                               user.Password = Users.EncryptText(user.Password)
                                               Return user
                                           End Function, AddressOf m_user.Edit, Dictionary.GetResource("strChangeUserStatuslOfMultipleRows"))
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Asks once for confirmation, then calls parameterFunc on each selected user the active user
    ''' may change, followed by nomenclatureAction when one is given.
    ''' </summary>
    Private Sub ContextMenuActionAsync(ByVal parameterFunc As Func(Of CommonModule.TUser, CommonModule.TUser), ByVal nomenclatureAction As Action, ByVal message As String)
        If MIMessageBox.Show(message, Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning) = MIMessageBox.DialogResult.Yes Then

            ' The confirmation is asked on the calling thread, and only a Yes answer starts the
            ' task that applies the change.
            'load selected rows into list
            Dim selectedRowList As New List(Of Integer)
            ' The IDs are read on the UI thread before the task starts, because the grid must not
            ' be read from the worker thread.
            For Each Row As DataGridViewRow In dgView.SelectedRows
                selectedRowList.Add(CInt(DirectCast(Row.DataBoundItem, DataRowView)("ID")))
            Next

            ' The task changes m_user's NomenclatureID and User for each row, so afterwards m_user
            ' holds the last user processed.
            Task.Factory.StartNew(
            Sub()


                ' The active user's level is read once for the whole loop.
                Dim currentuserlevel As CommonModule.UserLevel = m_user.GetUserLevel(m_user.Config.ActiveUserID)
                For position = 0 To selectedRowList.Count - 1
                    m_user.NomenclatureID = selectedRowList.Item(position)
                    m_user.Find(m_user.NomenclatureID)

                    ' An administrator may change anyone; others only users with a strictly lower
                    ' level, so a user at the same level as the active user is skipped without a
                    ' message.
                    If currentuserlevel = UserLevel.Administrator OrElse (currentuserlevel > m_user.User.UserLevel) Then

                        ' The function's result replaces the current user, so changes it makes on
                        ' the passed user are kept for nomenclatureAction.
                        m_user.User = parameterFunc(m_user.User)

                        If nomenclatureAction IsNot Nothing Then
                            nomenclatureAction()
                        End If

                    End If
                Next

                'Clear selection in order to avoid next multiple change
                Me.BeginInvoke(New MethodInvoker(AddressOf dgView.ClearSelection))
            End Sub).ContinueWith(Sub(t As Task) MIMessageBox.Show(t.Exception.GetBaseException().Message, Dictionary.GetResource("strErrorCaption"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation),
                                  CancellationToken.None, TaskContinuationOptions.OnlyOnFaulted, TaskScheduler.FromCurrentSynchronizationContext())
        End If
    End Sub

    ''' <summary>
    ''' The base form reads and replaces the edit form through this property; it is backed by
    ''' m_UsersEditForm.
    ''' </summary>
    Protected Overrides Property EditForm() As NomenclaturesEditForm
        Get
            Return m_UsersEditForm
        End Get
        Set(ByVal value As NomenclaturesEditForm)
            m_UsersEditForm = value
        End Set
    End Property

#Region "Other"

    ''' <summary>
    ''' Moves and resizes controls for languages whose texts need different room; Ceskyanglicky and
    ''' Slovak, and any language not listed, keep the designer layout.
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()
        Dim language As Common.TLanguage = m_user.Config.Language
        Select Case language
            Case TLanguage.Bulgarian, TLanguage.Macedonian

                ' Both offsets are taken from the width before it grows by 10: a 600 pixel form
                ' gives buttons at x 501 and the other controls at x 494, and the form becomes 610
                ' wide.
                Dim ButtonRight As Integer = Me.Width - 99
                Dim ControlRight As Integer = Me.Width - 106
                Me.Width += 10
                With pnlContainer
                    .Width -= 10
                End With

                Me.btnOK.Width = 83

                Me.btnCancel.Width = 83
                Me.btnLocator.Width = 83
                Me.btnNew.Width = 83
                Me.btnEdit.Width = 83
                Me.btnDelete.Width = 83
                Me.btnPrint.Width = 83

                Me.grpSortOrder.Width = 98
                Me.rdbByName.Width = 90
                Me.rdbByCode.Width = 90
                Me.rdbByUserLevel.Width = 90

                Me.lbSearch.Width = 98
                Me.chbFilter.Width = 98
                Me.chbGroups.Width = 98
                Me.chbShowAll.Width = 98

                Me.lbShortcuts.Width = Me.pnlContainer.Width

                ' The seven buttons are stacked 28 pixels apart from y 6 down to y 174.
                Me.btnOK.Location = New Point(ButtonRight, 6)
                Me.btnCancel.Location = New Point(ButtonRight, 34)
                Me.btnLocator.Location = New Point(ButtonRight, 62)
                Me.btnNew.Location = New Point(ButtonRight, 90)
                Me.btnEdit.Location = New Point(ButtonRight, 118)
                Me.btnDelete.Location = New Point(ButtonRight, 146)
                Me.btnPrint.Location = New Point(ButtonRight, 174)
                ' The sort group is placed 71 pixels above the search label, using the label's y
                ' before the label is moved along x.
                Me.grpSortOrder.Location = New Point(ControlRight, Me.lbSearchText.Location.Y - 71)
                Me.lbSearchText.Location = New Point(ControlRight, Me.lbSearchText.Location.Y)
                Me.lbSearch.Location = New Point(ControlRight, Me.lbSearch.Location.Y)
                Me.chbFilter.Location = New Point(ControlRight, Me.chbFilter.Location.Y)
                Me.chbGroups.Location = New Point(ControlRight, Me.chbGroups.Location.Y)
                Me.chbShowAll.Location = New Point(ControlRight, Me.chbShowAll.Location.Y)
            Case TLanguage.Croatia
                ' Only the buttons change here: they become 83 wide in one column 104 pixels from
                ' the right edge.
                Dim ButtonRight As Integer = Me.Width - 104
                Me.btnOK.Width = 83
                Me.btnCancel.Width = 83
                Me.btnLocator.Width = 83
                Me.btnNew.Width = 83
                Me.btnEdit.Width = 83
                Me.btnDelete.Width = 83
                Me.btnPrint.Width = 83
                Me.btnOK.Location = New Point(ButtonRight, 6)
                Me.btnCancel.Location = New Point(ButtonRight, 34)
                Me.btnLocator.Location = New Point(ButtonRight, 62)
                Me.btnNew.Location = New Point(ButtonRight, 90)
                Me.btnEdit.Location = New Point(ButtonRight, 118)
                Me.btnDelete.Location = New Point(ButtonRight, 146)
                Me.btnPrint.Location = New Point(ButtonRight, 174)
            Case TLanguage.Russia
                ' The search label is made 26 pixels high and placed right above the search box,
                ' with the sort group 98 pixels above that box; the minimum size keeps these
                ' controls from overlapping.
                Me.lbSearchText.Height = 26
                Me.grpSortOrder.Location = New Point(Me.grpSortOrder.Location.X, Me.lbSearch.Location.Y - 98)
                Me.lbSearchText.Location = New Point(Me.lbSearchText.Location.X, Me.lbSearch.Location.Y - 26)
                Me.MinimumSize = New Drawing.Size(584, 410)
            Case TLanguage.Checz  ' бизнес
                Me.chbGroups.Width = 90
            Case TLanguage.Ceskyanglicky, TLanguage.Slovak
        End Select
    End Sub

#End Region

    ''' <summary>
    ''' Loads the current row into m_user and refuses, with a message, when the target's level is
    ''' above the active user's or the target is the service user; an equal level is allowed.
    ''' </summary>
    Private Function CanEditUser() As Boolean
        'Load the user by id
        m_user.LoadNomenclature(dgView.CurrentRow.Index)
        ' Levels are compared as integers, so a higher number means a higher level in this check.
        If CInt(m_user.User.UserLevel) > CInt(m_user.GetUserLevel(m_user.Config.ActiveUserID)) Then
            MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strUserLevelError"), m_user.User.Name), _
                                                     Dictionary.GetResource("strWarning"), _
                                                     MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return False
        End If
        'Check for service nomenclatures
        If m_user.NomenclatureID = 1 Then
            ' This branch covers the service user, whose NomenclatureID is 1.
            MIMessageBox.Show(Dictionary.GetResource("strServiceErrorUser"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' Same checks as CanEditUser in the other order: the service user with ID 1 first, then a
    ''' level above the active user's.
    ''' </summary>
    Private Function CanDeleteUser() As Boolean
        ' Load the current user
        m_user.LoadNomenclature(Me.dgView.CurrentRow.Index)

        'Chech for Service user with ID = 1
        If m_user.User.ID = 1 Then
            MIMessageBox.Show(Dictionary.GetResource("strServiceErrorUser"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return False
        End If

        ' Uses the same integer comparison as CanEditUser, so deleting a user at the same level is
        ' allowed.
        If CInt(m_user.User.UserLevel) > CInt(m_user.GetUserLevel(m_user.Config.ActiveUserID)) Then

            MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strUserLevelError"), m_user.User.Name), _
                                                     Dictionary.GetResource("strWarning"), _
                                                     MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Each check shows its own message and stops; they rely on CanDeleteUser having loaded the
    ''' current row into m_user.User, and only after all of them pass and the user answers Yes does
    ''' the base form do the delete.
    ''' </summary>
    Protected Overrides Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' check if the deleted user is admin
        If Not CanDeleteUser() Then Exit Sub
        'check if the active user id used for editng
        If m_user.User.ID = m_user.Config.ActiveUserID Then
            ' The user logged in now cannot delete their own account.
            MIMessageBox.Show(Dictionary.GetResource("strDelActiveUser"), Dictionary.GetResource("strErrorCaption"), _
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' check if you try to delete the onwer account
        If m_user.CheckforOwnerAccount(m_user.User.ID) = False Then
            ' A False result from CheckforOwnerAccount blocks the delete.
            MIMessageBox.Show(Dictionary.GetResource("strDelOwner"), Dictionary.GetResource("strErrorCaption"), _
                              MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' A user still referenced elsewhere is not deleted.
        If m_user.IsUsed() Then

            MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strUserIsUsed"), m_user.User.Name), _
                              Dictionary.GetResource("strErrorCaption"), _
                              MIMessageBox.MIMessageBoxButtons.OK, _
                              MIMessageBox.MIMessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If m_user.IsUsed Then
            'Inform user and exit
            MIMessageBox.Show(GetResStringWithParams(IsUsedAllert, dgView.CurrentRow.Cells(m_user.NameIndex).Value.ToString), _
                              Dictionary.GetResource("strWarning"), _
                              MIMessageBox.MIMessageBoxButtons.OK, _
                              MIMessageBox.MIMessageBoxIcon.Exclamation)
            Exit Sub
        End If
        ' If not ask confirmation to delete
        If MIMessageBox.Show(GetResStringWithParams(DeleteQuestion(), dgView.CurrentRow.Cells(m_user.NameIndex).Value.ToString), _
                          Dictionary.GetResource("strWarning"), _
                          MIMessageBox.MIMessageBoxButtons.YesNo, _
                          MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.No Then
            ' On No the focus goes back to the grid and nothing is deleted.
            dgView.Focus()
            Exit Sub
        End If
        ' The base handler performs the delete itself.
        MyBase.btnDelete_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Editing is only passed on to the base handler when CanEditUser allows it for the current
    ''' row.
    ''' </summary>
    Protected Overrides Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' check if the current editable user is admin and some other users
        ' try to edit current
        If Not CanEditUser() Then Exit Sub
        MyBase.btnEdit_Click(sender, e)
    End Sub
End Class
End Namespace
