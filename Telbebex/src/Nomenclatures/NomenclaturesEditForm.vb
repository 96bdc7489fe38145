Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Nomenclatures

    ''' <summary>
    ''' What the list screen must reload after its edit form closes.
    ''' </summary>
    <Flags()> _
    Public Enum RefreshFlags
        ''' <summary>
        ''' Flag values. ReloadGroups adds Groups to the form's flags with Or.
        ''' </summary>
        None = 0
        Groups = 1
    End Enum

    ''' <summary>
    ''' The add/edit dialog of a nomenclature: the descendant's tabs, the groups tab with its tree and
    ''' group buttons, Save and Cancel. Save runs ValidateFields (the controls into the record),
    ''' ValidateData (checks against the database), the nomenclature's Validate, then Add or Edit,
    ''' then AfterSave.
    ''' </summary>
    Public Class NomenclaturesEditForm
        Inherits MIForm

        ''' <summary>
        ''' New is only another name for Add; both are 0 and Edit is 1.
        ''' </summary>
        Public Enum ActionType
            Add
            [New] = Add
            Edit
        End Enum

        Private components As System.ComponentModel.IContainer
        Protected WithEvents tabNomenclatures As MITabControl
        Protected WithEvents tbpGroups As TabPage
        Protected WithEvents trvGroups As MITreeView
        Protected WithEvents btnNewGroup As MIButton
        Protected WithEvents btnEditGroup As MIButton
        Protected WithEvents btnDeleteGroup As MIButton
        Protected WithEvents btnSave As MIButton
        Protected WithEvents btnCancel As MIButton
        Protected WithEvents TelbebexToolTip As ToolTip

        Private m_Action As ActionType
        Private m_Nomenclature As Nomenclature
        Private m_GroupsClass As Groups
        Private m_RefreshGroups As RefreshFlags
        ''' <summary>
        ''' The group chosen when the form closed (Mono's tree forgets it with its window).
        ''' </summary>
        Private m_SelectedNode As TreeNode
        ''' <summary>
        ''' Holds the Tag codes of the expanded nodes. AfterExpand adds a code, AfterCollapse
        ''' removes it, and ReloadGroups expands those groups again after rebuilding the tree.
        ''' </summary>
        Protected ExpNodesCode As New ArrayList

        ''' <summary>
        ''' This constructor leaves the nomenclature unset, and OnLoad checks for that before
        ''' looking at HasGroups.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' The record being edited and its groups; the descendant's constructor sets them. A new
        ''' record starts from the current one without its ID, which the duplicate checks leave out.
        ''' </summary>
        Protected Sub New(ByVal nomenclatureClass As Nomenclature, ByVal groupsClass As Groups, ByVal edit As Boolean)
            Me.New()
            m_Nomenclature = nomenclatureClass
            m_GroupsClass = groupsClass
            m_Action = If(edit, ActionType.Edit, ActionType.Add)
            If Not edit Then m_Nomenclature.NomenclatureID = 0
        End Sub

#Region "Properties"
        ''' <summary>
        ''' Action can still be changed after construction. OnLoad and btnSave_Click read it only
        ''' when they run.
        ''' </summary>
        Public Property Action() As ActionType
            Get
                Return m_Action
            End Get
            Set(ByVal value As ActionType)
                m_Action = value
            End Set
        End Property

        Public ReadOnly Property Config() As Setup.Configuration
            Get
                Return m_Nomenclature.Config
            End Get
        End Property

        Protected ReadOnly Property NomenclatureClass() As Nomenclature
            Get
                Return m_Nomenclature
            End Get
        End Property

        Protected ReadOnly Property GroupsClass() As Groups
            Get
                Return m_GroupsClass
            End Get
        End Property

        ''' <summary>
        ''' Groups when a group was added, renamed or deleted on the groups tab.
        ''' </summary>
        Public ReadOnly Property RefreshGroups() As RefreshFlags
            Get
                Return m_RefreshGroups
            End Get
        End Property

        ''' <summary>
        ''' The group chosen on the groups tab.
        ''' </summary>
        Public ReadOnly Property SelectedNode() As TreeNode
            Get
                ' Returns the tree's selected node, or the node kept at closing when the tree has
                ' none.
                Return If(trvGroups.SelectedNode, m_SelectedNode)
            End Get
        End Property
#End Region

#Region "Virtual functions"
        ''' <summary>
        ''' By default both checks pass and the other hooks do nothing, so a descendant overrides
        ''' only the steps it needs.
        ''' </summary>
        Protected Overridable Function ValidateFields() As Boolean
            Return True
        End Function

        Protected Overridable Function ValidateData() As Boolean
            Return True
        End Function

        Protected Overridable Sub FillEditFields()
        End Sub

        Protected Overridable Sub InitFormControls()
        End Sub

        Protected Overridable Sub InitHelp()
        End Sub

        Protected Overridable Sub SerializationSave()
        End Sub

        Protected Overridable Sub SerializationRestore()
        End Sub

        ''' <summary>
        ''' The same text serves as the extra message of an error report and as the warning shown
        ''' when Add or Edit returns False.
        ''' </summary>
        Protected Overridable Function AddErrorMessage() As String
            Return String.Empty
        End Function

        Protected Overridable Sub AfterSave()
        End Sub
#End Region

        ''' <summary>
        ''' The groups page; it is on the tabs only while the nomenclature shows its groups.
        ''' </summary>
        Protected Function GetGroupsTabPage() As TabPage
            Return tbpGroups
        End Function

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ' The groups page goes last, after the descendant's pages.
            tabNomenclatures.TabPages.Remove(tbpGroups)
            ' The groups page goes back only when a nomenclature is set and it both has groups and
            ' shows them.
            If m_Nomenclature IsNot Nothing AndAlso m_Nomenclature.HasGroups AndAlso m_Nomenclature.ShowGroups Then
                tabNomenclatures.TabPages.Add(tbpGroups)
            End If
            ' The page that was selected may just have been taken off; selecting again shows the first.
            tabNomenclatures.SelectedIndex = If(tabNomenclatures.TabCount > 1, tabNomenclatures.TabCount - 1, -1)
            tabNomenclatures.SelectedIndex = 0

            ' Defaults first, then the remembered state, then the edited record over both.
            InitFormControls()
            SerializationRestore()
            ' Only an edit fills the controls from the record. A new record keeps the defaults and
            ' the restored state.
            If m_Action = ActionType.Edit Then FillEditFields()
            InitHelp()
            ' The base OnLoad raises Load after these steps, so Load handlers already see filled
            ' controls.
            MyBase.OnLoad(e)
            Busy(False)
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            Dim saved As Boolean
            Try
                ' If a check fails, nothing is saved and the dialog stays open.
                If Not ValidateFields() OrElse Not ValidateData() Then
                    Busy(False)
                    Exit Sub
                End If
                ' Validate runs inside the Try, so an exception from it, from Add or from Edit is
                ' reported and the dialog stays open.
                m_Nomenclature.Validate()
                If m_Action = ActionType.Add Then
                    saved = m_Nomenclature.Add()
                Else
                    saved = m_Nomenclature.Edit()
                End If
            Catch ex As Exception
                ErrorReport.ShowError(ex, Name & ".btnSave_Click", AddErrorMessage())
                Busy(False)
                Exit Sub
            End Try
            Busy(False)

            ' A False result from Add or Edit shows the warning. The dialog stays open and
            ' AfterSave is not run.
            If Not saved Then
                MIMessageBox.Show(AddErrorMessage(), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Exit Sub
            End If

            ' AfterSave runs only after a successful save, before the dialog closes with OK.
            AfterSave()
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            DialogResult = DialogResult.Cancel
            Close()
        End Sub

        Private Sub NomenclaturesEditForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
            ' The selection is kept while the tree still holds it. SerializationSave runs on every
            ' close, whether through Save, Cancel or the window itself.
            m_SelectedNode = trvGroups.SelectedNode
            SerializationSave()
        End Sub

#Region "Groups tab"
        ''' <summary>
        ''' Reloads the tree from the groups' data set, keeps the expanded groups and selects the
        ''' group with the given code.
        ''' </summary>
        Private Sub ReloadGroups(ByVal selectCode As String)
            ' The copy is what Expand reads and what ExpNodesCode becomes afterwards. Any
            ' AfterExpand or AfterCollapse changes made while the tree is rebuilt and expanded
            ' again are therefore dropped.
            Dim lastExpNodesCode As ArrayList = CType(ExpNodesCode.Clone(), ArrayList)
            m_GroupsClass.LoadTreeView(trvGroups, False)
            m_GroupsClass.Expand(lastExpNodesCode, trvGroups)
            ExpNodesCode = lastExpNodesCode
            ' If the code is not found, the first root node is selected instead.
            trvGroups.SelectedNode = m_GroupsClass.Find(selectCode, trvGroups)
            If trvGroups.SelectedNode Is Nothing AndAlso trvGroups.Nodes.Count > 0 Then trvGroups.SelectedNode = trvGroups.Nodes(0)
            ' Once set, the flag stays set for the life of the form, so the list screen knows to
            ' reload its groups.
            m_RefreshGroups = m_RefreshGroups Or RefreshFlags.Groups
            trvGroups.Focus()
        End Sub

        Private Sub btnNewGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNewGroup.Click
            ' With nothing selected, the first root node is selected before AddGroup runs.
            If trvGroups.SelectedNode Is Nothing AndAlso trvGroups.Nodes.Count > 0 Then trvGroups.SelectedNode = trvGroups.Nodes(0)
            If m_GroupsClass.AddGroup(trvGroups) = DialogResult.OK Then
                ' The group just added becomes the selected node.
                ReloadGroups(m_GroupsClass.GetLastAddedGroupCode())
            End If
            Busy(False)
        End Sub

        Private Sub btnEditGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEditGroup.Click
            ' The root stands for "no group" and has no row to rename.
            If trvGroups.SelectedNode Is Nothing OrElse CStr(trvGroups.SelectedNode.Tag) = Groups.DefaultGroupCode Then Exit Sub
            ' The code is read before EditGroup runs, so the renamed group can be selected again
            ' after the reload.
            Dim code As String = CStr(trvGroups.SelectedNode.Tag)
            If m_GroupsClass.EditGroup(trvGroups) = DialogResult.OK Then
                ReloadGroups(code)
            End If
            Busy(False)
        End Sub

        Private Sub btnDeleteGroup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDeleteGroup.Click
            If trvGroups.SelectedNode Is Nothing OrElse CStr(trvGroups.SelectedNode.Tag) = Groups.DefaultGroupCode Then Exit Sub
            Dim code As String = CStr(trvGroups.SelectedNode.Tag)
            ' A group is deleted with its subgroups, and only while none of them holds a record.
            If Not m_GroupsClass.DeleteCheck(code) Then
                MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strGroupIsUsed"), trvGroups.SelectedNode.Text), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Exit Sub
            End If
            If MIMessageBox.Show(GetResStringWithParams(Dictionary.GetResource("strDeleteGroupQuestion"), trvGroups.SelectedNode.Text), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) <> MIMessageBox.DialogResult.Yes Then
                Exit Sub
            End If
            ' The parent's code is read before the node is deleted. A top-level group falls back
            ' to the default group code, so the reload selects the root.
            Dim parentCode As String = If(trvGroups.SelectedNode.Parent Is Nothing, Groups.DefaultGroupCode, CStr(trvGroups.SelectedNode.Parent.Tag))
            If m_GroupsClass.Delete(code) Then
                ReloadGroups(parentCode)
            End If
            Busy(False)
        End Sub

        Private Sub trvGroups_AfterExpand(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles trvGroups.AfterExpand
            ' Store the expanded node's code so ReloadGroups can expand it again.
            ExpNodesCode.Add(e.Node.Tag)
        End Sub

        Private Sub trvGroups_AfterCollapse(ByVal sender As Object, ByVal e As TreeViewEventArgs) Handles trvGroups.AfterCollapse
            ' Forget the collapsed node's code so ReloadGroups leaves it collapsed.
            ExpNodesCode.Remove(e.Node.Tag)
        End Sub
#End Region

        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Me.components = New System.ComponentModel.Container
            Me.tabNomenclatures = New MITabControl
            Me.tbpGroups = New TabPage
            Me.trvGroups = New MITreeView
            Me.btnNewGroup = New MIButton
            Me.btnEditGroup = New MIButton
            Me.btnDeleteGroup = New MIButton
            Me.btnSave = New MIButton
            Me.btnCancel = New MIButton
            Me.TelbebexToolTip = New ToolTip(Me.components)
            Me.tabNomenclatures.SuspendLayout()
            Me.tbpGroups.SuspendLayout()
            Me.SuspendLayout()
            '
            'tabNomenclatures
            '
            Me.tabNomenclatures.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right, AnchorStyles)
            Me.tabNomenclatures.Controls.Add(Me.tbpGroups)
            Me.tabNomenclatures.Location = New Point(6, 6)
            Me.tabNomenclatures.Name = "tabNomenclatures"
            Me.tabNomenclatures.SelectedIndex = 0
            Me.tabNomenclatures.Size = New Size(452, 246)
            Me.tabNomenclatures.TabIndex = 0
            '
            'tbpGroups
            '
            Me.tbpGroups.Controls.Add(Me.btnNewGroup)
            Me.tbpGroups.Controls.Add(Me.btnEditGroup)
            Me.tbpGroups.Controls.Add(Me.btnDeleteGroup)
            Me.tbpGroups.Controls.Add(Me.trvGroups)
            Me.tbpGroups.Location = New Point(4, 22)
            Me.tbpGroups.Name = "tbpGroups"
            Me.tbpGroups.Size = New Size(444, 220)
            Me.tbpGroups.TabIndex = 9
            Me.tbpGroups.Text = "NOT TRANSLATED"
            '
            'trvGroups
            '
            Me.trvGroups.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left, AnchorStyles)
            Me.trvGroups.HideSelection = False
            Me.trvGroups.Location = New Point(6, 8)
            Me.trvGroups.Name = "trvGroups"
            Me.trvGroups.Size = New Size(346, 204)
            Me.trvGroups.Sorted = True
            Me.trvGroups.TabIndex = 0
            '
            'btnNewGroup
            '
            Me.btnNewGroup.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Left, AnchorStyles)
            Me.btnNewGroup.Location = New Point(360, 8)
            Me.btnNewGroup.Name = "btnNewGroup"
            Me.btnNewGroup.Size = New Size(78, 23)
            Me.btnNewGroup.TabIndex = 1
            Me.btnNewGroup.Text = "NOT TRANSLATED"
            '
            'btnEditGroup
            '
            Me.btnEditGroup.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Left, AnchorStyles)
            Me.btnEditGroup.Location = New Point(360, 36)
            Me.btnEditGroup.Name = "btnEditGroup"
            Me.btnEditGroup.Size = New Size(78, 23)
            Me.btnEditGroup.TabIndex = 2
            Me.btnEditGroup.Text = "NOT TRANSLATED"
            '
            'btnDeleteGroup
            '
            Me.btnDeleteGroup.Anchor = CType(AnchorStyles.Top Or AnchorStyles.Left, AnchorStyles)
            Me.btnDeleteGroup.Location = New Point(360, 64)
            Me.btnDeleteGroup.Name = "btnDeleteGroup"
            Me.btnDeleteGroup.Size = New Size(78, 23)
            Me.btnDeleteGroup.TabIndex = 3
            Me.btnDeleteGroup.Text = "NOT TRANSLATED"
            '
            'btnSave
            '
            Me.btnSave.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
            Me.btnSave.Location = New Point(155, 258)
            Me.btnSave.Name = "btnSave"
            Me.btnSave.Size = New Size(75, 23)
            Me.btnSave.TabIndex = 1
            Me.btnSave.Text = "NOT TRANSLATED"
            '
            'btnCancel
            '
            Me.btnCancel.Anchor = CType(AnchorStyles.Bottom Or AnchorStyles.Right, AnchorStyles)
            Me.btnCancel.DialogResult = DialogResult.Cancel
            Me.btnCancel.Location = New Point(233, 258)
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Size = New Size(75, 23)
            Me.btnCancel.TabIndex = 2
            Me.btnCancel.Text = "NOT TRANSLATED"
            '
            'NomenclaturesEditForm
            '
            Me.AcceptButton = Me.btnSave
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New Size(464, 290)
            Me.Controls.Add(Me.tabNomenclatures)
            Me.Controls.Add(Me.btnSave)
            Me.Controls.Add(Me.btnCancel)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.KeyPreview = True
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "NomenclaturesEditForm"
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.tabNomenclatures.ResumeLayout(False)
            Me.tbpGroups.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
