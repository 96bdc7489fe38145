Imports System.Reflection
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup

''' <summary>
''' Currencies, VAT groups, the price scheme, revaluation and the registration firms.
''' </summary>
Public Class PricesTests

    ''' <summary>
    ''' Types text into the box as a user does: the key press first, then the text.
    ''' </summary>
    Private Shared Sub TypeInto(ByVal box As TextBox, ByVal text As String)
        ' text(0) throws on an empty string, so callers must pass at least one character.
        ' OnKeyPress is protected on Control and is reached by reflection, which raises KeyPress
        ' without a real keystroke.
        GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(box, New Object() {New KeyPressEventArgs(text(0))})
        box.Text = text
    End Sub

    <Fact>
    Public Sub ARateChangeIsKeptInTheHistoryAndTheBaseCurrencyKeepsRateOne()
        Dim config As Configuration = Nothing
        Using db As Database = StartProgram("telbebex_test_currencies", TCountry.Kenya, config)
            Dim currencies As New Currency(db, db, config)
            currencies.Load()
            Dim baseRate As String = Nothing
            Using frm As New CurrencyForm(currencies, True, False)
                frm.Show()
                Dim grid As DataGridView = Find(Of DataGridView)(frm, "dgView")
                ' The three edits run in order. EUR is not in the grid on the first pass, so New
                ' creates it at 1.5. The second pass edits it to 1.6. The third pass opens the
                ' base currency, whose rate box is disabled, so its shown rate is read instead of
                ' typed.
                For Each edit As String() In New String()() {New String() {"EUR", "1.5"}, New String() {"EUR", "1.6"}, New String() {Currency.DefaultCurrency.Currency, "1"}}
                    ' The handler is registered before the button click that opens the edit form,
                    ' so it is already waiting when that form appears.
                    OnForm(Of CurrencyEditForm)(Function(f)
                                                    Find(Of TextBox)(f, "tbCurrAbbrev").Text = edit(0)
                                                    Find(Of TextBox)(f, "tbDescription").Text = "Changed"
                                                    If Find(Of TextBox)(f, "tbCurrRate").Enabled Then Find(Of TextBox)(f, "tbCurrRate").Text = edit(1) Else baseRate = Find(Of TextBox)(f, "tbCurrRate").Text
                                                    Find(Of Button)(f, "btnSave").PerformClick()
                                                    Return True
                                                End Function)
                    ' If the currency is already listed, Edit is used; otherwise New is used. The
                    ' grid rows are bound to DataRowView and are matched on the Currency column.
                    If grid.Rows.Cast(Of DataGridViewRow)().Any(Function(r) CType(r.DataBoundItem, DataRowView)("Currency").Equals(edit(0))) Then
                        SelectRow(grid, "Currency", edit(0))
                        Find(Of Button)(frm, "btnEdit").PerformClick()
                    Else
                        Find(Of Button)(frm, "btnNew").PerformClick()
                    End If
                Next
            End Using
            Dim euroID As Integer = CInt(db.ExecuteScalar("SELECT ID FROM currencies WHERE Currency = ?", "EUR"))
            Using history As DataSet = db.ExecuteDataset("SELECT CurrencyID, ExchangeRate, [Date] FROM currencieshistory")
                ' Only the change from 1.5 to 1.6 reaches the history. Creating EUR at 1.5 leaves
                ' no row, and saving the base currency at 1 adds none.
                Assert.Equal(1, history.Tables(0).Rows.Count)
                Assert.Equal(euroID, CInt(history.Tables(0).Rows(0)("CurrencyID")))
                Assert.Equal(1.6, CDbl(history.Tables(0).Rows(0)("ExchangeRate")))
                Assert.Equal(Date.Today, CDate(history.Tables(0).Rows(0)("Date")))
            End Using
            ' The disabled box shows the base rate with four decimals, and the currency row with
            ' ID 1 still holds rate 1.0.
            Assert.Equal("1.0000", baseRate)
            Assert.Equal(1.0, CDbl(db.ExecuteScalar("SELECT ExchangeRate FROM currencies WHERE ID = 1")))
        End Using
    End Sub

    <Fact>
    Public Sub VATGroupsRefuseADuplicateNameWarnOfADuplicateCodeAndStayUnder100()
        Dim config As Configuration = Nothing
        Using db As Database = StartProgram("telbebex_test_vatgroups", TCountry.Kenya, config)
            Dim vatGroups As New VATGroup(db, db, config)
            vatGroups.Load()
            ' This count is taken before the form opens and is compared with the count after the
            ' declined save.
            Dim count As Object = db.ExecuteScalar("SELECT COUNT(*) FROM vatgroups")
            Dim value As String = Nothing
            Dim countAfterNo As Object = Nothing
            Using frm As New VATGroupForm(vatGroups, True, False)
                frm.Show()
                OnForm(Of VATGroupEditForm)(Function(f)
                                                Find(Of TextBox)(f, "tbCode").Text = "1"
                                                Find(Of TextBox)(f, "tbName").Text = "Reduced"
                                                ' 150 is typed, but the box then holds 99.99, which
                                                ' keeps the VAT value under 100.
                                                Find(Of TextBox)(f, "tbValue").Text = "150"
                                                value = Find(Of TextBox)(f, "tbValue").Text
                                                ' Code "1" triggers the duplicate-code warning.
                                                ' Answering No keeps the row out, so countAfterNo
                                                ' equals count. Answering Yes lets the same save
                                                ' through.
                                                TestDatabase.AnswerMessageBox(DialogResult.No)
                                                Find(Of Button)(f, "btnSave").PerformClick()
                                                countAfterNo = db.ExecuteScalar("SELECT COUNT(*) FROM vatgroups")
                                                TestDatabase.AnswerMessageBox(DialogResult.Yes)
                                                Find(Of Button)(f, "btnSave").PerformClick()
                                                Return True
                                            End Function)
                ' This click opens the first edit form. The second handler is registered before
                ' the next New click.
                Find(Of Button)(frm, "btnNew").PerformClick()
                OnForm(Of VATGroupEditForm)(Function(f)
                                                ' A second group named "Reduced" is refused. The
                                                ' message is answered OK and Cancel closes the form,
                                                ' so the table keeps a single row with that name.
                                                Find(Of TextBox)(f, "tbName").Text = "Reduced"
                                                TestDatabase.AnswerMessageBox(DialogResult.OK)
                                                Find(Of Button)(f, "btnSave").PerformClick()
                                                Find(Of Button)(f, "btnCancel").PerformClick()
                                                Return True
                                            End Function)
                Find(Of Button)(frm, "btnNew").PerformClick()
            End Using
            Assert.Equal("99.99", value)
            Assert.Equal(count, countAfterNo)
            Using ds As DataSet = db.ExecuteDataset("SELECT Code, VATValue FROM vatgroups WHERE Name = ?", New Object() {"Reduced"})
                Assert.Equal(1, ds.Tables(0).Rows.Count)
                Assert.Equal(99.99, CDbl(ds.Tables(0).Rows(0)("VATValue")))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ThePriceSchemeMarksUpBothWaysAndWritesBackIntoTheGoodsRows()
        ' Goods is built on Nothing, so no database is involved. The form works only on the
        ' in-memory TGood lists, whose prices it changes in place.
        Dim config As Configuration = TestDatabase.NewConfiguration("telbebex_test_price_scheme", True)
        Serialization.IsSerializationEnabled = False
        Dim goods As New Goods(Nothing, Nothing, config)

        ' One good: up from the delivery price, then back from the retail price.
        Dim one() As List(Of TGood) = {New List(Of TGood) From {New TGood With {.PriceIn = 10, .PriceOut1 = 12, .PriceOut2 = 15}}}
        Dim upwards() As String
        Using frm As New PriceListForm(goods, one)
            frm.Show()
            ' 30% on the delivery price of 10 gives 13.00 in tbMarPrice; tbUserPrice shows 16.25.
            TypeInto(Find(Of TextBox)(frm, "tbBox1"), "30")
            upwards = {Find(Of TextBox)(frm, "tbMarPrice").Text, Find(Of TextBox)(frm, "tbUserPrice").Text}
            ' Typing 40 into tbBox3 and pressing OK writes new prices into the same TGood. They
            ' are checked to six decimals as 10.5 and 14.0.
            TypeInto(Find(Of TextBox)(frm, "tbBox3"), "40")
            Find(Of Button)(frm, "btnOK").PerformClick()
        End Using
        Assert.Equal({"13.00", "16.25"}, upwards)
        Assert.Equal(10.5, one(0)(0).PriceOut1, 6)
        Assert.Equal(14.0, one(0)(0).PriceOut2, 6)

        ' Several goods: each marked up from its own delivery price; an unselected row stays.
        Dim several() As List(Of TGood) = {New List(Of TGood) From {New TGood With {.PriceIn = 10}}, Nothing,
                                           New List(Of TGood) From {New TGood With {.PriceIn = 20}}}
        Using frm As New PriceListForm(goods, several)
            frm.Show()
            ' Here PriceOut1 = PriceIn × 1.2 and PriceOut2 = PriceOut1 × 1.5. So a delivery price
            ' of 10 gives 12 and 18, and 20 gives 24 and 36.
            TypeInto(Find(Of TextBox)(frm, "tbBox1"), "20")
            TypeInto(Find(Of TextBox)(frm, "tbBox2"), "50")
            Find(Of Button)(frm, "btnOK").PerformClick()
        End Using
        Assert.Equal({12.0, 18.0, 24.0, 36.0}, {several(0)(0).PriceOut1, several(0)(0).PriceOut2, several(2)(0).PriceOut1, several(2)(0).PriceOut2})
        Assert.Null(several(1))
    End Sub

    <Fact>
    Public Sub APriceChangeInMacedoniaIsRecordedAsARevaluation()
        Dim config As Configuration = Nothing
        Using db As Database = StartProgram("telbebex_test_revaluation", TCountry.Macedonia, config)
            Dim goods As New Goods(db, db, config)
            goods.Load()
            ' Every text field gets a non-null value and GroupID is -1 before Validate and Add
            ' run.
            goods.Good = New TGood With {.Code = "7", .Name = "Tea", .DisplayName = String.Empty, .BarCode1 = String.Empty, .BarCode2 = String.Empty,
                                         .BarCode3 = String.Empty, .Catalog1 = String.Empty, .Catalog2 = String.Empty, .Catalog3 = String.Empty,
                                         .Measure1 = "pcs.", .Measure2 = String.Empty, .Ratio = 1, .Description = String.Empty, .VATGroupID = 1,
                                         .GroupID = -1, .PriceOut2 = 3}
            goods.Validate()
            Assert.True(goods.Add())
            ' The good is read, changed and assigned back, so Edit works with the new price of 4.
            Dim g As TGood = goods.Good
            g.PriceOut2 = 4
            goods.Good = g
            Assert.True(goods.Edit())
            ' OperType 100 rows record each price. One row holds 3 from Add and one holds 4 from
            ' Edit, in ID order.
            Using ds As DataSet = db.ExecuteDataset("SELECT PriceOut FROM operations WHERE OperType = 100 AND GoodID = ? ORDER BY ID", g.ID)
                Assert.Equal({3.0, 4.0}, ds.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CDbl(r("PriceOut"))).ToArray())
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub OnlyOneRegistrationFirmIsTheDefault()
        Dim config As Configuration = Nothing
        Using db As Database = StartProgram("telbebex_test_registration", TCountry.Kenya, config)
            Dim firms As New ObjectsRegistrations(db, db, config)
            firms.Load()
            ' The branch is added with IsDefault set. The query then finds its ID as the row
            ' stored with IsDefault = -1.
            firms.ObjectRegistration = New TObjectRegistration With {.Code = "2", .Company = "Branch Ltd", .IsDefault = True}
            firms.Validate()
            Assert.True(firms.Add())
            Dim branchID As Integer = firms.NomenclatureID
            Assert.Equal(CObj(branchID), db.ExecuteScalar("SELECT ID FROM registration WHERE IsDefault = -1"))

            ' No longer the default, the first firm is again.
            Dim branch As TObjectRegistration = firms.ObjectRegistration
            branch.IsDefault = False
            firms.ObjectRegistration = branch
            Assert.True(firms.Edit())
            ' Clearing IsDefault on the branch makes the firm with ID 1 the default again, instead
            ' of leaving no default.
            Assert.Equal(CObj(1), db.ExecuteScalar("SELECT ID FROM registration WHERE IsDefault = -1"))
        End Using
    End Sub

End Class
