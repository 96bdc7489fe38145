Imports Telbebex.Common
Imports Telbebex.Setup

Public Class SettingsTests

    <Fact>
    Public Sub SavedSettingsReadBackInANewConfiguration()
        Dim config As Configuration = TestDatabase.Create("telbebex_test_settings")
        Using db As Data.Database = TestDatabase.Open(config)
            ' The new base holds a single user (the Kenya test counts one), so this row is
            ' expected to become user 2, the ID that Clone and ActiveUserID refer to below.
            db.ExecuteNonQuery("INSERT INTO users (Code, Name, UserLevel) VALUES (?, ?, ?)", "2", "Clerk", CInt(UserLevel.User))
            config.Load(db)
            config.SetupMode = True
            config.SelectedUserID = 1
            config.PriceFormat = 3
            config.MaxBackupCount = 50
            ' Values saved here are the baseline that DiscardChanges and the second configuration
            ' are checked against.
            config.SaveChanges(db)

            config.PriceFormat = 5
            ' PriceFormat 5 was never saved, so discarding is expected to restore the saved 3.
            config.DiscardChanges()
            Assert.Equal(3, config.PriceFormat)

            ' The final Load as user 2 expects PriceFormat 3, which only this copy from 1 to 2 can
            ' supply, since user 2 was never given one directly.
            config.Clone(1, 2)
            config.SaveChanges(db)
            ' Language is set after the last SaveChanges, yet the configuration below is expected
            ' to read German.
            config.Language = TLanguage.German

            ' Without fresh, NewConfiguration keeps the settings file in the temp folder, so this
            ' reads what config wrote.
            Dim owner As Configuration = TestDatabase.NewConfiguration("telbebex_test_settings")
            owner.Load(db)
            Assert.Equal(3, owner.PriceFormat)
            Assert.Equal(50, owner.MaxBackupCount)
            Assert.Equal(TLanguage.German, owner.Language)
            owner.ActiveUserID = 2
            ' Reloading after switching the active user must still find the settings that Clone
            ' gave user 2.
            owner.Load(db)
            Assert.Equal(3, owner.PriceFormat)
        End Using
    End Sub

    <Fact>
    Public Sub NewBaseSeedsTheCountrysVatGroupsAndCurrency()
        Dim config As Configuration = TestDatabase.Create("telbebex_test_newbase", TCountry.Kenya)
        Using db As Data.Database = TestDatabase.Open(config)
            Dim vat As DataTable = db.ExecuteDataset("SELECT Code, Name, VATValue FROM vatgroups ORDER BY ID").Tables(0)
            Assert.Equal(6, vat.Rows.Count)
            ' The first VAT group, in ID order, must carry Kenya's 16 percent.
            Assert.Equal(16.0, CDbl(vat.Rows(0)("VATValue")))
            Assert.Equal("Ksh", db.ExecuteScalar("SELECT [Currency] FROM currencies WHERE ID = 1"))
            Assert.Equal(1, db.ExecuteDataset("SELECT * FROM users WHERE Deleted=0 ORDER BY IsVeryUsed DESC, Name", "users").Tables("users").Rows.Count)
        End Using
        Dim mexico As Configuration = TestDatabase.Create("telbebex_test_newbase_mx", TCountry.Mexico)
        Using db As Data.Database = TestDatabase.Open(mexico)
            ' Mexico's base is expected to hold exactly three VAT groups, coded 1 to 3 in ID
            ' order.
            Assert.Equal("1 2 3", String.Join(" ", db.ExecuteDataset("SELECT Code FROM vatgroups ORDER BY ID").Tables(0).Rows.Cast(Of DataRow).Select(Function(r) r("Code"))))
        End Using
    End Sub

    <Fact>
    Public Sub PrintQuestionAnsweredWithDontAskAgainIsRemembered()
        Dim config As Configuration = TestDatabase.Create("telbebex_test_print")
        Using db As Data.Database = TestDatabase.Open(config)
            config.Load(db)
            config.StandartPrint = Configuration.TStandartPrint.Ask
            config.PrintPreview = True
            config.WarningSaveChages = False
            ' The timer must be armed before GetPrintAction, because the message box it shows
            ' blocks this thread until answered; it clicks Yes after ticking the box's check box.
            TestDatabase.AnswerMessageBox(DialogResult.Yes, True)
            config.GetPrintAction(True, "Sale", db)
            ' Yes with the check box ticked turns Ask into Always.
            Assert.Equal(Configuration.TStandartPrint.Always, config.StandartPrint)

            Dim again As Configuration = TestDatabase.NewConfiguration("telbebex_test_print")
            again.Load(db)
            ' A second configuration reading the same database sees Always, so the answer was
            ' stored and not only held in memory.
            Assert.Equal(Configuration.TStandartPrint.Always, again.StandartPrint)
        End Using
    End Sub

    <Fact>
    Public Sub SavedPrintControllerGivesTheReportAndTheCopies()
        ' Only a fresh settings file is needed here; no database is opened.
        Dim config As Configuration = TestDatabase.NewConfiguration("telbebex_test_printcontroller", True)
        Dim table As New DataTable("PrintControl")
        table.Columns.Add("OperName")
        table.Columns.Add("OperType")
        table.Columns.Add("P1")
        table.Columns.Add("CustomRpt")
        table.Rows.Add("Sale", CInt(TOperType.Sale), "2", "sale.rpt")
        Assert.True(config.SavePrintController(table))
        Assert.Equal("sale.rpt", config.GetCrystalReportDocument(TOperType.Sale))
        Assert.Equal(2, config.GetPrinterCopies(TOperType.Sale, "P1"))
        ' Delivery has no row in the saved table, and a single space is what comes back.
        Assert.Equal(" ", config.GetCrystalReportDocument(TOperType.Delivery))
    End Sub

    <Fact>
    Public Sub EmailCredentialsAreCheckedAgainstTheMailServer()
        Dim settings As New EmailSettings With {.Email = "shop@example.com", .Password = "secret", .SMTPServerHost = "127.0.0.1", .SMTPServerPort = 2525, .SSL = False}
        ' Assigning Nothing before each read is how the test makes the property check the server
        ' again after a change.
        settings.IsValidCredentials = Nothing
        Assert.True(settings.IsValidCredentials, settings.ErrorMessage)
        settings.Password = "wrong"
        settings.IsValidCredentials = Nothing
        Assert.False(settings.IsValidCredentials)
    End Sub

End Class
