Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Nomenclatures

    ''' <summary>
    ''' The name of a new or renamed group. A new group goes beside the group of NomenclatureTreeNode,
    ''' or under it when chbSubGroup is checked; FormResult tells the caller how it ended.
    ''' </summary>
    Public Class GroupEditForm
        Inherits MIForm

        Friend WithEvents lblName As MILabel
        Friend WithEvents tbName As MITextBox
        Friend WithEvents chbSubGroup As MICheckBox
        Friend WithEvents btnSave As MIButton
        Friend WithEvents btnCancel As MIButton

        Private m_Groups As Groups
        Private m_Edit As Boolean
        Private m_TreeNode As TreeNode
        Private m_GroupID As Integer
        ''' <summary>
        ''' Starts as Cancel, so a dialog closed without either button still reports Cancel.
        ''' </summary>
        Private m_FormResult As DialogResult = DialogResult.Cancel

        Public Sub New(ByVal groupsClass As Groups, ByVal edit As Boolean)
            InitializeComponent()
            m_Groups = groupsClass
            m_Edit = edit
        End Sub

        Public Property NomenclatureTreeNode() As TreeNode
            Get
                Return m_TreeNode
            End Get
            Set(ByVal value As TreeNode)
                m_TreeNode = value
            End Set
        End Property

        Public Property GroupID() As Integer
            Get
                Return m_GroupID
            End Get
            Set(ByVal value As Integer)
                m_GroupID = value
            End Set
        End Property

        ''' <summary>
        ''' OK when the group was saved, No when saving failed, Cancel when the user gave up.
        ''' </summary>
        Public ReadOnly Property FormResult() As DialogResult
            Get
                Return m_FormResult
            End Get
        End Property

        Private Sub GroupEditForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
            ' Only editing changes the caption; a new group keeps the default title.
            If m_Edit Then Text = Dictionary.GetResource("strEditGroupCaption")
            Busy(False)
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSave.Click
            ' The name is trimmed first. A blank or spaces-only name shows a warning and keeps the
            ' dialog open.
            Dim name As String = tbName.Text.Trim()
            If name = String.Empty Then
                MIMessageBox.Show(Dictionary.GetResource("strEnterGroupName"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                tbName.Focus()
                Exit Sub
            End If

            Dim saved As Boolean
            If m_Edit Then
                saved = m_Groups.Edit(m_GroupID, name)
            Else
                ' The new group goes under the tree node only when chbSubGroup is both visible and
                ' checked. InitializeComponent hides the box, so unless a caller shows it, every
                ' new group is added as Normal.
                saved = m_Groups.Add(name, m_TreeNode, If(chbSubGroup.Visible AndAlso chbSubGroup.Checked, Groups.GroupPosition.SubGroup, Groups.GroupPosition.Normal))
            End If
            ' Busy(False) runs after both Edit and Add.
            Busy(False)

            ' DialogResult is OK whether or not the save worked. Only FormResult tells a failed
            ' save (No) from a successful one (OK).
            m_FormResult = If(saved, DialogResult.OK, DialogResult.No)
            DialogResult = DialogResult.OK
            Close()
        End Sub

        Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnCancel.Click
            ' Cancel is set on both results.
            m_FormResult = DialogResult.Cancel
            DialogResult = DialogResult.Cancel
            Close()
        End Sub

        Private Sub InitializeComponent()
            Me.lblName = New MILabel
            Me.tbName = New MITextBox
            Me.chbSubGroup = New MICheckBox
            Me.btnSave = New MIButton
            Me.btnCancel = New MIButton
            Me.SuspendLayout()
            Me.lblName.Location = New Point(12, 15)
            Me.lblName.Name = "lblName"
            Me.lblName.Size = New Size(80, 16)
            Me.lblName.Text = "NOT TRANSLATED"
            Me.tbName.Location = New Point(96, 12)
            Me.tbName.MaxLength = 255
            Me.tbName.Name = "tbName"
            Me.tbName.Size = New Size(246, 20)
            Me.tbName.TabIndex = 0
            Me.chbSubGroup.Location = New Point(96, 40)
            Me.chbSubGroup.Name = "chbSubGroup"
            Me.chbSubGroup.Size = New Size(246, 20)
            Me.chbSubGroup.TabIndex = 1
            Me.chbSubGroup.Text = "NOT TRANSLATED"
            Me.chbSubGroup.Visible = False
            Me.btnSave.Location = New Point(186, 70)
            Me.btnSave.Name = "btnSave"
            Me.btnSave.Size = New Size(75, 23)
            Me.btnSave.TabIndex = 2
            Me.btnSave.Text = "NOT TRANSLATED"
            Me.btnCancel.DialogResult = DialogResult.Cancel
            Me.btnCancel.Location = New Point(267, 70)
            Me.btnCancel.Name = "btnCancel"
            Me.btnCancel.Size = New Size(75, 23)
            Me.btnCancel.TabIndex = 3
            Me.btnCancel.Text = "NOT TRANSLATED"
            Me.AcceptButton = Me.btnSave
            Me.CancelButton = Me.btnCancel
            Me.ClientSize = New Size(354, 104)
            Me.Controls.Add(Me.lblName)
            Me.Controls.Add(Me.tbName)
            Me.Controls.Add(Me.chbSubGroup)
            Me.Controls.Add(Me.btnSave)
            Me.Controls.Add(Me.btnCancel)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "GroupEditForm"
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "NOT TRANSLATED"
            Dictionary.ApplyResources(Me)
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

    End Class

End Namespace
