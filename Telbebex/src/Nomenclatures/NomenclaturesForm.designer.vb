Namespace Nomenclatures
Partial Class NomenclaturesForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            RemoveHandler Me.Load, AddressOf NomenclaturesForm_Load
            RemoveHandler Me.Closing, AddressOf NomenclaturesForm_Closing
            RemoveHandler Me.KeyPress, AddressOf NomenclaturesForm_KeyPress
            RemoveHandler Me.btnLocator.Click, AddressOf Me.btnLocator_Click
            RemoveHandler Me.btnNew.Click, AddressOf btnNew_Click
            RemoveHandler Me.btnEdit.Click, AddressOf Me.btnEdit_Click
            RemoveHandler Me.btnOK.Click, AddressOf Me.btnOK_Click
            RemoveHandler Me.btnDelete.Click, AddressOf Me.btnDelete_Click
            RemoveHandler Me.dgView.CellMouseDown, AddressOf Me.dgView_CellMouseDown
            RemoveHandler Me.dgView.CellMouseUp, AddressOf Me.dgView_CellMouseUp
            RemoveHandler Me.dgView.CellMouseMove, AddressOf Me.dgView_CellMouseMove
            RemoveHandler Me.dgView.QueryContinueDrag, AddressOf Me.dgView_QueryContinueDrag
            RemoveHandler Me.dgView.CellDoubleClick, AddressOf Me.dgView_CellDoubleClick
            RemoveHandler Me.dgView.ColumnHeaderMouseClick, AddressOf Me.dgView_ColumnHeaderMouseClick
            RemoveHandler Me.chbFilter.CheckedChanged, AddressOf Me.chbFilter_CheckedChanged
            RemoveHandler Me.chbGroups.CheckedChanged, AddressOf Me.chbGroups_CheckedChanged
            RemoveHandler Me.chbFilter.Click, AddressOf Me.chbFilter_Click
            'TreeView Events
            RemoveHandler Me.trvGroups.AfterSelect, AddressOf Me.trvGroups_AfterSelect
            RemoveHandler Me.trvGroups.AfterExpand, AddressOf Me.trvGroups_AfterExpand
            RemoveHandler Me.trvGroups.AfterCollapse, AddressOf Me.trvGroups_AfterCollapse
            RemoveHandler Me.trvGroups.DragEnter, AddressOf Me.trvGroups_DragEnter
            RemoveHandler Me.trvGroups.DragOver, AddressOf Me.trvGroups_DragOver
            RemoveHandler Me.trvGroups.DragDrop, AddressOf Me.trvGroups_DragDrop

            For Each ctx As ToolStripMenuItem In Me.m_ContextMenuFastActions.Items
                RemoveHandler ctx.Click, AddressOf Me.ContextMenu_Click
                RemoveHandler ctx.MouseEnter, AddressOf Me.ContextMenu_MouseEnter
                For Each obj As Object In ctx.DropDownItems
                    If TypeOf obj Is ToolStripDropDownItem Then
                        RemoveHandler CType(obj, ToolStripDropDownItem).Click, AddressOf Me.ContextMenu_Click
                        RemoveHandler CType(obj, ToolStripDropDownItem).MouseEnter, AddressOf Me.ContextMenu_MouseEnter
                    End If
                    If TypeOf obj Is MIToolStripTextBox Then
                        RemoveHandler CType(obj, MIToolStripTextBox).KeyPress, AddressOf Me.TextBoxMenuItem_KeyPress
                    End If
                Next
            Next
            For Each ctxHeader As ToolStripMenuItem In Me.m_ContextMenuHeader.Items
                RemoveHandler ctxHeader.Click, AddressOf Me.HeaderContextMenu_Click
            Next
            Me.m_ContextMenuFastActions.Items.Clear()
            Me.m_ContextMenuFastActions = Nothing

            Me.m_ContextMenuHeader.Items.Clear()
            Me.m_ContextMenuHeader = Nothing

            Me.trvGroups.Dispose()
            Me.trvGroups = Nothing
            Me.contextMenuList.Clear()
            Me.contextMenuList = Nothing

            If Me.m_Groups IsNot Nothing Then
                Me.m_Groups.Dispose()
                Me.m_Groups = Nothing
            End If
            If Not Me.m_colsAdvancedSearch Is Nothing Then Me.m_colsAdvancedSearch = Nothing
            Me.m_CM = Nothing
            Me.components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Protected WithEvents chbGroups As Telbebex.Controls.MICheckBox
    Protected WithEvents lbSearchText As Telbebex.Controls.MILabel
    Protected WithEvents btnOK As Telbebex.Controls.MIButton
    Protected WithEvents chbFilter As Telbebex.Controls.MICheckBox
    Protected WithEvents btnPrint As Telbebex.Controls.MIButton
    Protected WithEvents btnDelete As Telbebex.Controls.MIButton
    Protected WithEvents btnEdit As Telbebex.Controls.MIButton
    Protected WithEvents btnNew As Telbebex.Controls.MIButton
    Protected WithEvents btnCancel As Telbebex.Controls.MIButton
    Protected WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Protected WithEvents lbShortcuts As Telbebex.Controls.MILabel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NomenclaturesForm))
        Me.chbGroups = New Telbebex.Controls.MICheckBox
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.lbShortcuts = New Telbebex.Controls.MILabel
        Me.lbSearchText = New Telbebex.Controls.MILabel
        Me.btnOK = New Telbebex.Controls.MIButton
        Me.chbFilter = New Telbebex.Controls.MICheckBox
        Me.lbSearch = New Telbebex.Controls.MILabel
        Me.btnPrint = New Telbebex.Controls.MIButton
        Me.btnDelete = New Telbebex.Controls.MIButton
        Me.btnEdit = New Telbebex.Controls.MIButton
        Me.btnNew = New Telbebex.Controls.MIButton
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.pnlContainer = New Telbebex.Controls.MIPanel
        Me.dgView = New Telbebex.Controls.MIDataGridView
        Me.spGroups = New Telbebex.Controls.MISplitter
        Me.trvGroups = New Telbebex.Nomenclatures.MITreeView
        Me.btnLocator = New Telbebex.Controls.MIButton
        Me.chbShowAll = New Telbebex.Controls.MICheckBox
        Me.pnlContainer.SuspendLayout()
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'chbGroups
        '
        resources.ApplyResources(Me.chbGroups, "chbGroups")
        Me.chbGroups.Checked = True
        Me.chbGroups.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbGroups.Name = "chbGroups"
        '
        'lbShortcuts
        '
        resources.ApplyResources(Me.lbShortcuts, "lbShortcuts")
        Me.lbShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbShortcuts.Name = "lbShortcuts"
        '
        'lbSearchText
        '
        resources.ApplyResources(Me.lbSearchText, "lbSearchText")
        Me.lbSearchText.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearchText.Name = "lbSearchText"
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.IsComboButton = False
        Me.btnOK.Name = "btnOK"
        '
        'chbFilter
        '
        resources.ApplyResources(Me.chbFilter, "chbFilter")
        Me.chbFilter.Name = "chbFilter"
        '
        'lbSearch
        '
        resources.ApplyResources(Me.lbSearch, "lbSearch")
        Me.lbSearch.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lbSearch.Name = "lbSearch"
        '
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.IsComboButton = False
        Me.btnPrint.Name = "btnPrint"
        '
        'btnDelete
        '
        resources.ApplyResources(Me.btnDelete, "btnDelete")
        Me.btnDelete.IsComboButton = False
        Me.btnDelete.Name = "btnDelete"
        '
        'btnEdit
        '
        resources.ApplyResources(Me.btnEdit, "btnEdit")
        Me.btnEdit.IsComboButton = False
        Me.btnEdit.Name = "btnEdit"
        '
        'btnNew
        '
        resources.ApplyResources(Me.btnNew, "btnNew")
        Me.btnNew.IsComboButton = False
        Me.btnNew.Name = "btnNew"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Name = "btnCancel"
        '
        'pnlContainer
        '
        resources.ApplyResources(Me.pnlContainer, "pnlContainer")
        Me.pnlContainer.BackColor = System.Drawing.SystemColors.Control
        Me.pnlContainer.Controls.Add(Me.dgView)
        Me.pnlContainer.Controls.Add(Me.spGroups)
        Me.pnlContainer.Controls.Add(Me.trvGroups)
        Me.pnlContainer.Name = "pnlContainer"
        '
        'dgView
        '
        Me.dgView.AllowUserToAddRows = False
        Me.dgView.AllowUserToDeleteRows = False
        resources.ApplyResources(Me.dgView, "dgView")
        Me.dgView.Name = "dgView"
        Me.dgView.ReadOnly = True
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.General
        '
        'spGroups
        '
        Me.spGroups.BackColor = System.Drawing.SystemColors.Control
        resources.ApplyResources(Me.spGroups, "spGroups")
        Me.spGroups.Name = "spGroups"
        Me.spGroups.TabStop = False
        '
        'trvGroups
        '
        Me.trvGroups.AllowDrop = True
        resources.ApplyResources(Me.trvGroups, "trvGroups")
        Me.trvGroups.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawText
        Me.trvGroups.ItemHeight = 16
        Me.trvGroups.Name = "trvGroups"
        Me.trvGroups.Sorted = True
        '
        'btnLocator
        '
        resources.ApplyResources(Me.btnLocator, "btnLocator")
        Me.btnLocator.IsComboButton = False
        Me.btnLocator.Name = "btnLocator"
        '
        'chbShowAll
        '
        resources.ApplyResources(Me.chbShowAll, "chbShowAll")
        Me.chbShowAll.Name = "chbShowAll"
        '
        'NomenclaturesForm
        '
        Me.AcceptButton = Me.btnOK
        resources.ApplyResources(Me, "$this")
        Me.CancelButton = Me.btnCancel
        Me.Controls.Add(Me.chbShowAll)
        Me.Controls.Add(Me.lbSearchText)
        Me.Controls.Add(Me.chbGroups)
        Me.Controls.Add(Me.lbShortcuts)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.chbFilter)
        Me.Controls.Add(Me.lbSearch)
        Me.Controls.Add(Me.btnPrint)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnEdit)
        Me.Controls.Add(Me.btnNew)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.pnlContainer)
        Me.Controls.Add(Me.btnLocator)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.Name = "NomenclaturesForm"
        Me.pnlContainer.ResumeLayout(False)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents trvGroups As MITreeView
    Protected WithEvents dgView As Telbebex.Controls.MIDataGridView
    Protected WithEvents spGroups As Telbebex.Controls.MISplitter
    Protected WithEvents pnlContainer As Telbebex.Controls.MIPanel
    Protected WithEvents lbSearch As Telbebex.Controls.MILabel
    Protected WithEvents btnLocator As Telbebex.Controls.MIButton
    Protected WithEvents chbShowAll As Telbebex.Controls.MICheckBox
End Class
End Namespace
