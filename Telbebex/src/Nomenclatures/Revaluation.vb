' Creates revaluation records (Operations rows with OperType 100 that carry an object's out-price
' for a good) when goods prices or an object's price group change, and does so only when the
' configured country is Macedonia. The instance overloads of SaveRevaluationDate load goods rows
' by ID, barcode, group or price override into a TGood through SetGoodsData. Most of them end in
' the TGood overload, which walks every non-deleted object. For each object it compares the price
' picked by the object's price group with the latest recorded price from GetUsingPrice, and it
' inserts a record where they differ. The object overload instead walks all goods for one object
' and compares against a snapshot taken earlier by SnapShotObjectData. Acct values come from the
' current maximum plus one. m_currentObjectData and m_operId are shared instance state, so the
' order of calls matters.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls

Namespace Nomenclatures
Public Class Revaluation

#Region " Class member declarations "
    Private m_dbApp As Data.Database
    Private m_config As Setup.Configuration
    'Snapshot object data
    Private m_currentObjectData As TObject
    ''' <summary>
    ''' Written into SrcDocID of every inserted record; it is non-zero only while the four-argument
    ''' overload runs and 0 for all other inserts.
    ''' </summary>
    Private m_operId As Integer
#End Region 'Class member declarations


#Region " Class constructor "
    Public Sub New(ByVal dbApp As Data.Database, ByVal config As Setup.Configuration)
        m_dbApp = dbApp
        m_config = config

        ' The snapshot starts with ID 0, so until SnapShotObjectData succeeds the object overload
        ' treats any object as new.
        m_currentObjectData = New TObject()
        m_operId = 0
    End Sub
#End Region 'Class constructor

    ''' <summary>
    ''' Used both as the Description text written to ECRReceipts and as the LIKE pattern that finds
    ''' those rows again, so changing it stops SaveOperationIdValue from recognising rows it already
    ''' wrote.
    ''' </summary>
    Public Shared ReadOnly RevaluationKey As String = "Revaluation temp data"

    '----------------------------------------------------------------------------------------------------
    ' Application date with current time
    '----------------------------------------------------------------------------------------------------
    Private ReadOnly Property ApplicationData As Date
        Get
            ' Takes the day from statusBarTag and the time of day from the system clock; if
            ' statusBarTag holds day D and the clock reads 14:05:30, the result is D at 14:05:30.
            Return New Date(statusBarTag.Year, statusBarTag.Month, statusBarTag.Day, Date.Now.Hour, Date.Now.Minute, Date.Now.Second)
        End Get
    End Property

#Region " Class public methods "
    '----------------------------------------------------------------------------------------------------
    ' Make revaluation records for goods, which are entered without revaluation
    '----------------------------------------------------------------------------------------------------
    Public Sub PrepareRevaluationData()

        ' Back-fills records for goods that have no OperType 100 row at all, so later comparisons
        ' have a price history to work from.
        If ExecuteMethod() Then
            Dim operDate As Date = Date.Now.AddDays(-1)
            ' Run at 09:15 on any day, this yields the previous day at 23:59:59, and every
            ' back-filled record gets that same timestamp.
            operDate = New Date(operDate.Year, operDate.Month, operDate.Day, 23, 59, 59)

            ' The grouped subquery lists goods that already have records; the LEFT JOIN plus IS
            ' NULL keeps only goods missing from it. Deleted goods are not filtered out here.
            Using goodsData As DataSet = m_dbApp.ExecuteDataset("SELECT * FROM Goods
                        LEFT JOIN
                        (SELECT GoodID FROM Operations WHERE OperType = 100 GROUP BY GoodID) AS [Operations]
                        ON Goods.ID = Operations.GoodID
                        WHERE Operations.GoodID IS NULL")

                If goodsData.Tables.Count > 0 Then

                    ' One TGood is reused for all rows; SetGoodsData overwrites its ID and ten
                    ' out-prices for each row.
                    Dim goods As New TGood()
                    For Each currentGoodsRecord As DataRow In goodsData.Tables(0).Rows

                        If SetGoodsData(currentGoodsRecord, goods) Then
                            ' These goods have no history, so GetUsingPrice returns -1 and
                            ' PriceIsChanged is true for every object, giving each non-deleted
                            ' object one record.
                            SaveRevaluationDate(goods, operDate)
                        End If

                    Next currentGoodsRecord

                End If
            End Using
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Initialize current object data.
    ' This object data is used to save revaluation data in case of global goods price update and for check
    ' for changed price.
    '----------------------------------------------------------------------------------------------------
    Public Sub SnapShotObjectData(ByVal objectId As Integer)
        If ExecuteMethod() Then
            ' Captures the object's stored price group before it is edited, so the object overload
            ' can tell whether the group changed.
            Using objectData As DataSet = m_dbApp.ExecuteDataset("Select * FROM Objects WHERE ID = ?", objectId)
                If objectData.Tables.Count > 0 AndAlso
                        objectData.Tables(0).Rows.Count > 0 Then

                    ' A row that cannot be read resets the snapshot to ID 0, which the object
                    ' overload then treats as a new object and records every good.
                    If Not SetCurrentObjectData(objectData.Tables(0).Rows(0)) Then
                        ClearSnapShotObjectData()
                    End If

                Else
                    ' Raised only when the country check has passed and no object row exists for
                    ' the given ID.
                    Throw New Exception("Data for snapshot object with Id " & objectId & " is absent!")
                End If
            End Using
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Clear snapshot object data
    '----------------------------------------------------------------------------------------------------
    Public Sub ClearSnapShotObjectData()
        'Clear snapshot object data
        m_currentObjectData.ID = 0
        'Price group reset to default value
        m_currentObjectData.PriceGroup = GoodPriceGroup.NotSet
    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Save revaluation data for all goods
    '----------------------------------------------------------------------------------------------------
    Public Sub SaveRevaluationDate(ByVal newGoodsData As TGood, Optional ByVal operDate As Date? = Nothing)

        If ExecuteMethod() Then
            Using objectsData As DataSet = _
                        m_dbApp.ExecuteDataset("SELECT * FROM Objects WHERE Deleted = 0")

                If objectsData.Tables.Count > 0 Then

                    ' Filled ByRef by PriceIsChanged with the price chosen by the current object's
                    ' price group.
                    Dim changedPrice As Double = 0
                    ' Read once and then incremented locally, so records from one call get
                    ' consecutive Acct values: with a current maximum of 41 and three changed
                    ' objects, they get 42, 43 and 44.
                    Dim acct As Integer = GetNextAcct()

                    If Not operDate.HasValue Then
                        ' Without an explicit date the record is stamped with the application day
                        ' plus the current time.
                        operDate = ApplicationData
                    End If

                    For Each currentObjectRecord As DataRow In objectsData.Tables(0).Rows

                        'Set data for current record
                        Dim objectDataIsSet As Boolean = SetCurrentObjectData(currentObjectRecord)

                        'Check if current object price is changed
                        If objectDataIsSet AndAlso PriceIsChanged(m_currentObjectData, newGoodsData, changedPrice) Then
                            ' m_currentObjectData was just filled from this object's row, so the
                            ' record goes to that object with its group's price.
                            AddNewRevaluationRecord(acct, m_currentObjectData.ID, newGoodsData, _
                                                    changedPrice, operDate.Value)
                            'Get new acct value
                            acct += 1
                        End If

                        'Clear snapshot object data
                        ClearSnapShotObjectData()
                    Next currentObjectRecord

                Else
                    ' Raised only when the query returns no table; an empty table simply produces
                    ' no records.
                    Throw New Exception("Objects data are absent!")
                End If
            End Using
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Save revaluation data for goods with given ID
    '----------------------------------------------------------------------------------------------------
    Public Sub SaveRevaluationDate(ByVal goodsId As Integer)

        If ExecuteMethod() Then
            ' A missing goods ID does nothing and raises no error.
            Using goodsData As DataSet = m_dbApp.ExecuteDataset("SELECT * FROM Goods WHERE ID = ?", goodsId)

                If goodsData.Tables.Count > 0 AndAlso
                            goodsData.Tables(0).Rows.Count > 0 Then


                    Dim goods As New TGood()
                    ' A row that fails to load is reported by SetGoodsData and skipped.
                    If SetGoodsData(goodsData.Tables(0).Rows(0), goods) Then

                        'When new revaluation records are created for all objects, 
                        'price doesn't save in Operations table. Then price should be taken from Goods table
                        SaveRevaluationDate(goods)

                    End If
                End If
            End Using
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Save reavaluation data for goods with given barcodes
    '----------------------------------------------------------------------------------------------------
    Public Sub SaveRevaluationDate(ByVal barcode1 As String, ByVal barcode2 As String, ByVal barcode3 As String)

        If ExecuteMethod() Then
            'Prepare common barcode WHERE statement
            Dim parameters As New List(Of Object)()
            ' Each non-empty barcode appends three OR clauses and three identical parameters in
            ' the same order. The placeholders are positional, so clause order and parameter order
            ' must stay aligned.
            Dim barcodeWhere As String = String.Empty

            If Not String.IsNullOrEmpty(barcode1) Then
                barcodeWhere = " OR BarCode1 LIKE ? OR BarCode2 LIKE ? OR BarCode3 LIKE ?"

                parameters.Add(barcode1)
                parameters.Add(barcode1)
                parameters.Add(barcode1)
            End If

            If Not String.IsNullOrEmpty(barcode2) Then
                barcodeWhere += " OR BarCode1 LIKE ? OR BarCode2 LIKE ? OR BarCode3 LIKE ?"

                parameters.Add(barcode2)
                parameters.Add(barcode2)
                parameters.Add(barcode2)
            End If

            If Not String.IsNullOrEmpty(barcode3) Then
                barcodeWhere += " OR BarCode1 LIKE ? OR BarCode2 LIKE ? OR BarCode3 LIKE ?"

                parameters.Add(barcode3)
                parameters.Add(barcode3)
                parameters.Add(barcode3)
            End If

            ' When all three barcodes are empty, no query runs and no records are made.
            If Not String.IsNullOrEmpty(barcodeWhere) Then
                ' 2 = 1 is always false, so the WHERE result depends only on the appended OR
                ' clauses. With only barcode2 given, the query becomes WHERE 2 = 1 OR BarCode1
                ' LIKE ? OR BarCode2 LIKE ? OR BarCode3 LIKE ?, with barcode2 passed three times.
                Using goodsData As DataSet = m_dbApp.ExecuteDataset(String.Format("SELECT * FROM Goods WHERE 2 = 1 {0}", barcodeWhere), parameters.ToArray())

                    If (goodsData.Tables.Count > 0) AndAlso (goodsData.Tables(0).Rows.Count > 0) Then
                        Dim goods As New TGood()

                        ' Only the first matching row is used, even when several goods match.
                        If SetGoodsData(goodsData.Tables(0).Rows(0), goods) Then
                            SaveRevaluationDate(goods)
                        End If
                    End If


                End Using
            End If
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Save reavaluation data for goods with given ID and price
    '----------------------------------------------------------------------------------------------------
    Public Sub SaveRevaluationDate(ByVal goodsId As Integer, ByVal newGoodsPrice As Double)

        If ExecuteMethod() Then
            Using goodsData As DataSet = m_dbApp.ExecuteDataset("SELECT * FROM Goods WHERE ID = ?", goodsId)

                If (goodsData.Tables.Count > 0) AndAlso (goodsData.Tables(0).Rows.Count > 0) Then
                    Dim goods As New TGood()

                    If SetGoodsData(goodsData.Tables(0).Rows(0), goods) Then
                        ' All ten prices become the same value, so whatever price group an object
                        ' uses, the compared price equals newGoodsPrice.
                        SetDefaultGoodsPrice(goods, newGoodsPrice)

                        SaveRevaluationDate(goods)
                    End If
                End If


            End Using
        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Save reavaluation data for goods for object with given ID
    '----------------------------------------------------------------------------------------------------
    Public Sub SaveRevaluationDate(ByVal newObjectData As TObject)

        If ExecuteMethod() Then
            'Set check goods price sign
            Dim check As Boolean

            ' A snapshot taken for a different object must not be compared with this one, so the
            ' method refuses to continue rather than compare against the wrong object's price
            ' group.
            If m_currentObjectData.ID <> 0 AndAlso m_currentObjectData.ID <> newObjectData.ID Then
                Throw New Exception("Base object state isn't set!")
            Else
                ' True when there is no snapshot (ID 0) or when the group differs; a snapshot of
                ' Price2 with a new group of Price2 gives False and writes nothing.
                check = m_currentObjectData.ID = 0 OrElse _
                        m_currentObjectData.PriceGroup <> newObjectData.PriceGroup
            End If

            'Add revaluation records only if current object is new or its price group is changed
            If check Then

                Using goodsData As DataSet = m_dbApp.ExecuteDataset("SELECT * FROM Goods WHERE Deleted = 0")

                    If goodsData.Tables.Count > 0 Then

                        Dim goods As New TGood()
                        Dim changedPrice As Double
                        ' Incremented locally per insert, as in the TGood overload, so records
                        ' from this call are numbered consecutively.
                        Dim acct As Integer = GetNextAcct()

                        For Each currentGoodsRecord As DataRow In goodsData.Tables(0).Rows

                            'Set goods data
                            If SetGoodsData(currentGoodsRecord, goods) Then
                                'Add new revaluation record if price is changed or current record is new
                                If PriceIsChanged(newObjectData, goods, changedPrice) OrElse _
                                    m_currentObjectData.ID = 0 Then

                                    ' Stamped with Date.Now rather than ApplicationData. The
                                    ' snapshot is left in place after this method returns.
                                    AddNewRevaluationRecord(acct, newObjectData.ID, goods, changedPrice, Date.Now)

                                    'Get new acct value
                                    acct += 1
                                End If
                            End If

                        Next currentGoodsRecord

                    End If

                End Using

            End If

        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Save revaluation data for goods in group with given ID
    '----------------------------------------------------------------------------------------------------
    Public Sub SaveRevaluationDate(ByVal goodsGroupID As Integer, ByVal withSubGroups As Boolean, ByVal goodsId As Integer)
        If ExecuteMethod() Then
            Dim sqlCommand = "SELECT * FROM Goods WHERE Deleted = 0"

            ' The group's sign is ignored both here and through ABS(GroupID) in the SQL, so -7 and
            ' 7 select the same goods.
            goodsGroupID = Math.Abs(goodsGroupID)

            ' A group ID of 0 adds no group filter; with a goodsId of 0 as well, every non-deleted
            ' good is processed.
            If goodsGroupID > 0 Then
                If withSubGroups Then
                    ' Subgroups are matched by code prefix: any group whose Code starts with the
                    ' chosen group's Code is included, and that includes the chosen group itself.
                    sqlCommand &= String.Format(" AND ABS(GroupID) IN
                        (
                        SELECT
                            ID
                        FROM GoodsGroups
                        WHERE
                            Code LIKE (
                                SELECT Code
                                FROM GoodsGroups
                                WHERE ID = {0}) + '%'
                        )", goodsGroupID)
                Else
                    sqlCommand &= String.Format(" AND ABS(GroupID) = {0} ", goodsGroupID)
                End If
            End If

            ' A positive goodsId narrows the selection to that single good within the chosen
            ' group.
            If goodsId > 0 Then
                sqlCommand &= String.Format(" AND ID = {0}", goodsId)
            End If

            ' Errors from the query and from the nested per-good calls, including the
            ' objects-absent exception, are reported here rather than passed to the caller.
            Try
                Using goodsData As DataSet = m_dbApp.ExecuteDataset(sqlCommand)
                    If goodsData.Tables.Count > 0 Then
                        Dim goods As New TGood()
                        For Each currentGoodsRecord As DataRow In goodsData.Tables(0).Rows
                            If SetGoodsData(currentGoodsRecord, goods) Then
                                ' Each good triggers a full pass over all non-deleted objects,
                                ' with one price lookup query per object.
                                SaveRevaluationDate(goods)
                            End If
                        Next
                    End If
                End Using

            Catch ex As Exception
                ErrorReport.ShowError(ex, "SaveRevaluationDate", "")
            End Try
        End If
    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Save revaluation data for goods and objec with given ID
    '----------------------------------------------------------------------------------------------------
    Public Sub SaveRevaluationDate(ByVal goodsId As Integer, ByVal goodsPrice As Double, ByVal operId As Integer, ByVal objectId As Integer)

        If ExecuteMethod() Then

            ' This makes AddNewRevaluationRecord write operId into SrcDocID; it is reset to 0 at
            ' the end of this method.
            m_operId = operId

            'Check existing of revaluation records
            Dim revaluationRecordId As Object = m_dbApp.ExecuteScalar("SELECT ID FROM Operations WHERE OperType = ? AND GoodID = ? AND ObjectID = ? AND SrcDocID = ?", _
                                                          100, _
                                                          goodsId, _
                                                          objectId, operId)

            ' A record already linked to this good, object and source document only has its price
            ' updated; otherwise a new one is inserted.
            If revaluationRecordId Is Nothing OrElse _
                IsDBNull(revaluationRecordId) Then
                'Create new revaluation record
                Using goodsData As DataSet = m_dbApp.ExecuteDataset("SELECT * FROM Goods WHERE ID = ?", goodsId)

                    If goodsData.Tables.Count > 0 AndAlso
                            goodsData.Tables(0).Rows.Count > 0 Then

                        Dim goods As New TGood()
                        If SetGoodsData(goodsData.Tables(0).Rows(0), goods) Then
                            ' Setting every price is what feeds goodsPrice through, since no price
                            ' group is consulted and no comparison with earlier prices is made on
                            ' this path.
                            SetDefaultGoodsPrice(goods, goodsPrice)

                            ' Each insert reads the maximum Acct afresh and adds one.
                            AddNewRevaluationRecord(GetNextAcct(), objectId, goods, goodsPrice, ApplicationData)
                        End If
                    End If
                End Using

            Else
                ' Only PriceOut changes; VATOut, Date and Acct keep the values from the original
                ' insert.
                UpdateRevaluationRecord(CInt(revaluationRecordId), goodsPrice)
            End If

            m_operId = 0

        End If

    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Method save operation ID value
    '----------------------------------------------------------------------------------------------------
    Public Shared Sub SaveOperationIdValue(ByVal country As TCountry,
                                           ByRef dbApp As Telbebex.Data.Database,
                                           ByVal operType As TOperType,
                                           ByVal operId As Integer,
                                           ByVal previousRecordId As Integer)

        ' The shared method receives the country as a parameter and does not use m_config.
        If country = TCountry.Macedonia Then
            Try
                'Check if record already exists
                Dim recordId As Object = dbApp.ExecuteScalar("SELECT ID FROM ECRReceipts WHERE OperType = ? AND Acct = ? AND Description LIKE ?",
                                                             CInt(operType),
                                                             operId,
                                                             RevaluationKey)

                ' A receipt row is inserted only when none exists yet for this OperType and Acct
                ' with the RevaluationKey description, so repeated calls add at most one row.
                If recordId Is Nothing OrElse IsDBNull(recordId) Then
                    ' The first row returned for this OperType and Acct supplies the ID and Date
                    ' used in the receipt.
                    Using operData As DataSet = dbApp.ExecuteDataset("SELECT * FROM Operations WHERE OperType = ? AND Acct = ?",
                                                                          CInt(operType), operId)

                        If operData.Tables.Count > 0 AndAlso
                                    operData.Tables(0).Rows.Count > 0 Then

                            ' ReceiptID is previousRecordId unless that is -1, in which case the
                            ' first operation row's ID is used; with -1 and a row ID of 523,
                            ' ReceiptID becomes 523.
                            dbApp.ExecuteNonQuery("INSERT INTO ECRReceipts
                                    (OperType, Acct, ReceiptID, ReceiptDate, ReceiptType, ECRID,
                                    Description, Total, UserID, UserRealTime)
                                    VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                                  CInt(operType), operId, IIf(previousRecordId = -1, operData.Tables(0).Rows(0).Field(Of Integer)("ID"), previousRecordId), _
                                                  operData.Tables(0).Rows(0).Field(Of Date)("Date"), _
                                                  0, " ", Revaluation.RevaluationKey, 0, 0, Date.Now)
                        End If
                    End Using
                End If
            Catch ex As Exception
                'Not handle exception
            End Try
        End If
    End Sub

#End Region

    '----------------------------------------------------------------------------------------------------
    ' Set goods data
    '----------------------------------------------------------------------------------------------------
    Private Function SetGoodsData(ByRef goodsRecord As DataRow, ByRef goods As TGood) As Boolean
        ' Returns False after reporting any read or conversion error. Fields assigned before the
        ' error keep their new values, so the reused TGood may hold a mix of rows.
        Try
            'Set ID value
            goods.ID = goodsRecord.Field(Of Integer)("ID")

            'Set price values
            goods.PriceOut1 = IIf(IsDBNull(goodsRecord("PriceOut1")), 0, goodsRecord("PriceOut1"))
            ' A DBNull price becomes 0, so a good with no price in a group compares as priced at
            ' 0.
            goods.PriceOut2 = IIf(IsDBNull(goodsRecord("PriceOut2")), 0, goodsRecord("PriceOut2"))
            goods.PriceOut3 = IIf(IsDBNull(goodsRecord("PriceOut3")), 0, goodsRecord("PriceOut3"))
            goods.PriceOut4 = IIf(IsDBNull(goodsRecord("PriceOut4")), 0, goodsRecord("PriceOut4"))
            goods.PriceOut5 = IIf(IsDBNull(goodsRecord("PriceOut5")), 0, goodsRecord("PriceOut5"))
            goods.PriceOut6 = IIf(IsDBNull(goodsRecord("PriceOut6")), 0, goodsRecord("PriceOut6"))
            goods.PriceOut7 = IIf(IsDBNull(goodsRecord("PriceOut7")), 0, goodsRecord("PriceOut7"))
            goods.PriceOut8 = IIf(IsDBNull(goodsRecord("PriceOut8")), 0, goodsRecord("PriceOut8"))
            goods.PriceOut9 = IIf(IsDBNull(goodsRecord("PriceOut9")), 0, goodsRecord("PriceOut9"))
            goods.PriceOut10 = IIf(IsDBNull(goodsRecord("PriceOut10")), 0, goodsRecord("PriceOut10"))
        Catch ex As Exception
            ErrorReport.ShowError(ex, "SetGoodsData", "")

            Return False
        End Try

        Return True
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Set default goods price
    '----------------------------------------------------------------------------------------------------
    Private Sub SetDefaultGoodsPrice(ByRef goods As TGood, ByVal goodsPrice As Double)
        ' Used by both price-override paths, so that every price group sees the same value.
        goods.PriceOut1 = goodsPrice
        goods.PriceOut2 = goodsPrice
        goods.PriceOut3 = goodsPrice
        goods.PriceOut4 = goodsPrice
        goods.PriceOut5 = goodsPrice
        goods.PriceOut6 = goodsPrice
        goods.PriceOut7 = goodsPrice
        goods.PriceOut8 = goodsPrice
        goods.PriceOut9 = goodsPrice
        goods.PriceOut10 = goodsPrice
    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Set object data
    '----------------------------------------------------------------------------------------------------
    Private Function SetCurrentObjectData(ByRef objectRecord As DataRow) As Boolean
        ' Writes straight into the shared snapshot. On failure the ID may already hold the new
        ' value while PriceGroup keeps the old one.
        Try
            'Set ID value
            m_currentObjectData.ID = objectRecord.Field(Of Integer)("ID")

            'Set price group for current object
            m_currentObjectData.PriceGroup = CType(objectRecord.Field(Of Integer)("PriceGroup"), GoodPriceGroup)
        Catch ex As Exception
            ErrorReport.ShowError(ex, "SetCurrentObjectData", "")

            Return False
        End Try

        Return True
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Get next Acct value
    '----------------------------------------------------------------------------------------------------
    Private Function GetNextAcct() As Integer

        'Get acct value
        Dim acct As Object = m_dbApp.ExecuteScalar("SELECT MAX(Acct) FROM Operations WHERE OperType = ?", 100)

        ' With no OperType 100 rows, MAX returns NULL and numbering starts at 1; otherwise a
        ' maximum of 41 yields 42.
        If acct Is Nothing OrElse IsDBNull(acct) Then
            Return 1
        Else
            Return CInt(acct) + 1
        End If

    End Function

    '----------------------------------------------------------------------------------------------------
    ' Method check if current object price for goods is equal to changed goods price
    '----------------------------------------------------------------------------------------------------
    Private Function PriceIsChanged(ByRef [object] As TObject, ByRef newGoods As TGood, ByRef changedPrice As Double) As Boolean

        ' A result of -1 means this object and good have no record yet.
        Dim oldPrice As Double = GetUsingPrice(newGoods.ID, [object].ID)

        ' A price group that matches none of the cases (such as NotSet) leaves changedPrice as it
        ' came in. Because it is ByRef, inside a loop it keeps the value from the previous
        ' iteration.
        Select Case [object].PriceGroup
            Case GoodPriceGroup.Price1
                changedPrice = newGoods.PriceOut1
            Case GoodPriceGroup.Price2
                changedPrice = newGoods.PriceOut2
            Case GoodPriceGroup.Price3
                changedPrice = newGoods.PriceOut3
            Case GoodPriceGroup.Price4
                changedPrice = newGoods.PriceOut4
            Case GoodPriceGroup.Price5
                changedPrice = newGoods.PriceOut5
            Case GoodPriceGroup.Price6
                changedPrice = newGoods.PriceOut6
            Case GoodPriceGroup.Price7
                changedPrice = newGoods.PriceOut7
            Case GoodPriceGroup.Price8
                changedPrice = newGoods.PriceOut8
            Case GoodPriceGroup.Price9
                changedPrice = newGoods.PriceOut9
            Case GoodPriceGroup.Price10
                changedPrice = newGoods.PriceOut10
        End Select

        ' Without a history the price always counts as changed. Otherwise the doubles are compared
        ' exactly: an old price of 12.5 against a PriceOut3 of 12.5 for group Price3 gives False,
        ' and against 13.0 gives True.
        If oldPrice = -1 Then
            Return True
        Else
            Return oldPrice <> changedPrice
        End If

    End Function

    '----------------------------------------------------------------------------------------------------
    ' Add new revaluation record
    '----------------------------------------------------------------------------------------------------
    Private Sub AddNewRevaluationRecord(ByVal acct As Integer, ByVal objectId As Integer, ByRef goodsData As TGood, ByVal newPriceOut As Double,
            ByVal operDate As Date)
        ' Writes fixed values of 1 for PartnerID, OperatorID, CurrencyID, CurrencyRate and LotID,
        ' and 0 for Qtty, Sign and Discount. Date is operDate, while UserRealTime is always the
        ' current time.
        m_dbApp.ExecuteNonQuery("INSERT INTO Operations
                                (OperType, Acct, GoodID, PartnerID, ObjectID, OperatorID, Qtty, Sign, PriceIn, PriceOut, VATIn, VATOut, Discount, CurrencyID, CurrencyRate, [Date], Lot, LotID, [Note], SrcDocID, UserID, UserRealTime)
                                VALUES(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)",
                                    100, acct, _
                                    goodsData.ID, 1, _
                                    objectId, 1, 0, 0, _
                                    goodsData.PriceIn, newPriceOut, _
                                    CalculateVATValue(goodsData.PriceIn, goodsData.VATValue), _
                                    CalculateVATValue(newPriceOut, goodsData.VATValue), _
                                    0, 1, 1, _
                                    operDate, " ", 1, " ", m_operId, m_config.ActiveUserID, Date.Now)
    End Sub

    '----------------------------------------------------------------------------------------------------
    ' Method calculate VAT value for price
    '----------------------------------------------------------------------------------------------------
    Private Function CalculateVATValue(ByVal price As Double, ByVal VATValue As Double) As Double

        ' When prices include VAT, the included part is extracted: 120 at 20% gives 120 - 100 =
        ' 20. Otherwise VAT is added on top, and 100 at 20% gives 20.
        If m_config.VATPrice Then
            Return price - (price / (1 + (VATValue / 100)))
        Else
            Return price * (VATValue / 100)
        End If

    End Function

    '----------------------------------------------------------------------------------------------------
    ' Check if record adding should be executed
    '----------------------------------------------------------------------------------------------------
    Private Function ExecuteMethod() As Boolean
        ' Every instance public method checks this first, so in any other country they do nothing
        ' and raise nothing.
        If m_config.Country = TCountry.Macedonia Then
            Return True
        End If

        Return False
    End Function

    '----------------------------------------------------------------------------------------------------
    ' Update revaluation record
    '----------------------------------------------------------------------------------------------------
    Private Sub UpdateRevaluationRecord(ByVal revaluationRecordId As Integer, ByVal newPrice As Double)
        Try
            ' Failures are ignored, so the caller cannot tell whether the price was updated.
            m_dbApp.ExecuteNonQuery("UPDATE Operations SET PriceOut = ? WHERE ID = ?", newPrice, revaluationRecordId)

        Catch ex As Exception

        End Try
    End Sub

   
    ''' <summary>
    ''' Returns the PriceOut of the newest OperType 100 row (highest ID, not latest date) for this
    ''' object and good, or -1 when there is none.
    ''' </summary>
    Private Function GetUsingPrice(ByVal goodsId As Integer, ByVal objectID As Integer) As Double
        Dim oldPrice As Object = m_dbApp.ExecuteScalar("SELECT PriceOut
                FROM Operations
                WHERE ID =
                (
                SELECT MAX(ID)
                FROM Operations
                WHERE ObjectID = ? AND GoodID = ? AND OperType = ?
                )", objectID, goodsId, 100)
        ' NULL is returned when the subquery finds no row, because ID = NULL matches nothing.
        If oldPrice Is Nothing OrElse
            IsDBNull(oldPrice) Then

            Return -1

        End If

        Return CDbl(oldPrice)
    End Function

End Class
End Namespace
