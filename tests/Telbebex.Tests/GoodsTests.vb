Imports CrystalDecisions.CrystalReports.Engine
Imports System.Reflection
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports Telbebex.WarehousePro.Entities

Public Class GoodsTests

    ''' <summary>
    ''' Receives the last status message the program shows, through the hook set in NewGoods, so
    ''' tests can compare it with resource strings.
    ''' </summary>
    Private m_Status As String

    ''' <summary>
    ''' A new database with its goods loaded, joined to the program as the start joins it.
    ''' </summary>
    Private Function NewGoods(ByVal name As String, ByRef db As Database) As Goods
        ' The database is created for Kenya, and the program-wide Config and database fields are
        ' pointed at it, as forms read them from there.
        Dim config As Configuration = TestDatabase.Create(name, TCountry.Kenya)
        db = TestDatabase.Open(config)
        config.Load(db)
        Program.Config = config
        Program.DbApplication = db
        Program.DbReplication = db
        ' Serialization is turned off for the tests.
        Serialization.IsSerializationEnabled = False
        m_Status = String.Empty
        ' Status messages are caught into m_Status instead of being shown; it is reset first so an
        ' old message cannot satisfy an assertion.
        SetMDITempStatusWithColor = Sub(message As String, color As Color) m_Status = message
        Dim goods As New Goods(db, db, config)
        goods.Load()
        Return goods
    End Function

    Private Function AddGood(ByVal goods As Goods, ByVal code As String, ByVal name As String, ByVal groupID As Integer, ByVal barcode1 As String) As Integer
        ' Every string field is given an empty value, not Nothing, and a ratio of 1, so Validate
        ' and Add receive a complete good.
        goods.Good = New TGood With {.Code = code, .Name = name, .DisplayName = String.Empty, .BarCode1 = barcode1, .BarCode2 = String.Empty,
                                     .BarCode3 = String.Empty, .Catalog1 = String.Empty, .Catalog2 = String.Empty, .Catalog3 = String.Empty,
                                     .Measure1 = "pcs.", .Measure2 = String.Empty, .Ratio = 1, .Description = String.Empty, .VATGroupID = 1, .GroupID = groupID}
        goods.Validate()
        Assert.True(goods.Add())
        ' Add fills in the new ID on the good, which is returned for later queries.
        Return goods.Good.ID
    End Function

    Private Shared Sub SelectRow(ByVal grid As DataGridView, ByVal name As String)
        ' First throws when no row has that name, which makes a missing good fail the test at
        ' once.
        Dim row As DataGridViewRow = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("Name").Value) = name)
        grid.CurrentCell = row.Cells("Name")
    End Sub

    Private Shared Sub EditInForm(ByVal fields As Dictionary(Of String, String))
        ' The handler is registered before the button that opens the edit form is clicked, which
        ' is why callers run EditInForm first and then press New or Edit.
        OnForm(Of GoodsEditForm)(Function(f)
                                     For Each field As KeyValuePair(Of String, String) In fields
                                         Find(Of TextBox)(f, field.Key).Text = field.Value
                                     Next
                                     Find(Of Button)(f, "btnSave").PerformClick()
                                     Return True
                                 End Function)
    End Sub

    <Fact>
    Public Sub GoodsListAddsEditsFindsMovesAndDeletesGoods()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_goods_list", db)
        Using db
            Dim groups As Groups = goods.Nomenclature_Groups
            ' The first two top-level groups get the codes AAA and AAB, which the tree lookups
            ' below use.
            Dim drinksID As Integer = groups.AddGroupPath("Drinks")
            Dim foodID As Integer = groups.AddGroupPath("Food")
            groups.Load()
            Using frm As New GoodsForm(goods, True, False)
                frm.Show()
                Dim tree As TreeView = Find(Of TreeView)(frm, "trvGroups")
                Dim grid As DataGridView = Find(Of DataGridView)(frm, "dgView")

                ' A new good goes into the group selected in the tree, so Cola lands in Drinks and
                ' Bread in Food.
                tree.SelectedNode = groups.Find("AAA", tree)
                EditInForm(New Dictionary(Of String, String) From {{"tbCode", "101"}, {"tbName", "Cola"}, {"tbBarcode1", "5000112637922"}})
                Find(Of Button)(frm, "btnNew").PerformClick()
                tree.SelectedNode = groups.Find("AAB", tree)
                EditInForm(New Dictionary(Of String, String) From {{"tbCode", "102"}, {"tbName", "Bread"}})
                Find(Of Button)(frm, "btnNew").PerformClick()
                Assert.Equal(drinksID, CInt(db.ExecuteScalar("SELECT GroupID FROM goods WHERE Name = ?", "Cola")))
                Assert.Equal(foodID, CInt(db.ExecuteScalar("SELECT GroupID FROM goods WHERE Name = ?", "Bread")))

                tree.SelectedNode = groups.Find("AAA", tree)
                SelectRow(grid, "Cola")
                EditInForm(New Dictionary(Of String, String) From {{"tbName", "Cola Zero"}})
                Find(Of Button)(frm, "btnEdit").PerformClick()
                Dim colaID As Integer = CInt(db.ExecuteScalar("SELECT ID FROM goods WHERE Name = ? AND Code = ?", "Cola Zero", "101"))

                ' The locator finds the good from the other group and makes it current.
                tree.SelectedNode = groups.Find("AAB", tree)
                ' Types the search text and presses OK only once OK is enabled; the Locator button
                ' opens this form.
                OnForm(Of AdvancedSearchForm)(Function(f)
                                                  Dim search As TextBox = Find(Of TextBox)(f, "tbSearch")
                                                  If search.Text <> "zero" Then search.Text = "zero"
                                                  If Not Find(Of Button)(f, "btnOK").Enabled Then Return False
                                                  Find(Of Button)(f, "btnOK").PerformClick()
                                                  Return True
                                              End Function)
                Find(Of Button)(frm, "btnLocator").PerformClick()
                Assert.Equal("Cola Zero", CStr(grid.CurrentRow.Cells("Name").Value))
                ' Finding a good in another group moves the tree selection to that good's group,
                ' AAA.
                Assert.Equal("AAA", CStr(tree.SelectedNode.Tag))

                ' Dropped on Food, the good moves there.
                Dim drop As New DragEventArgs(New DataObject(New Integer() {colaID}), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move)
                ' The drag handler is private, so it is called through reflection with a drop
                ' carrying the good's ID and the Food node as target.
                GetType(GoodsForm).GetMethod("ChangeGroupOnDragDrop", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {drop, groups.Find("AAB", tree)})
                Assert.Equal(foodID, CInt(db.ExecuteScalar("SELECT GroupID FROM goods WHERE ID = ?", colaID)))

                ' A good used in a sale is only hidden; an unused one is deleted.
                db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, Qtty) VALUES (2, 1, ?, 1, 1, 1)", colaID)
                tree.SelectedNode = groups.Find("AAB", tree)
                SelectRow(grid, "Cola Zero")
                TestDatabase.AnswerMessageBox(DialogResult.Yes)
                Find(Of Button)(frm, "btnDelete").PerformClick()
                ' A used good is kept and marked Deleted = -1.
                Assert.Equal(-1, CInt(db.ExecuteScalar("SELECT Deleted FROM goods WHERE ID = ?", colaID)))
                SelectRow(grid, "Bread")
                TestDatabase.AnswerMessageBox(DialogResult.Yes)
                Find(Of Button)(frm, "btnDelete").PerformClick()
                ' An unused good is removed outright, which leaves the Food group with no visible
                ' goods and the grid empty.
                Assert.Equal(0, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM goods WHERE Name = ?", "Bread")))
                Assert.Equal(0, grid.Rows.Count)
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub GoodWithBarcodesIsFoundByCodeNameAndBarcodeAfterEditing()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_goods_find", db)
        Using db
            Dim groupID As Integer = goods.Nomenclature_Groups.AddGroupPath("Dairy")
            Dim id As Integer = AddGood(goods, "301", "Milk", groupID, "4006381333931")
            Dim g As TGood = goods.Good
            g.Name = "Fresh milk"
            ' Barcode3 holds several barcodes separated by commas.
            g.BarCode3 = "111,222"
            goods.Good = g
            goods.Validate()
            Assert.True(goods.Edit())
            Assert.Equal("111,222", db.ExecuteScalar("SELECT Barcode3 FROM goods WHERE ID = ?", id))

            ' Reloaded so the search runs on data read back from the database.
            goods.Load()
            ' Searching matches the code and the name exactly.
            Assert.Equal(INomenclature.SearchResultsType.ExactMatch, goods.Find("301"))
            Assert.Equal(id, goods.Good.ID)
            Assert.Equal(INomenclature.SearchResultsType.ExactMatch, goods.Find("Fresh milk"))
            Assert.Equal(groupID, goods.Good.GroupID)
            ' Barcode search matches a whole entry of the comma list: 222 is found, the partial 22
            ' is not.
            Assert.True(goods.FindByBarcode("222"))
            Assert.Equal(id, goods.Good.ID)
            Assert.False(goods.FindByBarcode("22"))
        End Using
    End Sub

    <Fact>
    Public Sub DuplicateCodeNameBarcodeAndCatalogFollowTheCheckMatchingSetting()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_goods_duplicates", db)
        Using db
            Dim config As Configuration = goods.Config
            Dim butterID As Integer = AddGood(goods, "201", "Butter", -1, "4006381333931")
            Dim g As TGood = goods.Good
            ' ID 0 makes this a new good, so the barcode it still shares with Butter counts as a
            ' duplicate.
            g.ID = 0
            g.Code = "202"
            g.Name = "Margarine"
            goods.Good = g

            ' Never skips the check, Always refuses with a status message, and Confirmation asks;
            ' answering No refuses.
            config.GoodDuplicateBarcode = Configuration.CheckMatching.Never
            Assert.True(goods.ValidateBarcodes())
            config.GoodDuplicateBarcode = Configuration.CheckMatching.Always
            Assert.False(goods.ValidateBarcodes())
            Assert.Equal(Resources.Dictionary.GetResource("strErrDuplicateBarcode"), m_Status)
            config.GoodDuplicateBarcode = Configuration.CheckMatching.Confirmation
            TestDatabase.AnswerMessageBox(DialogResult.No)
            Assert.False(goods.ValidateBarcodes())

            g.BarCode1 = String.Empty
            ' Builds the fixed-width catalog chain with only its second slot filled.
            g.Catalog3 = ItemsService.GetCatalog3ChainFormattedString("", "X-9", "", "", "", "", "", "", "", "", "", "")
            goods.Good = g
            goods.Validate()
            Assert.True(goods.Add())
            ' An ID of 0 compares against every good; passing the good's own ID excludes it, so no
            ' duplicate is found.
            Assert.True(goods.IsCatalogDuplicated("X-9", 0))
            Assert.False(goods.IsCatalogDuplicated("X-9", goods.Good.ID))

            ' The code of another good, here the selected one, is refused while the setting says so,
            ' and taken when not.
            config.GoodDuplicateCode = Configuration.CheckMatching.Always
            goods.Find(butterID)
            ' Opening the edit form in this mode starts a fresh good, so the selected Butter's ID
            ' is cleared to 0.
            Dim frm As New GoodsEditForm(goods, goods.Nomenclature_Groups, False)
            Assert.Equal(0, goods.Good.ID)
            frm.Show()
            Find(Of TextBox)(frm, "tbCode").Text = "201"
            Find(Of TextBox)(frm, "tbName").Text = "Cream"
            Find(Of TextBox)(frm, "tbBarcode1").Text = String.Empty
            Find(Of Button)(frm, "btnSave").PerformClick()
            ' A refused save leaves the form open and sets the duplicate code message.
            Assert.False(frm.IsDisposed)
            Assert.Equal(Resources.Dictionary.GetResource("strErrDuplicateCodeItem"), m_Status)
            config.GoodDuplicateCode = Configuration.CheckMatching.Never
            ' With the check off the same input is saved and the form closes, giving two goods
            ' with code 201.
            Find(Of Button)(frm, "btnSave").PerformClick()
            Assert.True(frm.IsDisposed)
            Assert.Equal(2, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM goods WHERE Code = ?", "201")))
        End Using
    End Sub

    <Fact>
    Public Sub GroupPathsGetCodesPerLevelAndAGroupGoesWithItsSubgroups()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_goods_groups", db)
        Using db
            Dim groups As Groups = goods.Nomenclature_Groups
            ' Both / and \ separate path levels; each level adds three letters to its parent's
            ' code: Food AAA, Fruit AAAAAA, Vegetables AAAAAB, Drinks AAB.
            groups.AddGroupPath("Food/Fruit")
            Dim vegetablesID As Integer = groups.AddGroupPath("Food\Vegetables")
            groups.AddGroupPath("Drinks")
            ' The row with ID 1 is left out, so only the groups added here are compared.
            Dim codes As DataTable = db.ExecuteDataset("SELECT Code, Name FROM goodsgroups WHERE ID > 1 ORDER BY Code").Tables(0)
            Assert.Equal(New String() {"AAA Food", "AAAAAA Fruit", "AAAAAB Vegetables", "AAB Drinks"},
                         codes.Rows.Cast(Of DataRow)().Select(Function(r) r("Code").ToString() & " " & r("Name").ToString()).ToArray())

            groups.Load()
            AddGood(goods, "401", "Carrot", vegetablesID, String.Empty)
            ' A group cannot be deleted while a good sits in one of its subgroups.
            Assert.False(groups.DeleteCheck("AAA"))
            db.ExecuteNonQuery("DELETE FROM goods WHERE Name = ?", "Carrot")
            Assert.True(groups.DeleteCheck("AAA"))
            Assert.True(groups.Delete("AAA"))
            ' Deleting AAA also removes its subgroups, leaving only Drinks.
            Assert.Equal("AAB", db.ExecuteScalar("SELECT GROUP_CONCAT(Code) FROM goodsgroups WHERE ID > 1"))
        End Using
    End Sub

    <Fact>
    Public Sub BarcodesDialogMakesEanCodesAndWeightBarcodesGiveTheWeight()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_goods_barcodes", db)
        Using db
            ' The number 42 is padded into a 13-digit code starting with 2 and an EAN check digit:
            ' odd positions sum to 6, even positions 2 × 3 = 6, total 12, so the check digit is 8.
            Assert.Equal("2000000000428", Barcodes.GenerateBarcode(42, False))
            Assert.Equal("20000059", Barcodes.GenerateBarcode(5, True))
            ' EAN-8 weights run 3, 1, 3, ...: 2 × 3 + 5 × 3 = 21, so the check digit is 9.
            Assert.Equal("9", Barcodes.ComputeEAN8Checksum("2000005"))

            AddGood(goods, "7", "Cheese", -1, "2000000000428")
            Using dialog As New Barcodes(goods, "7") With {.Barcode1 = "2000000000428", .Barcode2 = String.Empty, .Barcode3 = String.Empty}
                Dim next13 As New MITextBox()
                ' The next free code after the existing 42 is 43; its sums are 6 + 3 × 3 = 15,
                ' giving check digit 5.
                dialog.GenerateEANBarcode(next13, False)
                Assert.Equal("2000000000435", next13.Text.Trim())

                dialog.Show()
                ' The pattern marks a weight barcode: the prefix 2800007, then digits read as
                ' weight ww.www, then a check digit.
                Find(Of ComboBox)(dialog, "cmbBarcode1").Text = "2800007ww.wwwc"
                ' Two extra barcodes typed with Enter between them.
                Dim extra As TextBox = Find(Of TextBox)(dialog, "tbBarcode3")
                extra.Text = "111"
                extra.Select(3, 0)
                ' Sends the Win32 WM_CHAR message (&H102) with character 13, an Enter key press,
                ' straight to the text box's window procedure.
                GetType(TextBox).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(extra, New Object() {Message.Create(extra.Handle, &H102, New IntPtr(13), IntPtr.Zero)})
                extra.AppendText("222")
                Find(Of Button)(dialog, "btnOK").PerformClick()
                Assert.Equal(DialogResult.OK, dialog.DialogResult)
                ' Barcodes typed on separate lines are joined with commas.
                Assert.Equal("111,222", dialog.Barcode3)
            End Using
            goods.Validate()
            Assert.True(goods.Edit())

            ' The digits 01234 in the weight part give 01.234, so the barcode finds Cheese with a
            ' weight of 1.234.
            Assert.True(goods.FindByBarcode("2800007012347"))
            Assert.Equal("Cheese", goods.Good.Name)
            Assert.Equal(1.234, goods.Good.WeightQtty, 3)
        End Using
    End Sub

    <Fact>
    Public Sub CatalogsDialogKeepsTheChainCodesAndRefusesADuplicate()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_goods_catalogs", db)
        Using db
            AddGood(goods, "501", "Soap", -1, String.Empty)
            db.ExecuteNonQuery("UPDATE goods SET Catalog1 = ? WHERE Name = ?", "C-1", "Soap")
            ' An empty good, so the catalogs dialog below has no stored values to start from.
            goods.Good = New TGood()

            Dim catalogs As New CatalogsForm(False, goods) With {.Catalog3 = String.Empty}
            catalogs.Show()
            Find(Of TextBox)(catalogs, "tbBilla").Text = "B-7"
            catalogs.Close()
            ' Each catalog holds a fixed slot in the chain; B-7 sits after 27 spaces.
            Assert.Equal(New String(" "c, 27) & "B-7", catalogs.Catalog3)

            goods.Config.GoodDuplicateCatalog = Configuration.CheckMatching.Always
            catalogs = New CatalogsForm(False, goods)
            catalogs.Show()
            Find(Of TextBox)(catalogs, "tbMetro").Text = "C-1"
            ' Closing with a duplicate catalog is refused: the form stays open and shows the
            ' duplicate message, since Soap already has C-1.
            catalogs.Close()
            Assert.False(catalogs.IsDisposed)
            Assert.Equal(Resources.Dictionary.GetResource("strErrDuplicateCatalog"), m_Status)
            Find(Of TextBox)(catalogs, "tbMetro").Text = "C-2"
            ' A unique value lets the same close go through.
            catalogs.Close()
            Assert.True(catalogs.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub SavedGoodWithPrintBarcodesPrintsItsPriceLabel()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_goods_label", db)
        Using db
            Dim drinksID As Integer = goods.Nomenclature_Groups.AddGroupPath("Drinks")
            goods.Nomenclature_Groups.Load()
            Dim id As Integer = AddGood(goods, "101", "Label test", drinksID, "3800000001017")
            db.ExecuteNonQuery("UPDATE goods SET PriceOut1 = 2.75 WHERE ID = ?", id)
            goods.Load()
            goods.Find(id)
            ' Preview is switched off so the label goes straight to the printer list.
            Program.Config.PrintPreview = False
            ' Crystal printing is routed through the main form's print method, as in the running
            ' program.
            PrintCrystal = AddressOf New MainForm().PrintCrystalReport
            ReportDocument.Printed.Clear()
            ' The test host has no entry assembly, so the program's folder is the install path that
            ' the registry gives.
            Dim install As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.CreateSubKey("Software\Telbebex\Warehouse Pro")
            install.SetValue("Install Bin Path", AppDomain.CurrentDomain.BaseDirectory)
            Using frm As New GoodsEditForm(goods, goods.Nomenclature_Groups, True)
                frm.Show()
                ' The Print barcodes box that the form adds when the program is started with mirkas,
                ' ticked, as it is when the good is saved.
                Find(Of TabPage)(frm, "tbpBasic").Controls.Add(New CheckBox With {.Name = "chbQuickPrint", .Checked = True})
                ' PrintBarcode is private and is called through reflection after the check box is
                ' added.
                GetType(GoodsEditForm).GetMethod("PrintBarcode", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, Nothing)
            End Using
            ' The registry key made for the test is removed before the assertions run, so it is
            ' gone even if they fail.
            Microsoft.Win32.Registry.LocalMachine.DeleteSubKeyTree("Software\Telbebex")
            Dim label As String = ReportDocument.Printed.Single().Text
            ' The label is printed from GoodsPriceLabel.rpt.dat and must carry the good's name,
            ' barcode, price and group.
            Assert.StartsWith("GoodsPriceLabel.rpt.dat", label)
            For Each value As String In {"Label test", "3800000001017", "2.75", "Drinks"}
                Assert.Contains(value, label)
            Next
        End Using
    End Sub

End Class
