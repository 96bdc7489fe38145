Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Telbebex.Controls

Namespace Nomenclatures


    ''' <summary>
    '''     Provides functionality for work with nomenclature groups.
    ''' </summary>
    Public Class Groups
        Implements IDisposable
        
#Region "Fields"
        
        ''' <summary>
        ''' Contains the name of the table that saves the information of the nomenclature.
        ''' </summary>
        Private m_GroupTable As String
        
        ''' <summary>
        ''' Contains the name of the table that saves the relative information about the nomenclature.
        ''' </summary>
        Private m_RelativeTable As String
        
        ''' <summary>
        ''' Flag identifying whether the group tree is to be cleared before it is load.
        ''' </summary>
        Public bClearBegin As Boolean
        
        ''' <summary>
        ''' Contains the information about the groups.
        ''' </summary>
        Private m_Groups As DataSet
        
        ''' <summary>
        ''' Set from loop number. It is needed when loading the group tree.
        ''' </summary>
        Private loadCounter As Integer
        
        ''' <summary>
        ''' Contains the data about the group.
        ''' </summary>
        Private groupStruct As CommonModule.TGroup
        
        ''' <summary>
        '''     The limit after which in dbComboBoxes includes groups.
        ''' </summary>
        Private Const MaxTreeLen As Integer = 3
        
        ''' <summary>
        '''     Defines that an object does not have a group.
        ''' </summary>
        Private Const NoGroup As Integer = -1
        
        ''' <summary>
        '''     Defines the miximum displayed lenght of the selected group string.
        ''' </summary>
        Private Const MaxSelGroupLength As Integer = 80
        
        ''' <summary>
        '''     Defines the optimal displayed lenght of the selected group string.
        ''' </summary>
        Private Const OptimalSelGroupLength As Integer = 60
        
        ''' <summary>
        '''     If <c>skipDefaultGroup</c> is set than default group will not be added
        '''     to treeView when filling the treeView.
        ''' </summary>
        Private m_skipDefaultGroup As Boolean
        
        ''' <summary>
        '''     Disposed flag.
        ''' </summary>
        Private disposed As Boolean = False
        
#End Region
        
#Region "Properies"
        ''' <summary>
        ''' Inserts, updates, deletes and identity reads go to dbApplication; most other reads go to
        ''' dbReplication.
        ''' </summary>
        Private dbApplication     As Database
        Private dbReplication     As Database
        
        ''' <summary>
        '''     The code of the default (root) group.
        ''' </summary>
        Public Const DefaultGroupCode As String = "-1"
        
        ''' <summary>
        '''     The splitter of the group names in a group path.
        ''' </summary>
        Public groupSplitter As String = "/"
        
        ''' <summary>
        '''     The alternative splitter of the group names in a group path.
        ''' </summary>
        Public alternativeGroupSplitter As String = "\"
        
        ''' <summary>
        '''     Contains the application <see cref="Database"/>.
        ''' </summary>
        Public Property DatabaseApplication() As Database
            Get
                Return Me.dbApplication
            End Get
            Set(value As Database)
                Me.dbApplication = value
            End Set
        End Property
        
        ''' <summary>
        '''     Contains the replication <see cref="Database"/>.
        ''' </summary>
        Public Property DatabaseReplication() As Database
            Get
                Return Me.dbReplication
            End Get
            Set(value As Database)
                Me.dbReplication = value
            End Set
        End Property
        
        Public Property GroupTable() As String
            Get
                Return Me.m_GroupTable
            End Get
            Set(value As String)
                Me.m_GroupTable = value.ToLowerInvariant
            End Set
        End Property
        
        Public Property RelativeTable() As String
            Get
                Return Me.m_RelativeTable
            End Get
            Set(value As String)
                Me.m_RelativeTable = value.ToLowerInvariant
            End Set
        End Property
        
        ''' <summary>
        ''' Nothing until Load succeeds.
        ''' </summary>
        Public ReadOnly Property ei() As DataSet
            Get
                Return Me.m_Groups
            End Get
        End Property
        
        ''' <summary>
        '''     If <c>skipDefaultGroup</c> is set the default group will not be added
        '''     to treeView when filling the treeView.
        ''' </summary>
        Public Property SkipDefaultGroup() As Boolean
            Get
                Return Me.m_skipDefaultGroup
            End Get
            Set(value As Boolean)
                Me.m_skipDefaultGroup = value
            End Set
        End Property
        
#End Region
        
#Region "Constructors"
        ''' <summary>
        '''     Initializes all fields of the object in order to work with the table 'Groups'.
        ''' </summary>
        ''' <param name="dbApp">Application database</param>
        ''' <param name="dbRepl">Replication database</param>
        ''' <param name="groupTableName">The name of the table that saves the information of the nomenclature.</param>
        ''' <param name="relativeTableName">Contains the name of the table that saves the relative information about the nomenclature.</param>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal groupTableName As String, ByVal relativeTableName As String)
            MyBase.New()
            
            ' Table names are stored in lower case, here and in the setters; Nothing throws.
            Me.m_GroupTable = groupTableName.ToLowerInvariant
            Me.m_RelativeTable = relativeTableName.ToLowerInvariant
            Me.dbApplication = dbApp
            Me.dbReplication = dbRepl
        End Sub
        
#End Region
        
#Region "Public methods"
        ''' <summary>
        '''     Disposes the dataset which containes the groups information.
        ''' </summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            ' Dispose the objects.
            Me.Dispose(True)
        End Sub
        
        Private Sub Dispose(disposing As Boolean)
            ' A second call does nothing. Only the groups dataset is released.
            If Not Me.disposed Then
                If disposing AndAlso Not IsNothing(Me.m_Groups) Then
                    Me.m_Groups.Dispose()
                End If
            End If
            
            Me.disposed = true
        End Sub
        
        ''' <summary>
        '''     Returns the ID of specific group with specified code.
        ''' </summary>
        ''' <param name="groupCode">The code of the group, whois ID will be returned.</param>
        ''' <returns>The ID of the group specified, if there is one. If not - -1.</returns>
        Public Function GetGroupID(groupCode As String) As Integer
            ' These lookups filter the shared DefaultView of the cached table, and the filter
            ' stays in place after they return. LoadTreeView clears it before building the tree.
            Dim groupID As Integer
            ' "-1" is the code of the default root, which has no row, so it maps to NoGroup.
            If groupCode = "-1" Then
                groupID = Groups.NoGroup
            Else
                Try
                    Me.m_Groups.Tables.Item(0).DefaultView.RowFilter = "Code = '" & groupCode & "'"
                    
                    If (Me.m_Groups.Tables.Item(0).DefaultView.Count > 0) Then
                        Return CType(Me.m_Groups.Tables(0).DefaultView(0)("ID"), Integer)
                    End If
                    
                Catch ex As Exception
                    ErrorReport.ShowError(ex, "Groups.GetGroupID", "")
                    Exit Try
                End Try
                ' This is reached when no row has the code or the lookup failed.
                groupID = Groups.NoGroup
            End If
            
            Return groupID
        End Function
        
        ''' <summary>
        '''     Returns the ID of specific group parented to 
        '''     the tree node specified
        ''' </summary>
        ''' <param name="groupTreeNode">The TreeNode, which has a tag.</param>
        ''' <returns>The ID of the group specified, if there is one. If not - -1.</returns>
        Public Function GetGroupID(groupTreeNode As TreeNode) As Integer
            ' The node's Tag must hold the group code as a string.
            Return GetGroupID(CType(groupTreeNode.Tag, String))
        End Function
        
        ''' <summary>
        '''     Returns the ID of specific group parented to 
        '''     the node on a TreeView.
        ''' </summary>
        ''' <param name="groupTreeView">The TreeView, which has the necessary group</param>
        ''' <returns>The ID of the selected group, if there is one. If not - -1.</returns>
        Public Function GetGroupID(groupTreeView As TreeView) As Integer
            ' The tree view must have a selected node.
            Return GetGroupID(CType(groupTreeView.SelectedNode.Tag, String))
        End Function
        
        ''' <summary>
        '''     Returns the code of the group with specified ID.
        ''' </summary>
        ''' <param name="groupID">The ID of the group, the code of which will be returned.</param>
        ''' <returns>The name of the group specified, if there is one. If not - empty string.</returns>
        Public Function GetGroupCode(groupID As Long) As String
            ' ID -1 maps back to the root code "-1". An unknown ID gives an empty string.
            If groupID = -1 Then
                Return "-1"
            Else
                Try
                    Me.m_Groups.Tables(0).DefaultView.RowFilter = "ID = " & groupID
                    
                    If (Me.m_Groups.Tables(0).DefaultView.Count > 0) Then
                        Return CType(Me.m_Groups.Tables(0).DefaultView(0)("Code"), String)
                    End If
                    
                Catch ex As Exception
                    ErrorReport.ShowError(ex, "Groups.GetGroupID", "")
                    Exit Try
                End Try
                Return ""
            End If
        End Function
        
        ''' <summary>
        '''     Returns the name of the group with specified group ID.
        ''' </summary>
        ''' <param name="groupID">The ID of the group, the name of which will be returned.</param>
        ''' <returns>The name of the group specified, if there is one. If not - empty string.</returns>
        Public Function GetGroupName(groupID As Long) As String
            ' There is no special case for -1; it finds no row and returns an empty string.
            Try
                Me.m_Groups.Tables(0).DefaultView.RowFilter = "ID = " & groupID
                
                If (Me.m_Groups.Tables(0).DefaultView.Count > 0) Then
                    Return CType(Me.m_Groups.Tables(0).DefaultView(0)("Name"), String)
                End If
                
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Groups.GetGroupName", "")
                Exit Try
            End Try
            Return ""
        End Function
        
        ''' <summary>
        '''     Shows the form for adding a new group. If the user clicks OK button,
        '''     adds the group to the database.
        ''' </summary>
        ''' <param name="trvLocal">The treeview in which the group is to be added.</param>
        ''' <returns>
        '''     <see cref="DialogResult.OK"/> if the group has been successfully added;
        '''     <see cref="DialogResult.Cancel"/> if the user has canceled the operation or
        '''     <see cref="DialogResult.No"/> if the operation fails.
        ''' </returns>
        Public Function AddGroup(trvLocal As TreeView) As DialogResult
            Dim frmGroup As New GroupEditForm(Me, False)
            
            Busy(True)
            
            ' With no selection the form gets the first node, which is normally the default root.
            If IsNothing(trvLocal.SelectedNode) Then
                frmGroup.NomenclatureTreeNode = trvLocal.Nodes.Item(0)
            Else
                frmGroup.NomenclatureTreeNode = trvLocal.SelectedNode
            End If
            
            Dim mParentName As String = String.Concat(frmGroup.chbSubGroup.Text, " '", frmGroup.NomenclatureTreeNode.Text, "'")
            
            ' A caption over 80 characters is cut to 60 and a closing "...'" is appended. A
            ' 100-character caption therefore becomes 64 characters.
            If mParentName.Length > 80 Then
                mParentName = String.Concat(mParentName.Substring(0, 60), "...'")
            End If
            
            frmGroup.chbSubGroup.Text = mParentName
            
            frmGroup.Text = Resources.Dictionary.GetResource("strNewGroupCaption")
            
            frmGroup.chbSubGroup.Visible = True
            ' Is compares references. It matches the default root because LoadTreeView assigns
            ' this same constant to that node's Tag.
            If frmGroup.NomenclatureTreeNode.Tag Is DefaultGroupCode Then
                frmGroup.chbSubGroup.Visible = False
            End If
            
            frmGroup.ShowDialog()
            
            ' FormResult is read before the form is disposed.
            Dim ret As DialogResult = frmGroup.FormResult
            
            frmGroup.Dispose()
            
            Return ret
        End Function
        
        ''' <summary>
        '''     Shows form for editing a group selected in a treeview and
        '''     updates it in the database.
        ''' </summary>
        ''' <param name="trvLocal">The treeview which contains the selected group.</param>
        ''' <returns>
        '''     <see cref="DialogResult.OK"/> if the group has been successfully added;
        '''     <see cref="DialogResult.Cancel"/> if the user has canceled the operation or
        '''     <see cref="DialogResult.No"/> if the operation fails.
        ''' </returns>
        Public Function EditGroup(trvLocal As TreeView) As DialogResult
            Return Me.EditGroup(Me.GetGroupID(trvLocal), trvLocal.SelectedNode.Text)
        End Function
        
        ''' <summary>
        '''     Shows form for editing a group and
        '''     updates the group with the specified group ID.
        ''' </summary>
        ''' <param name="groupID">The ID of the group.</param>
        ''' <param name="groupName">The name of the group.</param>
        ''' <returns>
        '''     <see cref="DialogResult.OK"/> if the group has been successfully added;
        '''     <see cref="DialogResult.Cancel"/> if the user has canceled the operation or
        '''     <see cref="DialogResult.No"/> if the operation fails.
        ''' </returns>
        Public Function EditGroup(groupID As Integer, groupName As String) As DialogResult
            Busy(True)
            
            ' Using disposes the form even though the Return happens inside the block.
            Using groupEditForm As New GroupEditForm(Me, True)
                
                groupEditForm.tbName.Text = groupName
                groupEditForm.GroupID = groupID
                groupEditForm.chbSubGroup.Visible = False
                ' We will not show information text in EditGroupForm
                
                groupEditForm.ShowDialog()
                
                Return groupEditForm.FormResult
            End Using
        End Function
        
        ''' <summary>
        '''     Adds a group to the database.
        ''' </summary>
        ''' <param name="groupName">The name of the group, which will be added.</param>
        ''' <param name="treeViewNode">The tree node in whitch the group will be added.</param>
        ''' <returns><c>true</c> if the operation was successful; <c>false</c> otherwise.</returns>
        Public Function Add(groupName As String, treeViewNode As TreeNode, position As GroupPosition) As Boolean
            
            Dim parentCode As String
            Dim ID As String = String.Empty
            Dim codeLength As Integer
            Dim mCode As String
            Dim prevCode As String = String.Empty
            Dim codePattern As String = Nothing
            Busy(True)
            
            parentCode = CType(treeViewNode.Tag, String)
            
            ' Children of the default root have three-letter codes; "AA0".Length is simply 3.
            If parentCode = DefaultGroupCode Then
                codeLength = "AA0".Length
            Else
                
                ' For a real group, codeLength is the length of the selected code. It is both the
                ' sibling length and the base for the subgroup length.
                codeLength = CType(treeViewNode.Tag, String).Length
            End If
            
            If parentCode = DefaultGroupCode Then
                ' Default group
                ID = "SELECT TOP 1 Code FROM " & Me.m_GroupTable & " WHERE Len(Code) = " & codeLength & " ORDER BY Code DESC"
            Else
                ' Non-default group
                Select Case position
                    Case GroupPosition.Normal
                        ' Normal places the new group beside the selected one, with the same code
                        ' length and the same parent prefix. For a selected "AABAAC" the pattern
                        ' is "AAB%" with length 6. For a top-level "AAB" the pattern is "%".
                        ID = "SELECT TOP 1 Code FROM " & Me.m_GroupTable & " WHERE Len(Code) = " & codeLength & " AND Code LIKE ? ORDER BY Code DESC"
                        codePattern = parentCode.Substring(0, Len(parentCode) - 3) & "%"
                        
                    Case GroupPosition.SubGroup
                        ' SubGroup places the new group under the selected one, among codes three
                        ' letters longer that start with its code. For "AAB" the query looks at
                        ' length-6 codes matching "AAB%".
                        ID = "SELECT TOP 1 Code FROM " & Me.m_GroupTable & " WHERE Len(Code) = " & (codeLength + 3) & " AND Code LIKE ? ORDER BY Code DESC"
                        codePattern = parentCode & "%"
                        
                End Select
            End If
            
            Try
                If codePattern Is Nothing Then
                    ' The highest existing code at that level is read from the replication
                    ' database, while the insert below goes to the application database.
                    prevCode = CType(Me.dbReplication.ExecuteScalar(ID), String)
                Else
                    prevCode = CType(Me.dbReplication.ExecuteScalar(ID, New Object() {codePattern}), String)
                End If
            Catch ex As DatabaseConnectionException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As DatabaseNoSpaceException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As DatabaseCorruptedException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As ReplicationIdentityRangeException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strReplicationIdentityRangeException"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As DatabaseTriggerMessageException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(ex.Message, Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Groups.Add", Resources.Dictionary.GetResource("strAddGroupError"))
                Busy(False)
                Return False
            End Try
            
            ' When no code exists at that level, this is the first one: "AAA" under the root, or
            ' the parent code plus "AAA", e.g. "AABAAA".
            If IsNothing(prevCode) Then
                If parentCode <> DefaultGroupCode Then
                    mCode = parentCode & "AAA"
                Else
                    mCode = "AAA"
                End If
            Else
                mCode = IncrementCode(prevCode)
            End If
            
            Try
                Me.dbApplication.ExecuteNonQuerySpecial("INSERT INTO " & Me.m_GroupTable & "  (Code, Name) VALUES (?,?)", mCode, groupName)
                
                ' The new ID is read from the application database after the insert. The row is
                ' then added to the cached dataset so the tree can show it without calling Load
                ' again.
                Me.groupStruct.ID = Me.dbApplication.Identity(Me.m_GroupTable)
                Me.groupStruct.Code = mCode
                Me.groupStruct.Name = groupName
                
                Me.AddInternal()
                
            Catch ex As DatabaseConnectionException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As DatabaseNoSpaceException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As DatabaseCorruptedException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As ReplicationIdentityRangeException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(Resources.Dictionary.GetResource("strReplicationIdentityRangeException"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As DatabaseTriggerMessageException
                WriteError(ex, "Groups.Add")
                MIMessageBox.Show(ex.Message, Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Groups.Add", Resources.Dictionary.GetResource("strAddGroupError"))
                Busy(False)
                Return False
            End Try
            
            Busy(False)
            Return True
        End Function
        
        ''' <summary>
        '''     Adds groups that do not exist to the group path specified
        ''' </summary>
        ''' <param name="groupPath">The group path that is being added.</param>
        ''' <returns>The id of the last added in the path group.</returns>
        Public Function AddGroupPath(groupPath As String) As Integer
            ' Both splitters are accepted and empty parts are dropped, so "Tools//Hand\Saws" gives
            ' Tools, Hand, Saws.
            Dim pathGroups As String() = groupPath.Split(New String() {Me.groupSplitter, Me.alternativeGroupSplitter}, StringSplitOptions.RemoveEmptyEntries)
            Dim parentCode As String = String.Empty
            
            Dim code As String
            
            Dim sql As String
            
            Dim groupAdded As Boolean = False
            
            For i As Integer = 0 To pathGroups.GetLength(0) - 1
                ' An existing group is matched by exact name among the children of the previous
                ' group in the path.
                If Not groupAdded Then
                    If i = 0 Then
                        code = Me.GetGroupCode(pathGroups(i), DefaultGroupCode)
                    Else
                        code = Me.GetGroupCode(pathGroups(i), parentCode)
                    End If
                    
                    If code = String.Empty Then
                        parentCode = Me.Add(pathGroups(i), parentCode)
                        groupAdded = True
                    Else
                        parentCode = code
                    End If
                Else ' if we've added one not existing group every others in the path will not exist
                    ' A newly created group has no children, so every later part of the path is
                    ' created without a lookup.
                    parentCode = Me.Add(pathGroups(i), parentCode)
                End If
            Next i
            
            sql = String.Format("SELECT ID FROM {0} WHERE Code = ?", Me.m_GroupTable)
            
            ' The ID is read from the application database, where the groups were just inserted.
            Return CType(Me.dbApplication.ExecuteScalar(sql, parentCode), Integer)
        End Function
        
        ''' <summary>
        '''     Adds groups that do not exist to the group path specified with given splitter(s)
        ''' </summary>
        ''' <param name="groupPath">The string specifying the path of groups that must be added.</param>
        ''' <param name="splitter">Character(s) used to split group names in the path string.</param>
        ''' <returns>The id of the last added in the path group.</returns>
        Public Function AddGroupPath(groupPath As String, splitter As String) As Integer
            ' The splitter stays in groupSplitter for every later call on this instance.
            Me.groupSplitter = splitter
            Return Me.AddGroupPath(groupPath)
        End Function
        
        ''' <summary>
        '''     Adds a group to the database.
        ''' </summary>
        ''' <param name="groupName">The name of the group, which will be added.</param>
        ''' <param name="parentCode">The parent path</param>
        ''' <returns>group's code.</returns>
        Private Function Add(groupName As String, parentCode As String) As String
            ' This overload always adds the group as a child of parentCode. It shows no messages
            ' and does not touch the cached dataset, so its exceptions reach the caller.
            Dim sql As String = String.Empty
            Dim len As Integer
            Dim prevCode As String = String.Empty
            Dim codePattern As String = Nothing
            
            If parentCode = DefaultGroupCode Then
                len = "AA0".Length
            Else
                
                len = parentCode.Length
            End If
            
            ' Under the root the length stays 3; under a parent the children are three letters
            ' longer than the parent code.
            If parentCode = DefaultGroupCode Then
                ' Default group
                sql = String.Format("SELECT TOP 1 Code FROM {0} WHERE Len(Code) = {1} ORDER BY Code DESC", Me.m_GroupTable, len)
            Else
                ' Non-default group
                sql = String.Format("SELECT TOP 1 Code FROM {0} WHERE Len(Code) = {1} AND Code LIKE ? ORDER BY Code DESC", Me.m_GroupTable, len + 3)
                codePattern = parentCode & "%"
            End If
            
            If codePattern Is Nothing Then
                prevCode = CType(Me.dbReplication.ExecuteScalar(sql), String)
            Else
                prevCode = CType(Me.dbReplication.ExecuteScalar(sql, New Object() {codePattern}), String)
            End If
            
            Dim code As String
            
            ' No existing child means the first code: "AAA" under the root, otherwise the parent
            ' code plus "AAA".
            If IsNothing(prevCode) Then
                If parentCode <> DefaultGroupCode Then
                    code = parentCode & "AAA"
                Else
                    code = "AAA"
                End If
            Else
                code = IncrementCode(prevCode)
            End If
            
            Me.dbApplication.ExecuteNonQuerySpecial("INSERT INTO " & Me.m_GroupTable & " (Code, Name) VALUES (?, ?)", code, groupName)
            
            Return code
        End Function
        
        ''' <summary>
        '''     Returns a group's code.
        ''' </summary>
        ''' <returns>A group's code.</returns>
        Private Function GetGroupCode(groupName As String, parentCode As String) As String
            ' Only direct children are searched: the prefix together with the exact length keeps
            ' grandchildren out. When no child has that name the result is an empty string. With
            ' duplicate names the highest code wins.
            Dim length As Integer
            Dim sql As String
            Dim paramsArray As Object()
            Dim code As Object
            
            If parentCode = DefaultGroupCode Then
                length = 3
                sql = String.Format("SELECT TOP 1 Code FROM {0} WHERE LEN(Code) = ? AND Name = ? ORDER BY Code DESC", Me.m_GroupTable)
                paramsArray = New Object() {length, groupName}
            Else
                length = parentCode.Length
                sql = String.Format("SELECT TOP 1 Code FROM {0} WHERE Code LIKE ? AND LEN(Code) = ? AND Name = ? ORDER BY Code DESC", Me.m_GroupTable)
                paramsArray = New Object() {parentCode & "%", length + 3, groupName}
            End If
            
            code = Me.dbReplication.ExecuteScalar(sql, paramsArray)
            
            If IsNothing(code) Then
                Return String.Empty
            Else
                Return CStr(code)
            End If
        End Function
        
        ''' <summary>
        '''     Adds a group to the group table of Application database making it visible immediately.
        ''' </summary>
        Private Sub AddInternal()
            Dim groupRow As DataRow = Me.m_Groups.Tables(0).NewRow
            
            groupRow("ID") = Me.groupStruct.ID
            groupRow("Code") = Me.groupStruct.Code
            groupRow("Name") = Me.groupStruct.Name
            
            Me.m_Groups.Tables(0).Rows.Add(groupRow)
        End Sub
        
        ''' <summary>
        '''     Edits a group with the specified group ID.
        ''' </summary>
        ''' <param name="groupID">The ID of the group.</param>
        ''' <param name="groupName">The name of the group.</param>
        ''' <returns><c>true</c> if the operation was successful; <c>false</c> otherwise.</returns>
        Public Function Edit(groupID As Integer, groupName As String) As Boolean
            Busy(True)
            Try
                Me.dbApplication.ExecuteNonQuery("UPDATE " & Me.m_GroupTable & " SET Name = ? WHERE ID = ?", groupName, groupID)
                
                Me.groupStruct.ID = groupID
                Me.groupStruct.Name = groupName
                ' UpdateInternal uses Rows.Find, which needs the ID primary key set in Load.
                Me.UpdateInternal()
                
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Groups.Edit", Resources.Dictionary.GetResource("strAddGroupError"))
                Busy(False)
                Return False
            End Try
            Busy(False)
            Return True
        End Function
        
        ''' <summary>
        '''     Updates a group in the table to make it visible immediately.
        ''' </summary>
        Private Sub UpdateInternal()
            Dim groupKey As Object() = {Me.groupStruct.ID}
            Me.m_Groups.Tables(0).Rows.Find(groupKey)("Name") = Me.groupStruct.Name
        End Sub
        
        ''' <summary>
        '''     Deletes a group with the specified group ID.
        ''' </summary>
        ''' <param name="groupID">The ID of the group.</param>
        ''' <returns><c>true</c> if the operation was successful; <c>false</c> otherwise.</returns>
        Public Function Delete(groupID As Integer) As Boolean
            Busy(True)
            Try
                ' Only this row is deleted; its child groups keep their codes.
                Me.dbApplication.ExecuteNonQuery("DELETE FROM " & Me.m_GroupTable & " WHERE ID = ?", groupID)
                
                Me.groupStruct.ID = groupID
                Me.DeleteInternal()
                
            Catch ex As DatabaseConnectionException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Delete(GroupID)")
                Busy(False)
                Return False
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Delete(GroupID)")
                Busy(False)
                Return False
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Delete(GroupID)")
                Busy(False)
                Return False
            Catch ex As Exception
                WriteError(ex, "Groups.Delete(GroupID)")
                Busy(False)
                Return False
            End Try
            Busy(False)
            Return True
        End Function
        
        ''' <summary>
        '''     Deletes a group from the group table making it invisible immediately.
        ''' </summary>
        Private Sub DeleteInternal()
            Dim groupKey As Object() = {Me.groupStruct.ID}
            Dim group As DataRow = Me.m_Groups.Tables(0).Rows.Find(groupKey)
            Me.m_Groups.Tables(0).Rows.Remove(group)
        End Sub
        
        ''' <summary>
        '''     Checks if a group could be deleted.
        ''' </summary>
        ''' <param name="GroupID">The ID of the group.</param>
        ''' <returns><c>true</c> if the operation was successful; <c>false</c> otherwise.</returns>
        Public Function DeleteCheck(GroupID As Integer) As Boolean
            Busy(True)
            Dim tempStr As String
            Dim strSQL As String = " SELECT TOP 1 " & Me.m_RelativeTable & ".ID FROM " & Me.m_RelativeTable & ", " & Me.m_GroupTable
            
            strSQL = strSQL & " WHERE " & Me.m_RelativeTable & ".GroupID = " & Me.m_GroupTable & ".ID "
            strSQL = strSQL & " AND " & Me.m_GroupTable & ".ID  = " & GroupID
            Try
                ' Any related record linked to the group gives a non-empty value, and the method
                ' returns False. A database error leaves tempStr empty, which returns True; any
                ' other failure returns False.
                tempStr = CType(Me.dbReplication.ExecuteScalar(strSQL), String)
            Catch ex As DatabaseConnectionException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.DeleteCheck(GroupID)")
                tempStr = String.Empty
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.DeleteCheck(GroupID)")
                tempStr = String.Empty
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.DeleteCheck(GroupID)")
                tempStr = String.Empty
            Catch ex As Exception
                WriteError(ex, "Groups.DeleteCheck(GroupID)")
                Busy(False)
                Return False
            End Try
            Busy(False)
            If tempStr <> String.Empty Then
                Return False
            Else
                Return True
            End If
        End Function
        
        ''' <summary>
        '''     Deletes a group groups with the specified group code.
        ''' </summary>
        ''' <param name="groupCode">The code of the group, which wild be deleted.</param>
        ''' <returns><c>true</c> if the operation was successful; <c>false</c> otherwise.</returns>
        Public Function Delete(groupCode As String) As Boolean
            Busy(True)
            Try
                ' The prefix removes the group and all its descendants, e.g. "AAB" also removes
                ' "AABAAA" and "AABAAAAAC".
                Me.dbApplication.ExecuteNonQuery("DELETE FROM " & Me.m_GroupTable & " WHERE Code LIKE ?", New Object() {groupCode & "%"})
                
                Me.DeleteInternal(groupCode)
                
            Catch ex As DatabaseConnectionException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Delete(GroupCode)")
                Busy(False)
                Return False
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Delete(GroupCode)")
                Busy(False)
                Return False
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Delete(GroupCode)")
                Busy(False)
                Return False
            Catch ex As Exception
                WriteError(ex, "Groups.Delete(GroupCode)")
                Busy(False)
                Return False
            End Try
            Busy(False)
            Return True
        End Function
        
        ''' <summary>
        '''     Deletes a group from the group table with specified group code.
        ''' </summary>
        Private Sub DeleteInternal(groupCode As String)
            ' Child codes begin with their parent's code, so the prefix filter selects the group
            ' and every descendant. The filter stays on DefaultView after the method returns.
            Me.m_Groups.Tables(0).DefaultView.RowFilter = "Code LIKE '" & groupCode & "%'"
            
            For i As Integer = 0 To Me.m_Groups.Tables(0).DefaultView.Count - 1
                ' Item(0) is read on every pass. Removing a row also drops it from the filtered
                ' view, so the next match moves to index 0. The loop count is taken once, before
                ' any removal.
                Dim groupKey As Object() = {Me.m_Groups.Tables(0).DefaultView.Item(0)("ID")}
                Dim parentRow As DataRow = Me.m_Groups.Tables(0).Rows.Find(groupKey)
                Me.m_Groups.Tables(0).Rows.Remove(parentRow)
            Next i
        End Sub
        
        ''' <summary>
        '''     Checks if a group could be deleted.
        ''' </summary>
        ''' <param name="code">The code of the group.</param>
        ''' <returns><c>true</c> if the operation was successful; <c>false</c> otherwise.</returns>
        Public Function DeleteCheck(code As String) As Boolean
            Busy(True)
            Dim tempCode As String
            Dim strSQL As String = " SELECT TOP 1 " & Me.m_RelativeTable & ".ID FROM " & Me.m_RelativeTable & ", " & Me.m_GroupTable
            
            strSQL = strSQL & " WHERE " & Me.m_RelativeTable & ".GroupID = " & Me.m_GroupTable & ".ID "
            strSQL = strSQL & " AND " & Me.m_GroupTable & ".Code LIKE ?"
            Try
                ' The prefix covers the group and all its descendants, so one linked record
                ' anywhere below it blocks deletion.
                tempCode = CType(Me.dbReplication.ExecuteScalar(strSQL, New Object() {code & "%"}), String)
            Catch ex As DatabaseConnectionException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.DeleteCheck(GroupCode)")
                tempCode = String.Empty
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.DeleteCheck(GroupCode)")
                tempCode = String.Empty
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.DeleteCheck(GroupCode)")
                tempCode = String.Empty
            Catch ex As Exception
                WriteError(ex, "Groups.DeleteCheck(GroupCode)")
                Busy(False)
                Return False
            End Try
            
            Busy(False)
            If tempCode <> "" Then
                Return False
            Else
                Return True
            End If
        End Function
        
        ''' <summary>
        '''     Fills the dataset which containes the groups information.
        ''' </summary>
        Public Sub Load()
            ' On failure m_Groups keeps its previous value, which is Nothing if Load has never
            ' succeeded.
            Try
                ' Rows with ID 1 or lower are not loaded. Sorting by code puts each parent ahead
                ' of its children. The table is named after m_GroupTable so the line below can
                ' find it by name.
                Me.m_Groups = Me.dbReplication.ExecuteDataset("SELECT ID, Code, Name " & "FROM " & Me.m_GroupTable & " WHERE ID > 1 ORDER BY Code", Me.m_GroupTable)
                
                ' This primary key is what lets UpdateInternal and DeleteInternal use Rows.Find by
                ' ID.
                Me.m_Groups.Tables(Me.m_GroupTable).PrimaryKey = New DataColumn() {Me.m_Groups.Tables(Me.m_GroupTable).Columns.Item("ID")}
            Catch ex As DatabaseConnectionException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Load")
                Exit Try
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Load")
                Exit Try
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.Load")
                Exit Try
            Catch ex As Exception
                WriteError(ex, "Groups.Load")
                Exit Try
            End Try
        End Sub
        
        ''' <summary>
        '''     Loads data about the grupes and builds a directory in the specified treeview.
        ''' </summary>
        ''' <param name="tTreeView">The treeview in which this directory is to be made.</param>
        Public Sub LoadTreeView(ByRef tTreeView As MITreeView, selectFirstGroup As Boolean)
            Dim defaultTreeNode As New TreeNode
            Try
                defaultTreeNode.Text = RelativeTableNameByCulture()
                ' The first letter is capitalised and a space is prefixed, so "goods" becomes "
                ' Goods". An empty resource text makes Substring throw, and the method returns
                ' before touching the tree.
                defaultTreeNode.Text = " " & defaultTreeNode.Text.Substring(0, 1).ToUpperInvariant & defaultTreeNode.Text.Substring(1, defaultTreeNode.Text.Length - 1)
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Groups.LoadTreeView", "")
                Return
            End Try
            defaultTreeNode.Tag = DefaultGroupCode
            
            tTreeView.BeginUpdate()
            ' bClearBegin is True only while Nodes.Clear runs.
            Me.bClearBegin = True
            tTreeView.Nodes.Clear()
            Me.bClearBegin = False
            
            If Not Me.m_skipDefaultGroup Then
                tTreeView.Nodes.Add(defaultTreeNode)
            End If
            
            Me.loadCounter = 0
            
            ' Other lookups leave a RowFilter on DefaultView, so it is cleared here.
            Me.m_Groups.Tables.Item(0).DefaultView.RowFilter = String.Empty
            Me.m_Groups.Tables.Item(0).DefaultView.Sort = "Code"
            
            LinearFillNodes(tTreeView)
            tTreeView.EndUpdate()
            
            If selectFirstGroup Then
                ' This selects the default root, or the first top-level group when
                ' SkipDefaultGroup is set. The tree must contain at least one node.
                tTreeView.SelectedNode = tTreeView.Nodes(0)
            End If
        End Sub
        
        ''' <summary>
        '''     Recursively fills a root node with children.
        ''' </summary>
        '''
        ''' <param name="tTreeView">The tree to wich the nodes are to be added.</param>
        ''' <param name="node">The node that contains or will contain parented groups.</param>
        ''' <param name="prevLevel">The code node (or group).</param>
        ''' <param name="prevCode">The level of the parented group.</param>
        ''' <remarks>This function is not used any more.</remarks>
        Private Sub RecursiveFillNodes(tTreeView As TreeView, node As TreeNode, ByRef prevLevel As Byte, ByRef prevCode As String)
            Dim Code As String
            Dim nLevel As Integer, I As Integer
            
            Do While Me.loadCounter < Me.m_Groups.Tables(0).Rows.Count
                Me.loadCounter += 1
                
                Try
                    Code = CType(Me.m_Groups.Tables(0).DefaultView(Me.loadCounter - 1)("Code"), String)
                    
                    Dim newNode As New TreeNode(CStr(Me.m_Groups.Tables(0).DefaultView(Me.loadCounter - 1)("Name")))
                    newNode.Tag = Code
                    
                    If CInt(prevLevel) < Code.Length / 3 Then
                        If prevCode = Code.Substring(0, Len(Code) - 3) Then
                            node.Nodes.Add(newNode)
                            prevLevel = CByte(Code.Length / 3)
                            prevCode = CType(Me.m_Groups.Tables(0).DefaultView(Me.loadCounter - 1)("Code"), String)
                            Me.RecursiveFillNodes(tTreeView, newNode, prevLevel, prevCode)
                        End If
                    Else
                        
                        If IsNothing(node.Parent) Then
                            tTreeView.Nodes.Add(newNode)
                        Else
                            nLevel = CType(Code.Length / 3, Integer)
                            For I = nLevel To prevLevel
                                If Not IsNothing(node.Parent) Then
                                    node = node.Parent
                                End If
                            Next I
                            
                            If IsNothing(node.Parent) And Code.Length / 3 = 1 Then
                                tTreeView.Nodes.Add(newNode)
                            Else
                                node.Nodes.Add(newNode)
                            End If
                        End If
                        
                        prevLevel = CByte(Code.Length / 3)
                        prevCode = CType(Me.m_Groups.Tables(0).DefaultView(Me.loadCounter - 1)("Code"), String)
                        Me.RecursiveFillNodes(tTreeView, newNode, prevLevel, prevCode)
                    End If
                Catch ex As InvalidCastException
                    ErrorReport.ShowError(ex, "Groups.RecursiveFillNodes", "")
                    Exit Try
                End Try
            Loop
        End Sub
        
        ''' <summary>
        '''     Linearly fills a root node with children.
        ''' </summary>
        '''
        ''' <param name="tTreeView">The tree to wich the nodes are to be added.</param>
        ''' <remarks>
        '''     This function fills nodes by rows selecting minimum number of rows and sorting of the data
        '''     is done by Visual Studio 2005 functions and is very fast. This is why this function should fill nodes
        '''     faster especially for big number of groups (more than 10000). It is needed to make a test on a big number
        '''     of groups to understand when this function works faster than the old one.
        ''' </remarks>
        Private Sub LinearFillNodes(tTreeView As TreeView)
            ' Index 0 holds the temporary holder for the top-level nodes. The array therefore fits
            ' levels 1 to 99, which means codes of up to 297 letters.
            Dim currentTree(99) As TreeNode
            Dim allGroups As New List(Of TreeNode)
            ' currentTree is used for keeping pointers to the current node of any level
            ' the maximum depth of group tree is 99 levels
            
            Dim gView As DataView
            gView = New DataView(Me.m_Groups.Tables(0))
            gView.Sort = "Code"
            
            For Each drV As DataRowView In gView
                allGroups.Add(New TreeNode(drV.Item("Name").ToString) With {.Tag = drV.Item("Code").ToString})
            Next
            
            ' This temporary node only collects the level-1 groups and is never added to the tree
            ' view itself.
            currentTree(0) = New TreeNode("Temp") With {.Tag = "AAA"}
            ' The whole group tree is inserted into treeview1 but elements with 
            ' the smallest depth are sorted in the right order first
            For I As Integer = 0 To allGroups.Count - 1
                ' A code has three letters per level, so "AAB" is level 1 and "AABAAC" is level 2.
                Dim curLevel As Integer = CInt(allGroups(I).Tag.ToString.Length / 3)
                ' Rows are sorted by code, so a parent always comes before its children. That
                ' makes currentTree(curLevel - 1) the latest parent one level up when a child
                ' arrives.
                currentTree(curLevel) = allGroups(I)
                ' Siblings are inserted in name order, not code order. Example: "AAA" named Beta
                ' followed by "AAB" named Alpha gives Alpha, Beta.
                currentTree(curLevel - 1).Nodes.Insert(Me.BinarySearch(currentTree(curLevel - 1).Nodes, allGroups(I).Text), allGroups(I))
            Next
            
            ' Only the children of the holder are moved into the tree view.
            For Each tN As TreeNode In currentTree(0).Nodes
                tTreeView.Nodes.Add(tN)
            Next
            gView.Dispose()
        End Sub
        
        ' We have a sorted list of the items. We search for a new name: it can appear on pos or 
        ' be absent but it must come to the one of the
        ' 0,1,2,..,x place.
        '   0      1      2      4
        ' null    Name1  Name2  Name3
        ' We drop off null
        ' Pos is calculated as start + (end - start)/2 or (start + end) >> 1
        ' We start with s->firstnode and e->lastnode. If s=e then we have to get firstnode
        ' While (start< end)
        '   pos = (s+e)>>1
        '   if (pos->name == name) return..
        '   if (pos->name > name) end=pos;
        '   if returns s
        ''' <summary>
        ''' Searches an insert position for a new TreeNode
        ''' </summary>
        ''' <param name="nodes">The ordered collection of tree nodes</param>
        ''' <param name="name">The name of the new node</param>
        ''' <returns>The index of the new group</returns>
        Private Function BinarySearch(ByRef nodes As TreeNodeCollection, name As String) As Integer
            Dim fromIndex As Integer = 0
            Dim toIndex As Integer = nodes.Count
            
            While fromIndex < toIndex
                ' Example: in ["Alpha", "Gamma"] the name "Beta" gives index 1, so it is inserted
                ' between them.
                Dim midIndex As Integer = fromIndex + (toIndex - fromIndex) \ 2
                If nodes(midIndex).Text = name Then
                    Return midIndex
                End If
                ' Ordering uses the culture-aware String.Compare, while the match test above is
                ' plain equality. An equal name returns the index of the existing node, so the new
                ' node goes in before it.
                If String.Compare(nodes(midIndex).Text, name) > 0 Then
                    toIndex = midIndex
                Else
                    fromIndex = midIndex + 1
                End If
            End While
            ' With no equal name, this is the first index whose text sorts after name, or
            ' nodes.Count when none does.
            Return fromIndex
        End Function
        
        ''' <summary>
        '''     Returns the code of the last added group.
        ''' </summary>
        ''' <returns>The code of the last added group.</returns>
        Public Function GetLastAddedGroupCode() As String
            Dim strTempCode As String = String.Empty
            
            Try
                ' The identity comes from the application database, while the code is read from
                ' the replication database.
                strTempCode = CType(Me.dbReplication.ExecuteScalar("SELECT TOP 1 Code " & "FROM " & Me.m_GroupTable & " WHERE ID = " & Me.dbApplication.Identity(Me.m_GroupTable) & " ORDER BY ID DESC"), String)
            Catch ex As DatabaseConnectionException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.GetLastAddedGroupCode")
                Exit Try
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.GetLastAddedGroupCode")
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, "Groups.GetLastAddedGroupCode")
                Exit Try
            Catch ex As Exception
                WriteError(ex, "Groups.GetLastAddedGroupCode")
                Exit Try
            End Try
            
            Return strTempCode
        End Function
        
        ''' <summary>
        '''     Returns an incremented code.
        ''' </summary>
        ''' <param name="code">The code to be incremented.</param>
        ''' <returns>Incremented code.</returns>
        Private Function IncrementCode(code As String) As String
            ' Nothing or the default root code restarts numbering at "AAA".
            If (code Is Nothing) OrElse (code = DefaultGroupCode) Then
                Return "AAA"
            End If
            
            ' Only the last three letters change; the prefix that names the parent stays. For
            ' "AABAAC" the segment is "AAC" and the result is "AABAAD".
            Dim secondPart As String = code.Substring(code.Length - 3, 3)
            
            If secondPart = String.Empty Then
                Return "AAA"
            Else
                ' A trailing Z carries into the middle letter, so "AAZ" becomes "ABA". When the
                ' middle letter is also Z it carries into the first, so "AZZ" becomes "BAA", with
                ' both lower letters reset to A.
                If secondPart.Substring(2, 1) = "Z" Then
                    ' AZZ
                    If secondPart.Substring(1, 1) = "Z" Then
                        ' AZZ -> BAA
                        secondPart = CType(Chr(Asc(secondPart.Substring(0, 1)) + 1), String) & "AA"
                    Else
                        ' AAZ -> AB
                        secondPart = secondPart.Substring(0, 1) & CType(Chr(Asc(secondPart.Substring(1, 1)) + 1), String) & "A"
                    End If
                Else
                    ' ABB
                    secondPart = secondPart.Substring(0, 2) & CType(Chr(Asc(secondPart.Substring(2, 1)) + 1), String)
                End If
                
                ' The parent prefix is put back in front of the new segment. Example: "AAABZZ"
                ' yields "AAACAA".
                Return code.Substring(0, code.Length - 3) & secondPart
            End If
        End Function
        
        ''' <summary>
        '''     Find TreeNode by Name in Group TreeView
        ''' </summary>
        ''' <param name="strSearch">Text</param>
        ''' <param name="groupTreeView">TreeView</param>
        ''' <returns>If Found - TreeNode If not - Nothing</returns>
        Public Function FindByName(ByVal strSearch As String, ByVal groupTreeView As TreeView) As TreeNode
            For Each nodeCustom As TreeNode In groupTreeView.Nodes
                ' The match is a case-insensitive prefix test, done depth first in tree order, and
                ' the first match wins. An empty search string matches the first node.
                If nodeCustom.Text.ToLowerInvariant.IndexOf(strSearch.ToLowerInvariant) = 0 Then Return nodeCustom
                Dim searchNode As TreeNode = FindRecursivelyByName(strSearch, nodeCustom)
                If Not IsNothing(searchNode) Then Return searchNode
            Next
            Return Nothing
        End Function
        
        Private Function FindRecursivelyByName(ByVal strSearch As String, ByVal groupTreeNode As TreeNode) As TreeNode
            For Each nodeCustom As TreeNode In groupTreeNode.Nodes
                If nodeCustom.Text.ToLowerInvariant.IndexOf(strSearch.ToLowerInvariant) = 0 Then Return nodeCustom
                Dim searchNode As TreeNode = FindRecursivelyByName(strSearch, nodeCustom)
                If Not IsNothing(searchNode) Then Return searchNode
            Next
            Return Nothing
        End Function
        
        ''' <summary>
        '''     Recursively find spec. TreeNode with code param equal to code field of TreeNode
        ''' </summary>
        ''' <param name="code">Code apllied to treenode</param>
        ''' <param name="groupTreeView">TreeNode (TreeNode.Tag)</param>
        ''' <returns>If found - TreeNode, else - Nothing</returns>
        Public Function Find(code As String, groupTreeView As TreeView) As TreeNode
            For Each groupTreeNode As TreeNode In groupTreeView.Nodes
                ' The match is an exact code match on Tag, done depth first in tree order.
                If CType(groupTreeNode.Tag, String) = code Then
                    Return groupTreeNode
                End If
                Dim findNode As TreeNode = Me.FindRecursive(code, groupTreeNode)
                If Not IsNothing(findNode) Then Return findNode
            Next
            Return Nothing
        End Function
        
        Private Function FindRecursive(code As String, groupTreeNode As TreeNode) As TreeNode
            For Each nodeCustom As TreeNode In groupTreeNode.Nodes
                If CType(nodeCustom.Tag, String) = code Then
                    Return nodeCustom
                End If
                Dim findNode As TreeNode = Me.FindRecursive(code, nodeCustom)
                If Not IsNothing(findNode) Then Return findNode
            Next
            Return Nothing
        End Function
        
        Public Sub Expand(openNodes As ArrayList, groupTreeView As TreeView)
            ' Nothing leaves the tree unchanged. openNodes holds group codes as stored in Tag.
            If Not IsNothing(openNodes) Then
                For Each nodeCustom As TreeNode In groupTreeView.Nodes
                    ' Children are expanded before their parent.
                    Groups.ExpandRecursive(openNodes, nodeCustom)
                    If openNodes.Contains(nodeCustom.Tag) Then
                        nodeCustom.Expand()
                    End If
                Next
            End If
        End Sub
        
        Private Shared Sub ExpandRecursive(openNodes As ArrayList, groupTreeNode As TreeNode)
            For Each nodeCustom As TreeNode In groupTreeNode.Nodes
                Groups.ExpandRecursive(openNodes, nodeCustom)
                If openNodes.Contains(nodeCustom.Tag) Then
                    nodeCustom.Expand()
                End If
            Next
        End Sub
        
        ''' <summary>
        '''     Create Base Group String
        ''' </summary>
        ''' <returns>String</returns>
        ''' <remarks>Using in MIMessageBox</remarks>
        Public Function RelativeTableNameByCulture() As String
            ' Both sides are upper-cased, so the table name matches regardless of case. Any other
            ' table gets strBaseGroup.
            Select Case m_RelativeTable.ToUpperInvariant
                
                Case CStr("Partners").ToUpperInvariant
                    Return Resources.Dictionary.GetResource("strPartnersLower")
                Case CStr("Objects").ToUpperInvariant
                    Return Resources.Dictionary.GetResource("strObjectsLower")
                Case CStr("Goods").ToUpperInvariant
                    Return Resources.Dictionary.GetResource("strGoodsLower")
                Case CStr("Users").ToUpperInvariant
                    Return Resources.Dictionary.GetResource("strUsersLower")
                Case Else
                    Return Resources.Dictionary.GetResource("strBaseGroup")
            End Select
        End Function
        
#End Region
        
        ''' <summary>
        '''     The position of a new group relative to the selected one.
        ''' </summary>
        Public Enum GroupPosition As Byte
            ''' <summary>
            ''' Normal adds a sibling of the selected group; SubGroup adds a child of it.
            ''' </summary>
            Normal = 0
            SubGroup = 1
        End Enum
        
    End Class
    
End Namespace
