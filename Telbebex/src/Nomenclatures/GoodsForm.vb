Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Nomenclatures

    ''' <summary>
    ''' The goods list: the goods of the group chosen in the tree, quick find by code or name, the
    ''' locator, new/edit/delete (a good in use is hidden instead), drag to another group, print, and
    ''' the fast actions of the context menu on the selected goods.
    ''' </summary>
    Public Class GoodsForm
        Inherits NomenclaturesForm

        ''' <summary>
        ''' Holds the same Goods object as the base's NomenclatureClass, but typed so that
        ''' goods-only members such as SortColumn, ChangeGroup and Hide can be reached.
        ''' </summary>
        Private m_Goods As Goods
        Private m_GoodsEditForm As GoodsEditForm

        ''' <summary>
        ''' The base sees the edit form only as a NomenclaturesEditForm. The setter casts it back,
        ''' so assigning an edit form of any other class throws InvalidCastException.
        ''' </summary>
        Protected Overrides Property EditForm() As NomenclaturesEditForm
            Get
                Return m_GoodsEditForm
            End Get
            Set(ByVal value As NomenclaturesEditForm)
                m_GoodsEditForm = CType(value, GoodsEditForm)
            End Set
        End Property

        ''' <param name="goodsClass">The loaded goods.</param>
        ''' <param name="multiSelection">True if several rows may be selected.</param>
        ''' <param name="inOperation">True when an operation picks goods with the form.</param>
        Public Sub New(ByVal goodsClass As Goods, ByVal multiSelection As Boolean, ByVal inOperation As Boolean)
            MyBase.New()
            NomenclatureClass = goodsClass
            m_Goods = goodsClass
            ' GetSelectedNomenclatures and the context-menu actions both act on every selected
            ' row, so this flag decides whether they handle one good or several.
            dgView.MultiSelect = multiSelection
            InvokedFromOperation = inOperation
            MenuPermission = "mnuEditGoods"
            Name = "GoodsForm"
            ' Setting Checked raises CheckedChanged only if the value actually changes. Even then,
            ' chbShowAll_CheckedChanged reloads only while FirstTime is True.
            chbShowAll.Checked = m_Goods.ShowAllItems
            Dictionary.ApplyResources(Me)
        End Sub

        Private Sub GoodsForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
            ' The search label starts empty each time the form loads.
            lbSearch.Text = String.Empty
        End Sub

        ''' <summary>
        ''' For each column, the first argument is both the column Name and the bound property, and
        ''' the second is the resource key for the header. In fill mode the weights 15, 45, 20, 10
        ''' and 15 add up to 105, so Name gets about 43% of the width. Only the price column has a
        ''' format, taken from the configured price format.
        ''' </summary>
        Protected Overrides Sub CreateNomenclatureColumns()
            AddColumn("Code", "strCode", 15, DataGridViewContentAlignment.MiddleLeft, String.Empty)
            AddColumn("Name", "strName", 45, DataGridViewContentAlignment.MiddleLeft, String.Empty)
            AddColumn("Barcode1", "strBarcode", 20, DataGridViewContentAlignment.MiddleLeft, String.Empty)
            AddColumn("Measure1", "strMeasure", 10, DataGridViewContentAlignment.MiddleLeft, String.Empty)
            AddColumn("PriceOut", "strPrice", 15, DataGridViewContentAlignment.MiddleRight, m_Goods.Config.StringFormatPrice)
        End Sub

        ''' <summary>
        ''' Every grid column is read-only and at least 40 pixels wide. Its Name matches its
        ''' DataPropertyName, which is how SortByColumn and btnDelete_Click look columns up by name.
        ''' </summary>
        Private Sub AddColumn(ByVal dataProperty As String, ByVal headerKey As String, ByVal fillWeight As Integer, ByVal alignment As DataGridViewContentAlignment, ByVal format As String)
            Dim column As New MIDataGridViewTextBoxColumn()
            column.Name = dataProperty
            column.DataPropertyName = dataProperty
            column.HeaderText = Dictionary.GetResource(headerKey)
            column.MinimumWidth = 40
            column.FillWeight = fillWeight
            column.DefaultCellStyle.Alignment = alignment
            column.DefaultCellStyle.Format = format
            column.ReadOnly = True
            dgView.Columns.Add(column)
        End Sub

        ''' <summary>
        ''' Each of the five search columns copies its header from the grid column of the same name.
        ''' Catalog1 has no grid column, so it first takes the Name header and is then given the
        ''' strCatalog text. This relies on CreateNomenclatureColumns having already added a Name
        ''' column.
        ''' </summary>
        Protected Overrides Sub SetAdvancedSearchColumns()
            Dim columns As New ArrayList
            For Each dataProperty As String In New String() {"Code", "Name", "Barcode1", "Catalog1", "Measure1"}
                Dim column As New MIDataGridViewTextBoxColumn()
                column.Name = dataProperty
                column.DataPropertyName = dataProperty
                column.HeaderText = dgView.Columns.Item(If(dgView.Columns.Contains(dataProperty), dataProperty, "Name")).HeaderText
                If dataProperty = "Catalog1" Then column.HeaderText = Dictionary.GetResource("strCatalog")
                ' Name gets 220 pixels and every other search column gets 90.
                column.Width = If(dataProperty = "Name", 220, 90)
                columns.Add(column)
            Next
            ' ToArray with the element type builds a real DataGridViewColumn array, which the
            ' CType can then cast.
            colsAdvancedSearch = CType(columns.ToArray(GetType(DataGridViewColumn)), DataGridViewColumn())
        End Sub

        Protected Overrides Sub InitEditForm(ByVal edit As Boolean)
            ' A new edit form is built on every call. With edit False, the base constructor zeroes
            ' the ID of the good that is current in m_Goods.
            m_GoodsEditForm = New GoodsEditForm(m_Goods, GroupsClass, edit)
        End Sub

        ''' <summary>
        ''' Walks the selected rows from last to first. LoadNomenclature makes each row the current
        ''' good, and that good is read at once, because loading the next row replaces it.
        ''' </summary>
        Protected Overrides Sub GetSelectedNomenclatures()
            SelectedNomenclatures.Clear()
            For i As Integer = dgView.SelectedRows.Count - 1 To 0 Step -1
                m_Goods.LoadNomenclature(dgView.SelectedRows(i).Index)
                SelectedNomenclatures.Add(m_Goods.Good)
            Next
        End Sub

        Protected Overrides Sub SerializationRestore()
            ' Restore and SerializationSave must use the same file name and the same controls, or
            ' the saved state will not match what is read back.
            Serialization.Restore("Goods.dat", Me, chbFilter, chbGroups)
        End Sub

        Protected Overrides Sub SerializationSave()
            Serialization.Save("Goods.dat", Me, chbFilter, chbGroups)
        End Sub

        Protected Overrides Sub InitHelp()
            ' The help keyword is the toolbar resource text returned by HelpKeyword.
            SetHelpKeyword(Me, HelpKeyword())
        End Sub

        ''' <summary>
        ''' Sorts by the clicked column when the goods know that sort; the current good stays current.
        ''' </summary>
        Protected Overrides Sub SortByColumn(ByVal columnIndex As Integer, Optional ByVal columnName As String = "")
            ' Only the listed columns change the sort; a click on any other column leaves the
            ' current sort in place. The column name is passed on as the sort key, except that
            ' Barcode1 becomes BarCode1: clicking Barcode1 sets SortColumn to "BarCode1", and
            ' clicking Name sets "Name".
            Select Case columnName
                Case "Code", "Name", "Measure1", "PriceOut", "BarCode1", "Barcode1"
                    m_Goods.SortColumn = If(columnName = "Barcode1", "BarCode1", columnName)
                    SetSorting()
            End Select
        End Sub

        ''' <summary>
        ''' Keeps the same good current after the sort. Its ID is read from the row that was
        ''' current, Find locates that ID in the newly sorted list, and the currency manager moves
        ''' to the position Find reports. Nothing happens while AvoidSort is set or when no row is
        ''' current.
        ''' </summary>
        Protected Overrides Sub SetSorting()
            If AvoidSort OrElse dgView.CurrentRow Is Nothing Then Exit Sub
            m_Goods.Find(m_Goods.GetID(dgView.CurrentRow.Index))
            CM.Position = m_Goods.CMPosition
        End Sub

        ''' <summary>
        ''' The dragged goods go into the group they were dropped on.
        ''' </summary>
        Protected Overrides Sub ChangeGroupOnDragDrop(ByVal e As DragEventArgs, ByVal targetNode As TreeNode)
            ' A drop is handled only when it lands on a tree node and carries an Integer array of
            ' good IDs. Each dragged good is then moved into that node's group.
            If targetNode Is Nothing OrElse Not e.Data.GetDataPresent(GetType(Integer())) Then Exit Sub
            Dim groupID As Integer = GroupsClass.GetGroupID(targetNode)
            For Each goodID As Integer In CType(e.Data.GetData(GetType(Integer())), Integer())
                m_Goods.ChangeGroup(goodID, groupID)
            Next
        End Sub

        ''' <summary>
        ''' The default good (ID 1) stays; a good used in operations may only be hidden.
        ''' </summary>
        Protected Overrides Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs)
            If dgView.CurrentRow Is Nothing Then Exit Sub
            ' The ID and name are read from the grid row first, and Find then makes that good
            ' current, which IsUsed and the base delete work on.
            Dim goodID As Integer = m_Goods.GetID(dgView.CurrentRow.Index)
            Dim goodName As String = dgView.CurrentRow.Cells("Name").Value.ToString()
            m_Goods.Find(goodID)
            ' The good with ID 1 is never deleted or hidden; the user only gets a warning.
            If goodID = 1 Then
                MIMessageBox.Show(DeleteServiceAllert(), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            ElseIf m_Goods.IsUsed() <> TDatabase.dbsNone Then
                If MIMessageBox.Show(GetResStringWithParams(IsUsedAllert(), goodName), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                    HideNomenclature()
                End If
            ElseIf MIMessageBox.Show(GetResStringWithParams(DeleteQuestion(), goodName), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.Yes Then
                MyBase.btnDelete_Click(sender, e)
            End If
            ' The grid is refreshed on every path, including the ID 1 warning and a No answer.
            dgView_RefreshGrid()
            dgView.Focus()
        End Sub

        Private Sub chbShowAll_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles chbShowAll.CheckedChanged
            If Not FirstTime Then Exit Sub
            Busy(True)
            ' Reloads the goods with the new Show all value while keeping ShowAvailableItems. The
            ' grid is then rebound and m_CM is taken from the new data source, because the old
            ' currency manager belonged to the replaced list.
            m_Goods.Load(chbShowAll.Checked, m_Goods.ShowAvailableItems)
            dgView.DataSource = m_Goods.GetDataSource()
            m_CM = CType(dgView.BindingContext(dgView.DataSource), CurrencyManager)
            dgView_RefreshGrid()
            Busy(False)
        End Sub

#Region "Fast actions"
        ''' <summary>
        ''' Each submenu item is a ComboItem whose value is the new setting and whose Type is the
        ''' action's enum name. ContextMenu_Click parses that Type back into the action.
        ''' </summary>
        Protected Overrides Function GetContextMenu() As Dictionary(Of TNomenclatureContextMenu, List(Of ComboItem))
            Dim menu As New Dictionary(Of TNomenclatureContextMenu, List(Of ComboItem))

            Dim vatGroups As New List(Of ComboItem)
            ' One item per VAT group, in ID order. The text is the name followed by the
            ' percentage: a group named Reduced with VATValue 9 reads "Reduced (9%)".
            Using reader As IDataReader = m_Goods.DatabaseReplication.ExecuteReader("SELECT ID, Name, VATValue FROM vatgroups ORDER BY ID")
                While reader.Read()
                    vatGroups.Add(New ComboItem(CInt(reader("ID")), reader("Name").ToString() & " (" & reader("VATValue").ToString() & "%)", TNomenclatureContextMenu.ChangeVATGroup.ToString()))
                End While
            End Using
            menu.Add(TNomenclatureContextMenu.ChangeVATGroup, vatGroups)

            Dim states As New List(Of ComboItem)
            ' The item values are their positions: 0 for available, 1 for frequently used, 2 for
            ' discontinued. ContextMenu_Click turns 1 and 2 into the IsVeryUsed and Discontinued
            ' flags.
            For Each key As String In New String() {"strStateAvailable", "strStateFrequentlyUsedItem", "strStateDiscontinued"}
                states.Add(New ComboItem(states.Count, Dictionary.GetResource(key), TNomenclatureContextMenu.ChangeState.ToString()))
            Next
            menu.Add(TNomenclatureContextMenu.ChangeState, states)

            Dim types As New List(Of ComboItem)
            ' One item per GoodType value. Its text comes from the resource key "strType" followed
            ' by the enum member's name.
            For Each t As Integer In [Enum].GetValues(GetType(GoodType))
                types.Add(New ComboItem(t, Dictionary.GetResource("strType" & CType(t, GoodType).ToString()), TNomenclatureContextMenu.ChangeType.ToString()))
            Next
            menu.Add(TNomenclatureContextMenu.ChangeType, types)

            ' Group delete has no sub-items. Its menu item is recognised in ContextMenu_Click by
            ' its TNomenclatureContextMenu tag.
            menu.Add(TNomenclatureContextMenu.GroupDeleteItems, New List(Of ComboItem))
            Return menu
        End Function

        ''' <summary>
        ''' A sub-item carries its action in the ComboItem's Type and the new value in its Value; the
        ''' group delete item carries its action itself.
        ''' </summary>
        Protected Overrides Sub ContextMenu_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim item As MIToolStripMenuItem = TryCast(sender, MIToolStripMenuItem)
            If item Is Nothing OrElse item.Tag Is Nothing Then Exit Sub

            ' The IDs of all selected rows are collected before any good is changed.
            Dim goodIDs As New List(Of Integer)
            For Each row As DataGridViewRow In dgView.SelectedRows
                goodIDs.Add(m_Goods.GetID(row.Index))
            Next

            If TypeOf item.Tag Is ComboItem Then
                Dim choice As ComboItem = CType(item.Tag, ComboItem)
                Dim action As TNomenclatureContextMenu
                ' If the Type does not name an action, nothing is changed.
                If Not [Enum].TryParse(choice.Type, action) Then Exit Sub
                Busy(True)
                For Each goodID As Integer In goodIDs
                    ' The good with ID 1 keeps its state, but its VAT group and type can still be
                    ' changed.
                    If goodID = 1 AndAlso action = TNomenclatureContextMenu.ChangeState Then Continue For
                    m_Goods.Find(goodID)
                    Dim g As TGood = m_Goods.Good
                    Select Case action
                        Case TNomenclatureContextMenu.ChangeVATGroup
                            g.VATGroupID = choice.Value
                            ' Besides the group ID, the good gets the group's rate as a fraction:
                            ' the query divides the table's percentage by 100.
                            g.VATValue = CDbl(m_Goods.DatabaseReplication.ExecuteScalar("SELECT VATValue / 100 FROM vatgroups WHERE ID = ?", choice.Value))
                        Case TNomenclatureContextMenu.ChangeState
                            ' Both flags come from one value. 0 clears both, 1 sets only
                            ' IsVeryUsed, and 2 sets only Discontinued.
                            g.IsVeryUsed = (choice.Value = 1)
                            g.Discontinued = (choice.Value = 2)
                        Case TNomenclatureContextMenu.ChangeType
                            g.Type = CType(choice.Value, GoodType)
                    End Select
                    ' The changed good is written back as the current good, and Edit saves it.
                    m_Goods.Good = g
                    m_Goods.Edit()
                Next
                Busy(False)
            ElseIf TypeOf item.Tag Is TNomenclatureContextMenu AndAlso CType(item.Tag, TNomenclatureContextMenu) = TNomenclatureContextMenu.GroupDeleteItems Then
                ' Stops when no row is selected or the user does not answer Yes. The question
                ' shows how many goods are selected.
                If goodIDs.Count = 0 OrElse MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strGroupDeleteItemsQuestion"), goodIDs.Count.ToString()), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) <> MIMessageBox.DialogResult.Yes Then Exit Sub
                Busy(True)
                For Each goodID As Integer In goodIDs
                    ' The good with ID 1 is skipped without a message. Goods in use are hidden and
                    ' the rest are deleted, following the same rule as btnDelete_Click.
                    If goodID = 1 Then Continue For
                    m_Goods.Find(goodID)
                    If m_Goods.IsUsed() <> TDatabase.dbsNone Then
                        m_Goods.Hide()
                    Else
                        m_Goods.Delete()
                    End If
                Next
                Busy(False)
            Else
                ' Any other tag changes nothing and causes no refresh.
                Exit Sub
            End If

            ' GroupFilter is assigned its own value so that its setter runs again after the
            ' changes, before the grid is refreshed.
            m_Goods.GroupFilter = m_Goods.GroupFilter
            dgView.Refresh()
            dgView_RefreshGrid()
        End Sub
#End Region

#Region "Messages"
        ''' <summary>
        ''' The functions below return the goods' own resource texts for the messages the shared
        ''' nomenclature code shows: delete question, default-good warning, in-use warning and drop
        ''' confirmation.
        ''' </summary>
        Protected Overrides Function DeleteQuestion() As String
            Return Dictionary.GetResource("strDeleteGoodQuestion")
        End Function

        Protected Overrides Function HelpKeyword() As String
            Return Dictionary.GetResource("strGoodsToolbar")
        End Function

        Protected Overrides Function DeleteServiceAllert() As String
            Return Dictionary.GetResource("strServiceErrorGood")
        End Function

        Protected Overrides Function IsUsedAllert() As String
            Return Dictionary.GetResource("strGoodIsUsed")
        End Function

        Protected Overrides Function DropConfirmationQuestion() As String
            Return Dictionary.GetResource("strDropConfirmationGoods")
        End Function
#End Region

    End Class

End Namespace
