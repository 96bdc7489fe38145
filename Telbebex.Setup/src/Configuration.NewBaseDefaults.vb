' Sets up country-dependent defaults in a new database and finds the template data file for it.
' NewbaseLotsMethod reads the WorkMethod setting and, for values of 2 or more, empties the store
' table and writes that setting into the configuration table. SetVATGroupsByCountry_MSAccess picks
' a branch by the Country property. Each branch rewrites VAT group row 1 and currency row 1 with
' UPDATE, and some branches also add more VAT groups with INSERT. GetTemplateDatabaseName builds a
' path to a newbase .dat file under ApplicationPath and prefers a culture-specific file when one
' exists. Both database methods work on the Database object the caller passes in and never open or
' close it.
Imports System.IO
Imports Telbebex.Common.CommonModule
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.SetupDictionary

Partial Public Class Configuration


    ''' <summary>
    ''' Changes the database only when the WorkMethod setting, converted with CInt, is 2 or more.
    ''' For 0 or 1 nothing runs. A setting that CInt cannot convert throws here, before any SQL is
    ''' sent.
    ''' </summary>
    Public Sub NewbaseLotsMethod(ByVal db As Database)
        If CInt(GetNode(cfgItem.WorkMethod)) >= 2 Then 'transfer lots method
            ' The DELETE has no WHERE clause, so every row of store is removed before the setting
            ' is written. Running this on a database that already holds store rows discards all of
            ' them.
            db.ExecuteNonQuerySpecial("DELETE FROM store")
            ' The key is CFGKeyName followed by the index of the WorkMethod item. The value is the
            ' integer setting, read from GetNode a second time, and UserID is -1. For example, a
            ' setting of 3 stores the value 3 under that key. This is a plain INSERT, so a second
            ' call sends another row with the same key.
            Dim InsertSql As String = "  INSERT INTO configuration ([Key], [Value], UserID) VALUES (?, ?, ?)"
            db.ExecuteNonQuery(InsertSql, (CFGKeyName & cfgItem.WorkMethod.Index.ToString), CInt(GetNode(cfgItem.WorkMethod)), -1)
        End If
    End Sub

    ''' <summary>
    ''' The template must already hold a VAT group and a currency with ID 1. Most branches rewrite
    ''' those rows with UPDATE, which changes nothing if the row is missing. Extra groups are added
    ''' with INSERT, giving only Code, Name and VATValue. A country with no Case here leaves both
    ''' tables as they are, because there is no Case Else. Running the method twice on one database
    ''' repeats every INSERT of the chosen branch.
    ''' </summary>
    Public Sub SetVATGroupsByCountry_MSAccess(ByVal dbApplication As Database)
        Select Case Me.Country
            ' Worked case for Kenya: row 1 becomes code 1, name A, rate 16. Groups 2 to 6 are
            ' inserted with rates 0, 0, 0, 2 and 10, and currency row 1 becomes Ksh. So vatgroups
            ' ends with at least six rows.
            Case TCountry.KE
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 16.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "4", "D", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "5", "Catering Levy", 2.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "6", "Service Charge", 10.0)
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "Ksh", "Kenyan Shilling")
            ' Uganda changes only row 1 of each table and inserts nothing, so any other groups
            ' already in the template stay as they were.
            Case TCountry.UG
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 18.0)
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "UGX", "Uganda Shilling")
            Case TCountry.MW
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "Standard group", 16.5)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "No VAT", 0.0)
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "MWK", "Malawi kwacha")
            Case TCountry.RW
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A-EX", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 18.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "4", "D", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "5", "Catering Levy", 2.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "6", "Service Charge", 10.0)
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "RWF", "Rwandan Franc")
            Case TCountry.TZ
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 16.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "E", 0.0)
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "TZS", "Tanzanian shilling")
            ' This branch has no currency update, so currency row 1 keeps whatever the template
            ' holds. The MD and UA branches below do the opposite: they leave the VAT groups
            ' untouched.
            Case TCountry.Macedonia
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 18.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 5.0)
            Case TCountry.ES
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "EUR", "Euro")
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 21)
            Case TCountry.UnitedKingdom
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 20.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 5.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 0.0)
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "GBP", "British Pound")
            Case TCountry.AED
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 5.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0.0)
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "AED", "Arab Emirates Dirham")
            Case TCountry.Kazakhstan
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 12.0)
                dbApplication.ExecuteNonQuery("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "KZT", "Казахстанский тенге")
            Case TCountry.MD
                dbApplication.ExecuteNonQuery("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "MDL", "Молдавский лей")
            Case TCountry.USA
                dbApplication.ExecuteNonQuery("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "USD", "US Dollar")
                dbApplication.ExecuteNonQuery("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 6.25)
                ' Besides the currency and rate, the USA branch renames the EN text of
                ' operationtype rows 12, 13, 14, 19 and 34. These updates match by fixed ID, so
                ' the right rows change only if the template uses that same numbering.
                dbApplication.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Purchase Order' WHERE ID = 12")
                dbApplication.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Quote' WHERE ID = 13")
                dbApplication.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Invoice' WHERE ID = 14")
                dbApplication.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Client Order' WHERE ID = 19")
                dbApplication.ExecuteNonQuerySpecial("UPDATE operationtype SET EN = 'Return' WHERE ID = 34")
                ' A new payment type named Invoice is inserted on each run. PaymentMethod 4 is
                ' written as a literal in the SQL text, not passed as a parameter.
                dbApplication.ExecuteNonQuerySpecial("INSERT INTO paymenttypes ([Name],PaymentMethod) VALUES ('Invoice',4)")
            Case TCountry.CA
                dbApplication.ExecuteNonQuery("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "CAD", "Canadian Dollar")
                dbApplication.ExecuteNonQuery("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 6.25)
            Case TCountry.AM 'Armenia
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "AMD", "Հայկական Դրամ")
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 20)
                dbApplication.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0)
            Case TCountry.GE 'Georgia
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "GEL", "ლარი")
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 18)
                dbApplication.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0)
            Case TCountry.MX 'Mexico
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "MXN", "Peso")
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 16)
                dbApplication.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 11)
                dbApplication.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 0)
            Case TCountry.Germany
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "EUR", "Euro")
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 18)
                dbApplication.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 8)
                dbApplication.ExecuteNonQuerySpecial("INSERT INTO vatgroups (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 4)
            Case TCountry.UA 'Ukraine
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "UAH", "Гри́вна")
            Case TCountry.ZA 'South Africa
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "ZAR", "South African Rand")
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 15)
            Case TCountry.OM 'Oman
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "OMR", "Omani Rial")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0.0)
            Case TCountry.CU 'Cuba
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "CUC", "Cuban Convertible Peso")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0.0)
            Case TCountry.Finland
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "EUR", "Euro")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 24.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 14.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "C", 10.0)
            Case TCountry.Kyrgyzstan
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "Основная группа НДС", 12.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "НСП налог с продаж", 1.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "НСП налог с услуга", 2.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "4", "НДС не облагается", 0.0)
                dbApplication.ExecuteNonQuery("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "KGS", "Кыргызский сом")
            Case TCountry.UZ
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "А", 20.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "Б", 10.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "3", "В", 5.0)
                dbApplication.ExecuteNonQuery("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "UZS", "Узбекский сум")
            ' Greece is the only branch that UPDATEs rows 2, 3 and 4 instead of inserting them.
            ' Those three groups get their values only if the template already has rows with those
            ' IDs. Otherwise the updates match nothing and only row 1 changes.
            Case TCountry.GR 'Greece
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 24)
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 2", "2", "B", 13)
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 3", "3", "Γ", 6)
                dbApplication.ExecuteNonQuerySpecial("UPDATE vatgroups SET Code = ?, Name = ?, VATValue = ? WHERE ID = 4", "4", "Δ", 36)
            Case TCountry.SA
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "SAR", "Saudi Riyal")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 0.0)
            Case TCountry.TM 'Turkmenistan
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "TMT", "Turkmenistani Manat")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0.0)
                dbApplication.ExecuteNonQuery("INSERT INTO `vatgroups` (Code, Name, VATValue) VALUES (?, ?, ?)", "2", "B", 15.0)
            Case TCountry.Universal
                dbApplication.ExecuteNonQuerySpecial("UPDATE currencies SET [Currency] = ?, [Description] = ? WHERE ID = 1", "USD", "US Dollar")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0.0)
            Case TCountry.KW
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "KWD", "Kuwaiti dinar")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0.0)
            Case TCountry.bh
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "BHD", "Bahraini dinar")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 0.0)
            Case TCountry.NG
                dbApplication.ExecuteNonQuery("UPDATE `currencies` SET [Currency] = ?, [Description] = ? WHERE ID = 1", "NGN", "Nigerian naira")
                dbApplication.ExecuteNonQuery("UPDATE `vatgroups` SET Code = ?, Name = ?, VATValue = ? WHERE ID = 1", "1", "A", 5.0)
        End Select
    End Sub


    ''' <summary>
    ''' Tries a culture-specific file first and falls back to the generic name. The fallback path is
    ''' returned without checking that it exists, so callers still have to handle a missing file.
    ''' </summary>
    Public Function GetTemplateDatabaseName() As String
        Try
            ' For example, if CultureAbbreviation(True) returned en, the candidate would be
            ' newbase_en.dat inside ApplicationPath.
            Dim FN As String = Path.Combine(ApplicationPath, "newbase_" & CultureAbbreviation(True) & ".dat")

            ' File.Exists returns False instead of throwing for a missing file, an empty path or
            ' one it cannot access. So this test on its own does not lead to the Catch.
            If Not File.Exists(FN) Then
                FN = Path.Combine(ApplicationPath, "newbase.dat")
            End If
            Return FN
        Catch ex As Exception
            ' Reached when building the path throws, for example when CultureAbbreviation fails or
            ' Path.Combine rejects a Nothing ApplicationPath or bad path characters. The bare file
            ' name returned here is relative, so later file calls resolve it against the current
            ' working directory, not ApplicationPath.
            Return "newbase.dat"
        End Try
    End Function


End Class
