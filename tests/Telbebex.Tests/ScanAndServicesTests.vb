Imports CrystalDecisions.CrystalReports.Engine
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Nomenclatures
Imports Telbebex.Setup
Imports Telbebex.WarehousePro.Entities

Public Class ScanAndServicesTests

    ''' <summary>
    ''' "01", a GTIN, "21", a 13-character serial, "93" and a 4-character key: a footwear mark.
    ''' </summary>
    Private Const FootWearMark As String = "0104600000000017" & "21" & "ABCDEFGHIJKLM" & "93" & "xY1z"

    ''' <summary>
    ''' Starts a fresh program database for the country and hands it back through db. It then
    ''' inserts four goods the scan tests look up: Cola with a second barcode and Ratio 6, Cheese
    ''' with a weight template, Boots whose barcode is the mark's GTIN without its leading zero, and
    ''' Ham with a price template. Load runs after the insert, so NomenclatureDataSet holds all four
    ''' goods.
    ''' </summary>
    Private Function NewGoods(ByVal name As String, ByVal country As TCountry, ByRef db As Database) As Goods
        Dim config As Configuration = Nothing
        db = TestDatabase.StartProgram(name, country, config)
        db.ExecuteNonQuery("INSERT INTO goods (Code, Name, Barcode1, Barcode2, Ratio, PriceOut1, PriceOut2, Measure1) VALUES " &
                           "('10', 'Cola', '5000112637922', '15000112637929', 6, 2, 2, 'pcs.'), ('11', 'Cheese', '2812345WW.WWWC', '', 1, 9, 9, 'kg'), " &
                           "('12', 'Boots', '4600000000017', '', 1, 80, 80, 'pair'), ('13', 'Ham', '2700042$$$.$$PPPPPP', '', 1, 7, 7, 'kg')")
        Dim goods As New Goods(db, db, config)
        goods.Load()
        Return goods
    End Function

    <Fact>
    Public Sub ScanFindsGoodsByCodeByWeightTemplateAndByDataMatrix()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_scan", TCountry.RUSSIA, db)
        ' The caller owns the database returned ByRef and disposes it here.
        Using db
            Dim view As New DataView(goods.NomenclatureDataSet.Tables(0))
            Dim scan As New BarcodeSearchProvider(db)

            ' When a good is found by Barcode2, the quantity is its Ratio of 6 and the scanned
            ' code is kept as the Excise.
            Dim cola As BarcodeItemDetails = scan.Find(view, "15000112637929", TCountry.RUSSIA)
            Assert.Equal("Cola", cola.goodName)
            Assert.True(cola.IsFoundByBarcode2)
            Assert.Equal(6.0, cola.qtty)
            Assert.Equal("15000112637929", cola.LabeledItemData.Excise)

            ' The prefix 2812345 matches the Cheese template. The next five digits, 01250, fill
            ' WW.WWW as 1.25 kg, and the last digit is the check digit C.
            Dim cheese As BarcodeItemDetails = scan.Find(view, "2812345012507", TCountry.RUSSIA)
            Assert.Equal("Cheese", cheese.goodName)
            Assert.True(cheese.IsWeightBarcode)
            Assert.Equal(1.25, cheese.qtty)

            ' The mark splits at the "01" and "21" identifiers into the 14-digit GTIN and the
            ' 13-character serial.
            Dim boots As BarcodeItemDetails = scan.Find(view, FootWearMark, TCountry.RUSSIA)
            Assert.Equal("Boots", boots.goodName)
            Assert.Equal(eGS1ValidationResult.FootWear_13char, boots.LabeledItemData.BarcodeType)
            Assert.Equal("04600000000017", boots.LabeledItemData.GTIN)
            Assert.Equal("ABCDEFGHIJKLM", boots.LabeledItemData.Serial)

            ' An unknown code returns Nothing rather than throwing.
            Assert.Null(scan.Find(view, "9999999999999", TCountry.RUSSIA))
        End Using
    End Sub

    <Fact>
    Public Sub PriceTemplateGivesThePriceOneUnitAndTheProductionDate()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_scan_price", TCountry.Bulgaria, db)
        Using db
            ' This call passes no country. Against the template 2700042$$$.$$PPPPPP, the digits
            ' after the prefix, 01250, fill $$$.$$ as a price of 12.50. The last six digits become
            ' the production date, read as two-digit day, month and year. The quantity stays 1.
            Dim ham As BarcodeItemDetails = New BarcodeSearchProvider(db).Find(New DataView(goods.NomenclatureDataSet.Tables(0)), "270004201250150326")
            Assert.True(ham.IsPriceBarcode)
            Assert.Equal(12.5, ham.priceOut1)
            Assert.Equal(1.0, ham.qtty)
            Assert.Equal(New DateTime(2026, 3, 15), ham.productionDate.Value)
        End Using
    End Sub

    <Fact>
    Public Sub ScannedMarkIsSavedAsSoldAndASoldMarkAsksBeforeItIsTaken()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_excise", TCountry.RUSSIA, db)
        Using db
            Dim bootsID As Integer = CInt(db.ExecuteScalar("SELECT ID FROM goods WHERE Code = '12'"))
            Dim excise As New ExciseLabeling(db, TCountry.RUSSIA)
            ' The handler must be registered first. It types the mark and presses OK when
            ' ShowDatamatrixForm opens the DataMatrix form.
            OnForm(Of DatamatrixForm)(Function(f)
                                          Find(Of TextBox)(f, "tbDataMatrix").Text = FootWearMark
                                          Find(Of Button)(f, "btnOK").PerformClick()
                                          Return True
                                      End Function)
            Dim mark As TLabeledItemType = excise.ShowDatamatrixForm(GoodType.Standard)
            Assert.Equal(eLabeledItemsType.FootWear, mark.LabelType)
            Assert.Equal("1520", mark.Prefix)
            Assert.Equal("ABCDEFGHIJKLM", mark.Serial)

            Dim sold As New ExciseLabeling.ExciseStructure With {.Excise = mark.Excise, .GTIN = mark.GTIN, .Serial = mark.Serial, .ItemType = mark.LabelType}
            ' The row is stored with the mark only up to the serial, leaving out the "93" part,
            ' and with the status Sold.
            excise.SaveDatamatrixIntoEgaisExcisesTable(bootsID, 1, sold, TOperType.SELL)
            Assert.Equal(CInt(ExciseLabeling.eExciseStatus.Sold), CInt(db.ExecuteScalar("SELECT Status FROM egaisexcise WHERE GoodID = ? AND Excise = ?", bootsID, "0104600000000017" & "21" & "ABCDEFGHIJKLM")))
            ' With an empty Excise, the lookup goes by ItemId. Afterwards, byGood carries the
            ' Status that was found.
            Dim byGood As New ExciseLabeling.ExciseStructure With {.ItemId = bootsID, .Excise = String.Empty}
            Assert.True(excise.CheckExistingExcise(byGood))
            Assert.Equal(ExciseLabeling.eExciseStatus.Sold, byGood.Status)

            Dim view As New DataView(goods.NomenclatureDataSet.Tables(0))
            ' A sold mark asks before it is taken, and the answer is queued before each call. Yes
            ' returns the Boots item; No returns Nothing.
            TestDatabase.AnswerMessageBox(DialogResult.Yes)
            Assert.Equal(bootsID, excise.GetItemByDataMatrix(view, sold, TCountry.RUSSIA).goodID)
            TestDatabase.AnswerMessageBox(DialogResult.No)
            Assert.Null(excise.GetItemByDataMatrix(view, sold, TCountry.RUSSIA))
        End Using
    End Sub

    <Fact>
    Public Sub MarksAreToldApartAndGetTheirSeparators()
        Dim excise As New ExciseLabeling(Nothing, TCountry.Belarus)
        ' The checks tell apart a tobacco code, a footwear QR code carrying an 8005 part, and a
        ' string that matches no pattern.
        Assert.Equal(eGS1ValidationResult.TabacoPattern, ExciseLabeling.CheckGS1Datamatrix("04600000000017" & "ABCDEFG" & "AABA" & "xxxx", TCountry.Belarus))
        Assert.Equal(eGS1ValidationResult.FootWearQR_Code, ExciseLabeling.CheckGS1Datamatrix("0104600000000017" & "21" & "ABCDEFG" & "8005" & "012345" & "93abcd", TCountry.Belarus))
        Assert.Equal(eGS1ValidationResult.notExists, ExciseLabeling.CheckGS1Datamatrix("hello", TCountry.Belarus))
        Dim mark As String = FootWearMark
        ' BarcodePatch inserts the GS1 group separator, Chr(29), in front of the "93" key and
        ' leaves the rest of the mark as scanned.
        Assert.Equal("0104600000000017" & "21" & "ABCDEFGHIJKLM" & Chr(29) & "93xY1z", excise.BarcodePatch(mark, TCountry.Belarus))
        Assert.Equal(0.8, excise.ExtractMRPTobacco("AABA"))
    End Sub

    <Fact>
    Public Sub ListReportGetsItsTextsAndPriceFormatAndPrintsFromThePreview()
        Dim config As Configuration = Nothing
        Using db As Database = TestDatabase.StartProgram("telbebex_test_print_list", TCountry.Bulgaria, config)
            ' The report is built in memory. It has one text object holding a resource key between
            ' a leading space and a colon, and one field named PriceOut1.
            Dim report As New ReportClass
            Dim section As New Section
            section.ReportObjects.Add(New TextObject With {.Text = " strRPTCreditOrder:"})
            Dim price As New FieldObject With {.Name = "PriceOut1"}
            section.ReportObjects.Add(price)
            report.ReportDefinition.Sections.Add(section)
            Dim data As New DataSet("GoodsDataSet")
            data.Tables.Add("GoodsTable").Columns.Add("Name")
            data.Tables(0).Rows.Add("Cola")

            Dim manager As New PrintListManager(config)
            manager.LoadDocument(report, data)
            ' LoadDocument swaps the key for its resource text, keeping the space and the colon.
            ' It also sets the price field's decimal places from CrystalFormatPrice.
            Assert.Equal(" " & Resources.Dictionary.GetResource("strRPTCreditOrder") & ":", CType(section.ReportObjects(0), TextObject).Text)
            Assert.Equal(CInt(config.CrystalFormatPrice), price.FieldFormat.NumericFormat.DecimalPlaces)

            ' Printed is cleared so that Single sees only this preview's print. The handler clicks
            ' Print once the preview form opens.
            ReportDocument.Printed.Clear()
            OnForm(Of PrintListForm)(Function(f)
                                         Find(Of Button)(f, "btnPrint").PerformClick()
                                         Return True
                                     End Function)
            ' PreviewDocument returns True after printing, and the printed text contains the data
            ' row's "Cola".
            Assert.True(manager.PreviewDocument("Goods"))
            Assert.Contains("Cola", ReportDocument.Printed.Single().Text)
        End Using
    End Sub

    <Fact>
    Public Sub ScannedBarcodeFillsTheGoodFromTheLookUpAndAnUnknownOneLeavesIt()
        Dim db As Database = Nothing
        Dim goods As Goods = NewGoods("telbebex_test_pmss", TCountry.Bulgaria, db)
        Using db
            goods.Good = New TGood With {.GroupID = -1}
            Using frm As New GoodsEditForm(goods, goods.Nomenclature_Groups, False)
                frm.Show()
                ' The edit form's client asks the look-up (stubs/pms) as a scan in the name box does
                ' (the test host has no entry assembly to take the version from), and answers on the
                ' window's thread.
                Threading.SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
                ' The form's private client field is read by reflection. Each ClubRequestCompleted
                ' event adds one to answers.
                Dim client As ClubTelbebexClient = CType(GetType(GoodsEditForm).GetField("client", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm), ClubTelbebexClient)
                Dim answers As Integer = 0
                AddHandler client.ClubRequestCompleted, Sub(sender, e) answers += 1
                ' ask first checks the barcode. It then sends a ReadItemEP request carrying the
                ' barcode and the upper-cased language, and pumps window messages until one more
                ' answer arrives or 10 seconds pass. The assertions after each call therefore see
                ' the form as the answer left it.
                Dim ask = Sub(barcode As String)
                              Assert.True(PMSS.CheckBarcode(barcode))
                              client.RequestType = ClubTelbebexClient.TEndPoints.ReadItemEP
                              client.SendAsync(ClubTelbebexEncrypt.Encrypt(New String() {"1", "4.00.000", barcode, PMSS.GetLanguage(goods.Config).ToUpper}))
                              Dim asked As Integer = answers
                              Dim until As DateTime = DateTime.Now.AddSeconds(10)
                              While answers = asked AndAlso DateTime.Now < until
                                  Application.DoEvents()
                              End While
                          End Sub
                Find(Of TextBox)(frm, "tbName").Text = "Water"
                ' The look-up does not know 2000000000015, so the print name shows the typed
                ' "Water".
                ask("2000000000015")
                Assert.Equal("Water", Find(Of TextBox)(frm, "tbPrintName").Text)
                ' A barcode the look-up knows fills both the name and the print name.
                ask("3800000001017")
                Assert.Equal("Mineral water 0.5 l", Find(Of TextBox)(frm, "tbPrintName").Text)
                Assert.Equal("Mineral water 0.5 l", Find(Of TextBox)(frm, "tbName").Text)
                ' The known code with only its last digit changed fails CheckBarcode.
                Assert.False(PMSS.CheckBarcode("3800000001018"))
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub CatalogueIsImportedIntoGroupsAndGoods()
        Dim config As Configuration = Nothing
        Using db As Database = TestDatabase.StartProgram("telbebex_test_catalogue", TCountry.Bulgaria, config)
            Dim items As New ItemsService(db, db, config)
            ' The groups come back as Drinks, Juices, Water, Dairy. A missing file gives an empty
            ' table rather than an error.
            Assert.Equal({"Drinks", "Juices", "Water", "Dairy"}, items.GetGroupsTableFromCategory("Catalogue.xml").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("Name"))))
            Assert.Equal(0, items.GetGroupsTableFromCategory("Missing.xml").Rows.Count)
            Dim catalogue As ItemsDataSet.ItemDataTable = items.GetItemsTable("Catalogue.xml")
            ' Every item except code 202 is checked, and only checked rows are saved.
            For Each row As DataRow In catalogue.Rows
                row("Checked") = CStr(row("Code")) <> "202"
            Next
            Dim progress As New List(Of Integer)
            AddHandler items.SaveProgressChanged, Sub(e) progress.Add(e.ProgressPercentage)
            items.SaveItemsFromCustomTable(catalogue)
            Assert.Equal({25, 50, 75}, progress)
            ' Each good lands in its catalogue group, Drinks is stored only once, and the barcode
            ' goes into BarCode1. The unchecked code 202 is absent.
            Assert.Equal("Juices", db.ExecuteScalar("SELECT goodsgroups.Name FROM goods, goodsgroups WHERE goodsgroups.ID = goods.GroupID AND goods.Name = 'Apple juice 1 l'"))
            Assert.Equal(1, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM goodsgroups WHERE Name = 'Drinks'")))
            Assert.Equal("3800000001017", db.ExecuteScalar("SELECT BarCode1 FROM goods WHERE Name = 'Mineral water 0.5 l'"))
            Assert.Equal(0, CInt(db.ExecuteScalar("SELECT COUNT(*) FROM goods WHERE Code = '202'")))

            For Each row As DataRow In catalogue.Rows
                row("Checked") = CStr(row("Code")) = "202"
            Next
            ' A second save, passed True and with only 202 checked, adds that good with IsVeryUsed
            ' set to -1.
            items.SaveItemsFromCustomTable(catalogue, True)
            Assert.Equal(-1, CInt(db.ExecuteScalar("SELECT IsVeryUsed FROM goods WHERE Code = '202'")))
        End Using
    End Sub

    <Fact>
    Public Sub ServicesSaveAndReadTheirRecords()
        Dim config As Configuration = Nothing
        Using db As Database = TestDatabase.StartProgram("telbebex_test_services", TCountry.Bulgaria, config)
            Dim users As New UsersService(db, db, config)
            ' A new database has no owner until a user with UserLevel.Owner is saved.
            Assert.False(users.HasOwner())
            users.SaveUser(New User With {.Code = "7", .Name = "Ann", .Password = "secret", .UserLevel = UserLevel.Owner})
            Assert.True(users.HasOwner())
            Assert.Contains("Ann", users.GetAllUsers().Select(Function(u) u.Name))
            Dim saved As New Users(db, db, config)
            saved.LoadSingleRow(users.GetAllUsers().Single(Function(u) u.Name = "Ann").UserID)
            ' Read back through Users.LoadSingleRow, the password matches the one saved.
            Assert.Equal("secret", saved.User.Password)
            ' A blank POS password is refused with an ApplicationException.
            Assert.Throws(Of ApplicationException)(Sub() users.SavePOSUser(New User With {.Code = "8", .Name = "Bob", .Password = " "}))

            Call New MyCompanyService(db, db, config).SaveDefaultCompany(New MyCompany With {.CompanyName = "Shop Ltd"})
            ' IsDefault <> 0 selects the default registration, which now holds the saved company
            ' name.
            Assert.Equal("Shop Ltd", db.ExecuteScalar("SELECT Company FROM registration WHERE IsDefault <> 0"))

            Dim vatGroups As New VATGroupsService(db, db, config)
            vatGroups.SaveVatGroup(New WarehousePro.Entities.VATGroup With {.Code = "2", .Name = "Reduced", .VATValue = 9})
            Assert.Equal(9.0, vatGroups.GetAllVAtGroups().Single(Function(v) v.Name = "Reduced").VATValue)
            ' The default VAT group has ID 1, and so does the default currency checked below.
            Assert.Equal(1, vatGroups.GetDefaultVATGroup().VATGroupID)

            Dim currencies As New CurrenciesService(db, db, config)
            currencies.SaveCurrency(New WarehousePro.Entities.Currency With {.Name = "USD", .Description = "Dollar", .ExchangeRate = 1.7})
            currencies.SaveCurrency(New WarehousePro.Entities.Currency With {.Name = "EURO", .ExchangeRate = 2})
            ' After skipping the first currency, only USD is listed; EURO does not appear.
            Assert.Equal({"USD"}, currencies.GetAllCurrencies().Skip(1).Select(Function(c) c.Name))
            Assert.Equal(1, currencies.GetDefaultCurrency().CurrencyID)

            Call New PartnersDBL(db, db, config).AddPartner(New Partner With {.Code = "P2", .CompanyName = "Client Ltd", .PaymentDays = 30})
            Assert.Equal("Client Ltd", db.ExecuteScalar("SELECT Company2 FROM partners WHERE Code = 'P2' AND PaymentDays = 30"))

            Dim stores As New StoreDBL(db, db, config)
            stores.AddStore(New Store With {.Code = "100", .Name = "Hall"})
            stores.AddStore(New Store With {.Code = "7", .Name = "Table 7"})
            ' With store codes "100" and "7", the main restaurant store is 100 and the next table
            ' number after table 7 is 8.
            Assert.Equal(100, stores.GetMaxRestaurantMainStoreCode())
            Assert.Equal(8, stores.GetNextTableNo(100))
        End Using
    End Sub

    <Fact>
    Public Sub InfoPanelsSumTheirSalesPaymentsAndDebts()
        Dim config As Configuration = Nothing
        Using db As Database = TestDatabase.StartProgram("telbebex_test_info", TCountry.Bulgaria, config)
            ' The setup has 5 in stock, a delivery of 10 at 2, and a sale of 4 at 3 (12 in all).
            ' Payments are 12 with Mode -1 dated yesterday, 5 with Mode 1 today, and 20 under
            ' OperType 36.
            db.ExecuteNonQuery("UPDATE store SET Qtty = 5 WHERE GoodID = 1")
            db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, Qtty, PriceIn, PriceOut, Date, UserRealTime) VALUES " &
                               "(1, 1, 1, 1, 1, 10, 2, 0, CURDATE(), NOW()), (2, 2, 1, 1, 1, 4, 2, 3, CURDATE(), NOW())")
            db.ExecuteNonQuery("INSERT INTO payments (OperType, Acct, PartnerID, ObjectID, UserID, Qtty, Mode, Sign, Date) VALUES " &
                               "(2, 2, 1, 1, 1, 12, -1, 1, CURDATE() - INTERVAL 1 DAY), (2, 2, 1, 1, 1, 5, 1, 1, CURDATE()), (36, 3, 1, 1, 1, 20, 1, 1, CURDATE())")

            Dim good As New TGood With {.ID = 1, .PriceIn = 2, .PriceOut = 3}
            Dim goodInfo As New GoodInfo(db, config, good, 1, 1)
            Assert.Equal(5.0, goodInfo.TotalQtty)
            Assert.Equal(10.0, CDbl(goodInfo.LastFiveDeliveries.Rows(0)("Quantity")))
            Assert.Equal(3.0, CDbl(goodInfo.LastFiveSales.Rows(0)("PriceOut")))
            ' The margin is (3 − 2) / 2, which is 50 percent.
            Assert.Equal(50.0, goodInfo.PriceMargin)

            Dim shop As New TObject With {.ID = 1}
            Dim objectInfo As New ObjectInfo(db, config, shop)
            ' Only today's Mode 1 payment of 5 counts as income. The average bill is the single
            ' sale, 4 × 3 = 12.
            Assert.Equal(5.0, objectInfo.IncomeForCurrentDay)
            Assert.Equal(12.0, objectInfo.AverageBill)
            ' The debt is 5 paid minus 12 owed, which gives −7.
            Assert.Equal(-7.0, objectInfo.Debt)

            Dim user As New TUser With {.ID = 1}
            Dim operatorInfo As New OperatorInfo(db, config, user)
            Assert.Equal(5.0, operatorInfo.IncomeForLast30Days)
            Assert.Equal(-7.0, operatorInfo.Debt)

            Dim partner As New TPartner With {.ID = 1}
            Dim partnerInfo As New PartnerInfo(db, config, partner)
            Assert.Equal(-7.0, partnerInfo.Debt)
            ' The OperType 36 payment of 20 shows as the partner's prepayment, and the single
            ' purchase sums to 12.
            Assert.Equal(20.0, partnerInfo.Prepayment)
            Assert.Equal(12.0, CDbl(partnerInfo.FivePurchase.Rows(0)("Sum")))

            ' A further owed payment of 3 with Mode -1 moves both debts from −7 to −10. This shows
            ' that Debt is computed on each read.
            db.ExecuteNonQuery("INSERT INTO payments (OperType, Acct, PartnerID, ObjectID, UserID, Qtty, Mode, Sign, Date) VALUES (2, 3, 1, 1, 1, 3, -1, 1, NOW())")
            Assert.Equal(New Object() {-10.0, -10.0}, New Object() {objectInfo.Debt, operatorInfo.Debt})
        End Using
    End Sub

    <Fact>
    Public Sub TransformationDocumentsAreListedWithTheirTotals()
        Dim config As Configuration = Nothing
        Using db As Database = TestDatabase.StartProgram("telbebex_test_transformations", TCountry.Bulgaria, config)
            ' The two OperType 5 rows share Acct 1 and form one document. The OperType 6 and
            ' OperType 2 rows stay out of the ProduceIn list.
            db.ExecuteNonQuery("INSERT INTO operations (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, PriceOut, Date) VALUES " &
                               "(5, 1, 1, 1, 1, 1, 2, 4, '2026-03-01'), (5, 1, 1, 1, 1, 1, 1, 4, '2026-03-01'), (6, 1, 1, 1, 1, 1, 3, 1, '2026-03-01'), (2, 2, 1, 1, 1, 1, 1, 5, '2026-03-01')")
            Dim documents As New DocumentsDBL(db, config)
            Dim list As DataView = documents.GetTransformationDocumentsList(New TOperType() {TOperType.ProduceIn}, "PriceOut", "2026-02-01", "2026-03-31")
            Assert.Equal(1, list.Count)
            ' Total is the sum of Qtty × PriceOut over the document's rows: 2 × 4 + 1 × 4 = 12.
            Assert.Equal(12.0, CDbl(list(0)("Total")))
            ' A range that starts after the rows and has no end date lists nothing.
            Assert.Equal(0, documents.GetTransformationDocumentsList(New TOperType() {TOperType.ProduceIn}, "PriceOut", "2026-04-01", Nothing).Count)
        End Using
    End Sub

    <Fact>
    Public Sub CommonHelpersEndOnAnOpenParenthesisKeepTheCallersDataAndReportAFailedGrouping()
        ' The call runs on a task with a 5-second wait, so a hang on the unclosed parenthesis
        ' fails the test instead of blocking it. The result is 0.
        Dim calculation As Task(Of Double) = Task.Run(Function() CommonModule.CalcString("(2+3"))
        Assert.True(calculation.Wait(5000))
        Assert.Equal(0.0, calculation.Result)

        Dim table As New DataTable
        table.Columns.Add("Name")
        table.Rows.Add("Tea")
        ' PrintTable leaves the caller's row untouched.
        CommonModule.PrintTable(table)
        Assert.Equal("Tea", table.Rows(0)("Name"))

        Using grid As New DataGridView With {.ColumnCount = 1, .RowCount = 2}
            ' ControlOnFocus is shared, so it is cleared before and after to keep pushes from
            ' other tests out. The last cell pushed ends up on top.
            CommonModule.ControlOnFocus.Clear()
            CommonModule.DataGridViewControlOnFocusPush(grid(0, 0))
            CommonModule.DataGridViewControlOnFocusPush(grid(0, 1))
            Assert.Same(grid(0, 1), CommonModule.ControlOnFocus.Peek)
            CommonModule.ControlOnFocus.Clear()
        End Using

        Dim sales As New DataTable
        sales.Columns.Add("Name")
        sales.Columns.Add("Qty", GetType(Double))
        sales.Rows.Add("Tea", 1)
        sales.Rows.Add("Tea", 2)
        sales.Rows.Add("Milk", DBNull.Value)
        sales.Rows.Add("Milk", 3)
        ' A missing key column throws, and so does a DBNull in the summed column. Once the null
        ' row is removed, Tea sums 1 + 2 = 3 and comes first.
        Assert.ThrowsAny(Of Exception)(Function() CommonModule.GetGroupedTable(sales, {"Missing"}, sales.Columns("Qty")))
        Assert.ThrowsAny(Of Exception)(Function() CommonModule.GetGroupedTable(sales, {"Name"}, sales.Columns("Qty")))
        sales.Rows.RemoveAt(2)
        Dim grouped As DataTable = CommonModule.GetGroupedTable(sales, {"Name"}, sales.Columns("Qty"))
        Assert.Equal(2, grouped.Rows.Count)
        Assert.Equal(3.0, grouped.Rows(0)("Qty"))
    End Sub

End Class
