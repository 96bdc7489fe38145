Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup

Public Class UsersTests

    ''' <summary>
    ''' Validate runs before Add, and the ID is read back from User after Add, so Add is what fills
    ''' it in; each user gets a password encrypted from a single space and GroupID -1.
    ''' </summary>
    Private Shared Function AddUser(ByVal users As Users, ByVal name As String, ByVal level As UserLevel) As Integer
        users.User = New TUser With {.Code = name, .Name = name, .Password = Users.EncryptText(" "), .UserLevel = level, .GroupID = -1}
        users.Validate()
        Assert.True(users.Add())
        Return users.User.ID
    End Function

    <Fact>
    Public Sub UsersGetLevelsUpToTheActiveUsersAndKeepTheirPasswordEncrypted()
        Dim config As Configuration = Nothing
        ' StartProgram also sets Program's shared config and databases, which the forms below use.
        Using db As Database = StartProgram("telbebex_test_users_edit", TCountry.Kenya, config)
            Dim users As New Users(db, db, config)
            users.Load()
            AddUser(users, "Olga", UserLevel.Owner)
            ' Anna, an Admin, becomes the active user, so the level list in the edit form is
            ' judged against Admin.
            config.ActiveUserID = AddUser(users, "Anna", UserLevel.Admin)
            Dim levels As Integer
            Dim refusedPassword As String = Nothing
            Dim shownPassword As String = Nothing
            Using frm As New UsersForm(users, True, False)
                frm.Show()
                ' OnForm must be armed before btnNew is clicked, because the edit form opens
                ' modally; its message loop keeps the timer running, and returning True leaves it
                ' stopped.
                OnForm(Of UsersEditForm)(Function(f)
                                             levels = Find(Of ComboBox)(f, "cbUserLevel").Items.Count
                                             Find(Of TextBox)(f, "tbName").Text = "Bob"
                                             ' The combo box index is set straight from the enum
                                             ' value, so Admin's value must match its position in
                                             ' the list.
                                             Find(Of ComboBox)(f, "cbUserLevel").SelectedIndex = UserLevel.Admin
                                             Find(Of TextBox)(f, "tbPassword").Text = "secret"
                                             Find(Of TextBox)(f, "tbConfirmPassword").Text = "other"
                                             ' The differing confirmation raises a message box
                                             ' that blocks the save click, so it is answered with
                                             ' OK before the click.
                                             TestDatabase.AnswerMessageBox(DialogResult.OK)
                                             Find(Of Button)(f, "btnSave").PerformClick()
                                             refusedPassword = Find(Of TextBox)(f, "tbPassword").Text
                                             Find(Of TextBox)(f, "tbPassword").Text = "secret"
                                             Find(Of TextBox)(f, "tbConfirmPassword").Text = "secret"
                                             ' With matching passwords, the second save goes
                                             ' through and closes the form, so the callback
                                             ' returns True.
                                             Find(Of Button)(f, "btnSave").PerformClick()
                                             Return True
                                         End Function)
                Find(Of Button)(frm, "btnNew").PerformClick()

                ' Making Bob's row current is what lets btnEdit open Bob rather than another user.
                SelectRow(Find(Of DataGridView)(frm, "dgView"), "Name", "Bob")
                OnForm(Of UsersEditForm)(Function(f)
                                             shownPassword = Find(Of TextBox)(f, "tbPassword").Text
                                             Find(Of TextBox)(f, "tbName").Text = "Bobby"
                                             Find(Of Button)(f, "btnSave").PerformClick()
                                             Return True
                                         End Function)
                Find(Of Button)(frm, "btnEdit").PerformClick()
            End Using

            ' An admin offers Operator, Chief and Admin; a differing confirmation is refused.
            Assert.Equal(3, levels)
            Assert.Equal(String.Empty, refusedPassword)
            Assert.Equal("secret", shownPassword)
            Using ds As DataSet = db.ExecuteDataset("SELECT UserLevel, [Password] FROM users WHERE Name = ?", New Object() {"Bobby"})
                Assert.Equal(CInt(UserLevel.Admin), CInt(ds.Tables(0).Rows(0)("UserLevel")))
                Assert.Equal(Crypto.EncryptText("secret"), ds.Tables(0).Rows(0)("Password"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub TheServiceUserTheActiveUserAndTheLastOwnerAreNotDeleted()
        Dim config As Configuration = Nothing
        Using db As Database = StartProgram("telbebex_test_users_delete", TCountry.Kenya, config)
            Dim users As New Users(db, db, config)
            users.Load()
            ' The service user, ID 1, starts with the same encrypted single-space password that
            ' AddUser gives.
            Assert.Equal(Crypto.EncryptText(" "), db.ExecuteScalar("SELECT [Password] FROM users WHERE ID = 1"))
            Dim olga As Integer = AddUser(users, "Olga", UserLevel.Owner)
            Dim anna As Integer = AddUser(users, "Anna", UserLevel.Admin)
            Dim bob As Integer = AddUser(users, "Bob", UserLevel.User)
            Dim carl As Integer = AddUser(users, "Carl", UserLevel.User)
            Using frm As New UsersForm(users, True, False)
                frm.Show()
                Dim grid As DataGridView = Find(Of DataGridView)(frm, "dgView")
                ' Each deletion is tried in turn: the service user, Olga as the only owner added
                ' here, Anna once she becomes active, and Bob.
                For Each userID As Integer In New Integer() {1, olga, anna, bob}
                    ' Anna is made active only just before her own attempt, so the earlier
                    ' attempts run with a different active user.
                    If userID = anna Then config.ActiveUserID = anna
                    SelectRow(grid, "ID", userID)
                    ' Only Bob's box is a confirmation answered Yes; the others are expected to be
                    ' refusals dismissed with OK.
                    TestDatabase.AnswerMessageBox(If(userID = bob, DialogResult.Yes, DialogResult.OK))
                    Find(Of Button)(frm, "btnDelete").PerformClick()
                Next

                ' Under Bulgaria's regulation N-18 a user is only hidden, and leaves the list at once.
                config.Country = TCountry.Bulgaria
                SelectRow(grid, "ID", carl)
                TestDatabase.AnswerMessageBox(DialogResult.Yes)
                Find(Of Button)(frm, "btnDelete").PerformClick()
                ' Carl's row stays in the table with Deleted set to -1.
                Assert.Equal(-1, CInt(db.ExecuteScalar("SELECT Deleted FROM users WHERE ID = ?", carl)))
                ' The hidden row must also leave the grid at once, without a reload.
                Assert.DoesNotContain(carl, grid.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CInt(CType(r.DataBoundItem, DataRowView)("ID"))))
            End Using
            ' The three refused deletions leave all three rows in place.
            Assert.Equal(3L, db.ExecuteScalar("SELECT COUNT(*) FROM users WHERE ID IN (1, ?, ?)", olga, anna))
            ' Under Kenya, Bob's confirmed deletion removes his row entirely, unlike Carl's under
            ' Bulgaria.
            Assert.Equal(0L, db.ExecuteScalar("SELECT COUNT(*) FROM users WHERE ID = ?", bob))
        End Using
    End Sub

End Class
