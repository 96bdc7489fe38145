' Assembles the DataSets that printed documents bind to. It reads a company registration row, the
' partner, an operation header, payment figures, VAT groups, configuration flags and item lines
' from the operations, documents, payments and related tables. The public Get*Data methods first
' resolve one or more account numbers with their dates, partners and operator. Most of them then
' hand these to GetDocumentData, which fills named tables from SQL fragments, column lists and
' totals built by the private helpers; for USA, Canada and Bahamas, receipts and payments go to
' GetUSADocumentData instead. GetPaymentData and GetAdvancePaymentData store paidAmount and
' paymentDocNo in fields that later helpers read, and nothing resets them, so a stored value
' carries into later calls on the same instance. The price-change and revaluation methods fill a
' separate ChangePricesDataSet.
Option Explicit On

Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Setup
Imports System.IO
Imports System.Text

Public Class DocumentsSource

#Region " Private Fields "

    ''' <summary>
    ''' Every query in the class goes through this connection. SQL is passed with positional ?
    ''' placeholders, filled in order from the Object array given with it.
    ''' </summary>
    Private dbConnection As Database
    ''' <summary>
    ''' Supplies country, language, database type, VAT and price settings, the active user and
    ''' registration lookups that decide which SQL variant is built.
    ''' </summary>
    Private config As Configuration
    ''' <summary>
    ''' -1 means no amount was given, so GetPaymentStatement sums the payments table itself. Any
    ''' other value is printed as PaidAmount as it stands. It is set by GetPaymentData and
    ''' GetAdvancePaymentData.
    ''' </summary>
    Private paidAmount As Double = -1
    ''' <summary>
    ''' -1 means unset. Only GetPaymentData assigns it, and GetDocumentData prints any value above
    ''' -1 as SrcDocID when the configured country is Belarus.
    ''' </summary>
    Private paymentDocNo As Long = -1

#End Region

#Region " Constructor "

    ''' <summary>
    ''' Keeps both references for the life of the instance; no query runs until a Get method is
    ''' called.
    ''' </summary>
    Public Sub New(ByVal dbConn As Database, ByVal cfg As Configuration)
        dbConnection = dbConn
        config = cfg
    End Sub

#End Region

#Region " GetInvoiceData "

    ''' <summary>
    ''' Collects every account that carries the given invoice number and merges them into one
    ''' invoice DataSet. Step one reads the accounts from documents. Step two reads one date,
    ''' partner and operator per account from operations. GetDocumentData then runs on the invoice
    ''' path. groupData is passed on, so that identical item lines across the accounts can be summed
    ''' into one line.
    ''' </summary>
    Public Function GetInvoiceData(ByVal operType As CommonModule.TOperType, _
                                   ByVal docNumber As String, ByVal groupData As Boolean) As DataSet
        Dim tmpNumber As Integer
        Dim intAcct As New List(Of Integer)
        Dim objDate As New List(Of DateTime)
        Dim objPartnerID As New List(Of Integer)
        ' Order matches the six placeholders below: two operation types, the invoice number, then
        ' DocumentType values 0, 1 and 2. For an ordinary type the same value fills both OperType
        ' slots, so IN (?, ?) acts as equality.
        Dim objValues() As Object = {CInt(operType), CInt(operType), docNumber, 0, 1, 2}
        Dim query As String
        Dim reader As IDataReader
        Dim operatorId As Integer?
        ' GoodVoucher and ConsigmentSale are handled as one family, so an invoice number issued
        ' under either type finds the accounts of both.
        If operType = CommonModule.TOperType.GoodVoucher _
            Or operType = CommonModule.TOperType.ConsigmentSale Then
            objValues = New Object() {CInt(CommonModule.TOperType.GoodVoucher), CInt(CommonModule.TOperType.ConsigmentSale), _
                                      docNumber, 0, 1, 2}
        End If
        query = "SELECT Acct FROM documents " & _
                "WHERE OperType IN (?, ?) AND InvoiceNumber = ? " & _
                "AND DocumentType IN (?, ?, ?)"
        ' Any exception ends the lookups silently. Whatever accounts, dates and partners were
        ' gathered so far are still passed to GetDocumentData.
        Try
            reader = dbConnection.ExecuteReader(query, objValues)
            While reader.Read
                intAcct.Add(CInt(reader("Acct")))
            End While
            reader.Close()

            ' Each account gets a fresh parameter array, because objValues was reused for the
            ' first query with six values and this query takes three.
            For Each i As Integer In intAcct
                objValues = New Object() {CInt(operType), CInt(operType), i}
                If operType = CommonModule.TOperType.GoodVoucher _
                    Or operType = CommonModule.TOperType.ConsigmentSale Then
                    objValues = New Object() {CInt(CommonModule.TOperType.GoodVoucher), _
                                              CInt(CommonModule.TOperType.ConsigmentSale), i}
                End If
                query = "SELECT [Date], PartnerID, OperatorID FROM operations " & _
                        "WHERE OperType IN (?, ?) AND Acct = ? GROUP BY [Date], PartnerID, OperatorID"
                reader = dbConnection.ExecuteReader(query, objValues)
                ' Only the first grouped (Date, PartnerID, OperatorID) row is used. An account
                ' with no operations adds nothing to objDate or objPartnerID, so those arrays can
                ' end up shorter than intAcct.
                If reader.Read Then
                    objDate.Add(CDate(reader("Date")))
                    objPartnerID.Add(CInt(reader("PartnerID")))
                    ' Overwritten on each pass, so after the loop it holds the operator of the
                    ' last account read.
                    tmpNumber = CInt(reader("OperatorID"))
                End If
                reader.Close()
            Next i
            ' With zero or several accounts, operatorId stays Nothing. GetDocumentData then uses
            ' the active user's registration instead of the operator's.
            If intAcct.Count = 1 Then
                operatorId = tmpNumber
            End If
        Catch ex As Exception

        End Try

        ' True selects the invoice path: totals come from GetInvoiceTotal, and the header query
        ' also requires InvoiceNumber to equal docNumber.
        Return GetDocumentData(operType, intAcct.ToArray, objDate.ToArray, objPartnerID.ToArray, True, _
                               groupData, docNumber, operatorId)


    End Function
    ''' <summary>
    ''' Works like GetInvoiceData, but keeps only accounts whose operations belong to partnerID, and
    ''' it matches operType alone rather than by document type. The result goes through the same
    ''' invoice path of GetDocumentData.
    ''' </summary>
    Public Function GetReceivedInvoiceData(ByVal operType As CommonModule.TOperType, _
                                   ByVal docNumber As String, ByVal partnerID As Integer, ByVal groupData As Boolean) As DataSet

        Dim tmpNumber As Integer
        Dim intAcct As New List(Of Integer)
        Dim objDate As New List(Of DateTime)
        Dim objPartnerID As New List(Of Integer)
        Dim objValues() As Object
        Dim query As String
        Dim reader As IDataReader
        Dim operatorId As Integer?

        ' The join to operations yields one row per item line, so DISTINCT reduces it to one row
        ' per account. The operation type and partner are written into the SQL text; only the
        ' invoice number is bound as a parameter.
        query = "SELECT DISTINCT o.Acct FROM (SELECT OperType, Acct, InvoiceNumber FROM documents " & _
                "WHERE OperType = " & CByte(operType) & " AND InvoiceNumber = ?) d, " & _
                "operations o WHERE d.OperType = " & CByte(operType) & " AND d.Acct = o.Acct AND o.PartnerID = " & _
                partnerID
        Try
            reader = dbConnection.ExecuteReader(query, New Object() {docNumber})
            While reader.Read
                intAcct.Add(CInt(reader("Acct")))
            End While
            reader.Close()
            ' The first query matched operType alone, yet this loop still widens GoodVoucher and
            ' ConsigmentSale to both types when reading the date, partner and operator of each
            ' account.
            For Each i As Integer In intAcct
                objValues = New Object() {CInt(operType), CInt(operType), i}
                If operType = CommonModule.TOperType.GoodVoucher _
                    Or operType = CommonModule.TOperType.ConsigmentSale Then
                    objValues = New Object() {CInt(CommonModule.TOperType.GoodVoucher), _
                                              CInt(CommonModule.TOperType.ConsigmentSale), i}
                End If
                query = "SELECT [Date], PartnerID, OperatorID FROM operations " & _
                        "WHERE OperType IN (?, ?) AND Acct = ? GROUP BY [Date], PartnerID, OperatorID"
                reader = dbConnection.ExecuteReader(query, objValues)
                If reader.Read Then
                    objDate.Add(CDate(reader("Date")))
                    objPartnerID.Add(CInt(reader("PartnerID")))
                    ' As in GetInvoiceData, only the last account's operator survives, and it is
                    ' used only when exactly one account was found.
                    tmpNumber = CInt(reader("OperatorID"))
                End If
                reader.Close()
            Next i
            If intAcct.Count = 1 Then
                operatorId = tmpNumber
            End If

        Catch ex As Exception

        End Try

        Return GetDocumentData(operType, intAcct.ToArray, objDate.ToArray, objPartnerID.ToArray, True, _
                               groupData, docNumber, operatorId)


    End Function

#End Region

#Region " GetReceiptData "

    ''' <summary>
    ''' Returns the printable data for one receipt, given an operation type and an account number.
    ''' For USA, Canada and Bahamas it builds the US-style dataset. Otherwise it reads the date,
    ''' partner and operator of the operation and calls GetDocumentData for a single non-invoice
    ''' account.
    ''' </summary>
    Public Function GetReceiptData(ByVal operType As CommonModule.TOperType, ByVal docNumber As Integer) As DataSet
        Dim opDate As Date
        Dim objPartnerID As Integer
        Dim operatorID As Integer?
        Dim result As DataSet
        ' The same three-country test appears in GetPaymentData; a country added to one should be
        ' added to the other for the two to stay consistent.
        Dim isUSACountry As Boolean = config.Country = CommonModule.TCountry.Usa _
            OrElse config.Country = CommonModule.TCountry.Canada OrElse _
            config.Country = CommonModule.TCountry.Bahamas

        If isUSACountry Then
            result = GetUSADocumentData(operType, docNumber)
        Else

            'get necessary data for operation type = 'operType' and account = 'docNumber'
            opDate = CDate(dbConnection.ExecuteScalar("SELECT [Date] FROM operations " & _
                                                      "WHERE OperType = ? AND Acct = ?", _
                                                      New Object() {CInt(operType), docNumber}))
            ' Each of the three scalar queries returns a value from the first matching operations
            ' row, so an account whose lines differ in partner or operator gets whichever row the
            ' database returns first.
            objPartnerID = CInt(dbConnection.ExecuteScalar( _
                "SELECT PartnerID FROM operations WHERE OperType = ? AND Acct = ?", _
                New Object() {CInt(operType), docNumber}))
            ' CInt always yields a number, so operatorID always has a value here. GetDocumentData
            ' therefore picks the registration of the operation's operator, not the active user's.
            operatorID = CInt(dbConnection.ExecuteScalar( _
                "SELECT OperatorID FROM operations WHERE OperType = ? AND Acct = ?", _
                New Object() {CInt(operType), docNumber}))
            'get dataset
            result = GetDocumentData(operType, New Integer() {docNumber}, New Date() {opDate}, _
                New Integer() {objPartnerID}, False, False, String.Empty, operatorID)
        End If
        Return result
    End Function

#End Region

#Region " GetPaymentData "

    ''' <summary>
    ''' Same flow as GetReceiptData, but it first records paidAmount and paymentDocNo on the
    ''' instance. With these, GetPaymentStatement prints the given amount instead of summing
    ''' payments, and for Belarus GetDocumentData prints paymentDocNo as SrcDocID.
    ''' </summary>
    Public Function GetPaymentData(ByVal operType As CommonModule.TOperType, ByVal docNumber As Integer, ByVal paidAmount As Double, Optional ByVal paymentDocNo As Long = -1) As DataSet
        Dim opDate As Date
        Dim objPartnerID As Integer
        Dim operatorID As Integer?
        Dim result As DataSet
        ' Assigned before the country branch, so the fields are set on the USA path too, although
        ' GetUSADocumentData reads neither of them.
        Me.paidAmount = paidAmount
        Me.paymentDocNo = paymentDocNo
        Dim isUSACountry As Boolean = config.Country = CommonModule.TCountry.Usa _
            OrElse config.Country = CommonModule.TCountry.Canada OrElse _
            config.Country = CommonModule.TCountry.Bahamas
        If isUSACountry Then
            result = GetUSADocumentData(operType, docNumber)
        Else
            'get necessary data for operation type = 'operType' and account = 'docNumber'
            opDate = CDate(dbConnection.ExecuteScalar("SELECT [Date] FROM operations " & _
                                                        "WHERE OperType = ? AND Acct = ?", _
                                                        New Object() {CInt(operType), docNumber}))
            objPartnerID = CInt(dbConnection.ExecuteScalar( _
                "SELECT PartnerID FROM operations WHERE OperType = ? AND Acct = ?", _
                New Object() {CInt(operType), docNumber}))
            operatorID = CInt(dbConnection.ExecuteScalar( _
                "SELECT OperatorID FROM operations WHERE OperType = ? AND Acct = ?", _
                New Object() {CInt(operType), docNumber}))
            'get dataset
            result = GetDocumentData(operType, New Integer() {docNumber}, New Date() {opDate}, _
                New Integer() {objPartnerID}, False, False, String.Empty, operatorID)
        End If
        Return result
    End Function

#End Region

#Region " GetAdvancePaymentData "

    ''' <summary>
    ''' Builds the dataset of a received advance payment. The partner is read from payments and the
    ''' date and operator from operations, each filtered by the literal operation type 36 and the
    ''' account.
    ''' </summary>
    Public Function GetAdvancePaymentData(ByVal docNumber As Integer, Optional ByVal paidAmount As Double = -1) As DataSet
        Dim objPartnerID As Integer
        Dim operatorID As Integer?
        Dim result As DataSet
        Dim opDate As Date
        ' The default -1 restores summing from the payments table. paymentDocNo is not assigned
        ' here, so a value left by an earlier GetPaymentData call still applies.
        Me.paidAmount = paidAmount

        objPartnerID = CInt(dbConnection.ExecuteScalar("SELECT PartnerID FROM payments WHERE OperType = ? AND Acct = ?", New Object() {36, docNumber}))
        opDate = CDate(dbConnection.ExecuteScalar("SELECT [Date] FROM operations WHERE OperType = ? AND Acct = ?", New Object() {36, docNumber}))
        operatorID = CInt(dbConnection.ExecuteScalar("SELECT OperatorID FROM operations WHERE OperType = ? AND Acct = ?", New Object() {36, docNumber}))
        ' Passing ReceivedAdvancePayment makes GetDocumentData take the partner from payments with
        ' Mode = 1 and build its own header column list from the payments table.
        result = GetDocumentData(CommonModule.TOperType.ReceivedAdvancePayment, New Integer() {docNumber}, _
                                New Date() {opDate}, New Integer() {objPartnerID}, False, False, String.Empty, operatorID)


        Return result
    End Function

#End Region

#Region " GetChangePricesData "

    ''' <summary>
    ''' Turns the edited rows of a price-change form into a ChangePricesDataSet for printing.
    ''' MyCompany is filled from the registration table. Each form row becomes an ItemPrices row
    ''' carrying both current and original prices, the VAT percent and the stock quantity over all
    ''' locations.
    ''' </summary>
    Public Function GetChangePricesData(ByRef changePricesFormDataSet As DataSet) As DataSet
        Dim ds As New ChangePricesDataSet
        Dim rowMyCompany As ChangePricesDataSet.MyCompanyRow
        Dim rowItemPrices As ChangePricesDataSet.ItemPricesRow
        Dim condition As String
        Dim userRegID As Integer
        Dim reader As IDataReader
        Dim query As String

        ' A positive registration ID for the active user selects that registration row. Zero or
        ' less falls back to the row flagged IsDefault = -1. GetRevaluationPrintDataSet,
        ' GetDocumentData and GetUSADocumentData repeat this rule.
        userRegID = config.GetObjectRegID(config.ActiveUserID)
        If userRegID > 0 Then
            condition = "ID = " & userRegID
        Else
            condition = "IsDefault = -1"
        End If
        ' ActiveUserID and the condition are written into the SQL text. Every matching
        ' registration row becomes its own MyCompany row.
        query = _
            "SELECT Company, MOL, Bulstat, City, Address, Phone, Fax, " & _
                "Email, TaxNo AS VatID, BankCode, BankName, BankAcct AS BankAccount, Note1, Note2, " & _
                " (SELECT Name FROM users WHERE ID=" & config.ActiveUserID & ") AS UserName FROM registration " & _
            "WHERE " & condition
        reader = dbConnection.ExecuteReader(query)
        While reader.Read
            rowMyCompany = ds.MyCompany.NewMyCompanyRow
            ' CStr of a DBNull value throws, and no Try surrounds this method, so each of these
            ' registration fields must hold a value or the whole call fails.
            rowMyCompany.CompanyName = CStr(reader("Company"))
            rowMyCompany.MOL = CStr(reader("MOL"))
            rowMyCompany.Bulstat = CStr(reader("Bulstat"))
            rowMyCompany.City = CStr(reader("City"))
            rowMyCompany.Address = CStr(reader("Address"))
            rowMyCompany.Phone = CStr(reader("Phone"))
            rowMyCompany.Fax = CStr(reader("Fax"))
            rowMyCompany.Email = CStr(reader("Email"))
            rowMyCompany.VatID = CStr(reader("VatID"))
            rowMyCompany.BankCode = CStr(reader("BankCode"))
            rowMyCompany.BankName = CStr(reader("BankName"))
            rowMyCompany.BankAccount = CStr(reader("BankAccount"))
            rowMyCompany.Note1 = CStr(reader("Note1"))
            rowMyCompany.Note2 = CStr(reader("Note2"))
            rowMyCompany.UserName = CStr(reader("UserName"))
            ds.MyCompany.Rows.Add(rowMyCompany)
        End While
        reader.Close()

        Dim row As DataRow
        ' Table 0 of the form's DataSet must provide Code, Name, TaxGroup, ID and PriceOut1 to
        ' PriceOut10. The current and Original row versions are what set new prices apart from the
        ' loaded ones.
        For Each row In changePricesFormDataSet.Tables(0).Rows

            rowItemPrices = ds.ItemPrices.NewItemPricesRow
            rowItemPrices.Code = CStr(row("Code"))
            rowItemPrices.Name = CStr(row("Name"))
            ' Runs one scalar query per item, with the item's TaxGroup appended as text.
            rowItemPrices.VATPercent = CDbl(dbConnection.ExecuteScalar(CStr("SELECT VATValue FROM VATGroups WHERE ID = " & row("TaxGroup"))))
            rowItemPrices.PriceOut1 = CDbl(row("PriceOut1"))
            rowItemPrices.PriceOut2 = CDbl(row("PriceOut2"))
            rowItemPrices.PriceOut3 = CDbl(row("PriceOut3"))
            rowItemPrices.PriceOut4 = CDbl(row("PriceOut4"))
            rowItemPrices.PriceOut5 = CDbl(row("PriceOut5"))
            rowItemPrices.PriceOut6 = CDbl(row("PriceOut6"))
            rowItemPrices.PriceOut7 = CDbl(row("PriceOut7"))
            rowItemPrices.PriceOut8 = CDbl(row("PriceOut8"))
            rowItemPrices.PriceOut9 = CDbl(row("PriceOut9"))
            rowItemPrices.PriceOut10 = CDbl(row("PriceOut10"))
            ' The Original version holds the value as loaded or last accepted; for an unedited
            ' price it equals the current value.
            rowItemPrices.OldPriceOut1 = CDbl(row("PriceOut1", DataRowVersion.Original))
            rowItemPrices.OldPriceOut2 = CDbl(row("PriceOut2", DataRowVersion.Original))
            rowItemPrices.OldPriceOut3 = CDbl(row("PriceOut3", DataRowVersion.Original))
            rowItemPrices.OldPriceOut4 = CDbl(row("PriceOut4", DataRowVersion.Original))
            rowItemPrices.OldPriceOut5 = CDbl(row("PriceOut5", DataRowVersion.Original))
            rowItemPrices.OldPriceOut6 = CDbl(row("PriceOut6", DataRowVersion.Original))
            rowItemPrices.OldPriceOut7 = CDbl(row("PriceOut7", DataRowVersion.Original))
            rowItemPrices.OldPriceOut8 = CDbl(row("PriceOut8", DataRowVersion.Original))
            rowItemPrices.OldPriceOut9 = CDbl(row("PriceOut9", DataRowVersion.Original))
            rowItemPrices.OldPriceOut10 = CDbl(row("PriceOut10", DataRowVersion.Original))
            ' In this dataset PriceOut2 is used as the selected price, in both its current and
            ' original versions.
            rowItemPrices.SelectedPrice = CDbl(row("PriceOut2"))
            rowItemPrices.OldSelectedPrice = CDbl(row("PriceOut2", DataRowVersion.Original))
            ' Sums Qtty over every store row of the item. A failed query gives 0.
            rowItemPrices.Qtty = CDec(GetItemQuantityForAllLocations(CInt(row("ID"))))

            ds.ItemPrices.Rows.Add(rowItemPrices)

        Next
        Return ds
    End Function

#End Region

#Region " GetRevaluationPrintDataSet "

    ''' <summary>
    ''' Builds the print preview of a bulk price revaluation. Items are chosen by group (optionally
    ''' with subgroups) or by a single item and joined to store and vatgroups. For each, the SQL
    ''' computes the revalued target price next to the current prices. Any failure returns an empty
    ''' DataSet with no tables.
    ''' </summary>
    Public Function GetRevaluationPrintDataSet _
        (ByVal targetPrice As String, ByVal sourcePrice As String, ByVal revaluation As CommonModule.TRevaluation, _
         ByVal revaluationValue As Double, ByVal selectedGroupInfo As CommonModule.TGroupResult, _
         ByVal inclSubGroups As Boolean, ByVal goodID As Integer) As DataSet
        Dim ds As New ChangePricesDataSet
        Dim groupCondition As String
        Dim goodCondition As String
        Dim groupID As Integer
        Dim userRegID As Integer = config.GetObjectRegID(config.ActiveUserID)
        Dim rowItemPrices As ChangePricesDataSet.ItemPricesRow
        Dim condition As String
        Dim result As DataSet
        Dim groupValues As New List(Of Object)

        If userRegID > 0 Then
            condition = "ID = " & userRegID
        Else
            condition = "IsDefault = -1"
        End If
        Try

            ' Registration columns are aliased to the MyCompany column names, so ImportRow can
            ' copy them by name.
            Dim query As String = String.Format( _
                   "SELECT Company, MOL, Bulstat, City, Address, Phone, Fax, " & _
                    "Email, TaxNo AS VatID, BankCode, BankName, BankAcct AS BankAccount, Note1, " & _
                    "Note2, (SELECT Name FROM users WHERE ID={0}) AS UserName FROM registration " & _
                    "WHERE {1}", config.ActiveUserID, condition)
            result = dbConnection.ExecuteDataset(query)
            Dim row As DataRow
            For Each row In result.Tables(0).Rows
                ds.MyCompany.ImportRow(row)
            Next

            groupCondition = String.Empty
            goodCondition = String.Empty
            ' Group IDs are compared by absolute value, both here and through ABS(g.GroupID) in
            ' SQL, so a negative ID selects the same group as its positive counterpart.
            groupID = Math.Abs(selectedGroupInfo.ID)
            If groupID > 0 Then
                ' Subgroups are matched by code prefix through LIKE. For a group code of 01 the
                ' pattern is 01%, which matches 01 itself and any code starting with 01.
                If inclSubGroups Then
                    groupCondition = " AND ABS(g.GroupID) IN (SELECT ID FROM goodsgroups WHERE Code LIKE ?)"
                    groupValues.Add(selectedGroupInfo.Code & "%")
                Else
                    ' Without subgroups the numeric group ID is written into the SQL text, and
                    ' groupValues stays empty.
                    groupCondition = " AND ABS(g.GroupID) = " & groupID
                End If
            End If

            ' A positive goodID narrows the result to one item; zero or less leaves the item
            ' filter empty.
            If goodID > 0 Then
                goodCondition = " AND g.ID = " & goodID
            End If

            ' String.Format with no arguments returns the text unchanged. The trailing comma lets
            ' the Old price columns built below follow directly.
            query = _
                String.Format( _
                     "SELECT g.Code, g.Name, g.Measure1 AS Measure, g.PriceOut1 AS PriceOut1, " & _
                        "g.PriceOut2 AS PriceOut2, g.PriceOut3 AS PriceOut3, g.PriceOut4 AS PriceOut4, " & _
                        "g.PriceOut5 AS PriceOut5, g.PriceOut6 AS PriceOut6, g.PriceOut7 AS PriceOut7, " & _
                        "g.PriceOut8 AS PriceOut8, g.PriceOut9 AS PriceOut9, g.PriceOut10 AS PriceOut10, " _
                )
            Dim builder As New System.Text.StringBuilder
            ' The revalued expression replaces only the column whose name ends with i. For
            ' targetPrice PriceOut3, only i = 3 matches, so OldPriceOut3 gets the revalued price
            ' and the other nine copy g.PriceOutN. For PriceOut10 only i = 10 matches, since the
            ' name ends in 0 and i never equals 0.
            For i As Integer = 1 To 10
                If targetPrice.EndsWith(i.ToString) Then
                    builder.Append(GetPriceRevaluationColumn(targetPrice, sourcePrice, revaluation, revaluationValue) & " AS OldPriceOut" & i.ToString)
                Else
                    builder.Append("g.PriceOut" & i.ToString & " AS OldPriceOut" & i.ToString)
                End If
                builder.Append(",")
            Next
            ' OldSelectedPrice carries the revalued target price and SelectedPrice the current
            ' one. In this dataset the Old columns therefore hold the new prices, the reverse of
            ' GetChangePricesData.
            builder.Append(GetPriceRevaluationColumn(targetPrice, sourcePrice, revaluation, revaluationValue) & " AS OldSelectedPrice,")
            ' Qtty is summed over store rows. Because of the inner join with store, an item
            ' without any store row does not appear at all.
            query &= builder.ToString() & " SUM(s.Qtty) AS Qtty,"
            query &= targetPrice & " AS SelectedPrice, v.VATValue AS VATPercent"
            ' targetPrice goes into GROUP BY unqualified, exactly as SelectedPrice selects it, so
            ' the grouped select stays valid on engines that require every plain column to be
            ' grouped.
            query &= String.Format(" FROM goods g, store s, vatgroups v " & _
                        "WHERE s.GoodID = g.ID{0}{1} AND g.TaxGroup = v.ID " & _
                        "GROUP BY {2}, g.Code, g.Name, g.Measure1, g.PriceIn, g.PriceOut1, g.PriceOut2, g.PriceOut3, " & _
                            "g.PriceOut4, g.PriceOut5, g.PriceOut6, g.PriceOut7, g.PriceOut8, " & _
                            "g.PriceOut9, g.PriceOut10, v.VATValue", groupCondition, goodCondition, targetPrice)
            ' groupValues is either empty or holds the single LIKE pattern for the one placeholder
            ' in groupCondition.
            result = dbConnection.ExecuteDataset(query, groupValues.ToArray)
            For Each row In result.Tables(0).Rows
                rowItemPrices = ds.ItemPrices.NewItemPricesRow
                rowItemPrices.Code = CStr(row("Code"))
                rowItemPrices.Name = CStr(row("Name"))
                rowItemPrices.Measure = CStr(row("Measure"))
                rowItemPrices.VATPercent = CDbl(row("VATPercent"))
                rowItemPrices.PriceOut1 = CDbl(row("PriceOut1"))
                rowItemPrices.PriceOut2 = CDbl(row("PriceOut2"))
                rowItemPrices.PriceOut3 = CDbl(row("PriceOut3"))
                rowItemPrices.PriceOut4 = CDbl(row("PriceOut4"))
                rowItemPrices.PriceOut5 = CDbl(row("PriceOut5"))
                rowItemPrices.PriceOut6 = CDbl(row("PriceOut6"))
                rowItemPrices.PriceOut7 = CDbl(row("PriceOut7"))
                rowItemPrices.PriceOut8 = CDbl(row("PriceOut8"))
                rowItemPrices.PriceOut9 = CDbl(row("PriceOut9"))
                rowItemPrices.PriceOut10 = CDbl(row("PriceOut10"))
                rowItemPrices.OldPriceOut1 = CDbl(row("OldPriceOut1"))
                rowItemPrices.OldPriceOut2 = CDbl(row("OldPriceOut2"))
                rowItemPrices.OldPriceOut3 = CDbl(row("OldPriceOut3"))
                rowItemPrices.OldPriceOut4 = CDbl(row("OldPriceOut4"))
                rowItemPrices.OldPriceOut5 = CDbl(row("OldPriceOut5"))
                rowItemPrices.OldPriceOut6 = CDbl(row("OldPriceOut6"))
                rowItemPrices.OldPriceOut7 = CDbl(row("OldPriceOut7"))
                rowItemPrices.OldPriceOut8 = CDbl(row("OldPriceOut8"))
                rowItemPrices.OldPriceOut9 = CDbl(row("OldPriceOut9"))
                rowItemPrices.OldPriceOut10 = CDbl(row("OldPriceOut10"))
                rowItemPrices.SelectedPrice = CDbl(row("SelectedPrice"))
                rowItemPrices.OldSelectedPrice = CDbl(row("OldSelectedPrice"))
                ' SUM(s.Qtty) can come back as different numeric types depending on the engine, so
                ' it passes through Double before Decimal.
                rowItemPrices.Qtty = CDec(CDbl(row("Qtty")))
                ds.ItemPrices.Rows.Add(rowItemPrices)
            Next

            result = ds
        Catch ex As Exception
            ' Every failure, including one while reading registration, yields a DataSet without
            ' MyCompany or ItemPrices tables.
            result = New DataSet
        End Try

        Return result
    End Function

    ''' <summary>
    ''' Returns the SQL expression for the new price of column g.targetPrice, rounded to
    ''' config.DecimalPlacesPrice. For IncreaseByPercent with value 10 and 2 decimals it yields
    ''' ROUND(g.PriceOut2 * 1.1, 2) when targetPrice is PriceOut2. sourcePrice does not enter the
    ''' result.
    ''' </summary>
    Private Function GetPriceRevaluationColumn(ByVal targetPrice As String, ByVal sourcePrice As String, ByVal revaluation As CommonModule.TRevaluation, ByVal revaluationValue As Double) As String
        Dim result As String = String.Empty
        Select Case revaluation
            Case CommonModule.TRevaluation.DecreaseByValue
                result = String.Format("ROUND(g.{0} - {1}, {2})", targetPrice, revaluationValue, config.DecimalPlacesPrice)
            Case CommonModule.TRevaluation.IncreaseByValue
                result = String.Format("ROUND(g.{0} + {1}, {2})", targetPrice, revaluationValue, config.DecimalPlacesPrice)
            Case CommonModule.TRevaluation.DivByValue
                ' A zero divisor produces the literal 0.0 instead of a division, so the database
                ' is never asked to divide by zero.
                If revaluationValue = 0 Then result = "0.0" Else result = String.Format("ROUND(g.{0} / {1}, {2})", targetPrice, revaluationValue, config.DecimalPlacesPrice)
            Case CommonModule.TRevaluation.MultByValue
                result = String.Format("ROUND(g.{0} * {1}, {2})", targetPrice, revaluationValue, config.DecimalPlacesPrice)
            Case CommonModule.TRevaluation.IncreaseByPercent
                ' Percent modes become a multiplier: 10 percent up gives 1 + 0.1 = 1.1, and 10
                ' percent down gives 1 - 0.1 = 0.9.
                result = String.Format("ROUND(g.{0} * {1}, {2})", targetPrice, 1 + (revaluationValue / 100), config.DecimalPlacesPrice)
            Case CommonModule.TRevaluation.DecreaseByPercent
                result = String.Format("ROUND(g.{0} * {1}, {2})", targetPrice, 1 - (revaluationValue / 100), config.DecimalPlacesPrice)
            Case CommonModule.TRevaluation.MultByPercent
                result = String.Format("ROUND(g.{0} * {1}, {2})", targetPrice, 1 + (revaluationValue / 100), config.DecimalPlacesPrice)
            ' An unlisted mode fails the assertion in debug builds and returns an empty string.
            Case Else
                Debug.Assert(False, "Unknown arithmetic operation!")
                result = String.Empty
        End Select
        Return result
    End Function

#End Region

#Region " GetDocumentData "

    ''' <summary>
    ''' Fills the dataset shared by the non-US document layouts: MyCompany, Partner,
    ''' OperationHeader, Payment, VatGroups, Configuration and OperationDetails, with a Picture
    ''' column added to OperationHeader. docNumbers, dates and partnerID are parallel arrays. The
    ''' partner, header, payment and fromDocuments lookups use docNumbers(0); totals, VAT groups and
    ''' item lines cover all accounts. isInvoice switches both totals and header filtering to the
    ''' invoice variants.
    ''' </summary>
    Private Function GetDocumentData(ByVal operType As CommonModule.TOperType, _
                                     ByVal docNumbers() As Integer, ByVal dates() As Date, _
                                     ByVal partnerID() As Integer, ByVal isInvoice As Boolean, _
                                     ByVal groupInvoiceData As Boolean, ByVal invoiceNumber As String, ByVal operatorID As Integer?) As DataSet
        Dim selectDocument As String
        Dim selectStatement As String
        Dim fromDocument As String
        Dim fromDocuments As String
        Dim currentstore As String
        Dim srcDocID As String

        ' Sized like the inputs, but the elements stay Nothing until the CopyTo calls further
        ' down.
        Dim objValues(docNumbers.GetLength(0) - 1) As Object
        Dim objPartnerID(partnerID.GetLength(0) - 1) As Object
        Dim operInParts As String
        Dim docTotal, docTotalNoDiscount As Double
        Dim ds As New DataSet
        Dim toWords As String
        Dim toWordsNoDiscount As String
        Dim toWordsEnglish As String
        Dim VAT As String
        Dim currentUserName As String
        Dim fromPayment As String
        Dim query As String
        Dim objectRegID As Integer
        Dim condition As String
        Dim VatIsIncluded As Integer

        ' Called before docNumbers is copied in, which is fine because GetParamsStatement depends
        ' only on the array length.
        operInParts = GetParamsStatement(objValues)
        ' The operation name becomes a quoted SQL literal. For SQL Server it gets the N prefix so
        ' that non-Latin text keeps its characters as a Unicode literal.
        Dim operTypeName As String = "'" & dbConnection.ParseInputParameter(CommonModule.GetOperationName(operType), False) & "'"

        If Me.config.DatabaseType = TDBAccessType.SQLServer Then
            operTypeName = "N" & operTypeName
        End If


        ds.Tables.Clear()
        ' The operator passed in by the caller decides which registration is printed; with no
        ' operator, the active user's registration is used.
        If operatorID.HasValue Then
            objectRegID = config.GetObjectRegID(CType(operatorID, Integer))
        Else
            objectRegID = config.GetObjectRegID(config.ActiveUserID)
        End If
        If objectRegID > 0 Then
            condition = "ID = " & objectRegID
        Else
            condition = "IsDefault = -1"
        End If
        'select companies info
        query = "SELECT Code, Company, City, MOL, Address, Phone, Fax, " & _
                "Email, Bulstat, TaxNo AS VatID, BankCode, BankName, BankAcct AS BankAccount, BankVATAcct, Note1, Note2 " & _
                "FROM registration WHERE " & condition
        dbConnection.FillDataset(query, ds, New String() {"MyCompany"})

        'select customer
        If operType = CommonModule.TOperType.ReceivedAdvancePayment Then
            query = "SELECT p.Code, p.Company, p.Company2 AS DisplayCompany, p.City, p.City2 AS DisplayCity, " & _
                    "p.MOL, p.MOL2 AS DisplayMOL, p.Address, p.Address2 AS DisplayAddress, p.Phone, p.Phone2 AS DisplayPhone, " & _
                    "p.Fax, p.Email, p.Bulstat, p.TaxNo AS VatID, p.PaymentDays, " & _
                    "p.BankCode, p.BankName, p.BankAcct AS BankAccount, " & _
                    "p.BankVatName AS BankVatName, p.BankVatAcct AS BankVATAcct, " & _
                    "p.Discount AS [Discount], p.CardNumber, " & _
                    "p.Note1, p.Note2, p.PriceGroup AS PriceGroup " & _
                    "FROM partners p, payments paym WHERE " & _
                    "p.ID = paym.PartnerID AND paym.Mode = 1 AND paym.OperType = ? AND paym.Acct = ? " & _
                    "GROUP BY p.Code, p.Company, p.Company2, p.City, p.City2, " & _
                    "p.MOL, p.MOL2, p.Address, p.Address2, p.Phone, p.Phone2, " & _
                    "p.Fax, p.Email, p.Bulstat, p.TaxNo, p.PaymentDays, " & _
                    "p.BankCode, p.BankName, p.BankAcct, p.BankVatName, " & _
                    "p.BankVatAcct, p.Discount, p.CardNumber, " & _
                    "p.Note1, p.Note2, p.PriceGroup"
        Else
            query = "SELECT p.Code, p.Company, p.Company2 AS DisplayCompany, p.City, p.City2 AS DisplayCity, " & _
                    "p.MOL, p.MOL2 AS DisplayMOL, p.Address, p.Address2 AS DisplayAddress, p.Phone, p.Phone2 AS DisplayPhone, " & _
                    "p.Fax, p.Email, p.Bulstat, p.TaxNo AS VatID, p.PaymentDays, " & _
                    "p.BankCode, p.BankName, p.BankAcct AS BankAccount, " & _
                    "p.BankVatName AS BankVatName, p.BankVatAcct AS BankVATAcct, " & _
                    "p.Discount AS [Discount], p.CardNumber, " & _
                    "p.Note1, p.Note2, p.PriceGroup AS PriceGroup " & _
                    "FROM partners p, operations o WHERE " & _
                    "p.ID = o.PartnerID AND o.OperType = ? AND o.Acct = ? " & _
                    "GROUP BY p.Code, p.Company, p.Company2, p.City, p.City2, " & _
                    "p.MOL, p.MOL2, p.Address, p.Address2, p.Phone, p.Phone2, " & _
                    "p.Fax, p.Email, p.Bulstat, p.TaxNo, p.PaymentDays, " & _
                    "p.BankCode, p.BankName, p.BankAcct, p.BankVatName, " & _
                    "p.BankVatAcct, p.Discount, p.CardNumber, " & _
                    "p.Note1, p.Note2, p.PriceGroup"
        End If

        ' Uses operType as given (not widened to paired types) and only the first account.
        dbConnection.FillDataset(query, ds, New String() {"Partner"}, New Object() {CInt(operType), docNumbers(0)})

        'set total summary
        Dim builder As New StringBuilder
        ' From here on, objValues holds the account numbers in the same order as the placeholders
        ' in operInParts.
        docNumbers.CopyTo(objValues, 0)
        partnerID.CopyTo(objPartnerID, 0)
        ' An invoice leaves the undiscounted total at 0, so ToWordsNoDiscount spells zero on
        ' invoices.
        If isInvoice Then
            docTotal = GetInvoiceTotal(operType, objValues)
            docTotalNoDiscount = 0
        Else
            docTotal = GetDocumentTotal(operType, objValues, True)
            docTotalNoDiscount = GetDocumentTotal(operType, objValues, False)
        End If
        ' Math.Abs makes a negative total, such as a credit, be spelled as a positive amount. The
        ' words are passed through ParseInputParameter before being wrapped in quotes for
        ' embedding in SQL.
        toWords = "'" & dbConnection.ParseInputParameter(NumberToText.Convert(Math.Abs(docTotal), config.Language, _
                config.Country), False) & "'"
        toWordsNoDiscount = "'" & dbConnection.ParseInputParameter(NumberToText.Convert(Math.Abs(docTotalNoDiscount), _
            config.Language, config.Country), False) & "'"

        If Me.config.DatabaseType = TDBAccessType.SQLServer Then
            toWords = "N" & toWords
            toWordsNoDiscount = "N" & toWordsNoDiscount
        End If
        VAT = String.Empty
        ' For advance payments VAT stays empty. This does no harm, because that path builds its
        ' own header column list and never uses selectStatement.
        If operType <> CommonModule.TOperType.ReceivedAdvancePayment Then
            VAT = "'" & dbConnection.ParseInputParameter(NumberToText.Convert(Math.Abs(VATSum(operType, objValues)), config.Language, _
                config.Country), False) & "'"
            If Me.config.DatabaseType = TDBAccessType.SQLServer Then
                VAT = "N" & VAT
            End If
        End If
        ' Always spelled in English with UK country settings regardless of the configured
        ' language, and inserted between quotes without ParseInputParameter.
        toWordsEnglish = NumberToText.Convert(Math.Abs(docTotal), _
            CommonModule.TLanguage.English, CommonModule.TCountry.UnitedKingdom)


        Dim i As Integer
        ' Builds ReceiptsInfo as account / date pairs in dd.MM.yyyy form, joined by a comma and
        ' space. Accounts 101 and 102 give "101 / <date>, 102 / <date>". dates must have at least
        ' as many elements as docNumbers.
        For i = 0 To docNumbers.GetLength(0) - 1
            If i = docNumbers.GetLength(0) - 1 Then

                builder.Append(CStr(docNumbers(i)) & " / " & _
                                   dates(i).ToString("dd.MM.yyyy"))
            Else

                builder.Append(CStr(docNumbers(i)) & " / " & _
                                   dates(i).ToString("dd.MM.yyyy") & ", ")
            End If
        Next

        ' Defaults: Place comes from documents, IssuedBy from documents.Provider, and SrcDocID is
        ' the smallest SrcDocID of the header group.
        selectDocument = "d.Place"
        currentstore = "d.Provider"
        srcDocID = "MIN(o.SrcDocID)"
        Try
            Select Case operType
                ' For received transfers, Place shows the name of the object from the transfer
                ' operation, as a quoted literal.
                Case CommonModule.TOperType.ReceivedTransferGoodVoucher
                    selectDocument = GetObjectFromStatement(docNumbers(0))
                    If Me.config.DatabaseType = TDBAccessType.SQLServer Then
                        selectDocument = "N" & selectDocument
                    End If
                ' For received and retail invoices, IssuedBy is the name of the logged-in user
                ' instead of the document's Provider.
                Case CommonModule.TOperType.ReceivedInvoice, CommonModule.TOperType.RetailInvoice
                    currentUserName = CStr(dbConnection.ExecuteScalar("SELECT Name FROM users WHERE ID = ?", _
                        New Object() {config.ActiveUserID})).Trim
                    currentstore = "'" & dbConnection.ParseInputParameter(currentUserName, False) & "'"
            End Select
            ' For Belarus, a payment document number set by GetPaymentData replaces SrcDocID as a
            ' numeric literal.
            If config.Country = CommonModule.TCountry.Belarus AndAlso paymentDocNo > -1 Then
                srcDocID = paymentDocNo.ToString
            End If
        Catch ex As Exception
            ' A failed lookup puts blank literals in both columns, so the header SQL is still well
            ' formed.
            selectDocument = "' '"
            currentstore = "' '"

        End Try

        ' Placeholder map: {0} note expression with its own trailing comma, {1} total, {2} words,
        ' {3} English words, {4} IssuedBy, {5} Place, {6} ReceiptsInfo, {7} operation description,
        ' {8} VAT words, {9} SrcDocID, {10} undiscounted words, {11} operation name. CONVERT style
        ' 104 renders dates as dd.mm.yyyy.
        selectStatement = String.Format("SELECT {11} AS OperationName, o.OperType, o.Acct AS ReceiptNo, " & _
                              "CONVERT(char, o.Date, 104) AS ReceiptDate, " & _
                              "{0} obj.Code AS ObjectCode, obj.Name2 AS ObjectName, " & _
                              "u.Code AS OperatorCode, u.Name2 AS OperatorName, " & _
                              "{9} AS SrcDocID, {1} AS Total, " & _
                              "{2} AS ToWords, {10} AS ToWordsNoDiscount, '{3}' AS ToWordsEnglish, " & _
                              "d.InvoiceNumber AS InvoiceNo, CONVERT(char, d.InvoiceDate, 104) AS InvoiceDate, " & _
                              "CONVERT(char, d.TaxDate, 104) AS TaxDate, d.ExternalInvoiceNumber AS ToInvoiceDocNo, " & _
                              "CONVERT(char, d.ExternalInvoiceDate, 104) AS ToInvoiceDate, d.Recipient, d.EGN, " & _
                              "{4} AS IssuedBy, d.Reason, d.Description AS [Description], " & _
                              "{5} AS Place, '{6}' AS ReceiptsInfo, '{7}' AS OperDescription, {8} AS VATToWords", _
                              GetNoteExpression(isInvoice, operType, objValues), _
                              docTotal, toWords, toWordsEnglish, _
                              currentstore, selectDocument, _
                              builder.ToString, _
                              GetOperDescription(operType), VAT, srcDocID, toWordsNoDiscount, operTypeName)

        'set columns from table Documents
        fromDocument = " GROUP BY o.OperType, o.Acct, o.Date, obj.Code, " & _
                           "obj.Name2, u.Code, u.Name2, d.InvoiceNumber, " & _
                           "d.InvoiceDate, d.TaxDate, d.ExternalInvoiceNumber, " & _
                           "d.ExternalInvoiceDate, d.Recipient, d.EGN, d.Provider, d.Reason, d.Description, d.Place"
        ' The documents subquery is filtered by the first account only and grouped so that each
        ' distinct document header becomes one row. Its DocNo and DocOperType are the join keys to
        ' the operations of that account.
        fromDocuments = "(SELECT MAX(Acct) AS DocNo, MIN(OperType) AS DocOperType, InvoiceNumber, " & _
                          "InvoiceDate, TaxDate, ExternalInvoiceNumber, " & _
                          "ExternalInvoiceDate, Recipient, EGN, Provider, " & _
                          "Reason, [Description], Place " & _
                          "FROM documents WHERE " & GetOperTypeStatement("documents", _
                                                            operType, True) & " AND documents.Acct = " & docNumbers(0) & _
                          " GROUP BY InvoiceNumber, InvoiceDate, TaxDate, " & _
                              "ExternalInvoiceNumber, ExternalInvoiceDate, " & _
                              "Recipient, EGN, Provider, Reason, [Description], Place) " & _
                      "d"

        'set columns from tables Operations, Users and Objects
        If isInvoice Then
            ' The invoice header uses inner joins, so a row appears only where operations, users,
            ' objects and the documents subquery all match, the account is in the list and the
            ' invoice number equals the last parameter.
            query = String.Format( _
                "{0} FROM operations o, users u, objects obj, {1} " & _
                "WHERE o.OperatorID = u.ID AND o.ObjectID = obj.ID AND " & _
                "d.DocOperType = o.OperType AND d.DocNo = o.Acct AND " & _
                GetOperTypeStatement("o", operType, True) & " AND o.Acct IN (" & _
                GetParamsStatement(objValues) & ") AND InvoiceNumber = ? {2}", selectStatement, fromDocuments, fromDocument)
            ' One slot larger than objValues (VB upper bound), so the account numbers fill the IN
            ' list and invoiceNumber binds to the final ?. Two accounts give {a1, a2,
            ' invoiceNumber}.
            Dim headerValues(objValues.Length) As Object
            objValues.CopyTo(headerValues, 0)
            headerValues(objValues.Length) = invoiceNumber
            dbConnection.FillDataset(query, ds, New String() {"OperationHeader"}, headerValues)
        Else
            ' Non-invoice headers use LEFT JOINs, so a header row still appears when the user,
            ' object or documents row is missing; those columns then come back NULL.
            If operType <> CommonModule.TOperType.ReceivedAdvancePayment Then
                query = String.Format( _
                    "{0} FROM ((operations o LEFT JOIN users u ON o.OperatorID = u.ID) LEFT JOIN objects obj ON o.ObjectID = obj.ID) LEFT JOIN {1} " & _
                    "ON (d.DocOperType = o.OperType AND d.DocNo = o.Acct) WHERE " & GetOperTypeStatement("o", operType, True) & _
                    " AND o.Acct = ? {2}", selectStatement, fromDocuments, fromDocument)
            Else

                ' Advance payments take the header from payments with blank literal columns, so
                ' OperationHeader keeps the same column names as the other layouts.
                query = String.Format( _
                   "SELECT paym.OperType, paym.Acct AS ReceiptNo, " & _
                   "CONVERT(char, paym.Date, 104) AS ReceiptDate, " & _
                   "obj.Name AS ObjectName, " & _
                   "u.Name AS OperatorName, 0 AS SrcDocID, 0 AS Total, " & _
                   "' ' AS ToWords, ' ' AS ToWordsNoDiscount, ' ' AS ToWordsEnglish, ' ' AS InvoiceNo, " & _
                   "' ' AS InvoiceDate, ' ' AS TaxDate, ' ' AS ToInvoiceDocNo, " & _
                   "' ' AS ToInvoiceDate, ' ' AS Recipient, ' ' AS EGN , " & _
                   "' ' AS IssuedBy, ' ' AS Reason, ' ' AS [Description], " & _
                   "' ' AS Place, ' ' AS ReceiptsInfo, ' ' AS OperDescription, ' ' AS VATToWords FROM ((payments paym LEFT JOIN users u ON paym.UserID = u.ID) LEFT JOIN objects obj ON paym.ObjectID = obj.ID) LEFT JOIN {0} " & _
                   "ON (d.DocOperType = paym.OperType AND d.DocNo = paym.Acct) WHERE " & GetOperTypeStatement("paym", operType, True) & _
                   " AND paym.Acct = ? GROUP BY paym.OperType, paym.Acct, paym.Date, obj.Name, u.Name", fromDocuments)

            End If
            ' Each non-invoice variant has exactly one placeholder, the first account.
            dbConnection.FillDataset(query, ds, New String() {"OperationHeader"}, New Object() {docNumbers(0)})
        End If

        'select payment info
        fromPayment = "SELECT CONVERT(char, p.EndDate, 104) AS DueDate, " & _
                      "MIN(pt.Name) AS PaymentType, " & _
                      GetPaymentStatement(operType, objValues, objPartnerID) & _
                      " FROM payments p, paymenttypes pt " & _
                      "WHERE p.Type = pt.ID AND " & GetOperTypeStatement("p", operType, False) & _
                      " AND p.Acct = ? GROUP BY p.EndDate, p.OperType, p.Acct"

        ' The payment lookup filters by docNumbers(0) only. GetPaymentStatement supplies the paid,
        ' balance, advance and sign columns computed from all accounts and partners.
        dbConnection.FillDataset(fromPayment, ds, New String() {"Payment"}, New Object() {docNumbers(0)})
        If isInvoice Then
            If ds.Tables("Payment").Rows.Count > 0 Then
                ' Unlocked before the write in case the fill marked this aggregated column
                ' read-only. On invoices the name from the documents row replaces the MIN(pt.Name)
                ' taken from payments.
                ds.Tables("Payment").Columns("PaymentType").ReadOnly = False
                ds.Tables("Payment").Rows(0)("PaymentType") = GetPaymentTypeFromDocuments(operType, objValues)
            End If
        End If
        'select VAT groups info
        query = "SELECT vg.Name, vg.VATValue AS VATPercent, " & _
                "SUM(o.Qtty * o.PriceOut) AS SubTotal, " & _
                "SUM(o.Qtty * o.VatOut) AS VATSubTotal " & _
                "FROM vatgroups vg, operations o, goods g WHERE " & _
                "vg.ID = g.TaxGroup AND g.ID = o.GoodID AND " & _
                GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & operInParts & ") " & _
                "GROUP BY vg.Name, vg.VATValue"
        ' One row per VAT group with its net and VAT subtotals summed over all accounts in the
        ' list.
        dbConnection.FillDataset(query, ds, New String() {"VatGroups"}, objValues)

        If config.Country = CommonModule.TCountry.Russia Then
            ' VatIsIncluded is 0 only when prices exclude VAT and the company is VAT-registered,
            ' otherwise 1. CBool(1) is True, CInt(True) is -1, and Math.Abs turns it into 1;
            ' CBool(0) gives 0.
            VatIsIncluded = Math.Abs(CInt(CBool(If(Not config.VATPrice AndAlso config.VATRegistration, 0, 1))))
            query = "SELECT {0} AS IsVATIncluded, {1} AS IsPriceInHidden, " & _
                    "{2} AS CurrentUserID, {3} AS IsLotsEnabled FROM [system]"
            query = String.Format(query, VatIsIncluded, Math.Abs(If(config.HideDeliveryPrices, -1, 0)), _
                                          config.ActiveUserID, Math.Abs(If(config.Lot, -1, 0)))
        Else
            'get all configuration settings which indicates VAT mode
            query = "SELECT {0} AS IsVATIncluded, {1} AS IsPriceInHidden, " & _
                    "{2} AS CurrentUserID, {3} AS IsLotsEnabled FROM [system]"
            ' The VB True value -1 is turned into 1 by Math.Abs, so each flag reaches the report
            ' as 1 or 0.
            query = String.Format(query, Math.Abs(If(config.VATPrice, -1, 0)), _
                                  Math.Abs(If(config.HideDeliveryPrices, -1, 0)), _
                                  config.ActiveUserID, Math.Abs(If(config.Lot, -1, 0)))
        End If

        ' A one-row table of constants selected from [system]; it relies on that table holding
        ' exactly one row.
        dbConnection.FillDataset(query, ds, New String() {"Configuration"})

        'FROM table Operations get info about operation
        If operType = CommonModule.TOperType.Production Then
            ' Only Production uses the production query; ComplexProduction goes through
            ' GetOperationDetailsSQL.
            query = GetProductionDetailsSQL(operType, objValues)
        Else
            query = GetOperationDetailsSQL(operType, groupInvoiceData, objValues)
        End If

        ' objValues binds the IN list of account numbers in both detail queries.
        dbConnection.FillDataset(query, ds, New String() {"OperationDetails"}, objValues)
        ' Runs last, because it writes into the first row of OperationHeader, which must already
        ' be filled.
        AddLogoColumn(ds.Tables("OperationHeader"))
        Return ds
    End Function

#End Region

#Region " VATSum "

    ''' <summary>
    ''' Returns the total VAT of the listed accounts, rounded to 2 decimals. Supplier-side types
    ''' (received vouchers and notes, and consignment by supplier) sum VatIn; every other type sums
    ''' VatOut.
    ''' </summary>
    Private Function VATSum(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As Double
        Dim totalVAT As Object
        Dim query As String = String.Empty
        If operType = CommonModule.TOperType.ReceivedGoodVoucher _
                      OrElse operType = CommonModule.TOperType.ReceivedDebitNote _
                      OrElse operType = CommonModule.TOperType.ReceivedCreditNote _
                      OrElse operType = CommonModule.TOperType.ConsigmentGiveBySupplier _
                      OrElse operType = CommonModule.TOperType.ConsigmentAcctBySupplier _
                      OrElse operType = CommonModule.TOperType.ConsigmentReturnBySupplier Then
            query = _
            "SELECT SUM(o.Qtty * o.VatIn) FROM operations as o WHERE " & _
                GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & _
                GetParamsStatement(objNumbers) & ")"
        Else
            query = _
            "SELECT SUM(o.Qtty * o.VatOut) FROM operations as o WHERE " & _
                GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & _
                GetParamsStatement(objNumbers) & ")"
        End If

        totalVAT = dbConnection.ExecuteScalar(query, objNumbers)
        ' SUM over no rows yields NULL, which is reported as 0 instead of failing the conversion.
        If totalVAT Is DBNull.Value Then Return 0
        Return CommonModule.MIRound(CDbl(totalVAT), 2)
    End Function

#End Region

#Region " GetOperationDetailsSQL "

    ''' <summary>
    ''' Returns the SQL for the OperationDetails item lines. Grouped mode merges identical lines
    ''' across accounts. Revision pairs each counted line with its stored line. The default lists
    ''' one row per operation in ID order. The price columns come from GetOperationPriceStatement,
    ''' and the query takes only account-number parameters.
    ''' </summary>
    Private Function GetOperationDetailsSQL(ByVal operType As CommonModule.TOperType, _
        ByVal groupData As Boolean, ByVal objNumbers() As Object) As String

        Dim operInParts As String = GetParamsStatement(objNumbers)
        Dim selectPriceIn As String = String.Empty
        Dim productVersion As String = String.Empty
        Dim query As String
        Dim offset As Integer

        If groupData Then

            ' When the display price is PriceIn, the price expression refers to o.PriceIn without
            ' aggregation, so o.PriceIn must join the GROUP BY.
            If GetCalculationPrice(operType, False) = "PriceIn" Then
                selectPriceIn = "o.PriceIn,"
            End If

            ' In grouped mode VatIn is a constant 0 and PriceIn is the item's catalog price;
            ' ordering by MIN(o.ID) keeps the merged lines in the order they were first entered.
            query = "SELECT {0}SUM(o.Qtty) AS Qtty, {0}SUM(o.Qtty) AS ActualQtty, 0 AS QttyDiff, " & _
                    GetOperationPriceStatement(operType) & _
                    ", g.PriceIn AS PriceIn, " & _
                    "o.PriceOut, 0 AS VatIn, o.VatOut, o.Discount, " & _
                    "MIN(o.Lot) AS Lot, l.SerialNo, " & _
                    "CONVERT(char, l.EndDate, 104) AS EndDate, " & _
                    "CONVERT(char, l.ProductionDate, 104) AS ProductionDate, " & _
                    "l.Location, MIN(o.Sign) AS [Sign], crn.Currency AS CurrencyName, " & _
                    "o.CurrencyRate, MIN(o.UserRealTime) AS UserRealTime, " & _
                    "g.Code AS GoodsCode, g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, " & _
                    "g.Description AS GoodsDescription, " & _
                    "g.Barcode1, g.Barcode2, g.Barcode3, g.Catalog1, " & _
                    "g.Catalog2, g.Catalog3, " & _
                    "g.Measure1, g.Measure2, g.Ratio, " & _
                    "g.PriceIn AS GoodsPriceIn, " & _
                    "g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, " & _
                    "g.PriceOut3 AS GoodsPriceOut3, g.PriceOut4 AS GoodsPriceOut4, " & _
                    "g.PriceOut5 AS GoodsPriceOut5, g.PriceOut6 AS GoodsPriceOut6, " & _
                    "g.PriceOut7 AS GoodsPriceOut7, g.PriceOut8 AS GoodsPriceOut8, " & _
                    "g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, " & _
                    "g.MinQtty, g.NormalQtty AS NominalQtty, MIN(o.Note) AS [Note], MIN(o.OperType) AS OperType, " & _
                    GetOperationName(operType) & " AS OperationName, vatgroups.VATValue AS VATPercent, vatgroups.Code AS VATCode FROM operations o, goods g, lots l, currencies crn, vatgroups " & _
                    "WHERE g.TaxGroup = vatgroups.ID AND o.GoodID = g.ID AND o.LotID = l.ID AND " & _
                    "o.CurrencyID = crn.ID AND " & GetOperTypeStatement("o", operType, False) & " " & _
                    "AND o.Acct IN (" & operInParts & ") GROUP BY " & selectPriceIn & " o.PriceOut, o.VatOut, o.Discount, " & _
                    "l.SerialNo, l.EndDate, " & _
                    "l.ProductionDate, l.Location, crn.Currency, o.CurrencyRate, g.Code, " & _
                    "g.Name, g.Name2, g.Description, g.Barcode1, g.Barcode2, " & _
                    "g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, " & _
                    "g.Measure1, g.Measure2, g.Ratio, g.PriceIn, " & _
                    "g.PriceOut1, g.Priceout2, g.PriceOut3, " & _
                    "g.PriceOut4, g.PriceOut5, g.PriceOut6, " & _
                    "g.PriceOut7, g.PriceOut8, g.PriceOut9, g.PriceOut10, " & _
                    "g.MinQtty, g.NormalQtty, vatgroups.Code, vatgroups.VATValue ORDER BY " & _
                    "MIN(o.ID) ASC"

            ' productVersion is empty here, so {0} disappears and the quantity columns are plain
            ' SUM(o.Qtty).
            query = String.Format(query, productVersion)
        Else

            'check for 'revision' document and sum of linked to 'goodvoucher' quantities
            If operType = CommonModule.TOperType.Revision Then
                ' ID distance between a counted revision line and its paired stored line.
                offset = CommonModule.GetAutoIncrementOffset(dbConnection)
                ' SrcDocID 0 rows print as they are. A SrcDocID 1 row is paired with the row of
                ' the same document and item whose ID is o.ID plus offset and whose SrcDocID is 2.
                ' With o.Qtty -8 and a paired Qtty of 10: ActualQtty 8, Qtty 10, QttyDiff 10 - 8 =
                ' 2. Filtering SrcDocID IN (0, 1) keeps the paired rows from printing separately.
                query = "SELECT CASE o.SrcDocID WHEN 0 THEN NULL ELSE -o.Qtty END AS ActualQtty, " & _
                        "CASE o.SrcDocID WHEN 0 THEN NULL ELSE (SELECT Qtty FROM operations o2 WHERE " & _
                            "o2.OperType = o.OperType AND o2.Acct = o.Acct AND " & _
                            "o2.GoodID = o.GoodID AND o2.ID = o.ID + {0} AND o2.SrcDocID = 2) END AS Qtty, " & _
                        " CASE o.SrcDocID WHEN 0 THEN o.Qtty ELSE (SELECT Qtty FROM operations o2 WHERE " & _
                            "o2.OperType = o.OperType AND o2.Acct = o.Acct AND " & _
                            "o2.GoodID = o.GoodID AND o2.ID = o.ID + {0} AND o2.SrcDocID = 2) - " & _
                        "(-o.Qtty) END AS QttyDiff," & _
                        GetOperationPriceStatement(operType) & _
                        ", o.PriceIn, " & _
                        "o.PriceOut, o.VatIn, o.VatOut, o.Discount, " & _
                        "o.Lot, l.SerialNo, " & _
                        "CONVERT(char, l.EndDate, 104) AS EndDate, " & _
                        "CONVERT(char, l.ProductionDate, 104) AS ProductionDate, " & _
                        "l.Location, o.Sign, crn.Currency AS CurrencyName, " & _
                        "o.CurrencyRate, o.UserRealTime, " & _
                        "g.Code AS GoodsCode, g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, g.Description AS GoodsDescription, " & _
                         "g.Barcode1, g.Barcode2, g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, " & _
                        "g.Measure1, g.Measure2, g.Ratio, g.PriceIn AS GoodsPriceIn, " & _
                        "g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, " & _
                    "g.PriceOut3 AS GoodsPriceOut3, g.PriceOut4 AS GoodsPriceOut4, " & _
                    "g.PriceOut5 AS GoodsPriceOut5, g.PriceOut6 AS GoodsPriceOut6, " & _
                    "g.PriceOut7 AS GoodsPriceOut7, g.PriceOut8 AS GoodsPriceOut8, " & _
                    "g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, " & _
                        "g.MinQtty, g.NormalQtty AS NominalQtty, o.Note AS [Note], o.OperType AS OperType, " & _
                        GetOperationName(operType) & " AS OperationName, vatgroups.VATValue AS VATPercent, vatgroups.Code AS VATCode " & _
                        "FROM operations o, goods g, lots l, currencies crn, vatgroups " & _
                        "WHERE o.SrcDocID IN (0, 1) AND g.TaxGroup = vatgroups.ID AND " & _
                        "o.GoodID = g.ID AND o.LotID = l.ID AND " & _
                        "o.CurrencyID = crn.ID AND " & _
                        GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & operInParts & ") " & _
                        "ORDER BY o.ID ASC"
                ' Fills {0} with the offset in both subqueries; GetOperationPriceStatement adds
                ' the same offset for revision delivery prices.
                query = String.Format(query, offset)
            Else
                ' One row per operation. o.Sign, o.Lot and o.UserRealTime are taken per line
                ' instead of aggregated.
                query = "SELECT {0}o.Qtty AS Qtty, {0}o.Qtty AS ActualQtty, " & _
                "0 AS QttyDiff, " & _
                GetOperationPriceStatement(operType) & _
                ", o.PriceIn, " & _
                "o.PriceOut, o.VatIn, o.VatOut, o.Discount, o.Lot, l.SerialNo, " & _
                "CONVERT(char, l.EndDate, 104) AS EndDate, " & _
                "CONVERT(char, l.ProductionDate, 104) AS ProductionDate, " & _
                "l.Location, o.Sign, crn.Currency AS CurrencyName, " & _
                "o.CurrencyRate, o.UserRealTime, " & _
                "g.Code AS GoodsCode, g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, " & _
                "g.Description AS GoodsDescription, " & _
                "g.Barcode1, g.Barcode2, g.Barcode3, g.Catalog1, g.Catalog2, " & _
                "g.Catalog3, g.Measure1, g.Measure2, g.Ratio, " & _
                "g.PriceIn AS GoodsPriceIn, " & _
                    "g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, " & _
                    "g.PriceOut3 AS GoodsPriceOut3, g.PriceOut4 AS GoodsPriceOut4, " & _
                    "g.PriceOut5 AS GoodsPriceOut5, g.PriceOut6 AS GoodsPriceOut6, " & _
                    "g.PriceOut7 AS GoodsPriceOut7, g.PriceOut8 AS GoodsPriceOut8, " & _
                    "g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, " & _
                "g.MinQtty, g.NormalQtty AS NominalQtty, " & _
                "o.Note AS [Note], o.OperType AS OperType, " & _
                GetOperationName(operType) & " AS OperationName, vatgroups.VATValue AS VATPercent, vatgroups.Code AS VATCode " & _
                "FROM operations o, goods g, lots l, currencies crn, vatgroups " & _
                "WHERE g.TaxGroup = vatgroups.ID AND o.GoodID = g.ID AND " & _
                "o.LotID = l.ID AND o.CurrencyID = crn.ID AND " & _
                GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & operInParts & ") " & _
                "ORDER BY o.ID ASC"

                query = String.Format(query, productVersion)
            End If
        End If

        Return query
    End Function

#End Region

#Region " GetProductionDetailsSQL "

    ''' <summary>
    ''' Returns grouped SQL for production lines. GetOperTypeStatement widens Production to both
    ''' Production and ProductionResult, and o.OperType stays in GROUP BY. Products and materials
    ''' therefore never merge, and GetOperationName's CASE labels each group.
    ''' </summary>
    Private Function GetProductionDetailsSQL(ByVal operType As CommonModule.TOperType, _
                                             ByVal objNumbers() As Object) As String
        Dim operInParts As String = GetParamsStatement(objNumbers)
        Dim query As String

        query = "SELECT SUM(o.Qtty) AS Qtty, SUM(o.Qtty) AS ActualQtty, " & _
                GetOperationPriceStatement(operType) & ", o.PriceIn AS PriceIn, " & _
                "o.PriceOut, 0 AS VatIn, o.VatOut, o.Discount, " & _
                "MIN(o.Lot) AS Lot, l.SerialNo, " & _
                "CONVERT(char, l.EndDate, 104) AS EndDate, " & _
                "CONVERT(char, l.ProductionDate, 104) AS ProductionDate, " & _
                "l.Location, o.Sign, crn.Currency AS CurrencyName, " & _
                "o.CurrencyRate, MIN(o.UserRealTime) AS UserRealTime, " & _
                "g.Code AS GoodsCode, g.Name AS GoodsName, g.Name2 AS GoodsDisplayName, " & _
                "g.Description AS GoodsDescription, " & _
                "g.Barcode1, g.Barcode2, g.Barcode3, g.Catalog1, " & _
                "g.Catalog2, g.Catalog3, " & _
                "g.Measure1, g.Measure2, g.Ratio, " & _
                "g.PriceIn AS GoodsPriceIn, " & _
                "g.PriceOut1 AS GoodsPriceOut1, g.Priceout2 AS GoodsPriceOut2, " & _
                "g.PriceOut3 AS GoodsPriceOut3, g.PriceOut4 AS GoodsPriceOut4, " & _
                "g.PriceOut5 AS GoodsPriceOut5, g.PriceOut6 AS GoodsPriceOut6, " & _
                "g.PriceOut7 AS GoodsPriceOut7, g.PriceOut8 AS GoodsPriceOut8, " & _
                "g.PriceOut9 AS GoodsPriceOut9, g.PriceOut10 AS GoodsPriceOut10, " & _
                "g.MinQtty, g.NormalQtty AS NominalQtty, " & _
                "MIN(o.Note) AS [Note], o.OperType AS OperType, " & _
                GetOperationName(operType) & " AS OperationName, vatgroups.VATValue AS VATPercent, vatgroups.Code AS VATCode " & _
                "FROM operations o, goods g, lots l, currencies crn, vatgroups " & _
                "WHERE g.TaxGroup = vatgroups.ID AND o.GoodID = g.ID AND " & _
                "o.LotID = l.ID AND o.CurrencyID = crn.ID AND " & _
                GetOperTypeStatement("o", operType, False) & " AND o.Acct IN (" & operInParts & ") " & _
                "GROUP BY o.PriceIn, o.PriceOut, o.VatOut, o.Discount, " & _
                "l.SerialNo, l.EndDate, " & _
                "l.ProductionDate, l.Location, o.Sign, crn.Currency, o.CurrencyRate, " & _
                  "g.Code, g.Name, g.Name2, g.Description, g.Barcode1, g.Barcode2, " & _
                "g.Barcode3, g.Catalog1, g.Catalog2, g.Catalog3, " & _
                "g.Measure1, g.Measure2, g.Ratio, g.PriceIn, " & _
                "g.PriceOut1, g.Priceout2, g.PriceOut3, g.PriceOut4, " & _
                "g.PriceOut5, g.PriceOut6, g.PriceOut7, g.PriceOut8, " & _
                "g.PriceOut9, g.PriceOut10, " & _
                "g.MinQtty, g.NormalQtty, o.OperType, vatgroups.Code, vatgroups.VATValue ORDER BY " & _
                "MIN(o.ID) ASC"

        Return query
    End Function

#End Region

#Region " GetUSADocumentData "

    ''' <summary>
    ''' Builds the US-style receipt or payment dataset for one account: MyCompany, Vendor,
    ''' DocumentHeader, DocumentDetails, TaxRates and payments from SQL, plus a one-row Tax table
    ''' computed here. Price and VAT columns follow GetCalculationPrice, and the document total
    ''' follows GetDocumentTotal.
    ''' </summary>
    Private Function GetUSADocumentData(ByVal operType As CommonModule.TOperType, _
        ByVal docNumber As Integer) As DataSet
        Dim ds As New DataSet
        ds.Tables.Clear()
        Dim row As USADocumentsDataSet.TaxRow
        Dim table As USADocumentsDataSet.TaxDataTable
        Dim calculationPrice As String
        Dim calculationPriceVat As String
        Dim condition As String
        Dim userRegID As Integer = config.GetObjectRegID(config.ActiveUserID)
        Dim query As String

        ' Same registration choice as elsewhere, but always based on the active user, not the
        ' document's operator.
        If userRegID > 0 Then
            condition = "ID = " & userRegID
        Else
            condition = "IsDefault = -1"
        End If
        'Get Company Name and Address
        query = "SELECT c.MOL AS [Name], c.Company AS [Company], " & _
                    "c.City AS ShipToCity, c.Address AS ShipToAddress, " & _
                    "c.Note1 AS ShipToState, c.Note2 AS ShipToZip, " & _
                    "c.Phone AS ShipToTelephone, c.Fax AS ShipToFax, c.Email AS ShipToEmail FROM registration c WHERE " & condition
        ' The registration's Note1 and Note2 are aliased as state and ZIP, so the US report reads
        ' them in those roles.
        dbConnection.FillDataset(query, ds, New String() {"MyCompany"})

        'Get From, To
        query = "SELECT p.MOL AS [Name], " & _
                    "p.Company AS [Company], p.City AS CityStateZip, " & _
                    "p.Address AS [Address], p.Note1 AS ShipToState, p.Note2 AS ShipToZip, " & _
                    "p.Phone AS Telephone, p.Fax AS Fax, " & _
                    "p.Email AS [Email], p.MOL2 AS ShipToName, p.Company2 AS ShipToCompany, p.City2 AS ShipToCity, " & _
                    "p.Address2 AS ShipToAddress, p.Phone2 AS ShipToTelephone FROM " & _
                    "partners p, operations WHERE operations.PartnerID = p.ID AND " & _
                    GetOperTypeStatement("operations", operType, False) & " AND operations.Acct = ? " & _
                    "GROUP BY p.MOL, p.Company, p.City, p.Address, p.Note1, p.Note2, p.Phone, " & _
                    "p.Fax, p.Email, p.MOL2, p.Company2, p.City2, p.Address2, p.Phone2"
        ' The partner of the operation, grouped to a single row even when the account has many
        ' lines.
        dbConnection.FillDataset(query, ds, New String() {"Vendor"}, New Object() {docNumber})

        '******************************************************************************
        'get header info
        query = _
            String.Format( _
                 "SELECT operations.Acct AS DocNumber," & _
                 " CONVERT(char, operations.Date, 104) AS DocDate, " & _
                 "MIN(operations.Note) AS [Comments], {0} " & _
                 "AS FromStore, objects.Name2 AS ToStore, currencies.Currency AS [Currency] " & _
                 "FROM operations, currencies, objects WHERE " & _
                 "operations.CurrencyID = currencies.ID AND operations.ObjectID = " & _
                 "objects.ID AND {1} AND operations.Acct = ? " & _
                 "GROUP BY operations.Acct, " & _
                 "operations.Date, currencies.Currency, objects.Name2", _
                 GetObjectFromStatement(docNumber), _
                 GetOperTypeStatement("operations", operType, False) _
             )
        ' FromStore is the quoted object name returned by GetObjectFromStatement; ToStore is the
        ' object of this operation.
        dbConnection.FillDataset(query, ds, New String() {"DocumentHeader"}, New Object() {docNumber})

        'End with header info part
        '**********************************************************************************
        'get all products for selected document

        calculationPrice = GetCalculationPrice(operType, False)

        ' One row per operation line. Price and Total use the single column chosen by
        ' GetCalculationPrice, without adding VAT.
        query = "SELECT operations.OperType AS OperType, " & _
                "g.Code AS Code, g.Name AS [Description], g.Measure1 AS [Unit]," & _
                " operations.Qtty AS Qty, operations." & calculationPrice & _
                " AS [Price], operations.Qtty * operations." & calculationPrice & _
                " AS Total, ' ' AS OperName, operations.Lot AS SerialNo, operations.Note AS WarrantyPeriod " & _
                "FROM operations, goods g WHERE operations.GoodID = g.ID AND " & _
                GetOperTypeStatement("operations", operType, False) & _
                " AND operations.Acct = ?"
        dbConnection.FillDataset(query, ds, New String() {"DocumentDetails"}, New Object() {docNumber})


        ' With isVat set, the same rules return the VAT column, so TaxRates.Total is the VAT
        ' amount per rate.
        calculationPriceVat = GetCalculationPrice(operType, True)
        'get tax rates and totals for selected document
        query = "SELECT vg.Code AS [Code], vg.Name AS [Description], " & _
                "vg.VATValue AS [Rate], " & _
                "SUM(operations.Qtty * operations." & calculationPriceVat & ") AS Total " & _
                "FROM vatgroups vg, operations, goods WHERE " & _
                "operations.GoodID = goods.ID AND " & _
                "goods.TaxGroup = vg.ID AND " & _
                GetOperTypeStatement("operations", operType, False) & " AND " & _
                "operations.Acct = ? GROUP BY vg.Code, vg.Name, vg.VATValue"
        dbConnection.FillDataset(query, ds, New String() {"TaxRates"}, New Object() {docNumber})
        ' The registration condition, account and operation type are written into the text.
        ' Resource strings and the current date in MM/dd/yyyy invariant format become literal
        ' columns, and CONVERT style 101 formats payment dates as mm/dd/yyyy.
        query = "SELECT registration.Company AS Company, registration.Bulstat, registration.City AS City," & _
            " registration.Address AS Address, registration.MOL AS MOL, registration.Phone AS Phone," & _
            "payments.ID, payments.Acct, payments.Opertype, payments.PartnerID, registration.Fax" & _
            " AS Fax, registration.Email AS Email, registration.BankAcct AS IBAN, payments.Qtty, payments.Mode," & _
            " CONVERT(char, payments.Date, 101) AS CurrentDate, " & _
            " registration.TaxNo AS TaxID, payments.UserID, payments.UserRealTime, payments.Type, " & _
            " payments.TransactionNumber, operationtype.en AS OperationType, '" & Now.ToString("MM/dd/yyyy", _
            System.Globalization.CultureInfo.InvariantCulture) & "' AS PayDate, '" & docNumber & _
            "' AS VoucherNumber, '" & Resources.Dictionary.GetResource("strPayment") & "' AS Pay, '" & Resources.Dictionary.GetResource( _
            "strDue") & "' AS Due " & _
            " FROM payments, registration, operationtype " & _
            " WHERE operationtype.ID = payments.OperType AND registration." & condition & _
            " AND payments.Acct = " & docNumber & " AND payments.OperType = " & CInt(operType) & " ORDER BY payments.ID "

        dbConnection.FillDataset(query, ds, New String() {"payments"}, New Object() {docNumber})
        '******************************************************************************
        'get total summary for the current document

        table = New USADocumentsDataSet.TaxDataTable

        row = table.NewTaxRow
        ' Total includes VAT or not depending on config.VATPrice, exactly as computed by
        ' GetDocumentTotal with discounts applied.
        row.Total = CDec(GetDocumentTotal(operType, New Object() {docNumber}, True))
        If config.VATPrice Then
            ' SubTotal is Total minus the VAT summed over TaxRates, rounded to 2 decimals. A Total
            ' of 110 with 10 of VAT gives 100. Both branches compute the same value.
            row.SubTotal = row.Total - CDec(CommonModule.MIRound(CDbl(CDec(ds.Tables("TaxRates").Compute( _
                "SUM(Total)", String.Empty))), 2))
        Else
            row.SubTotal = row.Total - CDec(CommonModule.MIRound(CDbl(CDec(ds.Tables("TaxRates").Compute( _
                "SUM(Total)", String.Empty))), 2))
        End If

        ' Symbol for the currency with ID 1, as resolved by GetDefaultCurrencySymbol.
        row.CurrencySymbol = GetDefaultCurrencySymbol()
        table.AddTaxRow(row)

        ds.Tables.Add(table)

        Return ds

    End Function

#End Region

#Region " GetPaymentStatement "

    ''' <summary>
    ''' Returns a column-list fragment, with no leading or trailing comma, for the Payment query:
    ''' PaidAmount, PaidAmountToWords, Balance, AdvancePayment, PartnerAdvanceBalance and Sign. Each
    ''' value is fetched here and embedded as a literal. An empty or NULL result becomes 0.00, or 0
    ''' for Sign. A result may look like: 12.50 AS PaidAmount, '...' AS PaidAmountToWords, 0.00 AS
    ''' Balance, and so on.
    ''' </summary>
    Private Function GetPaymentStatement(ByVal operType As CommonModule.TOperType, _
        ByVal objNumbers() As Object, ByVal objPartnerID() As Object) As String
        Dim tmpString As String
        Dim objValues() As Object
        Dim tmpObject As Object
        Dim sql As String
        Dim tmpValue As Double

        ' With no stored amount, the paid amount is the sum of incoming payments (Mode > 0) for
        ' all listed accounts of the operation-type family.
        If paidAmount = -1 Then
            sql = "SELECT SUM(Qtty) FROM payments WHERE " & _
                GetOperTypeStatement("payments", operType, False) & " AND Acct IN (" & _
                GetParamsStatement(objNumbers) & ") AND Mode > 0"

            tmpObject = dbConnection.ExecuteScalar(sql, objNumbers)
        Else
            tmpObject = paidAmount
        End If


        ' DBNull.ToString is empty, so this test covers a NULL sum as well as Nothing.
        If tmpObject Is Nothing OrElse String.IsNullOrEmpty(tmpObject.ToString) Then
            tmpString = "0.00 AS PaidAmount, "

        Else
            tmpString = Format(tmpObject, "0.00") & " AS PaidAmount, "

        End If

        'get paid amount to words
        tmpValue = If(tmpObject Is DBNull.Value, 0, CDbl(tmpObject))
        ' Spelled out in the configured language from the absolute value, then quoted as a SQL
        ' literal.
        tmpString &= "'" & dbConnection.ParseInputParameter(NumberToText.Convert(Math.Abs(tmpValue), _
            config.Language, config.Country), False) & "' AS PaidAmountToWords, "
        ' The partner comes from a payments row of the first account. If there is none, the
        ' balance query binds an empty value and falls through to 0.00.
        objValues = New Object() {dbConnection.ExecuteScalar("SELECT PartnerID FROM payments WHERE Acct = ? AND OperType = ?", _
                                                             New Object() {objNumbers(0), CInt(operType)})}
        'get balance
        sql = "SELECT SUM(Qtty * Mode * Sign) FROM payments WHERE PartnerID = ?"
        ' Balance spans every payment of that partner, not just this document: each amount is
        ' signed by its Mode and Sign.
        tmpObject = dbConnection.ExecuteScalar(sql, objValues)

        If tmpObject Is Nothing OrElse String.IsNullOrEmpty(tmpObject.ToString) Then
            tmpString &= "0.00 AS Balance, "

        Else
            tmpString &= Format(tmpObject, "0.00") & " AS Balance, "

        End If
        'get advance payment
        sql = _
            "SELECT SUM(Qtty) FROM payments WHERE OperType = " & CByte(CommonModule.TOperType.ReceivedAdvancePayment) & _
            " AND Acct IN (" & GetParamsStatement(objNumbers) & _
            ") AND Mode = -1"
        ' Advance amounts used on these documents: advance-payment rows with Mode = -1 whose
        ' account is one of the listed numbers.
        tmpObject = dbConnection.ExecuteScalar(sql, objNumbers)

        If tmpObject Is Nothing OrElse tmpObject Is DBNull.Value Then

            tmpString &= "0.00 AS AdvancePayment, "

        Else

            tmpString &= Format(tmpObject, "0.00") & " AS AdvancePayment, "

        End If
        'get partner balance
        sql = "SELECT SUM(Qtty * Mode) FROM payments WHERE OperType = " & CByte(CommonModule.TOperType.ReceivedAdvancePayment) & _
            " AND PartnerID IN (" & GetParamsStatement(objPartnerID) & ")"
        ' Advance balance over all partners passed in, with Mode deciding the sign of each amount.
        tmpObject = dbConnection.ExecuteScalar(sql, objPartnerID)

        If tmpObject Is Nothing OrElse tmpObject Is DBNull.Value Then

            tmpString &= "0.00 AS PartnerAdvanceBalance, "

        Else

            tmpString &= Format(tmpObject, "0.00") & " AS PartnerAdvanceBalance, "

        End If

        ' The Sign of the first payment row found for the accounts is copied into the SQL as is.
        sql = "SELECT [Sign] FROM payments WHERE OperType = " & CInt(operType) & " AND Acct IN (" & _
            GetParamsStatement(objNumbers) & ")"

        tmpObject = dbConnection.ExecuteScalar(sql, objNumbers)

        If tmpObject Is Nothing OrElse String.IsNullOrEmpty(tmpObject.ToString) Then

            tmpString &= "0 AS [Sign]"

        Else

            tmpString &= tmpObject & " AS [Sign]"

        End If

        Return tmpString
    End Function

#End Region

#Region " GetPaymentTypeFromDocuments "

    ''' <summary>
    ''' Returns the payment type name from the documents row of the given accounts. The first name
    ''' returned wins, and any error gives an empty string.
    ''' </summary>
    Private Function GetPaymentTypeFromDocuments(ByVal operType As CommonModule.TOperType, _
            ByVal objNumbers() As Object) As String
        Dim tmpValue As String
        Dim sql As String
        Try
            sql = "SELECT pt.Name FROM documents d, paymenttypes pt " & _
                    "WHERE pt.ID = d.PaymentType AND d.OperType = " & CInt(operType) & " AND d.Acct IN (" & _
                    GetParamsStatement(objNumbers) & ")"

            tmpValue = CStr(dbConnection.ExecuteScalar(sql, objNumbers))
        Catch ex As Exception
            tmpValue = String.Empty
        End Try
        Return tmpValue
    End Function
#End Region

#Region " GetObjectFromStatement "

    ''' <summary>
    ''' Returns the name of the object of the ReceivedTransferGoodVoucher operation with this
    ''' account number, as a quoted SQL literal, regardless of the caller's operation type.
    ''' </summary>
    Private Function GetObjectFromStatement(ByVal docNumber As Integer) As String
        Dim tmpValue As String
        Dim sql As String

        sql = "SELECT obj.Name2 FROM objects obj, operations o WHERE " & _
                "obj.ID = o.ObjectID AND o.OperType = ? AND o.Acct = ? GROUP BY obj.Name2"
        tmpValue = CStr(dbConnection.ExecuteScalar(sql, New Object() {CInt(CommonModule.TOperType.ReceivedTransferGoodVoucher), docNumber}))
        Return "'" & dbConnection.ParseInputParameter(tmpValue, False) & "'"
    End Function

#End Region

#Region " GetDocumentTotal "

    ''' <summary>
    ''' Returns the document total rounded to 2 decimals, summing Qtty times the price expression
    ''' for the exact operType over the listed accounts. The first Select chooses the price: the
    ''' delivery or the selling side per type and configuration. With config.VATPrice set it uses
    ''' the price alone; otherwise it adds the matching VAT column.
    ''' </summary>
    Private Function GetDocumentTotal(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object, Optional ByVal hasDiscount As Boolean = True) As Double
        Dim tmpValue As Double
        Dim sql As String
        Dim operationPrice As String = String.Empty

        Select Case operType
            ' Supplier-side and production types are valued at delivery prices.
            Case CommonModule.TOperType.ReceivedGoodVoucher, CommonModule.TOperType.Waste, CommonModule.TOperType.OutgoingVatForm, _
                 CommonModule.TOperType.ReceivedDebitNote, CommonModule.TOperType.ReceivedCreditNote, _
                 CommonModule.TOperType.ConsigmentGiveBySupplier, CommonModule.TOperType.ConsigmentAcctBySupplier, _
                 CommonModule.TOperType.ConsigmentReturnBySupplier
                If config.VATPrice Then operationPrice = "PriceIn" Else operationPrice = "(PriceIn + VATIn)"
            Case CommonModule.TOperType.Revision
                If config.RevisionPaymentType = Configuration.TRevisionPaymentType.DeliveryPrice Then
                    If config.VATPrice Then operationPrice = "PriceIn" Else operationPrice = "(PriceIn + VATIn)"
                Else
                    If config.VATPrice Then operationPrice = "PriceOut" Else operationPrice = "(PriceOut + VATOut)"
                End If
            ' Transfers follow the TransferPriceOut setting, and WriteOff follows
            ' WriteOffByPriceOut.
            Case CommonModule.TOperType.TransferGoodVoucher, CommonModule.TOperType.ReceivedTransferGoodVoucher
                If config.TransferPriceOut Then
                    If config.VATPrice Then operationPrice = "PriceOut" Else operationPrice = "(PriceOut + VATOut)"
                Else
                    If config.VATPrice Then operationPrice = "PriceIn" Else operationPrice = "(PriceIn + VATIn)"
                End If
            Case CommonModule.TOperType.WriteOff
                If config.WriteOffByPriceOut Then
                    If config.VATPrice Then operationPrice = "PriceOut" Else operationPrice = "(PriceOut + VATOut)"
                Else
                    If config.VATPrice Then operationPrice = "PriceIn" Else operationPrice = "(PriceIn + VATIn)"
                End If
            Case CommonModule.TOperType.Production, CommonModule.TOperType.ProductionResult, _
                 CommonModule.TOperType.ComplexProduction, CommonModule.TOperType.ComplexProductionResult
                If config.VATPrice Then operationPrice = "PriceIn" Else operationPrice = "(PriceIn + VATIn)"
            Case Else
                If config.VATPrice Then operationPrice = "PriceOut" Else operationPrice = "(PriceOut + VATOut)"

        End Select


        Try
            ' When delivery prices are hidden and the chosen price is a delivery price, the total
            ' is reported as 0 and no query runs.
            Select Case operType
                Case CommonModule.TOperType.ReceivedGoodVoucher, CommonModule.TOperType.Waste, CommonModule.TOperType.OutgoingVatForm, _
                     CommonModule.TOperType.ReceivedDebitNote, CommonModule.TOperType.ReceivedCreditNote, _
                     CommonModule.TOperType.ConsigmentGiveBySupplier, CommonModule.TOperType.ConsigmentAcctBySupplier, _
                     CommonModule.TOperType.ConsigmentReturnBySupplier
                    If config.HideDeliveryPrices Then Return 0
                Case CommonModule.TOperType.TransferGoodVoucher, CommonModule.TOperType.ReceivedTransferGoodVoucher
                    If config.HideDeliveryPrices Then
                        If Not config.TransferPriceOut Then Return 0
                    End If
                Case CommonModule.TOperType.WriteOff
                    If config.HideDeliveryPrices Then
                        If Not config.WriteOffByPriceOut Then Return 0
                    End If
                Case CommonModule.TOperType.Revision
                    If config.HideDeliveryPrices AndAlso _
                        config.RevisionPaymentType = Configuration.TRevisionPaymentType.DeliveryPrice Then Return 0
            End Select

            ' With hasDiscount, the stored prices are summed as they are, so the total is after
            ' discount.
            If hasDiscount Then
                sql = _
                    "SELECT SUM(Qtty * {0}) FROM operations WHERE OperType = " & CByte(operType) & " AND " & _
                    "Acct IN (" & GetParamsStatement(objNumbers) & ")"
                sql = String.Format(sql, operationPrice)
            Else
                ' The discount is undone line by line: Qtty 2 at price 9 with Discount 10 gives 18
                ' / 90 * 100 = 20.
                sql = "SELECT SUM(((Qtty * {0}) / (100 - Discount)) * 100) FROM operations WHERE OperType = " & CByte(operType) & " AND " & _
                    "Acct IN (" & GetParamsStatement(objNumbers) & ")"
                sql = String.Format(sql, operationPrice)
            End If


            ' SUM over no rows is NULL, and CDbl of DBNull throws, so an empty document ends in
            ' the catch and totals 0.
            tmpValue = CommonModule.MIRound(CDbl(dbConnection.ExecuteScalar(sql, objNumbers)), 2)
        Catch ex As Exception
            tmpValue = 0
        End Try
        Return tmpValue
    End Function

#End Region

#Region " GetInvoiceTotal "

    ''' <summary>
    ''' Invoice total rounded to 2 decimals. Received debit and credit notes use PriceIn and VatIn,
    ''' every other type PriceOut and VatOut. VAT is added only when config.VATPrice is off. Unlike
    ''' GetDocumentTotal, it ignores HideDeliveryPrices.
    ''' </summary>
    Private Function GetInvoiceTotal(ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As Double
        Dim totalPrice As Double
        Dim sql As String

        Try
            Select Case operType
                Case CommonModule.TOperType.ReceivedDebitNote, CommonModule.TOperType.ReceivedCreditNote
                    If config.VATPrice Then
                        sql = "SELECT SUM(Qtty * PriceIn)"
                    Else
                        sql = "SELECT SUM(Qtty * (PriceIn + VatIn))"
                    End If
                Case Else

                    If config.VATPrice Then
                        sql = "SELECT SUM(Qtty * PriceOut)"
                    Else
                        sql = "SELECT SUM(Qtty * (PriceOut + VatOut))"
                    End If
            End Select
            ' GoodVoucher and ConsigmentSale accounts are summed together, matching how
            ' GetInvoiceData collects them.
            Select Case operType
                Case CommonModule.TOperType.GoodVoucher, CommonModule.TOperType.ConsigmentSale
                    sql &= String.Format(" FROM operations WHERE OperType IN ({0}, {1}) AND Acct IN (" & GetParamsStatement(objNumbers) & ")", _
                                         CInt(CommonModule.TOperType.GoodVoucher), CInt(CommonModule.TOperType.ConsigmentSale))
                Case Else
                    sql &= String.Format(" FROM operations WHERE OperType = {0} AND Acct IN ({1})", CInt(operType), GetParamsStatement(objNumbers))

            End Select
            ' A query error or a NULL sum ends in the catch and gives 0.
            totalPrice = CommonModule.MIRound(CDbl(dbConnection.ExecuteScalar(sql, objNumbers)), 2)
        Catch ex As Exception
            totalPrice = 0
        End Try
        Return totalPrice
    End Function

#End Region

#Region " GetOperTypeStatement "

    ''' <summary>
    ''' Returns a WHERE condition on tableName.OperType, widening paired types to both members.
    ''' Grouped mode (isGroup) is used for header and document matching and leaves production types
    ''' unpaired. Ungrouped mode also pairs Production with ProductionResult and ComplexProduction
    ''' with ComplexProductionResult.
    ''' </summary>
    Private Function GetOperTypeStatement(ByVal tableName As String, _
        ByVal operType As CommonModule.TOperType, _
        Optional ByVal isGroup As Boolean = False) As String
        Dim operTypeStatement As String

        If isGroup Then
            Select Case operType
                Case CommonModule.TOperType.GoodVoucher, CommonModule.TOperType.ConsigmentSale
                    operTypeStatement = String.Format("{0}.OperType IN ({1}, {2})", tableName, _
                        CInt(CommonModule.TOperType.GoodVoucher), CInt(CommonModule.TOperType.ConsigmentSale))
                ' A received transfer is matched through the outgoing TransferGoodVoucher type in
                ' both modes; the two sides of a transfer share the outgoing rows.
                Case CommonModule.TOperType.TransferGoodVoucher, CommonModule.TOperType.ReceivedTransferGoodVoucher
                    operTypeStatement = String.Format("{0}.OperType = {1}", tableName, _
                        CInt(CommonModule.TOperType.TransferGoodVoucher))
                Case Else
                    operTypeStatement = String.Format("{0}.OperType = {1}", tableName, CInt(operType))
            End Select
        Else
            Select Case operType
                Case CommonModule.TOperType.Production, CommonModule.TOperType.ProductionResult
                    operTypeStatement = String.Format("{0}.OperType IN ({1}, {2})", tableName, _
                        CInt(CommonModule.TOperType.Production), CInt(CommonModule.TOperType.ProductionResult))
                Case CommonModule.TOperType.ComplexProduction, CommonModule.TOperType.ComplexProductionResult
                    ' The order inside IN does not matter; both complex-production types are
                    ' included.
                    operTypeStatement = String.Format("{0}.OperType IN ({1}, {2})", tableName, _
                        CInt(CommonModule.TOperType.ComplexProductionResult), CInt(CommonModule.TOperType.ComplexProduction))
                Case CommonModule.TOperType.TransferGoodVoucher, CommonModule.TOperType.ReceivedTransferGoodVoucher
                    operTypeStatement = String.Format("{0}.OperType = {1}", tableName, _
                        CInt(CommonModule.TOperType.TransferGoodVoucher))
                Case CommonModule.TOperType.GoodVoucher, CommonModule.TOperType.ConsigmentSale
                    operTypeStatement = String.Format("{0}.OperType IN ({1}, {2})", tableName, _
                        CInt(CommonModule.TOperType.GoodVoucher), CInt(CommonModule.TOperType.ConsigmentSale))
                Case Else
                    operTypeStatement = String.Format("{0}.OperType = {1}", tableName, CInt(operType))
            End Select
        End If
        Return operTypeStatement

    End Function

#End Region

#Region " GetParamsStatement "

    ''' <summary>
    ''' Returns one ? per array element, comma-separated: three elements give "?, ?, ?" and an empty
    ''' array gives an empty string. Only the length is read, never the values.
    ''' </summary>
    Private Function GetParamsStatement(ByVal objArray() As Object) As String
        Dim builder As New StringBuilder

        Dim i As Integer
        For i = 0 To objArray.GetLength(0) - 1
            If i = objArray.GetLength(0) - 1 Then
                builder.Append("?")

            Else
                builder.Append("?, ")

            End If
        Next
        Return builder.ToString

    End Function

#End Region

#Region " GetOperationPriceStatement "

    ''' <summary>
    ''' Returns the price column list for item lines (CurrencyPrice, Price, DiscountedPrice,
    ''' CurrencyDiscountedPrice, InvoicePrice) without a leading or trailing comma. It rebuilds the
    ''' pre-discount price from the stored discounted price and divides by CurrencyRate for the
    ''' currency columns.
    ''' </summary>
    Private Function GetOperationPriceStatement(ByVal operType As CommonModule.TOperType) As String
        Dim calculationPrice As String = GetCalculationPrice(operType, False)
        Dim operationPriceWithoutVAT As String
        Dim operationPriceWithoutVATNotDiscounted As String
        Dim priceStatement As String

        ' Hidden delivery prices print as zeros, but only when the line's price is PriceIn.
        If config.HideDeliveryPrices And calculationPrice = "PriceIn" Then
            priceStatement = " 0 AS Price, " & _
                "0 AS DiscountedPrice, 0 AS CurrencyPrice, 0 AS CurrencyDiscountedPrice,"
        Else
            If operType = CommonModule.TOperType.Revision Then
                ' Revision at delivery price uses the PriceIn of the paired stored row (ID plus
                ' offset, SrcDocID 2) for counted lines, and the line's own PriceIn otherwise, as
                ' in GetOperationDetailsSQL.
                If config.RevisionPaymentType = Configuration.TRevisionPaymentType.DeliveryPrice Then
                    Dim offset As Integer = CommonModule.GetAutoIncrementOffset(dbConnection)
                    operationPriceWithoutVAT = String.Format("CASE o.SrcDocID WHEN 0 THEN o.PriceIn " & _
                            "ELSE (SELECT PriceIn FROM operations o2 WHERE " & _
                            "o2.OperType = o.OperType AND o2.Acct = o.Acct AND " & _
                            "o2.GoodID = o.GoodID AND o2.ID = o.ID + {0} AND o2.SrcDocID = 2) END / " & _
                            "o.CurrencyRate", offset)
                    operationPriceWithoutVATNotDiscounted = String.Format("CASE o.SrcDocID WHEN 0 THEN o.PriceIn " & _
                            "ELSE (SELECT PriceIn FROM operations o2 WHERE " & _
                            "o2.OperType = o.OperType AND o2.Acct = o.Acct AND " & _
                            "o2.GoodID = o.GoodID AND o2.ID = o.ID + {0} AND o2.SrcDocID = 2) END", offset)

                Else
                    ' Revision at selling price grosses PriceOut up by the discount and prints the
                    ' same value as both Price and DiscountedPrice.
                    operationPriceWithoutVAT = "o.PriceOut / (1 - (o.Discount / 100))" & _
                        " / o.CurrencyRate"
                    operationPriceWithoutVATNotDiscounted = "o.PriceOut / (1 - (o.Discount / 100))"
                End If
                priceStatement = operationPriceWithoutVAT & " AS CurrencyPrice,"
                priceStatement &= operationPriceWithoutVATNotDiscounted & " AS Price,"
                priceStatement &= operationPriceWithoutVATNotDiscounted & " AS DiscountedPrice,"
                priceStatement &= operationPriceWithoutVAT & " AS CurrencyDiscountedPrice,"
            Else
                Select Case config.DiscountCalculation
                    ' Standard discount: price / (1 - d/100). A DiscountedPrice of 90 with
                    ' Discount 10 gives 90 / 0.9 = 100.
                    Case Configuration.TDiscountMethod.Standard
                        operationPriceWithoutVAT = String.Format( _
                            "o.{0} / (1 - (o.Discount / 100)) / o.CurrencyRate", _
                             calculationPrice)
                        operationPriceWithoutVATNotDiscounted = String.Format( _
                            "o.{0} / (1 - (o.Discount / 100))", calculationPrice)
                    ' For-receipt discount: price / (1 - d/(100 + d)), which equals price * (100 +
                    ' d) / 100. A price of 90 with Discount 10 gives 99.
                    Case Configuration.TDiscountMethod.ForReceipt
                        operationPriceWithoutVAT = String.Format( _
                            "o.{0} / (1 - (o.Discount / (100 + o.Discount))) / o.CurrencyRate", _
                            calculationPrice)
                        operationPriceWithoutVATNotDiscounted = String.Format( _
                            "o.{0} / (1 - (o.Discount / (100 + o.Discount)))", calculationPrice)
                    ' Any other method grosses up like Standard but skips the CurrencyRate
                    ' division, so CurrencyPrice equals Price.
                    Case Else
                        operationPriceWithoutVAT = String.Format( _
                            "o.{0} / (1 - (o.Discount / 100))", calculationPrice)
                        operationPriceWithoutVATNotDiscounted = String.Format( _
                            "o.{0} / (1 - (o.Discount / 100))", calculationPrice)
                End Select
                ' A 100 percent discount would make the divisor 1 - 1 = 0, so the CASE prints 0
                ' for those lines instead.
                priceStatement = String.Format(" CASE o.Discount WHEN 100 THEN 0 ELSE {0} END AS CurrencyPrice,", operationPriceWithoutVAT)
                priceStatement &= String.Format(" CASE o.Discount WHEN 100 THEN 0 ELSE {0} END AS Price,", operationPriceWithoutVATNotDiscounted)

                priceStatement &= String.Format( _
                    " o.{0} AS DiscountedPrice,", calculationPrice)
                priceStatement &= String.Format( _
                    " o.{0} / o.CurrencyRate AS CurrencyDiscountedPrice,", calculationPrice)
            End If
        End If

        ' InvoicePrice is PriceOut minus VatOut when config.VATPrice is set, and plain PriceOut
        ' otherwise, whatever the line's calculation price.
        If config.VATPrice Then
            priceStatement &= " (o.PriceOut - o.VatOut) AS InvoicePrice"
        Else
            priceStatement &= " o.PriceOut AS InvoicePrice"
        End If

        Return priceStatement
    End Function

#End Region

#Region " GetCalculationPrice "

    ''' <summary>
    ''' Maps an operation type to the operations column that values it, following the same grouping
    ''' and configuration switches as GetDocumentTotal. With isVat it returns the matching VAT
    ''' column: PriceIn pairs with VatIn, and PriceOut with VatOut.
    ''' </summary>
    Private Function GetCalculationPrice(ByVal operType As CommonModule.TOperType, Optional ByVal isVat As Boolean = False) As String
        Select Case operType
            Case CommonModule.TOperType.ReceivedGoodVoucher, CommonModule.TOperType.Waste, _
                 CommonModule.TOperType.Production, CommonModule.TOperType.ProductionResult, _
                 CommonModule.TOperType.OutgoingVatForm, CommonModule.TOperType.ReceivedDebitNote, _
                 CommonModule.TOperType.ReceivedCreditNote, CommonModule.TOperType.ConsigmentGiveBySupplier, _
                 CommonModule.TOperType.ConsigmentAcctBySupplier, CommonModule.TOperType.ConsigmentReturnBySupplier
                If isVat Then Return "VatIn" Else Return "PriceIn"
            Case CommonModule.TOperType.Revision
                If config.RevisionPaymentType = Configuration.TRevisionPaymentType.DeliveryPrice Then
                    If isVat Then Return "VatIn" Else Return "PriceIn"
                Else
                    If isVat Then Return "VatOut" Else Return "PriceOut"
                End If
            Case CommonModule.TOperType.TransferGoodVoucher, CommonModule.TOperType.ReceivedTransferGoodVoucher
                If config.TransferPriceOut Then
                    If isVat Then Return "VatOut" Else Return "PriceOut"
                Else
                    If isVat Then Return "VatIn" Else Return "PriceIn"
                End If
            Case CommonModule.TOperType.WriteOff
                If config.WriteOffByPriceOut Then
                    If isVat Then Return "VatOut" Else Return "PriceOut"
                Else
                    If isVat Then Return "VatIn" Else Return "PriceIn"
                End If
            Case Else
                If isVat Then Return "VatOut" Else Return "PriceOut"
        End Select
    End Function

#End Region

#Region " GetOperationName "

    ''' <summary>
    ''' Returns a SQL expression for the OperationName column. Production and ComplexProduction
    ''' label result rows with the products resource and all other rows with the materials resource,
    ''' N-prefixed on SQL Server. Other types get a blank literal.
    ''' </summary>
    Private Function GetOperationName(ByVal operType As CommonModule.TOperType) As String
        Dim operationNameStatement As String
        Dim unicodePrefix As String = String.Empty
        If config.DatabaseType = TDBAccessType.SQLServer Then unicodePrefix = "N"
        Select Case operType
            Case CommonModule.TOperType.Production
                operationNameStatement = "CASE o.Opertype WHEN " & _
                    CInt(CommonModule.TOperType.ProductionResult) & " THEN " & _
                    unicodePrefix & "'" & Resources.Dictionary.GetResource("strProducts") & _
                    "' ELSE " & unicodePrefix & "'" & Resources.Dictionary.GetResource("strMaterials") & "' END"
            Case CommonModule.TOperType.ComplexProduction
                operationNameStatement = "CASE o.Opertype WHEN " & _
                    CInt(CommonModule.TOperType.ComplexProductionResult) & " THEN " & _
                    unicodePrefix & "'" & Resources.Dictionary.GetResource("strProducts") & _
                    "' ELSE " & unicodePrefix & "'" & Resources.Dictionary.GetResource("strMaterials") & "' END"
            Case Else
                operationNameStatement = "' '"
        End Select
        Return operationNameStatement
    End Function

#End Region

#Region " GetOperDescription "

    ''' <summary>
    ''' Returns a localized description for the operation type from the resource dictionary, or an
    ''' empty string. GetDocumentData embeds it between quotes as OperDescription.
    ''' </summary>
    Private Function GetOperDescription(ByVal operType As CommonModule.TOperType) As String
        Dim description As String

        Select Case operType
            Case CommonModule.TOperType.ConsigmentGiveProtocol
                description = Resources.Dictionary.GetResource("strRPTConsigGiveProtocol")
            Case CommonModule.TOperType.ConsigmentReturnProtocol
                description = Resources.Dictionary.GetResource("strRPTConsigReturnProtocol")
            Case CommonModule.TOperType.GoodVoucher, CommonModule.TOperType.ConsigmentSale
                description = Resources.Dictionary.GetResource("strGoodVoucherSale")
            Case CommonModule.TOperType.ReceivedGoodVoucher
                description = Resources.Dictionary.GetResource("strGoodVoucherDelivery")
            Case CommonModule.TOperType.Revision
                description = Resources.Dictionary.GetResource("strRevisionProtocol")
            Case CommonModule.TOperType.TransferGoodVoucher, CommonModule.TOperType.ReceivedTransferGoodVoucher
                description = Resources.Dictionary.GetResource("strRPTGoodVoucherTransfer")
            Case CommonModule.TOperType.ReceivedDebitNote
                description = Resources.Dictionary.GetResource("strReceivedDebitNote")
            Case CommonModule.TOperType.ReceivedCreditNote
                description = Resources.Dictionary.GetResource("strReceivedCreditNote")
            Case CommonModule.TOperType.ConsigmentGiveBySupplier
                description = Resources.Dictionary.GetResource("strGoodVoucherConsigGiveBySupplier")
            Case CommonModule.TOperType.ConsigmentAcctBySupplier
                description = Resources.Dictionary.GetResource("strGoodVoucherConsigAcctBySupplier")
            Case CommonModule.TOperType.ConsigmentReturnBySupplier
                description = Resources.Dictionary.GetResource("strGoodVoucherConsigReturnBySupplier")
            Case Else
                description = String.Empty
        End Select
        Return description

    End Function

#End Region

#Region " GetNoteExpression "

    ''' <summary>
    ''' Returns the Note column expression, including its trailing comma because selectStatement
    ''' places it right before obj.Code. Russian invoices, other than received debit and credit
    ''' notes, replace the note with a literal of the form rows|quantity, both spelled out in words.
    ''' </summary>
    Private Function GetNoteExpression(ByVal isInvoice As Boolean, ByVal operType As CommonModule.TOperType, ByVal objNumbers() As Object) As String
        Dim NoteExpression As String = "MIN(o.Note) AS [Note],"
        If isInvoice AndAlso config.Country = CommonModule.TCountry.Russia Then
            Select Case operType
                Case CommonModule.TOperType.ReceivedDebitNote, CommonModule.TOperType.ReceivedCreditNote
                Case Else
                    NoteExpression = String.Format("'{0}|{1}' AS [Note],", GetInvoiceRowsCount(CStr(CByte(operType)), objNumbers), GetQuantitySum(CStr(CByte(operType)), objNumbers))
            End Select
        End If
        Return NoteExpression
    End Function

#End Region

#Region " GetInvoiceRowsCount "

    ''' <summary>
    ''' Counts the operation lines of the listed accounts and returns the count spelled out in
    ''' Russian. The trailing unit words of the spelled-out number are replaced by a noun form
    ''' chosen from the last digits. Any failure returns a single space.
    ''' </summary>
    Private Function GetInvoiceRowsCount(ByVal operType As String, ByVal objNumbers() As Object) As String
        Dim sum As Integer
        Dim result As String
        Dim query As String
        Try
            query = String.Empty

            query &= " SELECT COUNT(1) FROM operations"
            ' operType arrives as the text of a byte and is compared numerically; GoodVoucher and
            ' ConsigmentSale are counted together.
            If CDbl(operType) = CommonModule.TOperType.GoodVoucher Or CDbl(operType) = CommonModule.TOperType.ConsigmentSale Then
                query &= " WHERE (OperType = " & CByte(CommonModule.TOperType.GoodVoucher) & " OR OperType = " & CByte(CommonModule.TOperType.ConsigmentSale) & ")"
            Else
                query &= " WHERE OperType = " & operType
            End If

            query &= " AND Acct IN (" & GetParamsStatement(objNumbers) & ")"
            sum = CInt(dbConnection.ExecuteScalar(query, objNumbers))
            result = NumberToText.Convert(sum, CommonModule.TLanguage.Russian, CommonModule.TCountry.Russia)
            ' sum \ 10 equal to 1 covers 10 through 19, which take one form. Otherwise the last
            ' digit decides: 21 gives 21 \ 10 = 2 and 21 - 20 = 1, so case 1; 3 falls into case 2,
            ' 3, 4.
            Select Case sum \ 10
                Case 1
                    result = result.Replace("рублей ровно", "мест")
                Case Else
                    Select Case sum - (sum \ 10 * 10)
                        Case 1
                            result = result.Replace("дин рубль 00 копеек", "дно место")

                        Case 2, 3, 4
                            result = result.Replace("рубля 00 копеек", "места")
                        Case Else
                            result = result.Replace("рублей 00 копеек", "мест")
                    End Select
            End Select

        Catch ex As Exception
            result = " "
        End Try
        Return result
    End Function

#End Region

#Region " GetQuantitySum "

    ''' <summary>
    ''' Same approach as GetInvoiceRowsCount, but it spells out the total quantity of the lines with
    ''' a different noun. CInt rounds a fractional sum to a whole number before it is spelled out.
    ''' </summary>
    Private Function GetQuantitySum(ByVal operType As String, ByVal objNumbers() As Object) As String
        Dim sum As Integer
        Dim result As String
        Dim query As String
        Try
            query = String.Empty

            query &= " SELECT SUM(qtty) FROM operations"
            If CDbl(operType) = CommonModule.TOperType.GoodVoucher Or CDbl(operType) = CommonModule.TOperType.ConsigmentSale Then
                query &= " WHERE (OperType = " & CByte(CommonModule.TOperType.GoodVoucher) & " OR OperType = " & CByte(CommonModule.TOperType.ConsigmentSale) & ")"
            Else
                query &= " WHERE OperType = " & operType
            End If

            query &= " AND Acct IN (" & GetParamsStatement(objNumbers) & ")"
            sum = CInt(dbConnection.ExecuteScalar(query, objNumbers))
            ' The replaced phrases differ from GetInvoiceRowsCount, so each method matches its own
            ' wording of the spelled-out number.
            result = NumberToText.Convert(sum, CommonModule.TLanguage.Russian, CommonModule.TCountry.Russia)
            Select Case sum \ 10
                Case 1
                    result = result.Replace("рублей ровно", "позиций")
                Case Else
                    Select Case sum - (sum \ 10 * 10)
                        Case 1
                            result = result.Replace("дин рубль ровно", "дна позиция")

                        Case 2, 3, 4
                            result = result.Replace("рубля ровно", "позиции")
                        Case Else
                            result = result.Replace("рублей ровно", "позиций")
                    End Select
            End Select

        Catch ex As Exception
            result = " "
        End Try
        Return result
    End Function

#End Region

#Region " GetDefaultCurrencySymbol "

    ''' <summary>
    ''' Reads the currency code of currency ID 1 and returns the local symbol of the first installed
    ''' culture whose region uses that ISO code. If none matches, it returns the stored code itself.
    ''' </summary>
    Private Function GetDefaultCurrencySymbol() As String
        Dim sql As String = "SELECT [currency] FROM currencies WHERE ID = 1"
        Dim tmpCurrency As String = CStr(dbConnection.ExecuteScalar(sql))
        Dim culture As Globalization.CultureInfo
        Dim region As Globalization.RegionInfo
        Dim symbol As String

        ' Skips the invariant culture (LCID &H7F) and neutral cultures, because RegionInfo
        ' requires a specific culture.
        For Each culture In Globalization.CultureInfo.GetCultures(Globalization.CultureTypes.InstalledWin32Cultures)
            'skip invariant culture
            If culture.LCID <> &H7F AndAlso Not culture.IsNeutralCulture Then

                region = New Globalization.RegionInfo(culture.LCID)
                symbol = region.ISOCurrencySymbol
                'check for 'BGL' - old Bulgarian currency
                If symbol = "BGL" Then symbol = "BGN"
                ' Before comparing, BGL is mapped to BGN, so a stored BGN code still matches
                ' regions that report BGL.
                If symbol = tmpCurrency Then Return region.CurrencySymbol
            End If
        Next
        Return tmpCurrency
    End Function

#End Region

#Region " AddLogoColumn "

    ''' <summary>
    ''' Adds a byte-array Picture column to the header table and puts the logo file's bytes into its
    ''' first row. Any error, such as a missing file or an empty table, is swallowed and leaves the
    ''' column empty.
    ''' </summary>
    Private Sub AddLogoColumn(ByRef table As DataTable)
        Dim sFile As String
        Dim picture() As Byte
        Dim objReader As BinaryReader

        Try

            ' The column is added before any check, so reports always find a Picture column even
            ' when no logo is configured.
            table.Columns.Add("Picture", Type.GetType("System.Byte[]"))

            sFile = config.LogoName()
            ' No logo name means the column stays DBNull.
            If sFile = String.Empty Then Return
            objReader = New BinaryReader(New System.IO.FileStream(sFile, FileMode.Open, FileAccess.Read))
            picture = objReader.ReadBytes(Convert.ToInt32(objReader.BaseStream.Length))

            objReader.Close()
            ' Only the first header row receives the logo.
            table.Rows(0)("Picture") = picture
        Catch ex As Exception

        End Try
    End Sub


#End Region

#Region " GetItemQuantityForAllLocations "

    ''' <summary>
    ''' Returns the stock quantity of one item summed over all store rows; a query error or a NULL
    ''' sum for an item with no store rows gives 0.
    ''' </summary>
    Private Function GetItemQuantityForAllLocations(ByVal itemID As Integer) As Double
        Dim query As String = "SELECT SUM(Qtty) FROM store WHERE GoodID = ?"
        Try
            Return _
                CDbl(dbConnection.ExecuteScalar(query, _
                    New Object() {itemID}))
        Catch ex As Exception
            Return 0
        End Try
    End Function

#End Region

End Class
