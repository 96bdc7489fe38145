' Edits one user record in a Windows Forms dialog derived from NomenclaturesEditForm, and the base
' form calls its overrides to load, fill, check and store the record. FillEditFields copies
' m_User.User into the controls, ValidateData checks the name, password, duplicate code and
' duplicate name against the database and the configured duplicate policy, and ValidateFields
' writes the controls back into m_User.User. The record is always read into a local TUser,
' changed, and assigned back to m_User.User. The Load handler applies owner restrictions and fills
' the object and registration combos, which btnOK_Click later writes to the configuration. The
' typingFlag field links the name and print-name boxes so that the print name follows the name
' until the two diverge.
Imports Telbebex.Common
Imports Telbebex.MIDictionary
Imports Telbebex.Common.CommonModule
Imports Telbebex.Setup
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Common.Collation
Namespace Nomenclatures
Public Class UsersEditForm
    Inherits NomenclaturesEditForm

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        InitializeComponent()
    End Sub

    '   User component

    Private m_User As Users

    '   Groups component
    Private m_Groups As Groups


#Region "Variables"
    ''' <summary>
    ''' While True, every change to tbName is copied into tbPrintName. It turns False once the print
    ''' name differs from the name, and FillEditFields resets it.
    ''' </summary>
    Private typingFlag As Boolean = True
#End Region

#End Region

#Region " Form overrides "

    ''' <summary>
    ''' Restores the saved layout from "UserEdit.dat", including trvGroups.Tag, which holds the list
    ''' of expanded node codes. It then rebuilds the group tree, re-expands those nodes and selects
    ''' the node of the user's group.
    ''' </summary>
    Protected Overrides Sub SerializationRestore()

        Dim tmpExpNodesCode As New ArrayList
        Dim strGroupCode As String

        ' The record is read before the restore so that its group can be adjusted and assigned
        ' back as a whole.
        Dim tmpUser As Common.CommonModule.TUser = m_User.User

        Serialization.Restore("UserEdit.dat", Me, Me.trvGroups, chbAutoGenerate)

        ' Възстановяваме разградените нодове
        tmpExpNodesCode = Me.trvGroups.Tag

        ' Loading the tree rebuilds its nodes, so expansion has to come after it, using the codes
        ' taken from the Tag beforehand.
        m_Groups.LoadTreeView(Me.trvGroups, True)
        m_Groups.Expand(tmpExpNodesCode, Me.trvGroups)


        ' A stored group of 0 is turned into -1 before the group code is looked up, which is the
        ' same rule ValidateFields applies.
        If m_User.User.GroupID = 0 Then
            tmpUser.GroupID = -1
        End If
        m_User.User = tmpUser

        ' Избираме node-a в групата от една таблица на потребителя
        strGroupCode = m_Groups.GetGroupCode(m_User.User.GroupID)
        Me.trvGroups.SelectedNode = m_Groups.Find(strGroupCode, Me.trvGroups)


        ' Запис на кода на разградените нодове и обнуляване
        ExpNodesCode.Clear()
        ' The restored list replaces ExpNodesCode only when the Tag held one; otherwise
        ' ExpNodesCode stays empty after Clear.
        If Not IsNothing(tmpExpNodesCode) Then
            ExpNodesCode = tmpExpNodesCode
        End If

        ' Задаване активен подпрозорец
        Me.tabNomenclatures.SelectedIndex = 0

    End Sub

    ''' <summary>
    ''' Appends the selected node's Tag to ExpNodesCode, or "-1" when nothing is selected, and parks
    ''' the list in the tree's Tag. Serialization.Save stores it there, and SerializationRestore
    ''' reads it back from the same Tag.
    ''' </summary>
    Protected Overrides Sub SerializationSave()

        ' Записване на кода на Group-а
        If Not IsNothing(Me.trvGroups.SelectedNode) Then
            ExpNodesCode.Add(Me.trvGroups.SelectedNode.Tag)
        Else
            ExpNodesCode.Add("-1")
        End If
        Me.trvGroups.Tag = ExpNodesCode

        Serialization.Save("UserEdit.dat", Me, Me.trvGroups, Me.chbAutoGenerate)

    End Sub

    ''' <summary>
    ''' Copies the record into the controls. typingFlag is cleared first so that setting tbName does
    ''' not overwrite tbPrintName through tbName_TextChanged.
    ''' </summary>
    Protected Overrides Sub FillEditFields()

        Me.chbAutoGenerate.Visible = False

        typingFlag = False

        Me.tbCode.Text = m_User.User.Code
        Me.tbName.Text = m_User.User.Name
        Me.tbPrintName.Text = m_User.User.DisplayName

        ' A password that is empty or a single space shows as two blank boxes. Any other stored
        ' value goes into both boxes, so the match check in ValidateData passes when the password
        ' is left unchanged.
        If m_User.User.Password = String.Empty Or m_User.User.Password = " " Then
            Me.tbPassword.Text = String.Empty
            Me.tbConfirmPassword.Text = String.Empty
        Else
            Me.tbPassword.Text = m_User.User.Password
            Me.tbConfirmPassword.Text = m_User.User.Password
        End If

        ' Levels 0 to 3 map directly to combo indexes. Any other value, for example 5 or -1, falls
        ' back to index 0.
        If m_User.User.UserLevel <= 3 And _
            m_User.User.UserLevel >= 0 Then
            Me.cbUserLevel.SelectedIndex = m_User.User.UserLevel
        Else
            Me.cbUserLevel.SelectedIndex = 0
        End If

        ' Проверка за user level (OWNER, ADMIN)
        Dim datRows As DataRow() = m_User.NomenclatureDataSet.Tables("users").Select(String.Format("ID = {0}", m_User.Config.ActiveUserID))
        If datRows.Length > 0 Then
            Dim activeUserLevel As Common.CommonModule.UserLevel = CommonModule.UserLevel.Normal
            activeUserLevel = CType(datRows(0)("UserLevel"), Integer)
            ' An active user below Owner who edits another user of equal or higher level gets the
            ' password, confirm and level fields locked. An active user editing their own record
            ' keeps these fields open whatever the level.
            If activeUserLevel < Common.CommonModule.UserLevel.Owner Then
                If activeUserLevel <= m_User.User.UserLevel _
                AndAlso m_User.Config.ActiveUserID <> m_User.User.ID Then
                    Me.tbPassword.Enabled = False
                    Me.tbConfirmPassword.Enabled = False
                    Me.cbUserLevel.Enabled = False
                End If
            End If
        End If

        ' The card number is trimmed at both ends for display, while ValidateFields trims only the
        ' leading side.
        Me.tbCardNo.Text = m_User.User.CardNumber.Trim


        ' State index 0 is enabled, 1 is frequently used and 2 is disabled. A record flagged both
        ' frequently used and disabled falls through to index 0.
        If Not m_User.User.IsVeryUsed AndAlso Not m_User.User.Disabled Then
            Me.cmbState.SelectedIndex = 0
        ElseIf m_User.User.IsVeryUsed AndAlso Not m_User.User.Disabled Then
            Me.cmbState.SelectedIndex = 1
        ElseIf Not m_User.User.IsVeryUsed AndAlso m_User.User.Disabled Then
            Me.cmbState.SelectedIndex = 2
        Else
            Me.cmbState.SelectedIndex = 0
        End If

        ' Mirroring resumes only when the print name is empty. For example, a record with a blank
        ' DisplayName keeps following the name as it is typed.
        typingFlag = (Me.tbPrintName.Text = String.Empty)
    End Sub

    ''' <summary>
    ''' Sets the window title only in Add mode; Edit mode keeps the title it already has.
    ''' </summary>
    Protected Overrides Sub InitFormControls()

        If Action = ActionType.Add Then
            Me.Text = Dictionary.GetResource("strHelpNewUser")
        End If

    End Sub

    ''' <summary>
    ''' The groups tab gets its help keyword only when the tab control holds more than one page.
    ''' </summary>
    Protected Overrides Sub InitHelp()

        ' Задаване на HelpKeyword
        Select Case Action
            Case ActionType.Add
                CommonModule.SetHelpKeyword(tbpBasic, Dictionary.GetResource("strHelpNewUser"))
            Case ActionType.Edit
                CommonModule.SetHelpKeyword(tbpBasic, Dictionary.GetResource("strEditUser"))
        End Select
        If Me.tabNomenclatures.TabPages.Count > 1 Then
            CommonModule.SetHelpKeyword(tbpGroups, Dictionary.GetResource("strHelpEditUsersGroups"))
        End If

    End Sub

    ''' <summary>
    ''' Returns False on the first failed check and moves focus to the offending field. The checks
    ''' run in this order: empty name, blank or mismatched password, duplicate code, duplicate name.
    ''' The duplicate checks read m_User.User rather than the text boxes, so they see whatever the
    ''' record holds at this point.
    ''' </summary>
    Protected Overrides Function ValidateData() As Boolean
        ' Проверка за еднакви имена
        Dim addCondition As String
        If Action = ActionType.Edit Then
            ' When editing record 12, the condition becomes " AND ID <> 12", so the record's own
            ' row is not counted as a duplicate of itself.
            addCondition = " AND ID <> " & m_User.NomenclatureID
        Else
            addCondition = String.Empty
        End If

        If Me.tbName.Text = String.Empty Then
            MIMessageBox.Show(Dictionary.GetResource("strEnterNameUser"), _
                            Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Me.tabNomenclatures.SelectedIndex = 0 ' Tab
            Me.tbName.Focus()
            Return False
        Else
            ' When both boxes are blank, Regulation18 mode refuses outright. Otherwise the user is
            ' asked, and only a No answer returns to the password box; Yes and Cancel both carry
            ' on.
            If IsNullOrWhiteSpace(Me.tbPassword.Text) AndAlso IsNullOrWhiteSpace(Me.tbConfirmPassword.Text) Then
                If m_User.Config.isRegulation18 Then
                    MIMessageBox.Show(Dictionary.GetResource("strPasswordCannotBeBlank"), _
                                         Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                    Me.tabNomenclatures.SelectedIndex = 0 ' Tab
                    Me.tbPassword.Focus()
                    Return False
                Else
                    Dim checkPassword As MIMessageBox.DialogResult = MIMessageBox.Show(Dictionary.GetResource("strEnterPassword"), _
                                        Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNoCancel, MIMessageBox.MIMessageBoxIcon.Hand)
                    If checkPassword = MIMessageBox.DialogResult.Yes Then
                        Users.EncryptText(" ")
                    ElseIf checkPassword = MIMessageBox.DialogResult.No Then
                        Me.tabNomenclatures.SelectedIndex = 0 ' Tab
                        Me.tbPassword.Focus()
                        Return False
                    End If
                End If
            ElseIf Not Users.EncryptText(Me.tbPassword.Text) = Users.EncryptText(Me.tbConfirmPassword.Text) Then
                MIMessageBox.Show(Dictionary.GetResource("strWrongPassword"), _
                            Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Me.tabNomenclatures.SelectedIndex = 0          ' Tab
                Me.tbPassword.Text = ""
                Me.tbConfirmPassword.Text = ""
                Me.tbPassword.Focus()
                Return False
            End If

            ' A blank or all-space code skips the duplicate-code check entirely.
            If m_User.User.Code.Trim <> String.Empty Then
                Dim tmpVal As Object
                ' The code is bound to the ? parameter, and only rows with deleted = 0 count as
                ' duplicates.
                Dim command As String = "SELECT Code FROM " & m_User.TableName & " WHERE Code = ? AND deleted = 0" & addCondition
                tmpVal = m_User.DatabaseReplication.ExecuteScalar(command, New Object() {m_User.User.Code})
                ' With no matching row, ExecuteScalar gives no value, and VB treats Nothing as
                ' equal to String.Empty in this comparison. So only a returned code counts as a
                ' duplicate.
                If Not CType(tmpVal, String) = String.Empty Then
                    ' In Regulation18 mode a duplicate code is always refused, without asking.
                    If m_User.Config.isRegulation18 Then
                        MIMessageBox.Show(Dictionary.GetResource("strErrCodeUserExists"), _
                                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Hand)
                        Me.tabNomenclatures.SelectedIndex = 0 ' Tab
                        Me.tbCode.SelectAll()
                        Me.tbCode.Focus()
                        Return False
                    Else
                        ' The UserDuplicateCode policy decides the outcome. No means ask each
                        ' time, Bar means refuse with a red status message, and any other value
                        ' accepts silently. If "don't ask again" is ticked, a Yes answer stores
                        ' Yes and a No answer stores Bar, and the change is saved to the
                        ' application database.
                        If m_User.Config.UserDuplicateCode = Configuration.CheckMatching.No Then

                            Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(Dictionary.GetResource("strErrCodeUser"), _
                                    Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNoCancel, _
                                    MIMessageBox.MIMessageBoxIcon.Exclamation, Dictionary.GetResource("strDontAskMeAgain"), False)
                            ' Cancel, or Yes without the tick, accepts the duplicate this time
                            ' only and leaves the policy unchanged.
                            If result = MIMessageBox.DialogResult.Yes AndAlso MIMessageBox.CheckBoxChecked Then
                                m_User.Config.UserDuplicateCode = Configuration.CheckMatching.Yes
                                m_User.Config.SaveChanges(m_User.DatabaseApplication)
                            ElseIf result = MIMessageBox.DialogResult.No Then
                                If MIMessageBox.CheckBoxChecked Then
                                    m_User.Config.UserDuplicateCode = Configuration.CheckMatching.Bar
                                    m_User.Config.SaveChanges(m_User.DatabaseApplication)
                                End If
                                Me.tabNomenclatures.SelectedIndex = 0 ' Tab
                                Me.tbCode.SelectAll()
                                Me.tbCode.Focus()
                                Return False
                            End If
                        ElseIf m_User.Config.UserDuplicateCode = Configuration.CheckMatching.Bar Then
                            SetMDITempStatusWithColor(Dictionary.GetResource("strErrDuplicateCodeUser"), Color.Red)
                            Me.tabNomenclatures.SelectedIndex = 0 ' Tab
                            Me.tbCode.SelectAll()
                            Me.tbCode.Focus()
                            Return False
                        End If
                    End If
                End If
            End If

            ' Duplicate names follow the same policy pattern through UserDuplicateName, but with
            ' no Regulation18 branch. The name check runs even when the code check has been
            ' skipped.
            Dim tmp As Object
            tmp = m_User.DatabaseReplication.ExecuteScalar("SELECT Name FROM " & m_User.TableName & " WHERE Name = ? AND deleted = 0" & addCondition, New Object() {m_User.User.Name})
            If Not CType(tmp, String) = String.Empty Then
                If m_User.Config.UserDuplicateName = Configuration.CheckMatching.No Then
                    Dim result As MIMessageBox.DialogResult = MIMessageBox.Show(Dictionary.GetResource("strErrNameUser"), _
                Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.YesNoCancel, _
                                                    MIMessageBox.MIMessageBoxIcon.Exclamation, Dictionary.GetResource("strDontAskMeAgain"), False)
                    If result = MIMessageBox.DialogResult.Yes AndAlso MIMessageBox.CheckBoxChecked Then
                        m_User.Config.UserDuplicateName = Configuration.CheckMatching.Yes
                        m_User.Config.SaveChanges(m_User.DatabaseApplication)
                    ElseIf result = MIMessageBox.DialogResult.No Then
                        If MIMessageBox.CheckBoxChecked Then
                            m_User.Config.UserDuplicateName = Configuration.CheckMatching.Bar
                            m_User.Config.SaveChanges(m_User.DatabaseApplication)
                        End If
                        Me.tabNomenclatures.SelectedIndex = 0 ' Tab
                        Me.tbName.SelectAll()
                        Me.tbName.Focus()
                        Return False
                    End If
                ElseIf m_User.Config.UserDuplicateName = Configuration.CheckMatching.Bar Then
                    SetMDITempStatusWithColor(Dictionary.GetResource("strErrDuplicateNameUser"), Color.Red)
                    Me.tabNomenclatures.SelectedIndex = 0 ' Tab
                    Me.tbName.SelectAll()
                    Me.tbName.Focus()
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    Protected Overrides Function AddErrorMessage() As String
        Return Dictionary.GetResource("strAddErrorUser")
    End Function

    ''' <summary>
    ''' Writes the controls into the record and always returns True. A blank password is stored as
    ''' the encrypted single space. Text fields lose only their leading spaces, so "  ab " is stored
    ''' as "ab ".
    ''' </summary>
    Protected Overrides Function ValidateFields() As Boolean

        Dim tmpPassword As String
        If IsNullOrWhiteSpace(Me.tbPassword.Text) Then
            tmpPassword = Users.EncryptText(" ")
        Else
            tmpPassword = Users.EncryptText(Me.tbPassword.Text)
        End If

        Dim tmpUser As Common.CommonModule.TUser = m_User.User
        tmpUser.Code = Me.tbCode.Text.TrimStart
        tmpUser.Name = Me.tbName.Text.TrimStart
        tmpUser.DisplayName = Me.tbPrintName.Text.TrimStart
        tmpUser.Password = tmpPassword
        ' The combo index is cast straight to UserLevel, which mirrors the index mapping used in
        ' FillEditFields.
        tmpUser.UserLevel = CType(Me.cbUserLevel.SelectedIndex, CommonModule.UserLevel)
        tmpUser.CardNumber = Me.tbCardNo.Text.TrimStart

        ' An index outside 0 to 2, such as -1 when nothing is selected, leaves both flags as they
        ' were.
        Select Case Me.cmbState.SelectedIndex
            Case 0
                tmpUser.IsVeryUsed = False
                tmpUser.Disabled = False
            Case 1
                tmpUser.IsVeryUsed = True
                tmpUser.Disabled = False
            Case 2
                tmpUser.IsVeryUsed = False
                tmpUser.Disabled = True
        End Select

        ' With the groups tab present and a tree node selected, the node's group is used.
        ' Otherwise a new user gets -1 and an edited user keeps the stored group.
        If Me.tabNomenclatures.Contains(GetGroupsTabPage) AndAlso Not IsNothing(Me.trvGroups.SelectedNode) Then
            tmpUser.GroupID = m_Groups.GetGroupID(Me.trvGroups.SelectedNode.Tag.ToString)
        ElseIf Action = NomenclaturesEditForm.ActionType.Add Then
            tmpUser.GroupID = -1
        End If

        ' A stored group of 0 is saved as -1 whatever the tree selection gave.
        If m_User.User.GroupID = 0 Then
            tmpUser.GroupID = -1
        End If

        ' Assigning the local back is what makes these changes visible through m_User.User.
        m_User.User = tmpUser

        Return True

    End Function


#End Region


    ''' <summary>
    ''' Adjusts the layout for longer labels in some languages. Spanish makes two labels taller and
    ''' lifts the confirm label by 2 pixels. Portuguese widens the three group buttons to 82 and
    ''' moves them 5 pixels left. Turkish widens Save and Cancel to 85 and moves Save 10 pixels
    ''' left.
    ''' </summary>
    Private Sub LocalizeControlsByLanguage()

        Select Case Config.Language

            Case CommonModule.TLanguage.Spanish

                lblConfirmPassword.Height = 26
                lblUserLevel.Height = 26
                lblConfirmPassword.Location = New System.Drawing.Point(lblConfirmPassword.Location.X, _
                                                                    lblConfirmPassword.Location.Y - 2)

            Case CommonModule.TLanguage.Portugal

                Dim buttonControlLoc As Integer = btnNewGroup.Location.X - 5
                btnNewGroup.Width = 82
                btnEditGroup.Width = 82
                btnDeleteGroup.Width = 82

                btnNewGroup.Location = New System.Drawing.Point(buttonControlLoc, _
                                                                btnNewGroup.Location.Y)
                btnEditGroup.Location = New System.Drawing.Point(buttonControlLoc, _
                                                                btnEditGroup.Location.Y)
                btnDeleteGroup.Location = New System.Drawing.Point(buttonControlLoc, _
                                                                btnDeleteGroup.Location.Y)
            Case CommonModule.TLanguage.Turkish

                btnSave.Width = 85
                btnCancel.Width = 85
                btnSave.Location = New System.Drawing.Point(btnSave.Location.X - 10, _
                                                                btnSave.Location.Y)
                btnCancel.Location = New System.Drawing.Point(btnCancel.Location.X, _
                                                                btnCancel.Location.Y)
        End Select

    End Sub

    ''' <summary>
    ''' Operator is always offered. Further levels depend on the active user: Normal adds Chief,
    ''' Admin adds Chief and Admin, and Owner adds all three. An Admin with selIndex 3 gets only
    ''' indexes 0 to 2, so setting the index throws; the error is reported and index 0 is selected
    ''' instead.
    ''' </summary>
    Private Sub FillUserLevelCombo(ByVal selIndex As Integer)

        Try
            Me.cbUserLevel.Items.Clear()
            Me.cbUserLevel.Items.Add(Dictionary.GetResource("strOperator"))

            Select Case m_User.GetUserLevel(m_User.Config.ActiveUserID)
                Case Common.CommonModule.UserLevel.Normal
                    Me.cbUserLevel.Items.Add(Dictionary.GetResource("strLevelChief"))

                Case Common.CommonModule.UserLevel.Admin
                    Me.cbUserLevel.Items.Add(Dictionary.GetResource("strLevelChief"))
                    Me.cbUserLevel.Items.Add(Dictionary.GetResource("strLevelAdmin"))
                Case CommonModule.UserLevel.Owner
                    Me.cbUserLevel.Items.Add(Dictionary.GetResource("strLevelChief"))
                    Me.cbUserLevel.Items.Add(Dictionary.GetResource("strLevelAdmin"))
                    Me.cbUserLevel.Items.Add(Dictionary.GetResource("strLevelOwner"))
            End Select

            Me.cbUserLevel.SelectedIndex = selIndex
        Catch exp As Exception
            ErrorReport.ShowError(exp, "UsersEditForm.FillUserLevelCombo", "")
            Me.cbUserLevel.SelectedIndex = 0
        End Try

    End Sub

    Private Sub FillStateCombo()
        Dim ownerCount As Integer
        ' Counts users other than ID 1 with level 3 whose Deleted value is not -1. This count
        ' decides whether the Disabled state is offered.
        ownerCount = m_User.DatabaseReplication.ExecuteScalar("SELECT COUNT(ID) FROM users WHERE ID <> 1 AND Deleted <> -1 AND UserLevel = 3")

        Me.cmbState.Items.Add(Dictionary.GetResource("strStateEnabledUser"))
        Me.cmbState.Items.Add(Dictionary.GetResource("strStateFrequentlyUsedUser"))

        ' AndAlso binds tighter than OrElse, so this reads as (Add and count > 0) or (Edit and
        ' (...)). For example, editing an enabled owner while the count is 1 adds no Disabled
        ' item.
        If Action = ActionType.Add AndAlso ownerCount > 0 OrElse _
           Action = ActionType.Edit AndAlso ( _
             ownerCount <> 1 OrElse _
             m_User.User.UserLevel <> Common.CommonModule.UserLevel.Owner OrElse _
             m_User.User.Disabled) _
            Then
            Me.cmbState.Items.Add(Dictionary.GetResource("strStateDisabledUser"))
        End If

        Me.cmbState.SelectedIndex = 0
    End Sub
    ''' <summary>
    ''' Lists the "All" entry with value 0, followed by every row of the objects table. It
    ''' preselects the object stored for the active user when adding, or for the edited user when
    ''' editing. A stored 0, or an ID with no matching row, leaves "All" selected.
    ''' </summary>
    Private Sub FillObjectCombo()
        Dim dr As IDataReader
        Dim tmpObjectID As Integer

        If Action = ActionType.Add Then
            tmpObjectID = m_User.Config.GetObjectID(m_User.Config.ActiveUserID)
        Else
            tmpObjectID = m_User.Config.GetObjectID(m_User.User.ID)
        End If

        Dim IndexToSelect As Integer = 0
        dr = m_User.DatabaseReplication.ExecuteReader("SELECT ID, Name FROM objects ORDER BY IsVeryUsed, Name")
        Me.cbObject.Items.Clear()

        Me.cbObject.Items.Add(New Common.ComboItem(0, Dictionary.GetResource("strAll"), ""))


        While dr.Read
            Dim ci As New Common.ComboItem
            ci.Value = dr(0)
            ci.Name = dr(1)
            Me.cbObject.Items.Add(ci)

            If tmpObjectID <> 0 Then
                If tmpObjectID = ci.Value Then
                    ' The item just added sits at Count - 1. A later matching row would overwrite
                    ' this, so the last match wins.
                    IndexToSelect = Me.cbObject.Items.Count - 1
                End If
            End If
        End While

        dr.Close()
        dr.Dispose()

        Me.cbObject.SelectedIndex = IndexToSelect


        ' The active user's level is read from the database here, not from the dataset. Below
        ' Admin the combo is locked, and at Admin or above CheckforOwnerAccount(0) decides.
        If CType(m_User.DatabaseReplication.ExecuteScalar("SELECT UserLevel FROM users WHERE ID=" & _
                m_User.Config.ActiveUserID.ToString), Integer) < UserLevel.Admin Then
            'Disasble combobox when user level < admin
            Me.cbObject.Enabled = False
        Else
            'OWNER restriction
            If Not m_User.CheckforOwnerAccount(0) Then
                Me.cbObject.Enabled = False
            Else
                Me.cbObject.Enabled = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works the same way as FillObjectCombo, but over the registration rows, with "Default" at
    ''' value 0 and the stored registration ID preselected.
    ''' </summary>
    Private Sub FillRegObjectCombo()
        Dim dr As IDataReader
        Dim tmpObjectID As Integer

        If Action = ActionType.Add Then
            tmpObjectID = m_User.Config.GetObjectRegID(m_User.Config.ActiveUserID)
        Else
            tmpObjectID = m_User.Config.GetObjectRegID(m_User.User.ID)
        End If

        Dim IndexToSelect As Integer = 0

        dr = m_User.DatabaseReplication.ExecuteReader("SELECT ID, Company FROM registration ORDER BY IsDefault, Company")
        Me.cbRegObject.Items.Clear()

        Me.cbRegObject.Items.Add(New Common.ComboItem(0, Dictionary.GetResource("strDefault"), ""))

        While dr.Read
            Dim ci As New Common.ComboItem
            ci.Value = dr(0)
            ci.Name = dr(1)
            Me.cbRegObject.Items.Add(ci)

            If tmpObjectID <> 0 Then
                If tmpObjectID = ci.Value Then
                    IndexToSelect = Me.cbRegObject.Items.Count - 1
                End If
            End If
        End While

        dr.Close()
        dr.Dispose()

        Me.cbRegObject.SelectedIndex = IndexToSelect


        If CType(m_User.DatabaseReplication.ExecuteScalar("SELECT UserLevel FROM users WHERE ID=" & _
                m_User.Config.ActiveUserID.ToString), Integer) < UserLevel.Admin Then
            'Disasble combobox when user level < admin
            Me.cbRegObject.Enabled = False
        Else
            'OWNER restriction
            If Not m_User.CheckforOwnerAccount(0) Then
                Me.cbRegObject.Enabled = False
            Else
                Me.cbRegObject.Enabled = True
            End If
        End If
    End Sub


    ''' <summary>
    ''' Applies owner restrictions first and, when editing, validation markers. It then localizes
    ''' the layout, fills both object combos, and puts focus on the name box.
    ''' </summary>
    Private Sub UsersEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Select Case Action
            Case ActionType.Add
                ' When CheckforOwnerAccount returns False, the level is forced to the Owner index
                ' and locked.
                If Not m_User.CheckforOwnerAccount(0) Then
                    'OWNER restriction
                    Me.cbUserLevel.SelectedIndex = UserLevel.Owner
                    Me.cbUserLevel.Enabled = False
                End If
            Case ActionType.Edit
                If Not m_User.CheckforOwnerAccount(m_User.User.ID) Then
                    'OWNER restriction
                    Me.cbUserLevel.SelectedIndex = UserLevel.Owner
                    Me.cbUserLevel.Enabled = False
                End If
                ' An empty error string clears the marker, so a marker shows only when the
                ' Regulation18 rule rejects the text.
                Me.ReportingErr.SetError(Me.tbCode, If(Regulation18ValidateUserCode(Config.isRegulation18, Me.tbCode.Text), String.Empty, Dictionary.GetResource("strNonValidCode")))
                Me.ReportingErr.SetError(Me.tbName, If(Regulation18ValidateUserName(Config.isRegulation18, Me.tbName.Text), String.Empty, Dictionary.GetResource("strNonValidUserName")))
        End Select

        Me.ReportingErr.SetIconAlignment(Me.tbCode, ErrorIconAlignment.MiddleLeft)
        Me.ReportingErr.SetIconAlignment(Me.tbName, ErrorIconAlignment.MiddleLeft)

        LocalizeControlsByLanguage()
        FillObjectCombo()
        FillRegObjectCombo()
        Me.tbName.Focus()
        Me.tbName.Select()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click

        ' The object and registration choices are stored only for a record with a positive ID.
        ' SetupMode is True only around the two setter calls.
        If m_User.User.ID > 0 Then
            m_User.Config.SetupMode = True
            m_User.Config.SetObjectID(m_User.User.ID, CType(Me.cbObject.SelectedItem, Common.ComboItem).Value)
            m_User.Config.SetObjectregID(m_User.User.ID, CType(Me.cbRegObject.SelectedItem, Common.ComboItem).Value)
            m_User.Config.SetupMode = False


        End If


    End Sub

    ''' <summary>
    ''' Only in Add mode, ticking the box sets the code to the highest existing code plus one, for
    ''' example 41 becomes "42". Unticking it leaves the code as it is.
    ''' </summary>
    Private Sub chbAutoGenerate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chbAutoGenerate.CheckedChanged
        If Action = NomenclaturesEditForm.ActionType.Add Then
            If chbAutoGenerate.Checked Then
                Dim nCode As Long
                nCode = m_User.GetMaxCode + 1
                Me.tbCode.Text = CStr(nCode)
                Me.tbName.SelectAll()
                Me.tbName.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' A marker is shown on leaving the field, and tbCode_Enter clears it, so no marker shows while
    ''' the field is being edited.
    ''' </summary>
    Private Sub tbCode_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCode.Leave
        Me.ReportingErr.SetError(Me.tbCode, If(Regulation18ValidateUserCode(Config.isRegulation18, Me.tbCode.Text), String.Empty, Dictionary.GetResource("strNonValidCode")))
    End Sub

    Private Sub tbName_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbName.Leave
        Me.ReportingErr.SetError(Me.tbName, If(Regulation18ValidateUserName(Config.isRegulation18, Me.tbName.Text), String.Empty, Dictionary.GetResource("strNonValidUserName")))
    End Sub

    Private Sub tbCode_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCode.Enter
        Me.ReportingErr.SetError(Me.tbCode, String.Empty)
    End Sub

    Private Sub tbName_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbName.Enter
        Me.ReportingErr.SetError(Me.tbName, String.Empty)
    End Sub

    ''' <summary>
    ''' While mirroring is on, the print name equals the name, so the print-name handler keeps
    ''' typingFlag True.
    ''' </summary>
    Private Sub tbName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbName.TextChanged
        If typingFlag Then Me.tbPrintName.Text = Me.tbName.Text
    End Sub

    ''' <summary>
    ''' The first edit that makes the print name differ stops mirroring until FillEditFields runs
    ''' again.
    ''' </summary>
    Private Sub tbPrintName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPrintName.TextChanged
        If Me.tbPrintName.Text <> Me.tbName.Text Then
            typingFlag = False
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the three strength indicator controls on every change to the password text.
    ''' </summary>
    Private Sub tbPassword_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbPassword.TextChanged
        ValidatePasswordStrength(Me.tbPassword.Text, Me.pbPWRobustnessLow, Me.pbPWRobustnessMiddle, Me.pbPWRobustnessHigh)
    End Sub
End Class
End Namespace
