' Shows nomenclature records in a data grid, with an optional group tree that filters it and
' buttons whose visibility follows per-user permissions keyed by MenuPermission plus the button
' name. Load binds the grid to the Nomenclature object's data source, lets descendants add columns
' and restore settings, rebuilds the tree from the state Closing leaves in trvGroups.Tag, and
' restores the grid position and scroll. Record-specific work such as columns, sorting, the edit
' form and context-menu actions goes through overridable members that are empty here. Characters
' captured in ProcessKeyPreview drive incremental search in KeyPress, and dragging selected row
' IDs onto a tree node hands them to ChangeGroupOnDragDrop.
Imports Telbebex.Common
Imports Telbebex.Common.Sales
Imports Telbebex.Controls
Imports Telbebex.Setup
Imports Telbebex.Security
Imports Telbebex.Security.UserSecurity
Imports Telbebex.Resources
Imports System.Drawing.Drawing2D
Imports System.Resources
Imports Telbebex.Setup.Configuration

Namespace Nomenclatures
''' <summary>
''' Base form for concrete nomenclature lists. The constructor is protected, so only a descendant
''' can create one, and the descendant must set NomenclatureClass before Load runs, because Load
''' does nothing at all when it is Nothing.
''' </summary>
Public Class NomenclaturesForm


#Region "Declarations"

    'IIncrementing or decrementing this value you change the number of fixed buttons 

    ' he following items show that every changes in these enumeration values affect directly on "internal methods". 

    Protected Enum Button
        ''' <summary>
        ''' Each member's value is used as an index into ButtonPermission, whose upper bound of 4
        ''' gives exactly one slot for each of these five members.
        ''' </summary>
        btnNew
        btnEdit
        btnDelete
        btnPrint
        btnLocator
    End Enum

   ''' <summary>
   ''' When True, double-clicking a data row acts like OK and closes the form with the selection.
   ''' When False, it opens the record for editing, but only if the Edit button is both enabled and
   ''' visible.
   ''' </summary>
   Protected InvokedFromOperation As Boolean = True
   ''' <summary>
   ''' Assigned in Load from the grid's BindingContext for the same DataSource object, so setting
   ''' Position here moves the grid's current row. Handlers copy m_Nomenclature.CMPosition into it
   ''' after each find to keep the two in step.
   ''' </summary>
   Protected m_CM As CurrencyManager
   Private m_Nomenclature As Nomenclature
   ''' <summary>
   ''' The same list instance is returned on every read. This class never adds to it;
   ''' GetSelectedNomenclatures, called from OK, is the hook where a descendant is expected to fill
   ''' it.
   ''' </summary>
   Private m_SelectedNomenclatures As New ArrayList
   ''' <summary>
   ''' Set True only at the end of a successful Load. Until then KeyDown ignores every key, and
   ''' dgView_RefreshGrid does nothing unless it is called with skipFlags.
   ''' </summary>
   Private m_FirstTime As Boolean
   ''' <summary>
   ''' Second gate for dgView_RefreshGrid. chbGroups_CheckedChanged turns it off while it rebuilds
   ''' the filter and tree selection, so refreshes that fire in the middle of that work leave the
   ''' buttons alone.
   ''' </summary>
   Protected RefreshEnabled As Boolean
   ''' <summary>
   ''' Tags of the expanded tree nodes. AfterExpand adds a tag and AfterCollapse removes it. Closing
   ''' appends the selected node's code and parks the list in trvGroups.Tag, and the next Load
   ''' treats the last element as the node to select and the rest as nodes to expand.
   ''' </summary>
   Private ExpNodesCode As New ArrayList
   Private m_Groups As Groups
   ''' <summary>
   ''' One PermisionType per Button member, filled by GetButtonPermission. dgView_RefreshGrid reads
   ''' these values to decide whether each button is shown.
   ''' </summary>
   Private ButtonPermission(4) As PermisionType
   ''' <summary>
   ''' A square of the system drag size centred on the mouse-down point. A drag starts only after
   ''' the mouse leaves this square with the left button held. Mouse-up resets it to Empty, and an
   ''' empty box never starts a drag.
   ''' </summary>
   Private DragBoxFromMouseDown As System.Drawing.Rectangle
   ''' <summary>
   ''' Captured when a drag starts and subtracted from the screen mouse position in
   ''' QueryContinueDrag before that position is compared with the form's bounds.
   ''' </summary>
   Private ScreenOffset As System.Drawing.Point
   ''' <summary>
   ''' The last character taken from the key message in ProcessKeyPreview. KeyPress builds the
   ''' search text from this field, not from e.KeyChar.
   ''' </summary>
   Private m_Char As String
   ''' <summary>
   ''' This class only sets the field, True around finds and SetSorting calls and False afterwards.
   ''' Descendants can read it through AvoidSort to tell a programmatic re-sort from a user's sort
   ''' request.
   ''' </summary>
   Private m_AvoidSort As Boolean
   ''' <summary>
   ''' Filled by SetAdvancedSearchColumns and consumed by the locator, which is skipped entirely
   ''' while this is Nothing. The locator resets it to Nothing after each use, so every click
   ''' depends on SetAdvancedSearchColumns filling it again.
   ''' </summary>
   Private m_colsAdvancedSearch As DataGridViewColumn()
   ''' <summary>
   ''' Prefix for permission keys. GetButtonPermission appends each button's Name to it, so a prefix
   ''' of "mnuEditGoods" with btnEdit gives "mnuEditGoodsbtnEdit", the same shape of key that the
   ''' drag and menu code check directly.
   ''' </summary>
   Private m_menuPermission As String
   ''' <summary>
   ''' True when the last cell mouse event landed on the column header row, where RowIndex is -1. It
   ''' keeps header clicks from starting drags or acting as row double-clicks.
   ''' </summary>
   Private isHeaderClicked As Boolean
   ''' <summary>
   ''' Bit flags of the additional columns currently switched on. A header menu item starts checked
   ''' when its own flag And this value is non-zero. Nothing in this class assigns it.
   ''' </summary>
   Protected additionalColumns As TAdditionalColumns
   ''' <summary>
   ''' Maps each root fast-action key to its submenu entries. Filled from GetContextMenu when the
   ''' menu is built.
   ''' </summary>
   Private contextMenuList As New Dictionary(Of TNomenclatureContextMenu, List(Of ComboItem))
#End Region


#Region " Menu "
    ''' <summary>
    ''' Replaced in InitializeContextMenu only when Assistant is on and the descendant supplies
    ''' entries; otherwise the empty strip made here stays in place. It is shown on right-click over
    ''' cells only while at least one row is selected.
    ''' </summary>
    Protected m_ContextMenuFastActions As New ContextMenuStrip
    ''' <summary>
    ''' Replaced in InitializeHeaderContextMenu when Assistant is on and shared by every column
    ''' header cell. It is also shown on right-click over a column header.
    ''' </summary>
    Protected m_ContextMenuHeader As New ContextMenuStrip
#End Region

   ''' <summary>
   ''' Only descendants can construct the form. The designer controls exist from here on, but the
   ''' grid stays unbound until Load.
   ''' </summary>
   Protected Sub New()
      InitializeComponent()
   End Sub

#Region "Properties"
    ''' <summary>
    ''' Columns the advanced search dialog shows, in the order given. Reset to Nothing after each
    ''' locator run.
    ''' </summary>
    Protected Property colsAdvancedSearch() As DataGridViewColumn()
      Get
         Return m_colsAdvancedSearch
      End Get
      Set(ByVal Value As DataGridViewColumn())
         m_colsAdvancedSearch = Value
      End Set
   End Property

   ''' <summary>
   ''' Permission key prefix. It must be set before Load, because GetButtonPermission reads it
   ''' there.
   ''' </summary>
   Protected Property MenuPermission() As String
      Get
         Return m_menuPermission
      End Get
      Set(ByVal value As String)
         m_menuPermission = value
      End Set
   End Property

   ''' <summary>
   ''' Read by the caller after the form closes with OK.
   ''' </summary>
   Public ReadOnly Property SelectedNomenclatures() As ArrayList
      Get
         Return m_SelectedNomenclatures
      End Get
   End Property

   ''' <summary>
   ''' Descendants read this in their sorting code. This class sets it True only around its own
   ''' programmatic SetSorting and find calls.
   ''' </summary>
   Protected Property AvoidSort() As Boolean
      Get
         Return m_AvoidSort
      End Get
      Set(ByVal value As Boolean)
         m_AvoidSort = value
      End Set
   End Property

   ''' <summary>
   ''' False until Load has completed, so descendants can tell an initial call from a user-driven
   ''' one.
   ''' </summary>
   Protected ReadOnly Property FirstTime() As Boolean
      Get
         Return m_FirstTime
      End Get
   End Property

   ''' <summary>
   ''' Nothing until Load binds the grid, so any handler that uses it must run after Load.
   ''' </summary>
   Protected ReadOnly Property CM() As CurrencyManager
      Get
         Return m_CM
      End Get
   End Property

   ''' <summary>
   ''' The business object behind the grid. Every handler dereferences it, so it must be assigned
   ''' before the form is shown.
   ''' </summary>
   Protected Property NomenclatureClass() As Nomenclature
      Get
         Return m_Nomenclature
      End Get
      Set(ByVal Value As Nomenclature)
         m_Nomenclature = Value
      End Set
   End Property

   ''' <summary>
   ''' Assigned in Load, and only when the nomenclature HasGroups. It stays Nothing otherwise.
   ''' </summary>
   Protected ReadOnly Property GroupsClass() As Groups
      Get
         Return m_Groups
      End Get
   End Property

#End Region

#Region "Virtual functions"

   ''' <summary>
   ''' Called in Load after the grid's DataSource is set and before header widths are sized and the
   ''' currency manager is taken. Descendants add their grid columns here.
   ''' </summary>
   Protected Overridable Sub CreateNomenclatureColumns()

   End Sub

   ''' <summary>
   ''' Receives every CellFormatting event of the grid unchanged.
   ''' </summary>
   Protected Overridable Sub FormatCellValues(ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)

   End Sub

   ''' <summary>
   ''' Called only after a successful add, and only for nomenclatures with groups, once the tree
   ''' selection has been restored.
   ''' </summary>
   Protected Overridable Sub ShowDocumentsWizard()

   End Sub

   ''' <summary>
   ''' Called before the locator dialog opens. It must assign colsAdvancedSearch, or the dialog is
   ''' never shown.
   ''' </summary>
   Protected Overridable Sub SetAdvancedSearchColumns()

   End Sub

   ''' <summary>
   ''' Called by InvokeEditForm before EditForm is touched. Because the base EditForm getter returns
   ''' Nothing and InvokeEditForm disposes the form at its end, an override must supply a fresh edit
   ''' form on every call.
   ''' </summary>
   Protected Overridable Sub InitEditForm(ByVal edit As Boolean)

   End Sub

   ''' <summary>
   ''' First step of Load, before permissions or data binding.
   ''' </summary>
   Protected Overridable Sub InitHelp()

   End Sub

   ''' <summary>
   ''' Runs while m_Nomenclature.SerializationFlag is True, after columns exist and the currency
   ''' manager is set, so restored column settings apply to real columns.
   ''' </summary>
   Protected Overridable Sub SerializationRestore()

   End Sub

   ''' <summary>
   ''' Last step of Closing, after the list position and scroll index have been stored on the
   ''' nomenclature.
   ''' </summary>
   Protected Overridable Sub SerializationSave()

   End Sub

   ''' <summary>
   ''' Reapplies the grid sort. Called after Load restores the saved sort column and after each
   ''' re-run of QuickFind, once the view's sort string has been put back.
   ''' </summary>
   Protected Overridable Sub SetSorting()

   End Sub

   ''' <summary>
   ''' Called from OK after the current row has been loaded into the nomenclature and before the
   ''' form closes.
   ''' </summary>
   Protected Overridable Sub GetSelectedNomenclatures()

   End Sub

   ''' <summary>
   ''' Default answer is False. Nothing in this class calls it.
   ''' </summary>
   Protected Overridable Function CheckForServiceNomenclature() As Boolean
      Return False
   End Function

   ''' <summary>
   ''' e carries the Integer array of selected row IDs packed by dgView_CellMouseMove. targetNode is
   ''' the tree node under the drop point.
   ''' </summary>
   Protected Overridable Sub ChangeGroupOnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs, ByVal targetNode As System.Windows.Forms.TreeNode)

   End Sub

   ''' <summary>
   ''' Called on a left click on a column header, with the column's index and its DataPropertyName.
   ''' </summary>
   Protected Overridable Sub SortByColumn(ByVal columnIndex As Integer, Optional ByVal columnName As String = "")

   End Sub

   ''' <summary>
   ''' The base getter always returns Nothing and the setter ignores its value, so descendants must
   ''' override this for add and edit to work.
   ''' </summary>
   Protected Overridable Property EditForm() As NomenclaturesEditForm
      Get
         Return Nothing
      End Get
      Set(ByVal value As NomenclaturesEditForm)

      End Set
   End Property

   ''' <summary>
   ''' Receives the whole accumulated search text, not a single key. KeyPress reads
   ''' m_Nomenclature.CMPosition afterwards to move the grid.
   ''' </summary>
   Protected Overridable Sub FindOnKeyPress(ByVal search As String)
      m_Nomenclature.QuickFind(search)
   End Sub

   ''' <summary>
   ''' Text hooks that return an empty string by default. Of these, DropConfirmationQuestion
   ''' supplies the drop prompt, and HelpKeyword is passed to printing and to that prompt.
   ''' </summary>
   Protected Overridable Function DeleteQuestion() As String
      Return ""
   End Function

   Protected Overridable Function HelpKeyword() As String
      Return ""
   End Function

   Protected Overridable Function DeleteServiceAllert() As String
      Return ""
   End Function

   Protected Overridable Function IsUsedAllert() As String
      Return ""
   End Function

   Protected Overridable Function DropConfirmationQuestion() As String
      Return ""
   End Function

#Region "Menu Virtual functions"

   ''' <summary>
   ''' Called from the header menu with the item's Checked state as it is after the click has
   ''' toggled it, and before the grid column is shown, hidden or created.
   ''' </summary>
   Protected Overridable Sub SaveAdditionalColumnsChanges(ByVal addColIsAdding As Boolean, ByVal addCol As Configuration.TAdditionalColumns)

   End Sub

   ''' <summary>
   ''' Called when the column for the chosen flag is not in the grid yet, so the override must
   ''' create it.
   ''' </summary>
   Protected Overridable Sub SetAdditionalColumns(ByVal additionalCol As Configuration.TAdditionalColumns)

   End Sub

   ''' <summary>
   ''' Maps a flag to the grid column name used to look that column up. The default empty name never
   ''' matches, so every click falls through to SetAdditionalColumns.
   ''' </summary>
   Protected Overridable Function GetAdditionalColumnName(ByVal additionalCol As Configuration.TAdditionalColumns) As String
      Return String.Empty
   End Function

   ''' <summary>
   ''' Flag to caption for each header menu item. An empty dictionary yields an empty menu.
   ''' </summary>
   Protected Overridable Function GetHeaderContextMenu() As Dictionary(Of TAdditionalColumns, String)
      Return New Dictionary(Of TAdditionalColumns, String)
   End Function
   ''' <summary>
   ''' Root action to its submenu items. An empty dictionary means no fast-actions menu is built.
   ''' </summary>
   Protected Overridable Function GetContextMenu() As Dictionary(Of TNomenclatureContextMenu, List(Of ComboItem))
      Return New Dictionary(Of TNomenclatureContextMenu, List(Of ComboItem))
   End Function
#End Region

#End Region

#Region "Main Functions"

   ''' <summary>
   ''' After hiding the record, it refreshes exactly as delete does, with the same error label. Busy
   ''' is only cleared here and never set.
   ''' </summary>
   Protected Overridable Sub HideNomenclature()
      Try
         DoEvents()
         m_Nomenclature.Hide()
         ' Passing btnDelete as sender means the tree handler reapplies the group filter and
         ' refreshes the buttons only when the tree is visible, since its guard lets hidden-tree
         ' calls through only for an MICheckBox sender.
         trvGroups_AfterSelect(btnDelete, New TreeViewEventArgs(trvGroups.SelectedNode))
         dgView.Refresh()
         Busy(False)
      Catch ex As Exception
         Telbebex.Controls.ErrorReport.ShowError(ex, m_Nomenclature.ExceptionName & "Form.btnDelete_Click", "")
         Busy(False)
      End Try
   End Sub

#End Region

#Region "General Event Handlers"

   Private Sub NomenclaturesForm_Activated(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Activated
      ' Keeps keyboard focus on the grid whenever the form is reactivated, so search typing and
      ' shortcuts keep working.
      dgView.Focus()
   End Sub

   Private Sub NomenclaturesForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
      ' Order matters: permissions, data source, columns, currency manager, then settings restore,
      ' then tree, then position, and menus last.
      Dim LastExpNodesCode As New ArrayList
      Dim LastSelectedCode As String
      Dim ID As Integer
      Dim cSortColumn As String
      ' With no nomenclature assigned, the whole load is skipped and the form stays unbound.
      If Not IsNothing(m_Nomenclature) Then
         lbSearch.Text = String.Empty

         InitHelp()
         dgView.Type = MIDataGridView.DataGridViewType.List
         Try
            GetButtonPermission()
            dgView.DataSource = m_Nomenclature.GetDataSource
            CreateNomenclatureColumns()
            DataGridViewSetColumnHeadersWidth(dgView, False)
            ' The currency manager must come from the same DataSource object the grid uses, or
            ' position changes would not move the grid's current row.
            m_CM = CType(dgView.BindingContext(dgView.DataSource), CurrencyManager)
            ' The sort column is saved before SerializationRestore can change it. It is put back
            ' only when the load jumps to a requested group.
            cSortColumn = m_Nomenclature.SortColumn
            m_Nomenclature.SerializationFlag = True
            SerializationRestore()
            m_Nomenclature.SerializationFlag = False
            TelbebexToolTip.Active = m_Nomenclature.Config.Assistant

            If m_Nomenclature.HasGroups Then
               m_Nomenclature.ShowGroups = chbGroups.Checked
               m_Groups = m_Nomenclature.NomenclatureGroups
               ' Nothing on the first load. Otherwise it holds the list that Closing stored, for
               ' example A, B, C, which selects node C and expands A and B.
               LastExpNodesCode = CType(trvGroups.Tag, ArrayList)
               m_Groups.LoadTreeView(trvGroups, False)
               If Not IsNothing(LastExpNodesCode) Then
                  LastSelectedCode = CType(LastExpNodesCode(LastExpNodesCode.Count - 1), String)
                  LastExpNodesCode.RemoveAt(LastExpNodesCode.Count - 1)
               Else
                  ' The same value Closing stores when no node was selected.
                  LastSelectedCode = "-1"
               End If
               ' Expand fires AfterExpand for every node it opens, which also adds tags to
               ' ExpNodesCode. The list is replaced a few lines below.
               m_Groups.Expand(LastExpNodesCode, trvGroups)
               ' A non-empty GroupCode asks for a particular group: that node is selected, the
               ' grid is filtered to it, the sort is restored, and the current record is re-found
               ' after the re-sort.
               If m_Nomenclature.GroupCode <> String.Empty Then
                  trvGroups.SelectedNode = m_Groups.Find(m_Nomenclature.GroupCode, trvGroups)
                  If chbGroups.Checked Then m_Nomenclature.GroupFilter = "GroupID=" & CStr(m_Groups.GetGroupID(m_Nomenclature.GroupCode))
                  ' The ID is taken before sorting changes, so Find can put the cursor back on the
                  ' same record whatever its new row.
                  ID = m_Nomenclature.NomenclatureID
                  m_Nomenclature.SortColumn = cSortColumn
                  AvoidSort = True
                  SetSorting()
                  AvoidSort = False
                  ' GroupCode is cleared before Find, so the request is consumed once and is not
                  ' applied again.
                  m_Nomenclature.GroupCode = String.Empty
                  m_Nomenclature.Find(ID)
               Else
                  trvGroups.SelectedNode = m_Groups.Find(LastSelectedCode, trvGroups)
                  ' The filter takes the form GroupID=n; a group ID of 7 gives "GroupID=7". It is
                  ' applied only while the tree checkbox is on and a node is selected.
                  If chbGroups.Checked AndAlso Not IsNothing(trvGroups.SelectedNode) Then m_Nomenclature.GroupFilter = "GroupID=" & CStr(m_Groups.GetGroupID(trvGroups.SelectedNode.Tag.ToString()))
               End If
               ' Clearing drops the entries Expand just added. The popped list, now without its
               ' selected-code element, becomes the list that is tracked from here on.
               ExpNodesCode.Clear()
               If Not IsNothing(LastExpNodesCode) Then ExpNodesCode = LastExpNodesCode

            End If
            ' With no find position (CMPosition is -1) and a saved row still in range, the saved
            ' row and scroll offset are restored. Otherwise the find position wins, and the scroll
            ' is set to keep the same distance between the current row and the top row.
            If m_Nomenclature.CMPosition = -1 AndAlso m_Nomenclature.ListPosition < CM.Count Then
               CM.Position = m_Nomenclature.ListPosition
               If m_Nomenclature.ListScrollingIndex > -1 Then
                  dgView.FirstDisplayedScrollingRowIndex = m_Nomenclature.ListScrollingIndex
               End If
            Else
               CM.Position = m_Nomenclature.CMPosition
               ' Example: ListPosition 20 with ListScrollingIndex 15 puts the row 5 below the top;
               ' a CMPosition of 40 then gives 40 - (20 - 15) = 35.
               Dim ListScrollingIndex As Integer = m_Nomenclature.CMPosition - (m_Nomenclature.ListPosition - m_Nomenclature.ListScrollingIndex)
               If ListScrollingIndex > -1 AndAlso m_Nomenclature.ListPosition > -1 Then
                  ' If the computed top row lies past the end, for example 35 in a 30-row grid,
                  ' the last row, 29, becomes the top instead.
                  If dgView.RowCount > ListScrollingIndex Then
                     dgView.FirstDisplayedScrollingRowIndex = ListScrollingIndex
                  Else
                     If dgView.RowCount > 0 Then
                        dgView.FirstDisplayedScrollingRowIndex = dgView.RowCount - 1
                     End If
                  End If
               End If
            End If

            ' Both gates open only here, so this refresh is the first one that actually enables
            ' and shows the buttons.
            m_FirstTime = True
            RefreshEnabled = True
            dgView_RefreshGrid()
            dgView.Focus()

            ' The header menu is attached to each column's header cell, so it must be built after
            ' the columns exist.
            InitializeHeaderContextMenu()
            InitializeContextMenu()
         Catch ex As Exception
            ' Any failure during load is reported under the nomenclature's exception name, and the
            ' remaining steps are skipped.
            Telbebex.Controls.ErrorReport.ShowError(ex, m_Nomenclature.ExceptionName & "Form.Load", "")
         End Try
      End If
   End Sub

   Private Sub NomenclaturesForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
      ' The tree state is stored in trvGroups.Tag, where the next Load reads it back.
      If Not IsNothing(trvGroups.SelectedNode) Then
         ' Appended last on purpose, because Load takes the last element as the node to select.
         ExpNodesCode.Add(trvGroups.SelectedNode.Tag)
      Else
         ExpNodesCode.Add("-1")
      End If
      trvGroups.Tag = ExpNodesCode
      lbSearch.Text = String.Empty

      If Not m_Nomenclature Is Nothing Then
         ' The row and scroll position are stored so the next Load can restore them when no find
         ' position overrides them.
         m_Nomenclature.ListPosition = CM.Position
         m_Nomenclature.ListScrollingIndex = dgView.FirstDisplayedScrollingRowIndex
      End If

      SerializationSave()
   End Sub

   Private Sub NomenclaturesForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
      ' No shortcut works until Load has finished. Each one fires its button handler only while
      ' that button is enabled and visible, so hidden or disabled buttons cannot be triggered from
      ' the keyboard.
      If m_FirstTime Then
         Select Case e.KeyCode
            ' F5 is caught so that it performs no action.
            Case Keys.F5
            Case Keys.F2
               If btnNew.Enabled And btnNew.Visible Then
                  btnNew_Click(sender, e)
                  e.Handled = True
               End If
            Case Keys.F3
               If btnEdit.Enabled And btnEdit.Visible Then btnEdit_Click(sender, e)
            Case Keys.F4
               If btnLocator.Enabled And btnLocator.Visible Then btnLocator_Click(sender, e)
            Case Keys.Delete
               If btnDelete.Enabled And btnDelete.Visible Then btnDelete_Click(sender, e)
            Case Keys.F6
               If btnPrint.Enabled And btnPrint.Visible Then btnPrint_Click(sender, e)
            ' Tab moves focus straight to OK rather than through the grid cells.
            Case Keys.Tab
               If btnOK.Enabled Then btnOK.Focus()
            Case Keys.Enter
               If btnOK.Enabled Then btnOK_Click(sender, e)
         End Select
      End If
   End Sub


   Private Sub NomenclaturesForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

      ' Incremental search runs only outside the tree, and only when there is no current cell or
      ' the current column is read-only, so typing into editable cells is left alone.
      If Not (TypeOf Me.ActiveControl Is TreeView) Then
         If dgView.CurrentCell Is Nothing OrElse dgView.Columns.Item(dgView.CurrentCell.ColumnIndex).ReadOnly = True Then

            Dim strFind As String = (lbSearch.Text)

            ' Backspace drops the last character, characters from 32 up are appended, and other
            ' control characters leave the text unchanged. With "ab", Backspace gives "a" and
            ' typing "c" gives "abc".
            If Asc(m_Char) = CInt(Keys.Back) And strFind.Length > 0 Then
               strFind = strFind.Substring(0, strFind.Length - 1)
            ElseIf Asc(m_Char) >= 32 Then
               strFind = strFind & m_Char
            End If

            ' Leading spaces are trimmed, so a space typed into an empty search stays empty, e.g.
            ' " " becomes "".
            strFind = strFind.TrimStart()
            m_AvoidSort = True
            Me.FindOnKeyPress(strFind)
            m_AvoidSort = False
            ' The grid follows the position found by the search, and the label keeps the text so
            ' the next key builds on it.
            Me.CM.Position = m_Nomenclature.CMPosition
            m_AvoidSort = False
            Me.dgView_RefreshGrid()
            lbSearch.Text = strFind

         End If
      End If

   End Sub

   Private Sub btnLocator_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnLocator.Click

      ' The search dialog works over the first table of the nomenclature dataset. Cancelling
      ' leaves the grid unchanged.
      Dim frmSearch As AdvancedSearchForm = _
         New AdvancedSearchForm(CType(m_Nomenclature.NomenclatureDataSet.Tables(0), DataTable), False)
      ' Current nomenclature dataset
      SetAdvancedSearchColumns() ' Read for what in documentation for this Sub

      ' Browse columns to show and their order
      If Not m_colsAdvancedSearch Is Nothing Then

         Try
            frmSearch.ResultColumns = m_colsAdvancedSearch   ' Show Results in this same order
            ' The chosen ID is handed to FindWithGroupChange, and the tree follows only if that
            ' leaves a GroupCode behind, mirroring how Load handles a requested group.
            If frmSearch.ShowDialog() = DialogResult.OK Then

               ' ************** Next sub is used to find and select row in DataView *************
               m_Nomenclature.FindWithGroupChange(frmSearch.SelectedID)

               ' This code for select group *******************************************
               If m_Nomenclature.HasGroups Then

                  ' Without groups, or with an empty GroupCode, only the find itself happens, and
                  ' the grid position is not copied into the currency manager here.
                  If m_Nomenclature.GroupCode <> String.Empty Then
                     ' At scircumstanes below is due to situaiton when the user changed 
                     ' the group name or deleted group 

                     If Not trvGroups Is Nothing AndAlso Not m_Groups Is Nothing Then

                        trvGroups.SelectedNode = m_Groups.Find(m_Nomenclature.GroupCode, trvGroups)
                     End If

                     If chbGroups.Checked Then ' filter rows also by group
                        ' Builds the same GroupID=n filter as Load, with -1 when there is no
                        ' groups object.
                        m_Nomenclature.GroupFilter = "GroupID=" & CStr(IIf(m_Groups Is Nothing, "-1", m_Groups.GetGroupID(m_Nomenclature.GroupCode)))
                     End If

                     m_Nomenclature.GroupCode = String.Empty  ' Clears group code to avoid 
                     ' unwanted group search in property get for ID

                     ' Highlight row of after all above actions
                     m_Nomenclature.Find(m_Nomenclature.NomenclatureID)

                     If Not CM Is Nothing Then
                        ' The currency manager is guarded because it is Nothing if Load did not
                        ' complete.
                        CM.Position = m_Nomenclature.CMPosition  ' set CurrencyManager
                     End If

                  End If
               End If
               ' ******************************************************************************
            End If
         Catch ex As Exception
            Telbebex.Controls.ErrorReport.ShowError(ex, "NomenclaturesForm.btnLocator", Telbebex.Resources.Dictionary.GetResource("strWarnning"))
         Finally
            ' Runs even after an error, so the next click starts without columns until
            ' SetAdvancedSearchColumns assigns them again.
            Me.colsAdvancedSearch = Nothing
            frmSearch.Dispose()
         End Try

      End If

   End Sub
   Protected Overridable Sub btnNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNew.Click
      ' Adding can turn an empty grid into a non-empty one, so the buttons are refreshed
      ' afterwards.
      InvokeEditForm(False)
      dgView_RefreshGrid()
   End Sub

   Protected Overridable Sub btnEdit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnEdit.Click
      InvokeEditForm(True)
      ' The grid is repainted for the edited values before the buttons are refreshed.
      dgView.Refresh()
      dgView_RefreshGrid()
   End Sub

   Protected Overridable Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
      Try
         ' The current row is loaded into the nomenclature before the descendant collects the
         ' selection, so callers read the chosen record from it.
         m_Nomenclature.LoadNomenclature(dgView.CurrentRow.Index)
         GetSelectedNomenclatures()
         lbSearch.Text = String.Empty

         Me.Close()
         Me.DialogResult = System.Windows.Forms.DialogResult.OK
      Catch ex As Exception
         ' On failure the form still closes, without an OK result.
         Telbebex.Controls.ErrorReport.ShowError(ex, m_Nomenclature.ExceptionName & "Form.btnOK_Click", "")
         Me.Close()
         Busy(False)
      End Try
   End Sub

   Protected Overridable Sub btnDelete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnDelete.Click
      Try
         Busy(True)
         DoEvents()
         ' Under the isRegulation18 setting, the current row is loaded into the nomenclature
         ' before Delete. Otherwise no load happens here first.
         If m_Nomenclature.Config.isRegulation18 Then m_Nomenclature.LoadNomenclature(dgView.CurrentRow.Index)
         m_Nomenclature.Delete()
         ' Calling the tree handler reapplies the group filter and refreshes the buttons, subject
         ' to its visible-tree guard.
         trvGroups_AfterSelect(btnDelete, New TreeViewEventArgs(trvGroups.SelectedNode))
         dgView.Refresh()
         Busy(False)
      Catch ex As Exception
         Telbebex.Controls.ErrorReport.ShowError(ex, m_Nomenclature.ExceptionName & "Form.btnDelete_Click", "")
         Busy(False)
      End Try
   End Sub

   Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnPrint.Click
      ' The current filter is kept so the Finally block can restore it even when printing fails.
      Dim searchFilter As String = m_Nomenclature.SearchFilter
      Try
         Dim prPreview As Telbebex.Controls.MIPrintDataGridView = Nothing
         Busy(True)
         ' With more than one row selected, the filter is narrowed to those IDs. A filter "Name
         ' LIKE 'A%'" with IDs 3 and 8 becomes "Name LIKE 'A%' AND ID IN (3, 8)"; an empty filter
         ' gives " ID IN (3, 8)".
         If dgView.SelectedRows.Count > 1 Then

            Dim sbBuilder As New Text.StringBuilder
            sbBuilder.AppendFormat("{0}{1} ID IN (", m_Nomenclature.SearchFilter, If(m_Nomenclature.SearchFilter = String.Empty, String.Empty, " AND"))
            Dim view As DataView = DirectCast(dgView.DataSource, DataView)
            For Each row As DataGridViewRow In dgView.SelectedRows
               ' This relies on each grid row index matching the same index in the bound DataView,
               ' which holds when the grid is bound directly to that view.
               sbBuilder.AppendFormat("{0}, ", view(row.Index)("ID"))
            Next
            ' Drops the trailing ", " left by the loop. At least two IDs were appended, so there
            ' is always something to cut.
            sbBuilder.Length -= 2
            sbBuilder.Append(")")

            m_Nomenclature.SearchFilter = sbBuilder.ToString()
         End If

         ' The configuration decides between direct print and preview. Any other result prints
         ' nothing.
         Select Case m_Nomenclature.Config.GetPrintAction(False, HelpKeyword(), m_Nomenclature.DatabaseApplication, False)

            Case PrintAction.PrintDirect
               Dim prDialog As PrintDialog = New PrintDialog

               ' Both branches print the grid through the form's binding context for the grid's
               ' data, so the printout follows the current filter and order.
               prPreview = New Controls.MIPrintDataGridView(dgView, Me.BindingContext(dgView.DataSource), HelpKeyword)
               prDialog.Document = prPreview
               If prDialog.ShowDialog = DialogResult.OK Then
                  prPreview.Print()
               End If
               prDialog.Dispose()


            Case PrintAction.PrintInPreview
               Dim prPreviewDialog As MIPrintPreviewDialog = New MIPrintPreviewDialog
               prPreview = New Controls.MIPrintDataGridView(dgView, Me.BindingContext(dgView.DataSource), HelpKeyword)

               prPreviewDialog.Document = prPreview
               prPreviewDialog.WindowState = FormWindowState.Maximized
               prPreviewDialog.ShowDialog()
               prPreviewDialog.Dispose()


         End Select
      Catch ex As Exception
         Telbebex.Controls.ErrorReport.ShowError(ex, m_Nomenclature.ExceptionName & "Form.btnPrint_Click", "")
      Finally
         ' Restoring here undoes the temporary ID filter on every path.
         m_Nomenclature.SearchFilter = searchFilter
      End Try
      ' Placed outside the Try, so the busy state is cleared after both success and a reported
      ' error.
      Busy(False)
   End Sub


#Region "DataGrid Event Handlers"

   Private Sub dgView_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgView.CellFormatting
      FormatCellValues(e)
   End Sub

   Private Sub dgView_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.SelectionChanged
      ' In multi-select mode, Edit and Delete are re-enabled and then disabled again when more
      ' than one row is selected, so they apply to a single record only.
      If dgView.MultiSelect Then
            btnEdit.Enabled = True
            btnDelete.Enabled = True
         If (dgView.Rows.GetRowCount(DataGridViewElementStates.Selected) > 1) Then
            btnEdit.Enabled = False
            btnDelete.Enabled = False
         End If
      End If
      ' If the selection becomes empty while a current row exists, that row is selected again, so
      ' right-click menus and Edit keep a target.
      If (dgView.Rows.GetRowCount(DataGridViewElementStates.Selected) = 0 AndAlso dgView.CurrentRow IsNot Nothing) Then
         dgView.CurrentRow.Selected = True
      End If
   End Sub

   Private Sub dgView_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgView.CellMouseDown
      Dim dragSize As Size = SystemInformation.DragSize

      ' With a 4 by 4 drag size and a press at (100, 50), the box spans (98, 48) to (102, 54)...
      ' more exactly, it starts at (98, 48) and is 4 by 4 in size.
      DragBoxFromMouseDown = New Rectangle( _
      New Point(e.X - (dragSize.Width / 2), e.Y - (dragSize.Height / 2)), dragSize)
   End Sub

   Private Sub dgView_CellMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgView.CellMouseUp
      DragBoxFromMouseDown = Rectangle.Empty
   End Sub
   Private Sub dgView_CellMouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgView.CellMouseMove
      ' Header rows, where RowIndex is -1, never start a drag.
      isHeaderClicked = (e.RowIndex = -1)
      If Not isHeaderClicked AndAlso (e.Button And MouseButtons.Left) = MouseButtons.Left _
            AndAlso (Not (DragBoxFromMouseDown.IsEmpty) And Not (DragBoxFromMouseDown.Contains(e.X, e.Y))) Then
            ScreenOffset = SystemInformation.WorkingArea.Location
         ' A DropConfirmation of 2 is the value stored when the user answered No with
         ' don't-ask-again, and it stops drags from starting at all.
         If m_Nomenclature.Config.DropConfirmation <> 2 Then
            If Not Form.ActiveForm Is Nothing Then
               ' Inside a form named "GoodsForm", a drag also requires edit permission on goods.
               ' Any other active form needs no permission here.
               If Form.ActiveForm.Name <> "GoodsForm" OrElse UserSecurity.Security.GetControlSetting(UserSecurity.Security.ActiveUserID, "mnuEditGoodsbtnEdit") = PermisionType.Access Then
                  Dim count As Integer = dgView.Rows.GetRowCount(DataGridViewElementStates.Selected)
                  ' One slot for each selected row, filled from the "ID" column of each row's
                  ' bound DataRowView. This array is the drag payload that ChangeGroupOnDragDrop
                  ' receives.
                  Dim selectedItem(count - 1) As Integer
                  For i As Integer = 0 To count - 1
                     selectedItem(i) = CInt(CType(dgView.SelectedRows(i).DataBoundItem, System.Data.DataRowView)("ID"))
                  Next
                  dgView.DoDragDrop(selectedItem, System.Windows.Forms.DragDropEffects.Move)
               End If
            End If
         End If
      End If
   End Sub

   Private Sub dgView_QueryContinueDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.QueryContinueDragEventArgs) Handles dgView.QueryContinueDrag
      ' The drag is cancelled once the offset mouse position leaves the form's desktop bounds, so
      ' the IDs can only be dropped inside this form, namely on the tree.
      If ((MousePosition.X - ScreenOffset.X) < Me.DesktopBounds.Left Or (MousePosition.X - ScreenOffset.X) > Me.DesktopBounds.Right Or _
      (MousePosition.Y - ScreenOffset.Y) < Me.DesktopBounds.Top Or (MousePosition.Y - ScreenOffset.Y > Me.DesktopBounds.Bottom)) Then
         e.Action = DragAction.Cancel
      End If
   End Sub

   'dGView_RefreshGrid enables the buttons when there are rows in the grid,
   'otherwise it disables them 
   Protected Overridable Sub dgView_RefreshGrid(Optional ByVal skipFlags As Boolean = False)

      ' skipFlags forces the update before Load finishes or while RefreshEnabled is off. Button
      ' visibility is updated only when rows exist, and a permission value other than Access or
      ' Hide leaves a button's visibility unchanged.
      If skipFlags OrElse (FirstTime AndAlso RefreshEnabled) Then

         ' DataGridViewElementStates.None matches every row, so this counts all rows, not just
         ' visible ones.
         If dgView.Rows.GetRowCount(DataGridViewElementStates.None) > 0 Then

            If Not btnOK.Enabled Then btnOK.Enabled = True
            If Not btnEdit.Enabled Then btnEdit.Enabled = True
            If Not btnDelete.Enabled Then btnDelete.Enabled = True
            If Not btnPrint.Enabled Then btnPrint.Enabled = True
            Select Case ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnLocator)
               Case PermisionType.Access
                  btnLocator.Visible = True
               Case PermisionType.Hide
                  btnLocator.Visible = False
            End Select
            Select Case ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnNew)
               Case PermisionType.Access
                  btnNew.Visible = True
               Case PermisionType.Hide
                  btnNew.Visible = False
            End Select
            Select Case ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnEdit)
               Case PermisionType.Access
                  btnEdit.Visible = True
               Case PermisionType.Hide
                  btnEdit.Visible = False
            End Select
            Select Case ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnDelete)
               Case PermisionType.Access
                  btnDelete.Visible = True
               Case PermisionType.Hide
                  btnDelete.Visible = False
            End Select
            Select Case ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnPrint)
               Case PermisionType.Access
                  btnPrint.Visible = True
               Case PermisionType.Hide
                  btnPrint.Visible = False
            End Select

         Else
            If btnOK.Enabled Then btnOK.Enabled = False
            If btnEdit.Enabled Then btnEdit.Enabled = False
            If btnDelete.Enabled Then btnDelete.Enabled = False
            If btnPrint.Enabled Then btnPrint.Enabled = False
         End If

         ' The OldVersion print setting turns Print off regardless of rows or permission.
         If m_Nomenclature.Config.StandartPrint = TStandartPrint.OldVersion Then
            btnPrint.Enabled = False
         End If
      End If

   End Sub

   'Double-clicking a row selects it or opens it for editing

   Private Sub dgView_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgView.CellDoubleClick
      ' A double-click on the header row does nothing.
      isHeaderClicked = (e.RowIndex = -1)
      If Not isHeaderClicked Then
         If InvokedFromOperation Then
               btnOK_Click(sender, e)
         Else
               If btnEdit.Enabled And btnEdit.Visible Then btnEdit_Click(sender, e)
            End If
         End If
   End Sub

   Private Sub dgView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgView.ColumnHeaderMouseClick
      ' Only the left button sorts. The right button on a header opens the header menu instead.
      If e.Button = MouseButtons.Left Then Call SortByColumn(e.ColumnIndex, dgView.Columns(e.ColumnIndex).DataPropertyName)
   End Sub

   Private Sub DgView_Click(ByVal sender As Object, ByVal e As MouseEventArgs) Handles dgView.MouseDown

   End Sub

   Protected Sub HeaderContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
      ' CheckOnClick has already toggled Checked by the time Click fires, so Checked is the new on
      ' or off state. The Tag holds the flag set when the item was built.
      Dim mnuItem As MIToolStripMenuItem = CType(sender, MIToolStripMenuItem)
      Dim additionalCol As Configuration.TAdditionalColumns = CType(mnuItem.Tag, Configuration.TAdditionalColumns)
      SaveAdditionalColumnsChanges(mnuItem.Checked, additionalCol)

      Dim colName As String = GetAdditionalColumnName(additionalCol)

      ' An existing column is only shown or hidden. A column not yet in the grid is handed to the
      ' descendant to create, whatever the new state.
      If dgView.Columns.Contains(colName) Then
         dgView.Columns(colName).Visible = mnuItem.Checked
      Else
         SetAdditionalColumns(additionalCol)
      End If
   End Sub

   Private Sub DgView_DataError(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles dgView.DataError
      ' Only cell-level errors, where both indices are valid, are handled. Each is written to the
      ' error log and to the application log under the active user.
      If e.ColumnIndex <> -1 AndAlso e.RowIndex <> -1 Then
         Dim content As String = String.Format("Exception: {0}." & Environment.NewLine & "Context: {1}" & Environment.NewLine & _
                                               "RowIndex x ColumnIndex: {2} x {3}", _
                                               e.Exception, e.Context, e.RowIndex, e.ColumnIndex)
         WriteError(e.Exception, content)
         m_Nomenclature.DatabaseApplication.ApplicationLog(content, m_Nomenclature.Config.ActiveUserID)
         ' Only constraint violations are swallowed, and they mark both the row and the cell with
         ' error text. Other exceptions keep the ThrowException value the grid set.
         If TypeOf e.Exception Is ConstraintException Then
            Dim view As DataGridView = CType(sender, DataGridView)
            If Not view Is Nothing Then
               view.Rows(e.RowIndex).ErrorText = "Error"
               view.Rows(e.RowIndex).Cells(e.ColumnIndex).ErrorText = "Error"
            End If
            e.ThrowException = False
         End If
      End If
   End Sub

   Protected Overridable Sub dgView_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgView.MouseDown
      ' A right-click on a cell or on empty space opens fast actions only while rows are selected.
      ' A right-click on a header opens the header menu.
      If e.Button = MouseButtons.Right Then
         Select Case dgView.HitTest(e.X, e.Y).Type
            Case DataGridViewHitTestType.Cell, DataGridViewHitTestType.None
               If dgView.SelectedRows.Count <> 0 Then
                  m_ContextMenuFastActions.Show(dgView, e.Location)
               End If
            Case DataGridViewHitTestType.ColumnHeader
               m_ContextMenuHeader.Show(dgView, e.Location)
         End Select
      End If
   End Sub

   Protected Overrides Function ProcessKeyPreview(ByRef m As System.Windows.Forms.Message) As Boolean
      ' For messages of this code, the WParam holds the typed character. Chr converts it through
      ' the current code page on the older systems listed, while ChrW treats it as a Unicode code
      ' point.
      If m.Msg = &H102 Then
         Dim tmpOSver As OSVersion = GetOSVersion()
         If tmpOSver = OSVersion.Windows98 OrElse tmpOSver = OSVersion.WindowsME OrElse tmpOSver = OSVersion.WindowsNT4 Then
            m_Char = Chr(CInt(m.WParam))
         Else
            m_Char = ChrW(CInt(m.WParam))
         End If
      End If
      ' The base result is always returned, so capturing the character never consumes the key.
      Return MyBase.ProcessKeyPreview(m)
   End Function


#End Region

#End Region

#Region "Menu"
   ' Builds the column header context menu outside of the designer
   Private Sub InitializeHeaderContextMenu()
      ' Built only when Assistant is on. Errors are logged and never shown, so a failure leaves
      ' the previous strip in place.
      Try
         If Not m_Nomenclature.Config.Assistant Then Exit Sub
         Dim headerMenuList As Dictionary(Of TAdditionalColumns, String) = GetHeaderContextMenu()
         m_ContextMenuHeader = New ContextMenuStrip
         For Each menuItem As KeyValuePair(Of TAdditionalColumns, String) In headerMenuList
            ' Each item is named with CStr of its flag and tagged with the flag. It starts checked
            ' when the flag And additionalColumns is non-zero: flag 4 with 6 is checked, flag 4
            ' with 9 is not.
            AddMenuItem(Of TAdditionalColumns)(m_ContextMenuHeader, CStr(menuItem.Key), Me.Font, menuItem.Value, AddressOf HeaderContextMenu_Click, menuItem.Key, True, CBool(menuItem.Key And additionalColumns))
         Next
         For Each col As DataGridViewColumn In dgView.Columns
            ' One strip instance is shared by every existing column header. Columns added later
            ' need SetContextMenuForAdditionalColumn.
            col.HeaderCell.ContextMenuStrip = m_ContextMenuHeader
         Next
         components.Add(m_ContextMenuHeader)

      Catch ex As Exception
         WriteError(ex, "NomenclaturesForm.InitializeHeaderContextMenu")
      End Try
   End Sub

   ''' <summary>
   ''' Every item toggles its check on each click, whatever isCheckOnClick says. The width comes
   ''' from the measured text in the menu font, and the handler is attached before the item is
   ''' added.
   ''' </summary>
   Protected Overridable Sub AddMenuItem(Of T)(ByRef menu As ContextMenuStrip, ByVal name As String, ByRef mnuFont As Font, ByVal text As String, _
                                              ByRef [event] As EventHandler, Optional ByRef tag As T = Nothing, Optional ByVal isCheckOnClick As Boolean = False, _
                                              Optional ByVal isChecked As Boolean = False)

      Dim newItem As New MIToolStripMenuItem
      newItem.Checked = isChecked
      newItem.CheckOnClick = True
      newItem.Enabled = True
      newItem.Font = mnuFont
      newItem.Name = name
      newItem.Padding = New Padding(0)
      newItem.Tag = tag
      newItem.Text = text
      newItem.TextAlign = ContentAlignment.MiddleLeft
      newItem.Width = CInt(Telbebex.Common.GraphicsHelper.MeasureString(newItem.Text, newItem.Font).Width)
      AddHandler newItem.Click, [event]
      menu.Items.Add(newItem)
   End Sub

   Protected Overridable Sub SetContextMenuForAdditionalColumn(ByVal additionalColumnName As String)
      ' Copies the strip from the first column's header to the named column, and only when the
      ' grid has columns and the first one already has a strip. The named column must already
      ' exist.
      If dgView.Columns.Count > 0 AndAlso dgView.Columns(0).HeaderCell.ContextMenuStrip IsNot Nothing Then
         dgView.Columns(additionalColumnName).HeaderCell.ContextMenuStrip = dgView.Columns(0).HeaderCell.ContextMenuStrip
      End If
   End Sub


    ''' <summary>
    ''' Both the root items and their sub-items route clicks to ContextMenu_Click. Descendants tell
    ''' them apart by Tag: a TNomenclatureContextMenu for a root, a ComboItem for a sub-item.
    ''' </summary>
    Private Sub InitializeContextMenu()
        Try
            If Not m_Nomenclature.Config.Assistant Then Exit Sub
            contextMenuList = GetContextMenu()
            If contextMenuList.Count > 0 Then
                ' this one object may have sense to move in GUI project of Nomenc...

                m_ContextMenuFastActions = New ContextMenuStrip
                For Each root As KeyValuePair(Of TNomenclatureContextMenu, List(Of ComboItem)) In contextMenuList
                    Dim mnuMain As New MIToolStripMenuItem
                    mnuMain.Alignment = ToolStripItemAlignment.Left
                    mnuMain.Font = Me.Font
                    mnuMain.Padding = New Padding(0)
                    mnuMain.Tag = root.Key
                    mnuMain.TextAlign = ContentAlignment.MiddleLeft
                    mnuMain.Width = CInt(GraphicsHelper.MeasureString(mnuMain.Text, mnuMain.Font).Width)
                    AddHandler mnuMain.MouseEnter, AddressOf ContextMenu_MouseEnter
                    AddHandler mnuMain.Click, AddressOf ContextMenu_Click
                    ' Each root key gets its caption and a permission check. Some checks only
                    ' disable the item while others hide it, and one key is shown or hidden by
                    ' country group instead of by permission.
                    Select Case root.Key
                        Case TNomenclatureContextMenu.EditRecipe
                            mnuMain.Text = "Редакция на рецепта"
                            mnuMain.Visible = UserSecurity.Security.GetControlSetting("mnuOperProductionRecipes") = PermisionType.Access
                        Case TNomenclatureContextMenu.PrintBarcodes
                            mnuMain.Text = Dictionary.GetResource("strPrintBarcodes")
                            mnuMain.Visible = UserSecurity.Security.GetControlSetting("mnuEditGoodsbtnPrintBarcodes") = PermisionType.Access
                        Case TNomenclatureContextMenu.NutritionCalculator
                            mnuMain.Text = Dictionary.GetResource("btnNutritionCalc.Text")
                            mnuMain.Visible = CountryGroup(m_Nomenclature.Config.Country, TCountryGroups.EU)
                        Case TNomenclatureContextMenu.ChangeVATGroup
                            mnuMain.Text = Dictionary.GetResource("strChangeVATGroup")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditGoodsbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangeUnitOfSale1
                            mnuMain.Text = Dictionary.GetResource("strChangeMeasure1")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditGoodsbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.MarkAsLabeled
                            mnuMain.Text = Dictionary.GetResource("strMarkAsLabeled")
                            mnuMain.Visible = CountryGroup(m_Nomenclature.Config.Country, TCountryGroups.Bulgaria)
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditGoodsbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangeState
                            mnuMain.Text = Dictionary.GetResource("strChangeState")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditGoodsbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangeType
                            mnuMain.Text = Dictionary.GetResource("strChangeType")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditGoodsbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.GroupDeleteItems
                            mnuMain.Text = Dictionary.GetResource("strGroupDeleteItems")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditGoodsbtnDelete") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangePriceGroup
                            mnuMain.Text = Dictionary.GetResource("strChangePriceGroup")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPartnersbtnEdit") = PermisionType.Access
                            ' The price-group action is also disabled for users whose level is
                            ' Normal, even when they hold the edit permission.
                            If m_Nomenclature.Config.GetActiveUserLevelAsUserLevel(m_Nomenclature.DatabaseApplication, m_Nomenclature.Config.ActiveUserID) = UserLevel.Normal Then
                                mnuMain.Enabled = False
                            End If
                        Case TNomenclatureContextMenu.ChangePartnerState
                            mnuMain.Text = Dictionary.GetResource("strChangeState")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPartnersbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangePartnerType
                            mnuMain.Text = Dictionary.GetResource("strChangeType")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPartnersbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangeDiscountPartner
                            mnuMain.Text = Dictionary.GetResource("strChangeDiscountPartner")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPartnersbtnEdit") = PermisionType.Access
                            ' A numeric text box starting at "0" and limited to 9 characters. The
                            ' Tag on its inner TextBox names the action, so the shared key handler
                            ' knows which value is being typed.
                            Dim discount As New MIToolStripTextBox("0")
                            discount.TextBox.NumbersOnly = True
                            discount.TextBox.MaxLength = 9
                            discount.TextBox.Tag = TNomenclatureContextMenu.ChangeDiscountPartner
                            AddHandler discount.KeyPress, AddressOf Me.TextBoxMenuItem_KeyPress
                            mnuMain.DropDownItems.Add(discount)
                        Case TNomenclatureContextMenu.ChangePartnerPaymentDays
                            mnuMain.Text = Dictionary.GetResource("strChangePaymentDays")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPartnersbtnEdit") = PermisionType.Access
                            ' Same pattern as the discount box, limited to 4 characters.
                            Dim paymentDayComboBoxMenuItem As New MIToolStripTextBox("0")
                            paymentDayComboBoxMenuItem.TextBox.NumbersOnly = True
                            paymentDayComboBoxMenuItem.TextBox.MaxLength = 4
                            paymentDayComboBoxMenuItem.TextBox.Tag = TNomenclatureContextMenu.ChangePartnerPaymentDays
                            AddHandler paymentDayComboBoxMenuItem.KeyPress, AddressOf Me.TextBoxMenuItem_KeyPress
                            mnuMain.DropDownItems.Add(paymentDayComboBoxMenuItem)
                        Case TNomenclatureContextMenu.DeletePartner
                            mnuMain.Text = Dictionary.GetResource("strDeletePartner")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditPartnersbtnDelete") = PermisionType.Access
                        Case TNomenclatureContextMenu.BindToObject
                            mnuMain.Text = Dictionary.GetResource("strBindToObject")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditObjectsbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangeObjectFeature
                            mnuMain.Text = Dictionary.GetResource("strChangeRegistrationObject")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditObjectsbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangeObjectState
                            mnuMain.Text = Dictionary.GetResource("strChangeState")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditObjectsbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.BindUserToObjects
                            mnuMain.Text = Dictionary.GetResource("strBindToObject")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditUsersbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.BindUserToRegistationObject
                            mnuMain.Text = Dictionary.GetResource("strChangeRegistrationObject")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditUsersbtnEdit") = PermisionType.Access
                        Case TNomenclatureContextMenu.ChangeUserStatus
                            mnuMain.Text = Dictionary.GetResource("strChangeState")
                            mnuMain.Enabled = UserSecurity.Security.GetControlSetting("mnuEditUsersbtnEdit") = PermisionType.Access
                    End Select

                    ' Each ComboItem becomes a submenu entry whose Tag is the item itself, so the
                    ' click handler receives the chosen value directly.
                    For Each mnu As ComboItem In root.Value
                        Dim mnuItem As New MIToolStripMenuItem
                        mnuItem.Text = mnu.Name
                        mnuItem.Tag = mnu
                        AddHandler mnuItem.Click, AddressOf ContextMenu_Click
                        mnuMain.DropDownItems.Add(mnuItem)
                    Next
                    m_ContextMenuFastActions.Items.Add(mnuMain)
                Next

                ' The strip is only replaced and registered when the descendant supplied at least
                ' one root action.
                components.Add(m_ContextMenuFastActions)
            End If
        Catch ex As Exception
            WriteError(ex, "NomenclaturesForm.InitializeContextMenu")
        End Try
    End Sub

    ''' <summary>
    ''' Receives key presses from the numeric text boxes in the fast-actions menu. The sender's
    ''' inner TextBox.Tag tells which action the value belongs to.
    ''' </summary>
    Protected Overridable Sub TextBoxMenuItem_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs)

    End Sub

    Protected Overridable Sub ContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
        'specific click handler in descendants
    End Sub
   ''' <summary>
   ''' Hovering a root item closes every sibling dropdown and opens this item's dropdown at its
   ''' owner's location, so only one submenu is open at a time.
   ''' </summary>
   Private Sub ContextMenu_MouseEnter(ByVal sender As Object, ByVal e As EventArgs)
      Dim mnuItem As MIToolStripMenuItem = TryCast(sender, MIToolStripMenuItem)
      If mnuItem.Owner IsNot Nothing Then
         For Each item As ToolStripMenuItem In mnuItem.Owner.Items
            item.DropDown.Hide()
         Next
         mnuItem.DropDown.Show(mnuItem.Owner.Location)
      End If
   End Sub
#End Region
#Region "OperationsSpecific"

   Private Sub InvokeEditForm(ByVal edit As Boolean)
      ' Editing needs a current row. Without one, nothing happens and Busy is never set.
      If edit AndAlso dgView.CurrentRow Is Nothing Then Exit Sub

      Busy(True)

      Dim LastSelectedCode As String
      If Not IsNothing(trvGroups.SelectedNode) Then
         ' The selected tree node's group is passed to the nomenclature, so a new record starts in
         ' that group.
         m_Nomenclature.GroupID = m_Groups.GetGroupID(trvGroups.SelectedNode)
         LastSelectedCode = CType(trvGroups.SelectedNode.Tag, String)
      Else
         'You must set this as a code of Group QO in Nomenclature !
         m_Nomenclature.GroupID = -1
         LastSelectedCode = "-1"
      End If

      If edit AndAlso dgView.CurrentRow IsNot Nothing Then m_Nomenclature.NomenclatureID = m_Nomenclature.GetID(dgView.CurrentRow.Index)
      ' LastID is the record to re-find after the dialog. It is replaced with the saved record's
      ' ID when the dialog returns OK.
      Dim LastID As Long = m_Nomenclature.NomenclatureID

      InitEditForm(edit)

      If edit Then
         m_Nomenclature.LoadNomenclature(dgView.CurrentRow.Index)
         EditForm.Action = NomenclaturesEditForm.ActionType.Edit
      Else
         EditForm.Action = NomenclaturesEditForm.ActionType.Add
      End If

      If EditForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
         LastID = m_Nomenclature.NomenclatureID
         m_Nomenclature.Config.SetupMode = True
         ' Inside SetupMode, the Weight value is added to the stored additional-column flags when
         ' they are not above Country, and the configuration is saved only when it reports
         ' changes.
         If m_Nomenclature.Config.AdditionalColumns <= TAdditionalColumns.Country Then m_Nomenclature.Config.AdditionalColumns += TAdditionalColumns.Weight
         If m_Nomenclature.Config.HasChanges Then m_Nomenclature.Config.SaveChanges(m_Nomenclature.DatabaseApplication)
         m_Nomenclature.Config.SetupMode = False
      End If

      If m_Nomenclature.HasGroups Then
         Dim LastExpNodesCode As New ArrayList
         ' The expanded-node list is cloned before the tree reloads, because reloading and
         ' expanding fire expand and collapse events that alter ExpNodesCode.
         LastExpNodesCode = CType(ExpNodesCode.Clone, ArrayList)
         Busy(True)
         ' The tree is rebuilt only when the edit form reports the Groups refresh flag.
         If (EditForm.RefreshGroups And RefreshFlags.Groups) <> 0 Then
            m_Groups.LoadTreeView(trvGroups, False)
            m_Groups.Expand(LastExpNodesCode, trvGroups)
         End If

         If EditForm.DialogResult = System.Windows.Forms.DialogResult.OK Then
            ' After OK, the node chosen in the edit form is selected, or the first root node when
            ' it chose none. After a cancel, the previous node is restored, falling back to the
            ' "-1" node.
            If Not IsNothing(EditForm.SelectedNode) Then
               trvGroups.SelectedNode = m_Groups.Find(CStr(EditForm.SelectedNode.Tag), trvGroups)
            Else
               trvGroups.SelectedNode = trvGroups.Nodes(0)
            End If
            If Not edit Then ShowDocumentsWizard()

         Else
            trvGroups.SelectedNode = m_Groups.Find(LastSelectedCode, trvGroups)
            If IsNothing(trvGroups.SelectedNode) Then trvGroups.SelectedNode = m_Groups.Find("-1", trvGroups)
         End If

         ExpNodesCode.Clear()
         ' The clone replaces the list the reload events changed, so tracking continues from the
         ' state before the dialog.
         ExpNodesCode = LastExpNodesCode
      End If

      Busy(False)
      ' A partial match on a non-zero ID clears the search label. The grid then moves to the found
      ' position, and the edit form is disposed, which is why InitEditForm must provide a new one
      ' each time.
      If m_Nomenclature.Find(LastID) = INomenclature.SearchResultsType.PartialMatch And LastID <> 0 Then lbSearch.Text = String.Empty
      CM.Position = m_Nomenclature.CMPosition
      EditForm.Dispose()

   End Sub

   'Below handlers and sub regarding the New/Edit process
   'When editing or adding a new nomenclature, node always remains selected
   Private Sub chbFilter_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbFilter.CheckedChanged
      ' Toggling the filter re-runs the current search text, if any. The view's sort string and
      ' SortColumn are saved first and restored afterwards, so the order in effect before the
      ' search is the one that stays.
      m_Nomenclature.ApplyFilter = chbFilter.Checked

      If lbSearch.Text <> "" Then
         Dim LastSort As String, LastGridSort As String
         LastSort = m_Nomenclature.NomenclatureDataSet.Tables(m_Nomenclature.TableName).DefaultView.Sort
         LastGridSort = m_Nomenclature.SortColumn
         m_Nomenclature.QuickFind(lbSearch.Text)
         CM.Position = m_Nomenclature.CMPosition
         m_Nomenclature.SortColumn = LastGridSort
         m_Nomenclature.NomenclatureDataSet.Tables(m_Nomenclature.TableName).DefaultView.Sort = LastSort
         SetSorting()
      End If

      dgView.Focus()
      dgView_RefreshGrid()
   End Sub

   'When checking the chbGroups filter and trvGroups become visible
   'set the filter back to the nomenclature record and set focus on it
   Private Sub chbGroups_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbGroups.CheckedChanged
      If Not (IsNothing(m_Nomenclature)) AndAlso m_Nomenclature.HasGroups Then
         ' The current record's ID is kept before the tree changes, so the cursor can return to it
         ' after the filter has been switched.
         m_Nomenclature.ShowGroups = chbGroups.Checked
         Busy(True)

         Dim nomenclatureID As Integer
         If dgView.Rows.GetRowCount(DataGridViewElementStates.Displayed) > 0 Then nomenclatureID = m_Nomenclature.GetID(dgView.CurrentRow.Index)

         ' Refreshes are suppressed until the tree, filter and position are all settled, then done
         ' once at the end.
         RefreshEnabled = False
         trvGroups.Visible = chbGroups.Checked
         spGroups.Visible = chbGroups.Checked

         ' Turning the groups on selects the current record's own group in the tree and filters to
         ' it. Turning them off removes the group filter.
         If chbGroups.Checked AndAlso Not dgView.CurrentRow Is Nothing Then
            m_Nomenclature.LoadNomenclature(dgView.CurrentRow.Index)
            Dim nodeCode As String = m_Groups.GetGroupCode(m_Nomenclature.GroupID)
            If nodeCode <> "" Then trvGroups.SelectedNode = m_Groups.Find(nodeCode, trvGroups)
            Dim e1 As TreeViewEventArgs
            e1 = Nothing
            ' The sender passed is chbGroups, which the tree handler's guard accepts.
            trvGroups_AfterSelect(chbGroups, e1)
         Else
            m_Nomenclature.GroupFilter = String.Empty
         End If

         ' The record is re-found only with at most one row selected, so a multi-row selection is
         ' not collapsed.
         If dgView.SelectedRows.Count <= 1 AndAlso dgView.Rows.GetRowCount(DataGridViewElementStates.Displayed) > 0 Then
            m_Nomenclature.Find(nomenclatureID)
            CM.Position = m_Nomenclature.CMPosition
         End If

            dgView.Focus()
         RefreshEnabled = True
         dgView_RefreshGrid()
         Busy(False)
      End If
   End Sub

   Private Sub chbFilter_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles chbFilter.Click
      dgView.Focus()
   End Sub

   Private Sub GetButtonPermission()
      ' Each key is the MenuPermission prefix plus the button's Name. The result is stored under
      ' that button's enum index.
      Me.ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnLocator) = UserSecurity.Security.GetControlSetting(m_menuPermission & Me.btnLocator.Name)
      Me.ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnNew) = UserSecurity.Security.GetControlSetting(m_menuPermission & Me.btnNew.Name)
      Me.ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnEdit) = UserSecurity.Security.GetControlSetting(m_menuPermission & Me.btnEdit.Name)
      Me.ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnDelete) = UserSecurity.Security.GetControlSetting(m_menuPermission & Me.btnDelete.Name)
      Me.ButtonPermission(Nomenclatures.NomenclaturesForm.Button.btnPrint) = UserSecurity.Security.GetControlSetting(m_menuPermission & Me.btnPrint.Name)
   End Sub

   'When selecting another node we want to show the right related nomenclature records
   Private Sub trvGroups_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvGroups.AfterSelect
      ' The handler runs when the tree is visible, or when an MICheckBox triggers it directly. It
      ' is skipped while m_Groups.bClearBegin is True.
      If Not (Not trvGroups.Visible And Not TypeOf (sender) Is MICheckBox) Then

         If Not m_Groups.bClearBegin Then

            Dim NomenclatureID As Integer
            Dim groupID As Integer
            If dgView.Rows.Count > 0 Then
               NomenclatureID = m_Nomenclature.GetID(dgView.CurrentRow.Index)
            End If
            If Not IsNothing(trvGroups.SelectedNode) Then
               groupID = m_Groups.GetGroupID(trvGroups.SelectedNode)
            End If
            ' With no node selected, or a group ID of 0, the filter becomes "GroupID=-1".
            If groupID = 0 Then groupID = -1

               m_Nomenclature.GroupFilter = "GroupID=" & CStr(groupID)

               ' With search text present, the search is re-run inside the new group while keeping
               ' the sort from before, the same way chbFilter_CheckedChanged does.
               If lbSearch.Text <> "" Then
                  Dim LastSort As String, LastGridSort As String
                  LastSort = m_Nomenclature.NomenclatureDataSet.Tables(m_Nomenclature.TableName).DefaultView.Sort
                  LastGridSort = m_Nomenclature.SortColumn
               m_Nomenclature.QuickFind(lbSearch.Text)
               CM.Position = m_Nomenclature.CMPosition
               m_Nomenclature.SortColumn = LastGridSort
               m_Nomenclature.NomenclatureDataSet.Tables(m_Nomenclature.TableName).DefaultView.Sort = LastSort
               SetSorting()
            End If

            dgView_RefreshGrid()
         End If

      End If
   End Sub

   'When expanding a node we have to keep track of the expansion status of the tree
   Private Sub trvGroups_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvGroups.AfterExpand
      ' ArrayList allows duplicate tags here, and Remove in the collapse handler deletes only the
      ' first match, so paired expand and collapse events keep the list balanced.
      ExpNodesCode.Add(e.Node.Tag)
   End Sub

   Private Sub trvGroups_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvGroups.AfterCollapse
      ExpNodesCode.Remove(e.Node.Tag)
   End Sub

   ''' <summary>
   ''' Accepts whatever effect the source allows, which is Move for drags started from the grid.
   ''' </summary>
   Private Sub trvGroups_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvGroups.DragEnter
      ' "Autoset" effect
      e.Effect = e.AllowedEffect
   End Sub

   Private Sub trvGroups_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvGroups.DragOver
      'get mouse coordinates and show them in node
      Dim targetPoint As Point = trvGroups.PointToClient(New Point(e.X, e.Y))
      ' Selecting the node under the cursor fires AfterSelect, so the grid is refiltered to each
      ' group as the drag passes over it.
      If Not IsNothing(trvGroups.GetNodeAt(targetPoint)) Then
         trvGroups.SelectedNode = trvGroups.GetNodeAt(targetPoint)
      End If
   End Sub

   Private Sub trvGroups_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles trvGroups.DragDrop
      Dim targetNode As TreeNode
      Dim decision As Integer

      ' A value of 0 asks with Yes, No or Cancel plus a don't-ask-again box, and 1 moves without
      ' asking. Drags are never started under 2, and any other value only runs the SearchFilter
      ' step below.
      decision = m_Nomenclature.Config.DropConfirmation
      'get mouse coordinates and show them in node
      Dim dropPoint As Point = trvGroups.PointToClient(New Point(e.X, e.Y))
      If Not IsNothing(trvGroups.GetNodeAt(dropPoint)) Then
         If decision = 0 Then
            Dim reply As MIMessageBox.DialogResult = MIMessageBox.Show(DropConfirmationQuestion, HelpKeyword, Telbebex.Controls.MIMessageBox.MIMessageBoxButtons.YesNoCancel, Telbebex.Controls.MIMessageBox.MIMessageBoxIcon.Question, Dictionary.GetResource("strDontAskMeAgain"), False)
            Select Case reply
               Case Telbebex.Controls.MIMessageBox.DialogResult.Yes
                  ' Yes moves the rows and, with the box ticked, stores 1 so later drops skip the
                  ' prompt. No only stores 2 when the box is ticked. Cancel does nothing.
                  If Telbebex.Controls.MIMessageBox.CheckBoxChecked Then m_Nomenclature.Config.DropConfirmation = 1
                  ' The configuration is saved on both Yes and No, whether or not the box was
                  ' ticked.
                  m_Nomenclature.Config.SaveChanges(m_Nomenclature.DatabaseApplication)
                  Dim p As Point = trvGroups.PointToClient(New Point(e.X, e.Y))
                  targetNode = trvGroups.GetNodeAt(p)
                  ChangeGroupOnDragDrop(e, targetNode)
                  dgView_RefreshGrid()
               Case Telbebex.Controls.MIMessageBox.DialogResult.No
                  If Telbebex.Controls.MIMessageBox.CheckBoxChecked Then m_Nomenclature.Config.DropConfirmation = 2
                  m_Nomenclature.Config.SaveChanges(m_Nomenclature.DatabaseApplication)
            End Select
         ElseIf decision = 1 Then
            Dim p As Point = trvGroups.PointToClient(New Point(e.X, e.Y))
            targetNode = trvGroups.GetNodeAt(p)
            ChangeGroupOnDragDrop(e, targetNode)
            dgView_RefreshGrid()
         End If
         Dim FilterString As String = m_Nomenclature.SearchFilter
         ' The SearchFilter setter runs twice, first with a LIKE '%' pattern on Code and then with
         ' the previous value, so the filter ends up unchanged.
         m_Nomenclature.SearchFilter = "Code LIKE '%'"
         m_Nomenclature.SearchFilter = FilterString
      End If
   End Sub

#End Region

   End Class
End Namespace
