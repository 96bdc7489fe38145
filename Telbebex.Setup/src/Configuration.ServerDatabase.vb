' Creates a new application database on a MySQL, MSSQL or Oracle server and seeds it with
' localized defaults for the configured country. CreateServerDatabase first points the shared
' Dictionary at a culture chosen by country. It then fills an engine-specific SQL template from RM
' with localized names and splits the result on semicolons. Each statement runs in turn over a
' connection to the server's existing database, with progress reported through SetMDIPercent.
' Afterwards it applies per-country currency and VAT rows, hands the same connection to
' NewbaseLotsMethod and writes the saved culture back. The class-level Country, Language,
' UseTransactions and OracleSID values steer every branch.
Imports System.Globalization
Imports Telbebex.Data
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Resources

Partial Public Class Configuration

#Region "Create a new database on the server"
    ''' <summary>
    ''' dbServer supplies the server name, credentials and the database the connection opens, while
    ''' NewDatabaseName fills placeholder {0} of whichever template is used. databasePassword is
    ''' read only by the Oracle branch. A dbType outside MySQL, the two MSSQL access types and
    ''' Oracle returns before any statement is built or run.
    ''' </summary>
    Sub CreateServerDatabase(ByVal dbServer As Database, _
                             ByVal dbType As TDBAccessType, _
                             ByVal NewDatabaseName As String, _
                             ByVal databasePassword As String)

        ' Holds the fully formatted multi-statement script; it stays empty only on the path that
        ' exits early.
        Dim strQuery As String = String.Empty
        ' Placeholder {10} of the MySQL template; the other engines do not use it.
        Dim strTableType As String = String.Empty
        Dim arrScripts() As String
        ' Single-element separator array for String.Split, so every semicolon in the formatted
        ' script ends one piece.
        Dim untComma As Char() = New Char(0) {";"}
        ' Opened against dbServer.DatabaseName, not NewDatabaseName, so the template text itself
        ' must refer to the new database through {0}.
        Dim obj_ConnectionDatabase As Database
        ' Serves both as the index of the piece being executed and as the numerator of the
        ' progress percentage.
        Dim lngIndex As Integer

        ' The value restored in the Finally block is the thread's UI culture at entry, not
        ' whatever Dictionary.Culture held before this call.
        Dim ci As CultureInfo = Threading.Thread.CurrentThread.CurrentUICulture

        ' Only these five countries force a resource culture; for every other country
        ' Dictionary.Culture keeps its current value, and all GetResource calls below read from
        ' it. Kuwait and Bahrain both map to the same ar-KW culture.
        Select Case Country
            Case TCountry.SaudiArabia
                Dictionary.Culture = New CultureInfo("ar-DZ")
            Case TCountry.Turkmenistan
                Dictionary.Culture = New CultureInfo("tk-TM")
            Case TCountry.Universal
                Dictionary.Culture = New CultureInfo("en-US")
            Case TCountry.Kuwait
                Dictionary.Culture = New CultureInfo("ar-KW")
            Case TCountry.Bahrain
                Dictionary.Culture = New CultureInfo("ar-KW")
        End Select

        ' Every handled branch must assign both strQuery and obj_ConnectionDatabase, because the
        ' shared execution code after the Select uses both without checks.
        Select Case dbType
            Case TDBAccessType.daMySQL
                ' The storage engine name is substituted into the MySQL script, so UseTransactions
                ' decides at creation time whether the tables are created as InnoDB or MyISAM.
                If UseTransactions Then
                    strTableType = "InnoDB"
                Else
                    strTableType = "MyISAM"
                End If
                ' The connection is created before formatting because ParseInputParameter is an
                ' instance method of it. Each localized value passes through that method before it
                ' is placed into the SQL text.
                obj_ConnectionDatabase = New Database(dbServer.ServerName, _
                                                  dbServer.UserName, _
                                                  dbServer.UserPassword, _
                                                  dbServer.DatabaseName, _
                                                  Database.DatabaseTypes.MySQL)

                ' Execute SQL script
                strQuery = String.Format(RM.GetString("strNewMySQLDatabase", Globalization.CultureInfo.InvariantCulture), _
                                         NewDatabaseName, _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceCurrencyAbbrev"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceCurrencyDescription"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceGoodName"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strMeasureName"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceObject"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServicePartner"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceObjectReg"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceUser"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceGroupName"), False), _
                                         strTableType, _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strBaseVatGroupName"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strBaseVatGroupValue"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strPaymentTypeCash"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strPaymentTypeBank"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strPaymentTypeCard"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strPaymentTypeOther"), False), _
                                         "utf8")

            ' Both MSSQL access types share one template and differ from MySQL only in the
            ' connection type and in taking a collation instead of a table type and character set.
            Case TDBAccessType.daODBCSQL, TDBAccessType.daMSSQL
                ' Used when none of the checks below matches.
                Dim Collate As String = "Cyrillic_General_CI_AS"
                ' Each check uses Or, so either the language or the country alone triggers it, and
                ' a later matching line overwrites an earlier one. For example, Language English
                ' with Country Finland gives Latin1 at the next line, then Finnish_Swedish_CI_AS
                ' at the last line. Language Arabic with Country Greece ends as Arabic_CI_AS_WS.
                If Language = TLanguage.Greek Or Country = TCountry.Greece Then Collate = "Greek_CI_AS"
                If Language = TLanguage.English Or Country = TCountry.Armenia Then Collate = "Latin1_General_CI_AS"
                If Language = TLanguage.Arabic Or Country = TCountry.SaudiArabia Then Collate = "Arabic_CI_AS_WS"
                If Language = TLanguage.Arabic Or Country = TCountry.Kuwait Then Collate = "Arabic_CI_AS_WS"
                If Language = TLanguage.Arabic Or Country = TCountry.Bahrain Then Collate = "Arabic_CI_AS_WS"
                If Language = TLanguage.Swedish Or Country = TCountry.Finland Then Collate = "Finnish_Swedish_CI_AS"

                ' Same connection settings as the MySQL branch except for the database type. It is
                ' again built before formatting because the resource values go through its
                ' ParseInputParameter.
                obj_ConnectionDatabase = New Database(dbServer.ServerName, _
                                                  dbServer.UserName, _
                                                  dbServer.UserPassword, _
                                                  dbServer.DatabaseName, _
                                                  Database.DatabaseTypes.MSSQL)

                ' Execute SQL script
                strQuery = String.Format(RM.GetString("strNewMSSQLDatabase", Globalization.CultureInfo.InvariantCulture), _
                                         NewDatabaseName, _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceCurrencyAbbrev"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceCurrencyDescription"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceGoodName"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strMeasureName"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceObject"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServicePartner"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceObjectReg"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceUser"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strServiceGroupName"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strBaseVatGroupName"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strBaseVatGroupValue"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strPaymentTypeCash"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strPaymentTypeBank"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strPaymentTypeCard"), False), _
                                         obj_ConnectionDatabase.ParseInputParameter(Dictionary.GetResource("strPaymentTypeOther"), False), _
                                         Collate)

            ' Oracle resource values are inserted as returned, without ParseInputParameter.
            ' Placeholder {10} receives databasePassword.
            Case TDBAccessType.daOracle
                ' Execute SQL script
                strQuery = String.Format(RM.GetString("strNewOracleDatabase", Globalization.CultureInfo.InvariantCulture), _
                                         NewDatabaseName, _
                                         Dictionary.GetResource("strServiceCurrencyAbbrev"), _
                                         Dictionary.GetResource("strServiceCurrencyDescription"), _
                                         Dictionary.GetResource("strServiceGoodName"), _
                                         Dictionary.GetResource("strMeasureName"), _
                                         Dictionary.GetResource("strServiceObject"), _
                                         Dictionary.GetResource("strServicePartner"), _
                                         Dictionary.GetResource("strServiceObjectReg"), _
                                         Dictionary.GetResource("strServiceUser"), _
                                         Dictionary.GetResource("strServiceGroupName"), _
                                         databasePassword, _
                                         "{execute}", _
                                         Dictionary.GetResource("strBaseVatGroupName"), _
                                         Dictionary.GetResource("strBaseVatGroupValue"), _
                                         Dictionary.GetResource("strPaymentTypeCash"), _
                                         Dictionary.GetResource("strPaymentTypeBank"), _
                                         Dictionary.GetResource("strPaymentTypeCard"), _
                                         Dictionary.GetResource("strPaymentTypeOther"))
                ' Built after the script because no Oracle argument needs it. It is the only
                ' connection that also receives OracleSID.
                obj_ConnectionDatabase = New Database(dbServer.ServerName, _
                                                  dbServer.UserName, _
                                                  dbServer.UserPassword, _
                                                  dbServer.DatabaseName, _
                                                  Database.DatabaseTypes.Oracle, _
                                                  OracleSID)
            ' Leaves before the split, the loop and any progress reporting.
            Case Else
                Exit Sub
        End Select

        ' Any semicolon in the formatted text, including one inside a substituted resource value,
        ' starts a new piece.
        arrScripts = strQuery.Split(untComma)

        ' Run scripts sequentially
        SetMDIPercent(0)
        ' The Try covers statement execution, the country adjustments and NewbaseLotsMethod, so
        ' the Finally block puts the culture back even when any of them throws.
        Try
        ' The loop stops one element short of the last, so text after the final semicolon never
        ' runs. For "A;B;", Split gives three pieces with UBound 2, and only "A" and "B" are
        ' executed.
        For lngIndex = 0 To UBound(arrScripts) - 1
            ' The marker is replaced only after splitting, so an Oracle statement that needs an
            ' internal semicolon keeps it as part of one command.
            obj_ConnectionDatabase.ExecuteNonQuerySpecial(arrScripts(lngIndex).Replace("{execute}", ";"))
            ' The divisor is UBound minus one, so the last executed piece reports 100. With 11
            ' pieces, UBound is 10, indexes run 0 to 9 and the divisor is 9. Index 0 reports 0,
            ' index 3 about 33.3 and index 9 reports 100.
            SetMDIPercent(lngIndex / (UBound(arrScripts) - 1) * 100)
        Next

        ' These adjustments run after the whole script and assume it created row ID 1 in both
        ' vatgroups and currencies. Most statements pass values as arguments after the SQL,
        ' matched in order to the question-mark markers. Countries without a case keep the
        ' localized defaults written by the script.
        Select Case Country
            Case TCountry.Kenya
                ' Row 1 becomes group A at 16, and five rows follow with codes 2 to 6: B, C and D
                ' at 0, Catering Levy at 2 and Service Charge at 10, giving six groups.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 16)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "4", "D", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "5", "Catering Levy", 2)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "6", "Service Charge", 10)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "Ksh", "Kenyan Shilling")
            Case TCountry.Uganda
                ' Uganda changes only row 1 and the currency and adds no further groups.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 18)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "UGX", "Uganda Shilling")
            Case TCountry.Malawi
                ' Fractional rates such as 16.5 are passed as arguments, so the VATValue column
                ' must accept decimals.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "Standard group", 16.5)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "No VAT", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "MWK", "Malawi Kwacha")
            Case TCountry.Rwanda
                ' Same six-group layout as Kenya, except that row 1 is an exempt group A-EX at 0
                ' and group B carries 18.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A-EX", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 18)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "4", "D", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "5", "Catering Levy", 2)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "6", "Service Charge", 10)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "RWF", "Rwandan Franc")
            Case TCountry.Tanzania
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 16)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "E", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "TZS", "Tanzanian shilling")
            Case TCountry.Romania
                ' Romania never updates row 1, so the script's default first group stays. These
                ' inserts embed their values in the SQL text instead of passing arguments.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('2', 'TVA B 9 procent', 9)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('3', 'TVA C 0 procent', 0)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('4', 'Fara TVA', 0)")
            Case TCountry.Greece
                ' Both updates target existing rows; the second targets ID 3, and if the script
                ' made no such row that UPDATE changes nothing.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 24)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 3", "2", "Г", 6)
            Case TCountry.Vietnam
                ' Vietnam changes only the first VAT group and keeps the script's currency.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 21)
            Case TCountry.Britain
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 20)
                ' Britain ends with three groups at 20, 5 and 0 and with GBP as currency.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 5)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "GBP", "British Pound")
            Case TCountry.UAE
                ' A two-group layout, one taxed row and one zero row, is also used for Saudi
                ' Arabia, Armenia and Georgia with different rates.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 5)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "AED", "Arab Emirates Dirham")
            Case TCountry.Macedonia
                ' Macedonia keeps the script's currency and only sets two VAT groups.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 18)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 5)
            Case TCountry.Kazakhstan
                ' Kazakhstan passes a Cyrillic currency description, so the currencies table must
                ' store Unicode text.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 12)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "KZT", "Казахстанский тенге")
            Case TCountry.Belorus
                ' Here the currency is updated before the VAT rows; the order does not matter
                ' because the two statements touch different tables.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "BYN", "Белору́сский рубль")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 20)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 10)
                ' The 9.09 rate is stored as given, another case that needs a decimal-capable
                ' VATValue column.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 9.09)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "4", "D", 0)

            Case TCountry.Moldova
                ' Moldova changes only the currency and keeps the script's VAT groups.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "MDL", "Молдавский лей")
            Case TCountry.USA
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "USD", "US Dollar")
                ' The USA case also sets a single VAT row at 6.25 and keeps no further groups.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 6.25)
                ' These lines rewrite the EN column of fixed operationtype IDs, so they depend on
                ' the script having created rows with exactly these IDs.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Purchase Order' WHERE ID = 12")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Quote' WHERE ID = 13")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Invoice' WHERE ID = 14")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Client Order' WHERE ID = 19")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Return' WHERE ID = 34")
                ' Adds one more payment type next to those the script created from the localized
                ' payment names; PaymentMethod is stored as given.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO paymenttypes ([Name],PaymentMethod) VALUES ('Invoice',4)")
            Case TCountry.Canada
                ' Canada repeats the USA's single 6.25 VAT row but with its own currency and no
                ' operation-type changes.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "CAD", "Canadian Dollar")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 6.25)
            Case TCountry.Armenia
                ' Armenian and Georgian descriptions, like the Cyrillic ones, require Unicode
                ' storage in the currencies table.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "AMD", "Հայկական Դրամ")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 20)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0)
            Case TCountry.Georgia
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "GEL", "ლარი")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 18)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0)
            Case TCountry.Mexico
                ' Mexico ends with three groups at 16, 11 and 0.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "MXN", "Peso")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 16)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 11)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 0)
            Case TCountry.Germany
                ' Germany ends with EUR and three groups at 18, 8 and 4.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "EUR", "Euro")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 18)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 8)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 4)
            Case TCountry.Ukraina
                ' Ukraine changes only the currency and keeps the script's VAT groups.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "UAH", "Гри́вна")
            Case TCountry.Russia
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "RUB", "Рубль")
                ' Row 1 is renamed through arguments, while rows 2 to 6 are inserted with inline
                ' literals. Groups 5 and 6 are named '18/118' and '10/110' and carry the values 18
                ' and 10.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "Основная группа НДС", 18)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('2', 'Пониженная налоговая группа', 10)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('3', 'Налоговая группа для экспортируемых товаров', 0)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('4', 'НДС не облагается', 0)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('5', '18/118', 18)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('6', '10/110', 10)")

            Case TCountry.SouthAfrica
                ' South Africa sets one VAT row at 15 and adds none.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "ZAR", "South African Rand")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 15)
            Case TCountry.Oman
                ' Oman and Cuba both leave a single VAT group at rate 0.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "OMR", "Omani Rial")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0)
            Case TCountry.Cuba
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "CUC", "Cuban Convertible Peso")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0)
            Case TCountry.Finland
                ' Finland ends with EUR and three groups at 24, 14 and 10.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "EUR", "Euro")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 24)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 14)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 10)

            Case TCountry.Kyrgyzstan
                ' Kyrgyzstan and Uzbekistan use Cyrillic currency codes as well as descriptions.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "СОМ", "Сом")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "Основная группа НДС", 12)
                ' Codes 2 to 4 are inserted as literals at rates 1, 2 and 0 alongside the main
                ' group at 12.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('2', 'НДС налог с продаж', 1)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('3', 'НДС налог с услуг', 2)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('4', 'Без НДС', 0)")
            Case TCountry.Uzbekistan
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "СУМ", "Сум")
                ' Uzbekistan group names are single Cyrillic letters, with rates 20, 10 and 5.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "А", 20)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('2', 'Б', 10)")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES ('3', 'В', 5)")
            Case TCountry.SaudiArabia
                ' This case pairs with the ar-DZ culture chosen at the top, so the script's
                ' defaults came from that culture before these rows overwrite row 1.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "SAR", "Saudi Riyal")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 5)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0)
            Case TCountry.Turkmenistan
                ' Turkmenistan leaves row 1 at 0 and adds group B at 15.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "TMT", "Turkmenistani Manat")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0)
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 15)

            Case TCountry.Universal
                ' Universal falls back to USD with a single zero-rate group, matching the en-US
                ' culture forced at the start.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "USD", "US Dollar")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0)
            Case TCountry.Kuwait
                ' Kuwait and Bahrain share a culture at the top, but only Kuwait gets explicit
                ' currency and VAT rows here.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "KWD", "Kuwaiti dinar")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0)
            Case TCountry.Nigeria
                ' Nigeria sets NGN and a single VAT row at 5.
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "NGN", "Nigerian naira")
                obj_ConnectionDatabase.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 5)


        End Select

        ' Runs last on the same connection, after all script and country rows exist, and still
        ' inside the Try so a failure here also restores the culture.
        NewbaseLotsMethod(obj_ConnectionDatabase)
        Finally
        ' Restored whether or not a statement fails, after all resource lookups are done.
        Dictionary.Culture = ci
        End Try
        ' Reached only when nothing in the Try threw; -1 is sent once all work has finished.
        SetMDIPercent(-1)

    End Sub
#End Region

End Class
