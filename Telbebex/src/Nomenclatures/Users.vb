Imports System.ComponentModel
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Resources

Namespace Nomenclatures

    ''' <summary>
    ''' The program's users (users) in their groups (usersgroups). The password is kept encrypted
    ''' with Crypto, as UsersService keeps it; the loaded user holds it decrypted, and the callers
    ''' encrypt it again before Add or Edit. A disabled user has Deleted -1 and is listed only with
    ''' ShowAllItems.
    ''' </summary>
    Public Class Users
        Inherits Nomenclature

        ''' <summary>
        ''' Keeps one user in userStruct and a loaded table of users, reading from the replication
        ''' database and writing to the application database. Load adds the CodeSort and cUserLevel
        ''' columns, keys the table on ID and builds three sorted views. FillNomenclature and
        ''' LoadSingleRow copy a row into userStruct. Edit and GetInsertSQL take its values from
        ''' GetValues, and FillRow copies them into the loaded row. Add and Delete also add or drop
        ''' the user's entry in m_Config once the base call succeeds. GetSearchArray orders the keys
        ''' FillSearchArray stores to match the sort OnDataViewSortChanged sets.
        ''' </summary>
        Private userStruct As TUser
        ''' <summary>
        ''' Also read by UpdateInternal, which keeps a disabled user's loaded row only while this is
        ''' True.
        ''' </summary>
        Private m_showAll As Boolean

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByRef currentConfig As Setup.Configuration)
            TableName = "users"
            NameID = "OperatorID"
            ExceptionName = "Users"
            NomenclatureNameColumn = "Name"
            NomenclatureCodeColumn = "Code"
            NameIndex = 1
            m_Config = currentConfig
            dbApplication = dbApp
            dbReplication = dbRepl
            ReDim SearchArray(5)
        End Sub

        Public Property User() As TUser
            Get
                Return userStruct
            End Get
            Set(ByVal value As TUser)
                userStruct = value
            End Set
        End Property

        Public ReadOnly Property ShowAllItems() As Boolean
            Get
                Return m_showAll
            End Get
        End Property

        Public Overrides Property NomenclatureID() As Integer
            Get
                Return userStruct.ID
            End Get
            Set(ByVal value As Integer)
                userStruct.ID = value
            End Set
        End Property

        Friend Overrides Property GroupID() As Integer
            Get
                Return userStruct.GroupID
            End Get
            Set(ByVal value As Integer)
                userStruct.GroupID = value
            End Set
        End Property

        Public Shared Function EncryptText(ByVal text As String) As String
            Return Crypto.EncryptText(text)
        End Function

        ''' <summary>
        ''' The level comes from the configuration, which is given the replication database to read
        ''' it from.
        ''' </summary>
        Public Function GetUserLevel(ByVal userID As Integer) As UserLevel
            Return m_Config.GetActiveUserLevelAsUserLevel(dbReplication, userID)
        End Function

        ''' <summary>
        ''' True while an enabled owner other than the service user (ID 1) and userID exists; the
        ''' last owner may not be deleted nor made anything else, and while there is none a new
        ''' user is an owner.
        ''' </summary>
        Public Function CheckforOwnerAccount(ByVal userID As Integer) As Boolean
            ' Example: with enabled owners whose IDs are 1, 5 and 9, userID 5 leaves only 9
            ' counted, giving True; for userID 9, with user 5 disabled, the count is 0, giving
            ' False.
            Return CInt(dbReplication.ExecuteScalar("SELECT COUNT(ID) FROM users WHERE ID <> 1 AND ID <> ? AND Deleted <> -1 AND UserLevel = ?", userID, UserLevel.Owner)) > 0
        End Function

        ''' <summary>
        ''' Clamps the level into the range of the four keys before indexing, so 7 gives the owner's
        ''' text and -2 the operator's rather than an index error.
        ''' </summary>
        Private Shared Function LevelName(ByVal level As Integer) As String
            Dim keys() As String = {"strOperator", "strLevelChief", "strLevelAdmin", "strLevelOwner"}
            Return Dictionary.GetResource(keys(Math.Max(0, Math.Min(level, keys.Length - 1))))
        End Function

        ''' <summary>
        ''' Loads the users, the disabled ones too when showAll is set; the setting stays for later
        ''' loads.
        ''' </summary>
        Public Overloads Sub Load(ByVal showAll As Boolean)
            m_showAll = showAll
            Load()
        End Sub

        Public Overrides Sub Load()
            Init()
            ' CodeSort is a second copy of Code for the sorted views; Password is read as stored,
            ' and only FillFromRow decrypts it. Without m_showAll, only rows with Deleted = 0
            ' come.
            dsNomenclature = dbReplication.ExecuteDataset("SELECT ID, Code, Code AS CodeSort, Name, Name2, [Password], UserLevel, IsVeryUsed, GroupID, Deleted, CardNumber FROM " & TableName & If(m_showAll, "", " WHERE Deleted = 0"), TableName)
            Dim table As DataTable = dsNomenclature.Tables(TableName)
            table.Columns("ID").ReadOnly = False
            table.PrimaryKey = New DataColumn() {table.Columns("ID")}
            ' cUserLevel is not in the database; it is added after the read and filled for each
            ' row with the level's resource text, and FillRow keeps it current after edits.
            table.Columns.Add("cUserLevel", GetType(String))
            For Each row As DataRow In table.Rows
                row("cUserLevel") = LevelName(CInt(row("UserLevel")))
            Next
            dvNomenclature = table.DefaultView

            dvID = New DataView(table)
            ' dvID and dvCode share the Code sort and dvName sorts by Name; IsVeryUsed leads both,
            ' so rows that FillRow wrote with -1 come before those with 0.
            dvID.Sort = "IsVeryUsed, CodeSort, Code, Name, UserLevel, ID"
            dvCode = New DataView(table)
            dvCode.Sort = dvID.Sort
            dvName = New DataView(table)
            dvName.Sort = "IsVeryUsed, Name, CodeSort, Code, UserLevel, ID"

            If SortColumn = String.Empty Then SortColumn = "Name"
            OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
            If GetFilter() <> String.Empty Then dvNomenclature.RowFilter = GetFilter()
        End Sub

        Public Overrides Sub LoadSingleRow(ByVal itemID As Integer)
            ' There is no Deleted filter here, so a disabled user's row is read too; CodeSort and
            ' cUserLevel are left out since FillFromRow does not use them.
            Using ds As DataSet = dbReplication.ExecuteDataset("SELECT ID, Code, Name, Name2, [Password], UserLevel, IsVeryUsed, GroupID, Deleted, CardNumber FROM " & TableName & " WHERE ID = ?", itemID)
                If ds.Tables(0).Rows.Count > 0 Then FillFromRow(ds.Tables(0).Rows(0))
            End Using
        End Sub

        Public Overrides Function Edit() As Boolean
            Busy(True)
            Try
                ' GetValues gives the SET values in their order and the ID follows for WHERE;
                ' UpdateInternal runs only after the update succeeds.
                dbApplication.ExecuteNonQuery("UPDATE " & TableName & " SET Code = ?, Name = ?, Name2 = ?, [Password] = ?, UserLevel = ?, IsVeryUsed = ?, GroupID = ?, Deleted = ?, CardNumber = ? WHERE ID = ?",
                                              GetValues(), userStruct.ID)
                UpdateInternal()
            Catch ex As Exception
                WriteError(ex, ExceptionName & ".Edit")
                Busy(False)
                Return False
            End Try
            Busy(False)
            Return True
        End Function

        ''' <summary>
        ''' A new user gets a settings column of its own, filled with the defaults.
        ''' </summary>
        Public Overrides Function Add(Optional ByVal skipUserInterface As Boolean = False) As Boolean
            If Not MyBase.Add(skipUserInterface) Then Return False
            ' The configuration entry is added only after the base Add succeeds, for the ID
            ' userStruct holds at that point.
            m_Config.AddUser(userStruct.ID)
            Return True
        End Function

        ''' <summary>
        ''' A deleted user's settings column goes with it; a user only hidden keeps it.
        ''' </summary>
        Public Overrides Function Delete() As Boolean
            ' The ID is taken before the base call, so the configuration entry removed belongs to
            ' the user deleted, whatever the base Delete leaves in userStruct.
            Dim userID As Integer = userStruct.ID
            If Not MyBase.Delete() Then Return False
            ' With isRegulation18 set, the configuration entry is kept even after a successful
            ' delete.
            If Not m_Config.isRegulation18 Then m_Config.DeleteUser(userID)
            Return True
        End Function

        ''' <summary>
        ''' The hidden user's loaded row shows it disabled, as the database now has it.
        ''' </summary>
        Public Overrides Sub Hide()
            userStruct.Disabled = True
            userStruct.IsVeryUsed = False
            MyBase.Hide()
        End Sub

        ''' <summary>
        ''' Like the other fields, an empty CardNumber becomes a single space; an empty Password
        ''' becomes the encryption of a single space, so even an empty password is stored encrypted.
        ''' </summary>
        Public Overrides Sub Validate()
            If String.IsNullOrEmpty(userStruct.Code) Then userStruct.Code = " "
            If String.IsNullOrEmpty(userStruct.Name) Then userStruct.Name = " "
            If String.IsNullOrEmpty(userStruct.DisplayName) OrElse userStruct.DisplayName.Trim() = String.Empty Then userStruct.DisplayName = userStruct.Name
            If String.IsNullOrEmpty(userStruct.CardNumber) Then userStruct.CardNumber = " "
            If String.IsNullOrEmpty(userStruct.Password) Then userStruct.Password = EncryptText(" ")
        End Sub

        ''' <summary>
        ''' Edit and GetInsertSQL both use this, so the UPDATE and the INSERT get their values in
        ''' one order, matching both column lists; booleans go in as -1 or 0.
        ''' </summary>
        Private Function GetValues() As Object()
            Return New Object() {userStruct.Code, userStruct.Name, userStruct.DisplayName, userStruct.Password, CInt(userStruct.UserLevel),
                                 CInt(userStruct.IsVeryUsed), userStruct.GroupID, CInt(userStruct.Disabled), userStruct.CardNumber}
        End Function

        Protected Overrides Function GetInsertSQL(ByRef params() As Object) As String
            params = GetValues()
            Return "INSERT INTO " & TableName & " (Code, Name, Name2, [Password], UserLevel, IsVeryUsed, GroupID, Deleted, CardNumber) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)"
        End Function

        Protected Overrides Sub AddInternal()
            Dim row As DataRow = dsNomenclature.Tables(TableName).NewRow()
            ' ID comes from userStruct, so it has to hold the new user's ID before AddInternal
            ' runs.
            row("ID") = userStruct.ID
            FillRow(row)
            dsNomenclature.Tables(TableName).Rows.Add(row)
        End Sub

        ''' <summary>
        ''' A user disabled leaves the loaded list unless the disabled ones are listed, as Load leaves it out.
        ''' </summary>
        Protected Overrides Sub UpdateInternal()
            Dim row As DataRow = dsNomenclature.Tables(TableName).Rows.Find(userStruct.ID)
            ' Example: with m_showAll False, editing a user to Disabled True removes its row, so
            ' the views drop it at once, as the next Load would.
            If m_showAll OrElse Not userStruct.Disabled Then
                FillRow(row)
            Else
                row.Table.Rows.Remove(row)
            End If
        End Sub

        Private Sub FillRow(ByVal row As DataRow)
            row("Code") = userStruct.Code
            ' CodeSort is kept equal to Code and cUserLevel is recomputed, so the sorted views and
            ' the level text follow the edit.
            row("CodeSort") = userStruct.Code
            row("Name") = userStruct.Name
            row("Name2") = userStruct.DisplayName
            row("Password") = userStruct.Password
            row("UserLevel") = CInt(userStruct.UserLevel)
            row("cUserLevel") = LevelName(userStruct.UserLevel)
            row("IsVeryUsed") = CInt(userStruct.IsVeryUsed)
            row("GroupID") = userStruct.GroupID
            row("Deleted") = CInt(userStruct.Disabled)
            row("CardNumber") = userStruct.CardNumber
        End Sub

        Private Sub FillFromRow(ByVal row As Object)
            userStruct.ID = CInt(row("ID"))
            userStruct.Code = row("Code").ToString().Trim()
            userStruct.Name = row("Name").ToString().Trim()
            userStruct.DisplayName = row("Name2").ToString().Trim()
            userStruct.Password = Crypto.DecryptText(row("Password").ToString())
            userStruct.UserLevel = CType(CInt(row("UserLevel")), UserLevel)
            userStruct.IsVeryUsed = CBool(row("IsVeryUsed"))
            userStruct.GroupID = CInt(row("GroupID"))
            userStruct.Disabled = CBool(row("Deleted"))
            ' Only CardNumber is left untrimmed, so the single space Validate stores for an empty
            ' card reads back as " ".
            userStruct.CardNumber = row("CardNumber").ToString()
        End Sub

        Protected Overrides Sub FillNomenclature(ByVal recordIndex As Integer)
            FillFromRow(dvNomenclature(recordIndex))
        End Sub

        ''' <summary>
        ''' Keys are stored in the order of the Code sort; GetSearchArray rearranges them for the
        ''' other sorts.
        ''' </summary>
        Protected Overrides Sub FillSearchArray(ByVal dv As DataView, ByVal rowIndex As Integer)
            SearchArray(0) = dv(rowIndex)("IsVeryUsed")
            SearchArray(1) = dv(rowIndex)("CodeSort")
            SearchArray(2) = dv(rowIndex)("Code")
            SearchArray(3) = dv(rowIndex)("Name")
            SearchArray(4) = dv(rowIndex)("UserLevel")
            SearchArray(5) = dv(rowIndex)("ID")
        End Sub

        ''' <summary>
        ''' In the order of the sort OnDataViewSortChanged sets for SortColumn.
        ''' </summary>
        Protected Overrides Function GetSearchArray() As Object()
            ' Example: keys {0, "07", "07", "Ann", 2, 4} become {0, 2, "07", "07", "Ann", 4} under
            ' UserLevel and {0, "Ann", "07", "07", 2, 4} under Name.
            Select Case SortColumn
                Case "Code"
                    Return New Object() {SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(4), SearchArray(5)}
                Case "UserLevel"
                    Return New Object() {SearchArray(0), SearchArray(4), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(5)}
                Case Else
                    Return New Object() {SearchArray(0), SearchArray(3), SearchArray(1), SearchArray(2), SearchArray(4), SearchArray(5)}
            End Select
        End Function

        ''' <summary>
        ''' A descending order the list's sort buttons chose stays.
        ''' </summary>
        Protected Overrides Sub OnDataViewSortChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Handles dvNomenclature.ListChanged
            Dim sort As String
            Select Case SortColumn
                Case "Code"
                    sort = "IsVeryUsed, CodeSort, Code, Name, UserLevel, ID"
                Case "UserLevel"
                    sort = "IsVeryUsed, UserLevel, CodeSort, Code, Name, ID"
                Case Else
                    sort = "IsVeryUsed, Name, CodeSort, Code, UserLevel, ID"
            End Select
            ' Removing " DESC" lets a sort with descending columns count as the same sort and
            ' stay. The comparison also ends the repeat run, since setting Sort raises ListChanged
            ' and calls this handler again.
            If dvNomenclature.Sort.Replace(" DESC", "") <> sort Then dvNomenclature.Sort = sort
        End Sub

    End Class

End Namespace
