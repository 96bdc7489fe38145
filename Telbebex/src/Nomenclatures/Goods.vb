Imports System.ComponentModel
Imports System.Drawing
Imports System.Globalization
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Controls.MIMessageBox

Namespace Nomenclatures
''' <summary>
''' Keeps one current good in goodStruct and a loaded list of goods in dsNomenclature. Load and
''' LoadRecipe build the list with SQL run on dbReplication. Add, Edit and Delete write through
''' dbApplication and then patch the cached rows through AddInternal and UpdateInternal, so the list
''' stays current without a reload. FillNomenclature moves a list row into the current good.
''' FindByBarcode, FindByLot and the duplicate checks locate goods by their codes. The object,
''' transfer target, price group, show-all and only-available settings are fields that the next Load
''' reads.
''' </summary>
Public Class Goods
    Inherits Nomenclature
    ''' <summary>
    ''' The current good. Good returns it, and NomenclatureID and GroupID write into it directly.
    ''' FillNomenclature and LoadSingleRow fill it. Edit, Validate, AddInternal, UpdateInternal and
    ''' LogNomenclatureData read from it. Every write path therefore acts on whichever good was last
    ''' filled or assigned here.
    ''' </summary>
    Private goodStruct As TGood

#Region "Private fields"

    ''' <summary>
    ''' The object whose stock Load and LoadRecipe read. 0 means no object: Load then shows zero
    ''' quantities and skips the stock joins and the available-items test, and FindByLot searches
    ''' the store rows of every object.
    ''' </summary>
    Private m_ObjectID As Long
    Private m_ObjectName As String
    ' Transfer
    Private m_ObjectToID_Transfer As Long
    Private m_ObjectToName_Transfer As String

    Private m_QuantityOnTheSecondStore As Dictionary(Of Integer, Double)
    ''' <summary>
    ''' Chooses the stock source when an object is set and Config.Lot is off. True makes Load sum
    ''' signed operations up to m_EndDate instead of reading the store row. The date overload of
    ''' Load sets it, the object overloads clear it, and Load(showAll, showAvailable) keeps whatever
    ''' was set before.
    ''' </summary>
    Private m_LoadToDate As Boolean
    ''' <summary>
    ''' Upper bound for load-to-date stock. It is only read when m_LoadToDate is True. The query
    ''' compares Date &lt;= the value written as yyyy-MM-dd, with no time part.
    ''' </summary>
    Private m_EndDate As Date
    ''' <summary>
    ''' Load resets this to SalePrice2 whenever no object is selected.
    ''' </summary>
    Private m_displayPriceOut As GoodPriceGroup = GoodPriceGroup.SalePrice2

    ''' <summary>
    ''' Partner used by the last-sale and last-offer price statements. It is written into the SQL
    ''' text when Load builds its query, so it must be set before Load when DisplayPriceOut is one
    ''' of those two groups. Other price groups ignore it.
    ''' </summary>
    Private m_partnerIDLastPrice As Integer

    ''' <summary>
    ''' Shared by all instances. Filled by Load from the good with ID 1.
    ''' </summary>
    Private Shared m_defaultGood As TGood

    ''' <summary>
    ''' When True, discontinued goods stay in every list: Load drops its Deleted filter, AddInternal
    ''' adds them and UpdateInternal keeps their rows. Only Load(showAll, showAvailable) and
    ''' LoadRecipe(objectID, showAll, showAvailable) change it lastingly; the other overloads
    ''' restore the previous value after their load.
    ''' </summary>
    Private m_showAll As Boolean
    ''' <summary>
    ''' When True, only goods with a positive quantity are listed. Load applies it only when an
    ''' object is selected, while LoadRecipe applies it whenever it is set. Its value is read from
    ''' and written to saved state under the key ShowAvailable.
    ''' </summary>
    Private m_showAvailableItems As Boolean
    'Recipes
    Private m_showOnlyRecipes As Boolean

    Private barcodeSearch As BarcodeSearchProvider

    ''' <summary>
    ''' Set when loading fails with a ConstraintException or ArgumentException; cleared at the start
    ''' of each load.
    ''' </summary>
    Private m_hasCstrOrArgExOnLoad As Boolean
    ' variable is used to store the loading of the dropdown list here in #648
    Private m_reloadAutoCompleteSource As Boolean = True
#End Region

    Public Shared ReadOnly Property DefaultGood As TGood
        Get
            Return m_defaultGood
        End Get
    End Property

    ''' <summary>
    ''' Read by the next Load to build the PriceOut column. AddInternal and UpdateInternal also read
    ''' it, for the PriceOut value they write into cached rows.
    ''' </summary>
    Public Property DisplayPriceOut As GoodPriceGroup
        Get
            Return m_displayPriceOut
        End Get
        Set(value As GoodPriceGroup)
            m_displayPriceOut = value
        End Set
    End Property

    ''' <summary>
    ''' Read into the SQL text when the query is built, not bound as a parameter, so a change has no
    ''' effect until the next Load.
    ''' </summary>
    Public Property PartnerIDLastPrice As Integer
        Get
            Return m_partnerIDLastPrice
        End Get
        Set(value As Integer)
            m_partnerIDLastPrice = value
        End Set
    End Property

    ''' <summary>
    ''' Shadows the base member of the same name, so code that holds this object through a
    ''' base-class reference reaches the base member, not this property.
    ''' </summary>
    Public Shadows Property Good As TGood
        Get
            Return goodStruct
        End Get
        Set(value As TGood)
            goodStruct = value
        End Set
    End Property

    ''' <summary>
    ''' Maps the base class's ID onto the good. The setter writes goodStruct.ID directly, so it
    ''' changes only the current good and never a cached row or database record.
    ''' </summary>
    Public Overrides Property NomenclatureID As Integer
        Get
            Return Good.ID
        End Get
        Set(value As Integer)
            goodStruct.ID = value
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as NomenclatureID: the group comes from the current good, and the setter
    ''' changes only goodStruct.GroupID.
    ''' </summary>
    Friend Overrides Property GroupID As Integer
        Get
            Return Good.GroupID
        End Get
        Set(value As Integer)
            goodStruct.GroupID = value
        End Set
    End Property

    ''' <summary>
    ''' Negative IDs are stored as 0, which Load treats as "no object selected".
    ''' </summary>
    Public Property ObjectID() As Long
        Get
            Return m_ObjectID
        End Get
        Set(ByVal Value As Long)
            ' The Load overloads assign m_ObjectID directly, so they do not pass through this
            ' clamp.
            m_ObjectID = Value
            If m_ObjectID < 0 Then m_ObjectID = 0
        End Set
    End Property

    Public Property ObjectName() As String
        Get
            Return m_ObjectName
        End Get
        Set(ByVal Value As String)
            m_ObjectName = Value
        End Set
    End Property

    ' Transfer
    Public Property ObjectToID_Transfer As Long
        Get
            ' A nonzero target adds a QuantityTo_Transfer column to Load's result, but only when
            ' an object is also set and load-to-date mode is off. Load(ObjectID, ObjectToID,
            ' showAll) sets it, and resets it to 0 when called without a target.
            Return m_ObjectToID_Transfer
        End Get
        Set(ByVal Value As Long)
            m_ObjectToID_Transfer = Value
        End Set
    End Property

    Public Property ObjectNameTo_Transfer() As String
        Get
            Return m_ObjectToName_Transfer
        End Get
        Set(ByVal Value As String)
            m_ObjectToName_Transfer = Value
        End Set
    End Property

    Public ReadOnly Property ShowAllItems() As Boolean
        Get
            ' Read-only from outside. It changes only through the Load and LoadRecipe overloads
            ' that take showAll.
            Return m_showAll
        End Get
    End Property

    'Recipes
    Public Property ShowAvailableItems() As Boolean
        Get
            ' Setting it does not reload anything; the next Load or LoadRecipe applies it.
            Return m_showAvailableItems
        End Get
        Set(ByVal Value As Boolean)
            m_showAvailableItems = Value
        End Set
    End Property

    Public ReadOnly Property ShowOnlyRecipes() As Boolean
        Get
            ' True after LoadRecipe and False after any Load, so callers can tell which query
            ' filled the current list.
            Return m_showOnlyRecipes
        End Get
    End Property

    ' new Property in #648
    Public Property ReloadAutoCompleteSource As Boolean
        Get
            ' When False, Load leaves autoCompleteStrings as it was instead of rebuilding it from
            ' the new rows.
            Return m_reloadAutoCompleteSource
        End Get
        Set(value As Boolean)
            m_reloadAutoCompleteSource = value
        End Set
    End Property

    Public ReadOnly Property dbApp() As Data.Database
        Get
            ' Returns the base DatabaseApplication. ValidateBarcodes passes it to
            ' Config.SaveChanges when the user stores a new duplicate-barcode setting.
            Return DatabaseApplication
        End Get
    End Property

    Public ReadOnly Property HasConstraintExOnLoad As Boolean
        Get
            ' Covers both the ConstraintException raised while filling the dataset and the
            ' ArgumentException raised while setting the primary key. Load and LoadRecipe clear it
            ' at their start, so it describes only the latest load.
            Return m_hasCstrOrArgExOnLoad
        End Get
    End Property

    ''' <summary>
    ''' Catalog3 is read as fixed 15-character slots: slot n starts at 15 * (n - 1) + 1, so slot 10
    ''' starts at 136. The item counts as labeled when the digits of slot 10 are exactly "2".
    ''' Catalog3 values shorter than 150 characters never qualify.
    ''' </summary>
    Public ReadOnly Property IsLabeledItem As Boolean
        Get
            Dim isLabeledGood As Boolean = False

            ' Len of a Nothing string is 0 in Visual Basic, so a missing Catalog3 reads as not
            ' labeled. At exactly 150 characters, Mid from 136 for 15 characters takes positions
            ' 136 to 150, the last full slot read here.
            If Len(Good.Catalog3) >= 150 Then
                isLabeledGood = GetDigitsOnly(Mid(Good.Catalog3, 136, 15).Trim) = "2"
            End If

            Return isLabeledGood
        End Get
    End Property

    ''' <summary>
    ''' The names are set before LoadPropertiesState because that call reads saved state keyed by
    ''' TableName. m_Config is assigned only afterwards, so LoadPropertiesState runs without a
    ''' configuration. Load, LoadRecipe and LoadSingleRow read through dbRepl; Edit, Delete and Add
    ''' write through dbApp.
    ''' </summary>
    Public Sub New(ByVal dbApp As Data.Database, ByVal dbRepl As Data.Database,
                   ByRef currentConfig As Setup.Configuration)

        ' TableName is used three ways: as the SQL table, as the name of the DataTable that
        ' ExecuteDataset returns, and as the key for saved state.
        Me.TableName = "goods"
        Me.NameID = "GoodID"
        Me.ExceptionName = "Goods"
        Me.NomenclatureNameColumn = "Name"
        Me.NameIndex = 1
        Me.NomenclatureCodeColumn = "Code"
        LoadPropertiesState()
        m_Config = currentConfig
        Me.dbApplication = dbApp
        Me.dbReplication = dbRepl
        barcodeSearch = New BarcodeSearchProvider(dbApp)
        ' 21 slots, indexes 0 to 20, as filled by FillSearchArray.
        ReDim Me.SearchArray(20)
        ' Starting at 0 means Load adds no QuantityTo_Transfer column until a transfer target is
        ' set.
        Me.m_ObjectToID_Transfer = 0
    End Sub

    ''' <summary>
    ''' Discontinued goods are not added to the list unless ShowAllItems is set.
    ''' </summary>
    Protected Overrides Sub AddInternal()
        If Not m_showAll AndAlso Good.Discontinued Then Exit Sub

        ' Without a previous Load there is no dataset. Nothing is added then, and the name is not
        ' added to auto-complete either, because that call sits inside this block.
        If (Not dsNomenclature Is Nothing) Then
            Dim nlRow As DataRow

            nlRow = dsNomenclature.Tables(Me.TableName).NewRow

            nlRow("ID") = Me.Good.ID
            nlRow("Code") = Me.Good.Code
            Dim ss As Integer
            ' A code that is not an integer gives 0: "00125" gives 125, "A12" gives 0.
            Integer.TryParse(Me.Good.Code, ss)
            ' The CodeSort column type follows Config.CodeSort. Load fills it with a numeric
            ' expression when the setting is on and with the text code when it is off, so the
            ' value written here has the same kind.
            If Config.CodeSort Then
                nlRow("CodeSort") = ss
            Else
                nlRow("CodeSort") = Me.Good.Code
            End If
            If Not Config.CodeSort AndAlso nlRow.Table.Columns.Contains("CodeSortNumeric") Then
                nlRow("CodeSortNumeric") = ss
            End If
            nlRow("Name") = Me.Good.Name
            nlRow("Name2") = Me.Good.DisplayName
            nlRow("Barcode1") = Me.Good.BarCode1
            nlRow("Barcode2") = Me.Good.BarCode2
            nlRow("Barcode3") = Me.Good.BarCode3
            nlRow("Measure1") = Me.Good.Measure1
            nlRow("Measure2") = Me.Good.Measure2
            nlRow("Catalog1") = Me.Good.Catalog1
            nlRow("Catalog2") = Me.Good.Catalog2
            nlRow("Catalog3") = Me.Good.Catalog3
            nlRow("Ratio") = Me.Good.Ratio
            nlRow("MinQtty") = Me.Good.MinQtty
            nlRow("NormalQtty") = Me.Good.NominalQtty
            nlRow("Description") = Me.Good.Description
            nlRow("Type") = Me.Good.Type
            ' CInt(True) is -1, so a very used good is written as the text "-1" and any other good
            ' as "0". Deleted below uses the same encoding.
            nlRow("IsVeryUsed") = CInt(Me.Good.IsVeryUsed).ToString()
            nlRow("Deleted") = CInt(Me.Good.Discontinued).ToString()
            nlRow("GroupId") = Me.Good.GroupID
            ' PriceIn is written here from the good. Edit never updates PriceIn in the database,
            ' and UpdateInternal never rewrites this column, so the cached value stays as inserted
            ' or loaded.
            nlRow("PriceIn") = Me.Good.PriceIn
            ' PriceOut holds the price of the displayed price group, matching the column Load
            ' computes.
            nlRow("PriceOut") = GetPriceOutFromPriceGroup(Me.m_displayPriceOut)
            nlRow("PriceOut1") = Me.Good.PriceOut1
            nlRow("PriceOut2") = Me.Good.PriceOut2
            nlRow("PriceOut3") = Me.Good.PriceOut3
            nlRow("PriceOut4") = Me.Good.PriceOut4
            nlRow("PriceOut5") = Me.Good.PriceOut5
            nlRow("PriceOut6") = Me.Good.PriceOut6
            nlRow("PriceOut7") = Me.Good.PriceOut7
            nlRow("PriceOut8") = Me.Good.PriceOut8
            nlRow("PriceOut9") = Me.Good.PriceOut9
            nlRow("PriceOut10") = Me.Good.PriceOut10
            nlRow("IsRecipe") = 0
            nlRow("TaxGroup") = Me.Good.VATGroupID
            nlRow("VATValue") = Me.Good.VATValue
            ' A newly added good is listed with no stock and as not a recipe.
            nlRow("Quantity") = 0
            dsNomenclature.Tables(Me.TableName).Rows.Add(nlRow)

            ' Added even when Config.AutoComplete is off, because AddToAutoCompleteSource creates
            ' the collection when it is missing.
            AddToAutoCompleteSource()
        End If
    End Sub

    ''' <summary>
    ''' Without advanced logging, the good's store rows are removed before the base delete. With
    ''' logging on, they are kept.
    ''' </summary>
    Public Overrides Function Delete() As Boolean
        If Not m_Config.MustLogAdvancedData Then
            Try
                ' The store rows are removed first. If this throws, the matching Catch returns
                ' False and MyBase.Delete is never reached, so the good stays in the database.
                dbApplication.ExecuteNonQuery("DELETE FROM store WHERE GoodID = ?",
                                              New Object() {Me.Good.ID})

                ' Only this branch removes the name from auto-complete; with advanced logging on,
                ' the name stays there after the base delete.
                RemoveFromAutoCompleteSource(Good.Name)
            Catch ex As DatabaseConnectionException
                ' Connection, space and corruption errors each show their own warning and are
                ' logged under the Delete label. Any other exception is only logged, with no
                ' message to the user.
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                WriteError(ex, Me.ExceptionName & ".Delete")
                Return False
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                WriteError(ex, Me.ExceptionName & ".Delete")
                Return False
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                WriteError(ex, Me.ExceptionName & ".Delete")
                Return False
            Catch ex As Exception
                WriteError(ex, Me.ExceptionName & ".Delete")
                Return False
            End Try
        End If

        ' With logging off this runs only after the store rows were removed; with logging on it
        ' runs straight away.
        Return MyBase.Delete()
    End Function

    Public Overrides Function Edit() As Boolean

        Dim sql As String
        Dim p() As Object
        ' Created before the Try because SaveRevaluationDate runs after it, once the update and
        ' the cached-row refresh have succeeded.
        Dim goodRevaluation As New Revaluation(dbApplication, Config)
        Try
            ' Every exit pairs this with Busy(False): each Catch calls it before returning False,
            ' and the normal path calls it at the end.
            Busy(True)

            ' ID 1 is the default good. Its IsVeryUsed and Deleted columns are never written, and
            ' in memory it is always kept visible and marked as very used.
            If Good.ID = 1 Then

                ' This statement has 30 placeholders against 32 in the other branch, because
                ' IsVeryUsed and Deleted are left out; ID stays the last value in both.
                sql = "UPDATE goods SET Code = ?, Name = ?, Name2 = ?, " &
                      "BarCode1 = ?, BarCode2 = ?, BarCode3 = ?, Catalog1 = ?, " &
                      "Catalog2 = ?, Catalog3 = ?, Measure1 = ?, Measure2 = ?, " &
                      "Ratio = ?, PriceOut1 = ?, PriceOut2 = ?, PriceOut3 = ?, " &
                      "PriceOut4 = ?, PriceOut5 = ?, PriceOut6 = ?, PriceOut7 = ?, " &
                      "PriceOut8 = ?, PriceOut9 = ?, PriceOut10 = ?, MinQtty = ?, " &
                      "NormalQtty = ?, Description = ?, Type = ?, IsRecipe = ?, " &
                      "TaxGroup = ?, GroupID = ? " &
                      "WHERE ID = ?"

                ' Values are bound by position. Their order must match the "?" placeholders in sql
                ' exactly.
                p = New Object() {Good.Code, Good.Name, Good.DisplayName,
                                  Good.BarCode1, Good.BarCode2, Good.BarCode3,
                                  Good.Catalog1, Good.Catalog2, Good.Catalog3,
                                  Good.Measure1, Good.Measure2, Good.Ratio,
                                  Good.PriceOut1, Good.PriceOut2,
                                  Good.PriceOut3, Good.PriceOut4,
                                  Good.PriceOut5, Good.PriceOut6,
                                  Good.PriceOut7, Good.PriceOut8,
                                  Good.PriceOut9, Good.PriceOut10,
                                  Good.MinQtty, Good.NominalQtty,
                                  Good.Description, CInt(Good.Type),
                                  CInt(Good.IsRecipe), Good.VATGroupID,
                                  Good.GroupID, Good.ID}

                ' The flags are forced after p is built. The database row therefore keeps its
                ' stored flags, while the cached row that UpdateInternal writes shows the good as
                ' visible and very used. UpdateInternal consequently never removes the default
                ' good from the list.
                goodStruct.Discontinued = False
                goodStruct.IsVeryUsed = True

            Else

                ' PriceIn is not part of either UPDATE; only GetInsertSQL writes it.
                sql = "UPDATE goods SET Code = ?, Name = ?, Name2 = ?, " &
                      "BarCode1 = ?, BarCode2 = ?, BarCode3 = ?, Catalog1 = ?, " &
                      "Catalog2 = ?, Catalog3 = ?, Measure1 = ?, Measure2 = ?, " &
                      "Ratio = ?, PriceOut1 = ?, PriceOut2 = ?, PriceOut3 = ?, " &
                      "PriceOut4 = ?, PriceOut5 = ?, PriceOut6 = ?, PriceOut7 = ?, " &
                      "PriceOut8 = ?, PriceOut9 = ?, PriceOut10 = ?, MinQtty = ?, " &
                      "NormalQtty = ?, Description = ?, Type = ?, IsRecipe = ?, " &
                      "TaxGroup = ?, IsVeryUsed = ?, GroupID = ?, [Deleted] = ? " &
                      "WHERE ID = ?"

                ' The order differs from the first branch. IsVeryUsed sits between VATGroupID and
                ' GroupID, and Discontinued comes just before ID, matching this statement's
                ' placeholders.
                p = New Object() {Good.Code, Good.Name, Good.DisplayName,
                                  Good.BarCode1, Good.BarCode2, Good.BarCode3,
                                  Good.Catalog1, Good.Catalog2, Good.Catalog3,
                                  Good.Measure1, Good.Measure2, Good.Ratio,
                                  Good.PriceOut1, Good.PriceOut2,
                                  Good.PriceOut3, Good.PriceOut4,
                                  Good.PriceOut5, Good.PriceOut6,
                                  Good.PriceOut7, Good.PriceOut8,
                                  Good.PriceOut9, Good.PriceOut10,
                                  Good.MinQtty, Good.NominalQtty,
                                  Good.Description, CInt(Good.Type),
                                  CInt(Good.IsRecipe), Good.VATGroupID,
                                  CInt(Good.IsVeryUsed), Good.GroupID,
                                  CInt(Good.Discontinued), Good.ID}
            End If

            ' The order is: database first, then the log entry, then the cached row. A failure at
            ' any step returns False before the revaluation date is saved.
            dbApplication.ExecuteNonQuery(sql, p)


            ' The log entry is written only after the update succeeded. LogNomenclatureData
            ' catches its own errors, so a failed log entry does not stop the cached row from
            ' being refreshed.
            If m_Config.MustLogAdvancedData Then
                LogNomenclatureData(TNomenclatureActionSource.Goods, "E")
            End If

            ' Refreshes the cached row from the good. A good that is not in the loaded list is
            ' skipped there.
            UpdateInternal()
        Catch ex As DatabaseConnectionException
            ' Each known database error shows its own warning, logs under the Edit label and
            ' clears the busy state before returning False.
            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            WriteError(ex, Me.ExceptionName + ".Edit")
            Busy(False)
            Return False
        Catch ex As DatabaseNoSpaceException
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            WriteError(ex, Me.ExceptionName + ".Edit")
            Busy(False)
            Return False
        Catch ex As DatabaseCorruptedException
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            WriteError(ex, Me.ExceptionName + ".Edit")
            Busy(False)
            Return False
        Catch ex As ReplicationIdentityRangeException
            MIMessageBox.Show(Resources.Dictionary.GetResource("strReplicationIdentityRangeException"),
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            WriteError(ex, Me.ExceptionName + ".Edit")
            Busy(False)
            Return False
        Catch ex As DatabaseTriggerMessageException
            ' For trigger messages the database's own text is shown instead of a resource string.
            MIMessageBox.Show(ex.Message,
                              Resources.Dictionary.GetResource("strWarning"),
                              MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
            WriteError(ex, Me.ExceptionName + ".Edit")
            Busy(False)
            Return False
        Catch ex As Exception
            WriteError(ex, Me.ExceptionName + ".Edit")
            Busy(False)
            Return False
        End Try

        ' This runs outside the Try, so an exception here reaches the caller.
        goodRevaluation.SaveRevaluationDate(Good)

        Busy(False)
        Return True
    End Function

    ''' <summary>
    ''' An empty view leaves the current good unchanged. If a cast fails, the error is reported and
    ''' the fields assigned so far keep their new values.
    ''' </summary>
    Protected Overrides Sub FillNomenclature(ByVal recordIndex As Integer)
        ' recordIndex is a position in dvNomenclature, which is sorted and filtered, not a row
        ' number of the underlying table.
        If recordIndex > Me.dvNomenclature.Count Or Me.dvNomenclature.Count = 0 Then
            Exit Sub
        End If
        Try
            With Me.goodStruct

                ' ID is read without a DBNull check, unlike every other field here.
                .ID = dvNomenclature(recordIndex)("ID")
                ' IIf evaluates both of its arguments, so the column is read even when it is
                ' DBNull. The chosen value is then converted with CStr and trimmed.
                .Code = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("Code")), "", dvNomenclature(recordIndex)("Code"))).Trim
                .Name = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("Name")), "", dvNomenclature(recordIndex)("Name"))).Trim
                .DisplayName = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("Name2")), "", dvNomenclature(recordIndex)("Name2"))).Trim
                .BarCode1 = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("BarCode1")), "", dvNomenclature(recordIndex)("BarCode1"))).Trim
                .BarCode2 = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("BarCode2")), "", dvNomenclature(recordIndex)("BarCode2"))).Trim
                .BarCode3 = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("BarCode3")), "", dvNomenclature(recordIndex)("BarCode3"))).Trim
                .Catalog1 = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("Catalog1")), "", dvNomenclature(recordIndex)("Catalog1"))).Trim
                .Catalog2 = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("Catalog2")), "", dvNomenclature(recordIndex)("Catalog2"))).Trim
                ' Catalog3 is not trimmed. IsLabeledItem and IsCatalogDuplicated read it by fixed
                ' character positions and depend on its padded length.
                .Catalog3 = IIf(IsDBNull(dvNomenclature(recordIndex)("Catalog3")), "", dvNomenclature(recordIndex)("Catalog3"))
                .Measure1 = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("Measure1")), "", dvNomenclature(recordIndex)("Measure1"))).Trim
                .Measure2 = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("Measure2")), "", dvNomenclature(recordIndex)("Measure2"))).Trim
                ' Missing values fall back to: Ratio 1, VAT group 1, GroupID -1, prices and
                ' quantities 0. Text fields fall back to an empty string.
                .Ratio = IIf(IsDBNull(dvNomenclature(recordIndex)("Ratio")), 1, dvNomenclature(recordIndex)("Ratio"))

                .PriceIn = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceIn")), 0, dvNomenclature(recordIndex)("PriceIn"))

                .PriceOut1 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut1")), 0, dvNomenclature(recordIndex)("PriceOut1"))
                .PriceOut2 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut2")), 0, dvNomenclature(recordIndex)("PriceOut2"))
                .PriceOut3 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut3")), 0, dvNomenclature(recordIndex)("PriceOut3"))
                .PriceOut4 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut4")), 0, dvNomenclature(recordIndex)("PriceOut4"))
                .PriceOut5 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut5")), 0, dvNomenclature(recordIndex)("PriceOut5"))
                .PriceOut6 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut6")), 0, dvNomenclature(recordIndex)("PriceOut6"))
                .PriceOut7 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut7")), 0, dvNomenclature(recordIndex)("PriceOut7"))
                .PriceOut8 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut8")), 0, dvNomenclature(recordIndex)("PriceOut8"))
                .PriceOut9 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut9")), 0, dvNomenclature(recordIndex)("PriceOut9"))
                .PriceOut10 = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut10")), 0, dvNomenclature(recordIndex)("PriceOut10"))
                ' PriceOut is the computed column for the displayed price group, or the last-price
                ' statement, not a stored field of the goods table.
                .PriceOut = IIf(IsDBNull(dvNomenclature(recordIndex)("PriceOut")), 0, dvNomenclature(recordIndex)("PriceOut"))

                .MinQtty = IIf(IsDBNull(dvNomenclature(recordIndex)("MinQtty")), 0, dvNomenclature(recordIndex)("MinQtty"))
                .NominalQtty = IIf(IsDBNull(dvNomenclature(recordIndex)("NormalQtty")), 0, dvNomenclature(recordIndex)("NormalQtty"))
                .Description = CStr(IIf(IsDBNull(dvNomenclature(recordIndex)("Description")), "", dvNomenclature(recordIndex)("Description"))).Trim
                Dim goodTypeValue As Integer = IIf(IsDBNull(dvNomenclature(recordIndex)("Type")), 0, dvNomenclature(recordIndex)("Type"))
                ' Stored type numbers not defined in GoodType are read as 0.
                If Not [Enum].IsDefined(GetType(GoodType), goodTypeValue) Then
                    goodTypeValue = 0
                End If
                .Type = CType(goodTypeValue, GoodType)
                ' IsRecipe comes from the stored number: -1 converts to True and 0 to False.
                .IsRecipe = IIf(IsDBNull(dvNomenclature(recordIndex)("IsRecipe")), False, dvNomenclature(recordIndex)("IsRecipe"))
                .VATGroupID = IIf(IsDBNull(dvNomenclature(recordIndex)("TaxGroup")), 1, dvNomenclature(recordIndex)("TaxGroup"))
                .VATValue = IIf(IsDBNull(dvNomenclature(recordIndex)("VATValue")), 0, dvNomenclature(recordIndex)("VATValue"))
                .IsVeryUsed = IIf(IsDBNull(dvNomenclature(recordIndex)("IsVeryUsed")), False, dvNomenclature(recordIndex)("IsVeryUsed"))
                .Discontinued = IIf(IsDBNull(dvNomenclature(recordIndex)("Deleted")), False, dvNomenclature(recordIndex)("Deleted"))
                .GroupID = IIf(IsDBNull(dvNomenclature(recordIndex)("GroupID")), -1, dvNomenclature(recordIndex)("GroupID"))
                ' Qtty takes the Quantity column, whose meaning depends on the query that filled
                ' the list. It is the store row, the lot sum, the dated operation sum, or 0 when
                ' no object was set.
                .Qtty = IIf(IsDBNull(dvNomenclature(recordIndex)("Quantity")), 0, dvNomenclature(recordIndex)("Quantity"))
            End With
        Catch ex As InvalidCastException
            ' The error is labelled LoadGood and not rethrown, so callers cannot tell a partial
            ' fill from a complete one.
            ErrorReport.ShowError(ex, Me.ExceptionName + ".LoadGood")
        End Try
    End Sub

    ''' <summary>
    ''' Fixed slots 0 to 20; the constructor sizes SearchArray to match. GetSearchArray picks from
    ''' these by index.
    ''' </summary>
    Protected Overrides Sub FillSearchArray(ByVal dv As DataView, ByVal rowIndex As Integer)
        ' IsVeryUsed goes first because every sort expression in OnDataViewSortChanged starts with
        ' it, and GetSearchArray always puts slot 0 first. CodeSort and Quantity are columns
        ' computed by Load and LoadRecipe, not stored goods fields.
        SearchArray(0) = dv(rowIndex)("IsVeryUsed")
        SearchArray(1) = dv(rowIndex)("Name")
        SearchArray(2) = dv(rowIndex)("CodeSort")
        SearchArray(3) = dv(rowIndex)("Measure1")
        SearchArray(4) = dv(rowIndex)("PriceIn")
        SearchArray(5) = dv(rowIndex)("PriceOut")
        SearchArray(6) = dv(rowIndex)("Quantity")
        SearchArray(7) = dv(rowIndex)("ID")
        SearchArray(8) = dv(rowIndex)("Code")
        SearchArray(9) = dv(rowIndex)("Barcode1")
        SearchArray(10) = dv(rowIndex)("Catalog1")
        SearchArray(11) = dv(rowIndex)("PriceOut1")
        SearchArray(12) = dv(rowIndex)("PriceOut2")
        SearchArray(13) = dv(rowIndex)("PriceOut3")
        SearchArray(14) = dv(rowIndex)("PriceOut4")
        SearchArray(15) = dv(rowIndex)("PriceOut5")
        SearchArray(16) = dv(rowIndex)("PriceOut6")
        SearchArray(17) = dv(rowIndex)("PriceOut7")
        SearchArray(18) = dv(rowIndex)("PriceOut8")
        SearchArray(19) = dv(rowIndex)("PriceOut9")
        SearchArray(20) = dv(rowIndex)("PriceOut10")
    End Sub

    ''' <summary>
    ''' 32 columns and 32 placeholders, bound by position. IsRecipe is always inserted as 0.
    ''' </summary>
    Protected Overrides Function GetInsertSQL(ByRef params() As Object) As String
        ' Unlike the Edit statements, this one writes PriceIn and leaves ID out.
        Dim sql As String
        sql = "INSERT INTO goods (Code, Name, Name2, Barcode1, Barcode2, Barcode3, " &
              " Catalog1, Catalog2, Catalog3, Measure1, Measure2, Ratio, " &
              " PriceIn, PriceOut1, PriceOut2, PriceOut3, PriceOut4, PriceOut5, " &
              " PriceOut6, PriceOut7, PriceOut8, PriceOut9, PriceOut10, MinQtty, " &
              "NormalQtty, Description,  Type, IsRecipe, TaxGroup, IsVeryUsed, " &
              "GroupID, [Deleted]) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, " &
              "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
        ' Values must follow the column order of the INSERT list. For instance, Good.PriceIn is
        ' the 13th value because PriceIn is the 13th column.
        params = New Object() {Good.Code, Good.Name, Good.DisplayName,
                               Good.BarCode1, Good.BarCode2, Good.BarCode3,
                               Good.Catalog1, Good.Catalog2, Good.Catalog3,
                               Good.Measure1, Good.Measure2, Good.Ratio,
                               Good.PriceIn, Good.PriceOut1,
                               Good.PriceOut2, Good.PriceOut3,
                               Good.PriceOut4, Good.PriceOut5,
                               Good.PriceOut6, Good.PriceOut7,
                               Good.PriceOut8, Good.PriceOut9,
                               Good.PriceOut10, Good.MinQtty,
                               Good.NominalQtty, Good.Description, CInt(Good.Type),
                               0, Good.VATGroupID,
                               CInt(Good.IsVeryUsed), Good.GroupID,
                               CInt(Good.Discontinued)}
        Return sql
    End Function

    ''' <summary>
    ''' Each array lists the search values in the same order as the sort keys OnDataViewSortChanged
    ''' sets for that column. Indexes refer to the SearchArray layout from FillSearchArray. Changing
    ''' a sort expression means changing the matching array. An unknown sort column returns Nothing.
    ''' </summary>
    Protected Overrides Function GetSearchArray() As Object()
        ' Example: with SortColumn "Catalog1" the key is slots 0, 10, 2, 8, 1, 3, 5, 6 and 7. That
        ' is IsVeryUsed, Catalog1, CodeSort, Code, Name, Measure1, PriceOut, Quantity and ID, the
        ' same nine keys in the same order as that column's sort.
        Select Case Me.SortColumn
            Case "Code"
                ' The Code sort keys are IsVeryUsed, CodeSort, Code, Name, Measure1, PriceIn,
                ' PriceOut, Quantity and ID.
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(5), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "Name"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(5), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "Measure1"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(5), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceIn"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(5), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(5), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "Quantity"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(5), _
                                      Me.SearchArray(7)})
            Case "Catalog1"
                ' Catalog1, and BarCode1 below, leave PriceIn out and keep PriceOut, as their sort
                ' expressions do.
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(10), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(5), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "BarCode1"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(9), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(5), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut1"
                ' Each PriceOutN column puts its own slot second, from 11 for PriceOut1 up to 20
                ' for PriceOut10. It keeps PriceIn and drops the displayed PriceOut, matching the
                ' shared price sort template.
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(11), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut2"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(12), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut3"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(13), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut4"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(14), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut5"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(15), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut6"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(16), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut7"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(17), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut8"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(18), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut9"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(19), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case "PriceOut10"
                Return (New Object() {Me.SearchArray(0), _
                                      Me.SearchArray(20), _
                                      Me.SearchArray(2), _
                                      Me.SearchArray(8), _
                                      Me.SearchArray(1), _
                                      Me.SearchArray(3), _
                                      Me.SearchArray(4), _
                                      Me.SearchArray(6), _
                                      Me.SearchArray(7)})
            Case Else
                ' Nothing comes back for a sort column without a case here, such as Name2 or
                ' Barcode2.
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Rebuilds the in-memory list from the current settings. These are the object, the transfer
    ''' target, "load to date", show all, only available, and the displayed price group. Use the
    ''' overloads to set them. The query shape depends on Config.Lot and Config.CodeSort and on the
    ''' database type.
    ''' </summary>
    Public Overrides Sub Load()
        Dim topRecord As Integer
        Dim priceCondition As String
        Dim sql As String

        ' Becomes the CodeSort column. Without Config.CodeSort, or for a database type not handled
        ' below, it is the code text, so codes then sort as text: "10" comes before "9".
        Dim objectCondition As String = "goods.Code"
        Dim displayedQtty As String
        Dim displayedPriceOut As String
        Dim displayedQttyTransfer As String = String.Empty
        Dim table As String = String.Empty
        Dim generalCondition As String = String.Empty
        Dim having As String = String.Empty

        ' Init runs first. m_showOnlyRecipes is then cleared, so ShowOnlyRecipes reports False for
        ' any list built here.
        Me.Init()
        m_showOnlyRecipes = False
        m_hasCstrOrArgExOnLoad = False

        If Config.CodeSort Then
            Select Case dbReplication.DatabaseType
                Case Data.Database.DatabaseTypes.Access
                    ' Appending "e0" makes IsNumeric fail for codes that already contain an
                    ' exponent or other non-plain-number text. Only plain numbers get a numeric
                    ' CodeSort; every other code sorts as 0. Database types not listed here keep
                    ' the text code.
                    objectCondition = "IIF(IsNumeric(goods.Code + 'e0')=0, 0, VAL(goods.Code))"
                Case Data.Database.DatabaseTypes.MSSQL
                    ' Commas are replaced with dots before the cast, and surrounding spaces are
                    ' trimmed.
                    objectCondition = "CASE IsNumeric(goods.Code + 'e0') WHEN 1 THEN CAST(REPLACE(LTRIM(RTRIM(goods.Code)), ',', '.') AS float) ELSE 0 END"
                Case Data.Database.DatabaseTypes.MySQL
                    ' MySQL evaluates a = b = 0 left to right, as (a = b) = 0. The expression
                    ' therefore yields 0 when goods.Code+0 = goods.Code is false, and the signed
                    ' cast otherwise.
                    objectCondition = "IF(goods.Code+0=goods.Code=0, 0, CAST(goods.Code AS SIGNED))"
            End Select
        End If

        ' "1=1" lets every later condition be appended uniformly with " AND ...".
        generalCondition = "WHERE 1=1 "
        ' With no object set, the Deleted filter is the only condition. The object branches below
        ' append their join and stock conditions after it.
        If Not m_showAll Then
            ' CInt(False) is 0, so the text becomes AND goods.Deleted = 0.
            generalCondition += " AND goods.Deleted = " & CInt(False)
        End If

        ' With no object selected, no stock is read. The displayed price is forced to PriceOut2
        ' (SalePrice2) and VATValue is 0.
        If m_ObjectID = 0 Then
            'Load nomenclature without quantity
            displayedPriceOut = GetPriceOutSelectPart(GoodPriceGroup.SalePrice2)
            m_displayPriceOut = GoodPriceGroup.SalePrice2
            ' The constant 0.00 still produces a Quantity column, which the sort expressions,
            ' FillSearchArray and FillNomenclature all read.
            displayedQtty = "0.00 AS Quantity,"
            ' priceCondition becomes the VATValue column. With no object there is no vatgroups
            ' join, so it is the constant 0.00.
            priceCondition = "0.00"
            table = "goods"
        Else
            ' With an object, the display group comes from DisplayPriceOut, which may produce a
            ' last-price subquery instead of a plain column.
            displayedPriceOut = GetPriceOutSelectPart(Me.m_displayPriceOut)
            ' VATValue is turned into a fraction: a stored 20 becomes 0.2.
            priceCondition = "(vatgroups.VATValue / 100)"

            ' In Lot mode a good has one store row per lot. Quantity is summed over all of them
            ' for the selected object, and rows of other objects add 0. The left joins keep goods
            ' that have no store rows. The aggregates make the GROUP BY further down mandatory.
            If Config.Lot Then
                ' Worked example: the selected object 5 holds lots of 3 and 2, and object 7 holds
                ' 4 of the same good. The CASE keeps 3 and 2 and turns the 4 into 0, so Quantity
                ' is 5.
                displayedQtty = "SUM(CASE objects.ID" & _
                                " WHEN " & CStr(m_ObjectID) & " THEN store.Qtty" &
                                " ELSE 0" & _
                                " END) AS Quantity,"

                ' Each join is wrapped in its own parentheses, the nesting Access requires for
                ' more than one join. WITH (NOLOCK) is added only for MSSQL; other types get an
                ' empty string.
                table = "(((goods " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL,
                                        "WITH (NOLOCK)", "") & " LEFT JOIN
                        store " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL,
                                      "WITH (NOLOCK)", "") & " ON goods.ID = store.GoodID) LEFT JOIN
                        objects " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL,
                                        "WITH (NOLOCK)", "") & " ON store.ObjectID = objects.ID) LEFT JOIN
                        vatgroups " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL,
                                          "WITH (NOLOCK)", "") & " ON goods.TaxGroup = vatgroups.ID)"
                ' The target's stock is summed the same way, from store rows whose object ID is
                ' the target, so one pass over the joined rows yields both quantities.
                If m_ObjectToID_Transfer <> 0 Then
                    displayedQttyTransfer = " SUM(CASE objects.ID" &
                                    " WHEN " & CStr(m_ObjectToID_Transfer) & " THEN store.Qtty" &
                                    " ELSE 0" &
                                    " END) AS QuantityTo_Transfer, "
                End If
            ElseIf m_LoadToDate Then
                ' ISNULL gives 0 for goods with no operation up to the end date; the left join
                ' keeps those goods in the list.
                displayedQtty = "ISNULL(store.Qtty,0) AS Quantity,"
                table = "(goods " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL,
                                        "WITH (NOLOCK)", "") & " LEFT JOIN "
                table += " vatgroups " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL,
                                             "WITH (NOLOCK)", "") & " ON (goods.TaxGroup = vatgroups.ID)) LEFT JOIN"
                ' The derived table is aliased store so the select list can use store.Qtty
                ' unchanged. Sign*Qtty nets each movement: one operation with Sign 1 and Qtty 10
                ' plus one with Sign -1 and Qtty 3 gives 7.
                table += "(SELECT GoodID, SUM(Sign*Qtty) As [Qtty], ObjectID FROM operations " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL, "WITH (NOLOCK)", "")
                ' The object ID and date go straight into the text. In this mode no
                ' QuantityTo_Transfer column is produced, even if a transfer target is set.
                table += " WHERE ObjectID = " & CStr(m_ObjectID) & " AND Date <= '" & m_EndDate.ToString("yyyy-MM-dd") & "' GROUP BY GoodID, ObjectID) store ON (goods.ID = store.GoodID)"
            Else
                ' This path uses inner joins. Only goods that have a store row for the object and
                ' an existing VAT group are listed. With a transfer target, a good also needs
                ' store rows in the target object.
                displayedQtty = "store.Qtty AS Quantity,"
                ' Comma-separated tables here are joined by the conditions added to
                ' generalCondition below.
                table = "goods " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL, "WITH (NOLOCK)", "")
                table += ", store " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL, "WITH (NOLOCK)", "")
                table += ", vatgroups " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL, "WITH (NOLOCK)", "")

                generalCondition += " AND goods.ID = store.GoodID"
                generalCondition += " AND goods.TaxGroup = vatgroups.ID"

                ' Only the selected object's store rows take part, so the quantity shown is that
                ' object's stock.
                generalCondition += " AND store.ObjectID = " & CStr(m_ObjectID)
                If m_ObjectToID_Transfer <> 0 Then
                    displayedQttyTransfer = " st.Qtty AS QuantityTo_Transfer, "
                    ' The st derived table sums all of the target object's store rows per good. A
                    ' good with several rows there still contributes a single row to the join.
                    table += ", (Select GoodID, SUM(Store.Qtty) As [Qtty] FROM Store " & IIf(dbReplication.DatabaseType = Data.Database.DatabaseTypes.MSSQL,
                 "WITH (NOLOCK)", "") & " WHERE ObjectID = " & CStr(m_ObjectToID_Transfer) & " GROUP BY GoodID) st "
                    generalCondition += " And st.GoodID = goods.ID"
                End If
            End If

            ' "Only available" means a quantity above zero. In Lot mode the summed quantity is
            ' tested in HAVING; otherwise the single store row is tested in WHERE.
            If m_showAvailableItems Then
                If Config.Lot Then
                    having = " HAVING SUM(CASE objects.ID" &
                              " WHEN " & CStr(m_ObjectID) & " THEN store.Qtty" &
                              " ELSE 0" &
                              " END) > 0"
                Else
                    generalCondition += " AND store.Qtty > 0"
                    having = String.Empty
                End If
            End If
        End If
        ' Placeholders {2} and {3} must end with a comma, as displayedQtty and
        ' displayedQttyTransfer do, because {4} follows them directly. An empty {3} simply drops
        ' the transfer column. The column aliases are the names that FillNomenclature, AddInternal
        ' and the sort expressions use.
        sql = String.Format("Select goods.ID As ID, {0} As CodeSort, goods.Code As Code, goods.Name As Name,
                                 goods.Name2 AS Name2, goods.Barcode1 AS Barcode1, goods.Barcode2 AS Barcode2,
                                 goods.Barcode3 AS Barcode3, goods.Measure1 AS Measure1, goods.Measure2 AS Measure2,
                                 goods.Ratio AS Ratio, goods.MinQtty AS MinQtty, goods.NormalQtty AS NormalQtty,
                                 goods.Catalog1 AS Catalog1, goods.Catalog2 AS Catalog2, goods.Catalog3 AS Catalog3,
                                 goods.PriceIn AS PriceIn, {1} AS PriceOut, goods.PriceOut1 AS PriceOut1,
                                 goods.PriceOut2 AS PriceOut2, goods.PriceOut3 AS PriceOut3, goods.PriceOut4 AS PriceOut4,
                                 goods.PriceOut5 AS PriceOut5, goods.PriceOut6 AS PriceOut6, goods.PriceOut7 AS PriceOut7,
                                 goods.PriceOut8 AS PriceOut8, goods.PriceOut9 AS PriceOut9, goods.PriceOut10 AS PriceOut10,
                                 goods.Description AS [Description], goods.Type AS [Type], goods.IsRecipe AS IsRecipe,
                                 goods.TaxGroup AS TaxGroup, goods.IsVeryUsed AS IsVeryUsed, goods.Deleted AS Deleted,
                                 goods.GroupID AS GroupID,
                                {2}
                                {3}
                                {4} AS VATValue
                                 FROM {5}
                                {6}", objectCondition, displayedPriceOut, displayedQtty,
                                displayedQttyTransfer, priceCondition, table, generalCondition)

        ' GROUP BY is added only for the Lot query, the only one whose select list aggregates.
        ' HAVING is appended after it, and HAVING is empty whenever no object is set.
        If m_ObjectID > 0 Then
            If Config.Lot Then
                ' Every non-aggregated column of the select list has to appear here,
                ' vatgroups.VATValue included. A column added to the select list must also be
                ' added to this list.
                sql += " GROUP BY goods.ID, goods.Code, goods.Name, goods.Name2, " & _
                      "goods.Barcode1, goods.Barcode2, goods.Barcode3, goods.Measure1, " & _
                      "goods.Measure2, goods.Ratio, goods.MinQtty, goods.NormalQtty, " & _
                      "goods.Catalog1, goods.Catalog2, goods.Catalog3, goods.PriceOut1, " & _
                      "goods.PriceOut2, goods.PriceOut3, goods.PriceOut4, goods.PriceOut5, " & _
                      "goods.PriceOut6, goods.PriceOut7, goods.PriceOut8, goods.PriceOut9, " & _
                      "goods.PriceOut10, goods.PriceIn, goods.Description, goods.Type, " & _
                      "goods.IsRecipe, goods.TaxGroup, goods.IsVeryUsed, goods.GroupID, " & _
                      "goods.Deleted, vatgroups.VATValue"
            End If
        End If
        ' Appended last so that HAVING follows GROUP BY. It is non-empty only in Lot mode with an
        ' object and ShowAvailableItems on.
        sql += having
        ' CMPosition is read before the dataset is replaced; 0 means there is nothing to restore.
        If Me.CMPosition <> 0 Then
            topRecord = Me.CMPosition
        End If
        ' The position in the list is remembered here and restored after the data is replaced.
        dsNomenclature = New DataSet()
        dsNomenclature.Locale = CultureInfo.InvariantCulture

        ' A ConstraintException while filling sets HasConstraintExOnLoad and ends the load.
        ' Callers must check that flag, because no exception reaches them.
        Try
            ' ExecuteDataset returns its own DataSet, which takes the place of the one created
            ' just above.
            dsNomenclature = dbReplication.ExecuteDataset(sql, Me.TableName)
        Catch ex As ConstraintException
            m_hasCstrOrArgExOnLoad = True
            Exit Sub
        End Try

        ' These columns are unlocked because AddInternal and UpdateInternal write into them after
        ' loading.
        dsNomenclature.Tables(Me.TableName).Columns("ID").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("CodeSort").ReadOnly = False

        dsNomenclature.Tables(Me.TableName).Columns("PriceOut").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut1").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut2").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut3").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut4").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut5").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut6").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut7").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut8").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut9").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut10").ReadOnly = False
        ' VATValue is a computed column too; UpdateInternal writes it from the good.
        dsNomenclature.Tables(Me.TableName).Columns("VATValue").ReadOnly = False
        Try
            ' Rows.Find in UpdateInternal needs ID as the key. If IDs repeat, an ArgumentException
            ' is raised, the flag is set and loading stops.
            dsNomenclature.Tables(Me.TableName).PrimaryKey = New DataColumn() _
                                    {dsNomenclature.Tables(Me.TableName).Columns("ID")}

        Catch ex As ArgumentException
            m_hasCstrOrArgExOnLoad = True
            Exit Sub
        End Try
        ' dvNomenclature is the table's DefaultView, the view whose ListChanged events
        ' OnDataViewSortChanged handles.
        Me.dvNomenclature = dsNomenclature.Tables(Me.TableName).DefaultView

        ' dvID, dvName and dvCode are separate views over the same table, each with a fixed sort,
        ' so changing their filter or sort never disturbs the displayed view.
        dvID = New DataView(dsNomenclature.Tables(Me.TableName))
        dvID.Sort = "IsVeryUsed, CodeSort, Code, Name, Measure1, PriceIn, " & _
            "PriceOut, Quantity, ID"
        ' The good with ID 1 is copied into the shared DefaultGood, so every instance sees the
        ' values of the last Load that contained it. If ID 1 is missing from the result,
        ' DefaultGood keeps its previous values.
        dvID.RowFilter = "ID = 1"
        If dvID.Count > 0 Then
            m_defaultGood.ID = dvID(0)("ID")
            m_defaultGood.Code = IIf(IsDBNull(dvID(0)("Code")), String.Empty, dvID(0)("Code"))
            m_defaultGood.Name = IIf(IsDBNull(dvID(0)("Name")), String.Empty, dvID(0)("Name"))
            ' An empty Name2 falls back to the name, as Validate does for DisplayName.
            m_defaultGood.DisplayName = IIf(IsDBNull(dvID(0)("Name2")), m_defaultGood.Name, dvID(0)("Name2"))
            m_defaultGood.BarCode1 = IIf(IsDBNull(dvID(0)("Barcode1")), String.Empty, dvID(0)("Barcode1"))
            m_defaultGood.BarCode2 = IIf(IsDBNull(dvID(0)("Barcode2")), String.Empty, dvID(0)("Barcode2"))
            m_defaultGood.BarCode3 = IIf(IsDBNull(dvID(0)("Barcode3")), String.Empty, dvID(0)("Barcode3"))
            m_defaultGood.Catalog1 = IIf(IsDBNull(dvID(0)("Catalog1")), String.Empty, dvID(0)("Catalog1"))
            m_defaultGood.Catalog2 = IIf(IsDBNull(dvID(0)("Catalog2")), String.Empty, dvID(0)("Catalog2"))
            m_defaultGood.Catalog3 = IIf(IsDBNull(dvID(0)("Catalog3")), String.Empty, dvID(0)("Catalog3"))
            m_defaultGood.Measure1 = IIf(IsDBNull(dvID(0)("Measure1")), String.Empty, dvID(0)("Measure1"))
            m_defaultGood.Measure2 = IIf(IsDBNull(dvID(0)("Measure2")), String.Empty, dvID(0)("Measure2"))
            m_defaultGood.Ratio = IIf(IsDBNull(dvID(0)("Ratio")), 1, dvID(0)("Ratio"))
            m_defaultGood.PriceIn = IIf(IsDBNull(dvID(0)("PriceIn")), 0, dvID(0)("PriceIn"))
            ' PriceOut here is the displayed group's value from this load, so DefaultGood.PriceOut
            ' follows the DisplayPriceOut in effect at the last Load that contained ID 1.
            m_defaultGood.PriceOut = IIf(IsDBNull(dvID(0)("PriceOut")), 0, dvID(0)("PriceOut"))
            m_defaultGood.PriceOut1 = IIf(IsDBNull(dvID(0)("PriceOut1")), 0, dvID(0)("PriceOut1"))
            m_defaultGood.PriceOut2 = IIf(IsDBNull(dvID(0)("PriceOut2")), 0, dvID(0)("PriceOut2"))
            m_defaultGood.PriceOut3 = IIf(IsDBNull(dvID(0)("PriceOut3")), 0, dvID(0)("PriceOut3"))
            m_defaultGood.PriceOut4 = IIf(IsDBNull(dvID(0)("PriceOut4")), 0, dvID(0)("PriceOut4"))
            m_defaultGood.PriceOut5 = IIf(IsDBNull(dvID(0)("PriceOut5")), 0, dvID(0)("PriceOut5"))
            m_defaultGood.PriceOut6 = IIf(IsDBNull(dvID(0)("PriceOut6")), 0, dvID(0)("PriceOut6"))
            m_defaultGood.PriceOut7 = IIf(IsDBNull(dvID(0)("PriceOut7")), 0, dvID(0)("PriceOut7"))
            m_defaultGood.PriceOut8 = IIf(IsDBNull(dvID(0)("PriceOut8")), 0, dvID(0)("PriceOut8"))
            m_defaultGood.PriceOut9 = IIf(IsDBNull(dvID(0)("PriceOut9")), 0, dvID(0)("PriceOut9"))
            m_defaultGood.PriceOut10 = IIf(IsDBNull(dvID(0)("PriceOut10")), 0, dvID(0)("PriceOut10"))
            m_defaultGood.Description = IIf(IsDBNull(dvID(0)("Description")), 0, dvID(0)("Description"))
            m_defaultGood.Type = IIf(IsDBNull(dvID(0)("Type")), 0, dvID(0)("Type"))
            m_defaultGood.IsRecipe = IIf(IsDBNull(dvID(0)("IsRecipe")), 0, dvID(0)("IsRecipe"))
            m_defaultGood.VATGroupID = IIf(IsDBNull(dvID(0)("TaxGroup")), 1, dvID(0)("TaxGroup"))
            ' VATValue is the fraction computed by the query, or 0 when no object was set.
            m_defaultGood.VATValue = IIf(IsDBNull(dvID(0)("VatValue")), 0, dvID(0)("VatValue"))

            m_defaultGood.IsVeryUsed = IIf(IsDBNull(dvID(0)("IsVeryUsed")), 0, dvID(0)("IsVeryUsed"))
            m_defaultGood.Discontinued = IIf(IsDBNull(dvID(0)("Deleted")), 0, dvID(0)("Deleted"))
            m_defaultGood.GroupID = IIf(IsDBNull(dvID(0)("GroupID")), -1, dvID(0)("GroupID"))
        End If
        ' Clearing the filter lets dvID cover every row again for later lookups.
        dvID.RowFilter = String.Empty

        ' dvName and dvCode differ only in whether Name or CodeSort is the second key.
        dvName = New DataView(dsNomenclature.Tables(Me.TableName))
        dvName.Sort = "IsVeryUsed, Name, CodeSort, Code, Measure1, PriceIn, " & _
            "PriceOut, Quantity, ID"

        dvCode = New DataView(dsNomenclature.Tables(Me.TableName))
        dvCode.Sort = "IsVeryUsed, CodeSort, Code, Name, Measure1, PriceIn, " & _
            "PriceOut, Quantity, ID"

        ' With no sort chosen, the list defaults to sorting by name.
        If Me.SortColumn = String.Empty Then
            Me.SortColumn = "Name"
            ' Calling the handler directly applies the default sort at once instead of waiting for
            ' a list change.
            Me.OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
        ElseIf Me.dvNomenclature.Sort = String.Empty Then
            ' A new DefaultView starts with no sort, so the remembered SortColumn is applied again
            ' in ascending order. A descending choice from before the load is not carried over.
            Me.OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
        End If

        If Not Me.GetFilter = String.Empty Then
            ' The filter returned by GetFilter is applied again because the new view starts
            ' unfiltered.
            dvNomenclature.RowFilter = Me.GetFilter
        End If

        If topRecord <> 0 Then
            ' Restored after the sort and filter, so the position refers to the list as it is now
            ' shown.
            Me.CMPosition = topRecord
        End If
        ' ReloadAutoCompleteSource lets a caller skip rebuilding the name list when reloading.
        If Config.AutoComplete AndAlso m_reloadAutoCompleteSource Then
            FillAutoCompleteSource()
        End If
        ' Load sets no busy state at its start but clears it here.
        Busy(False)
    End Sub

    ''' <summary>
    ''' showAll applies to this load only and is restored afterwards. The object and end date stay
    ''' set for later calls to Load().
    ''' </summary>
    Public Overloads Sub Load(ByVal objectID As Integer, ByVal endDate As Date,
                              Optional ByVal showAll As Boolean = False)
        ' The date is kept in m_EndDate and load-to-date mode is switched on. The transfer target
        ' is not touched, and this mode ignores it.
        m_ObjectID = objectID
        m_LoadToDate = True
        m_EndDate = endDate
        Dim prevShowAll As Boolean = m_showAll
        m_showAll = showAll
        Load()
        m_showAll = prevShowAll
    End Sub

    ''' <summary>
    ''' showAll applies to this load only. Clears "load to date", so stock comes from the store
    ''' table again.
    ''' </summary>
    Public Overloads Sub Load(ByVal ObjectID As Long, Optional ByVal ObjectToID As Long = 0,
                              Optional ByVal showAll As Boolean = False)
        m_ObjectID = ObjectID
        ' Calling without a target resets it to 0, which removes the QuantityTo_Transfer column.
        m_ObjectToID_Transfer = ObjectToID
        m_LoadToDate = False
        Dim prevShowAll As Boolean = m_showAll
        m_showAll = showAll
        Load()
        m_showAll = prevShowAll
    End Sub

    ''' <summary>
    ''' The displayed price follows the price group of the selected object. Obj is reloaded for
    ''' that.
    ''' </summary>
    Public Overloads Sub Load(ByVal ObjectID As Long, ByVal Obj As Objects)
        m_ObjectID = ObjectID
        ' Obj is loaded and positioned before its PriceGroup is read, so the group belongs to
        ' ObjectID. The transfer target and showAll keep their previous values.
        Obj.Load()
        Obj.Find(m_ObjectID)
        m_displayPriceOut = Obj.Object.PriceGroup
        m_LoadToDate = False
        Load()
    End Sub

    ''' <summary>
    ''' Unlike the other overloads, these settings stay in effect for later loads.
    ''' </summary>
    Public Overloads Sub Load(ByVal showAll As Boolean, ByVal showAvailable As Boolean)

        m_showAll = showAll
        m_showAvailableItems = showAvailable
        Load()
    End Sub

    ''' <summary>
    ''' Lists only recipes. It always uses the lot-style left joins and summed quantity, whatever
    ''' Config.Lot says. Here CodeSort uses a plain IsNumeric test without the "e0" suffix.
    ''' </summary>
    Public Overloads Sub LoadRecipe(ByVal objectID As Integer)
        Dim sql As String
        Dim whereClause As String = String.Empty
        Dim havingClause As String = String.Empty

        ' Unlike Load, this method sets the busy state itself. It clears it at the end and on both
        ' exits that set the load-error flag.
        Busy(True)

        Me.Init()
        m_showOnlyRecipes = True
        m_hasCstrOrArgExOnLoad = False
        ' The object is stored in m_ObjectID, so later calls to Load and FindByLot use it too. The
        ' transfer target and load-to-date mode play no part in this query.
        Me.m_ObjectID = objectID

        Dim displayedPriceOut As String = GetPriceOutSelectPart(Me.m_displayPriceOut)
        Dim codeSort As String

        If Config.CodeSort Then
            codeSort = "CASE IsNumeric(goods.Code) WHEN 1 THEN CAST(goods.Code AS float) ELSE 0 END"
        Else
            codeSort = "goods.Code"
        End If

        ' -1 is how True is stored: Edit writes CInt(Good.IsRecipe), and CInt(True) is -1.
        whereClause = "WHERE goods.IsRecipe = -1"
        If Not m_showAll Then
            whereClause += " AND goods.Deleted = " & CInt(False)
        End If

        ' The HAVING test uses the same per-object sum as the Quantity column, so only recipes
        ' with stock above zero in that object remain.
        If m_showAvailableItems Then
            havingClause = "HAVING SUM(CASE objects.ID" & _
                            " WHEN " & CStr(Me.m_ObjectID) & " THEN store.Qtty" & _
                            " ELSE 0" & _
                            " END) > 0"
        End If

        ' Column names match those of Load, so FillNomenclature, FillSearchArray and the sort
        ' expressions work on either result. This query adds no WITH (NOLOCK) hints and no
        ' QuantityTo_Transfer column, and its VATValue is always the fraction read from vatgroups.
        sql = String.Format("SELECT goods.ID AS ID, {0} AS CodeSort, goods.Code AS Code, " & _
                            "goods.Name AS Name, goods.Name2 AS Name2, goods.Barcode1 AS Barcode1, " & _
                            "goods.Barcode2 AS Barcode2, goods.Barcode3 AS Barcode3, " & _
                            "goods.Measure1 AS Measure1, goods.Measure2 AS Measure2, " & _
                            "goods.Catalog1 AS Catalog1, goods.Catalog2 AS Catalog2, " & _
                            "goods.Catalog3 AS Catalog3, goods.Ratio AS Ratio, goods.MinQtty AS MinQtty, " & _
                            "goods.NormalQtty AS NormalQtty, goods.PriceIn AS PriceIn, {1} AS PriceOut, " & _
                            "goods.PriceOut1 AS PriceOut1, goods.PriceOut2 AS PriceOut2, " & _
                            "goods.PriceOut3 AS PriceOut3, goods.PriceOut4 AS PriceOut4, " & _
                            "goods.PriceOut5 AS PriceOut5, goods.PriceOut6 AS PriceOut6, " & _
                            "goods.PriceOut7 AS PriceOut7, goods.PriceOut8 AS PriceOut8, " & _
                            "goods.PriceOut9 AS PriceOut9, goods.PriceOut10 AS PriceOut10, " & _
                            "goods.Description AS [Description], goods.Type AS [Type], " & _
                            "goods.IsRecipe AS IsRecipe, goods.TaxGroup AS TaxGroup, " & _
                            "goods.IsVeryUsed AS IsVeryUsed, goods.Deleted AS Deleted, " & _
                            "SUM(CASE objects.ID" & _
                            " WHEN " & CStr(Me.m_ObjectID) & " THEN store.Qtty" & _
                            " ELSE 0" & _
                            " END) AS Quantity, " & _
                            "goods.GroupID AS GroupID, " & _
                            "vatgroups.VATValue / 100 AS VATValue " & _
                            "FROM (((goods LEFT JOIN store ON goods.ID = store.GoodID) LEFT JOIN " & _
                            "objects ON store.ObjectID = objects.ID) LEFT JOIN " & _
                            "vatgroups ON goods.TaxGroup = vatgroups.ID) " & _
                            "{2} GROUP BY goods.ID, goods.Code, goods.Name, " & _
                            "goods.Name2, goods.Barcode1, " & _
                            "goods.Barcode2, goods.Barcode3, goods.Measure1, goods.Measure2, " & _
                            "goods.Catalog1, goods.Catalog2, goods.Catalog3, " & _
                            "goods.PriceOut1, goods.PriceOut2, " & _
                            "goods.PriceOut3, goods.PriceOut4, goods.PriceOut5, " & _
                            "goods.PriceOut6, goods.PriceOut7, goods.PriceOut8, " & _
                            "goods.PriceOut9, goods.PriceOut10, goods.Ratio, " & _
                            "goods.PriceIn, goods.PriceOut1, goods.MinQtty, " & _
                            "goods.NormalQtty, goods.Description, goods.Type, " & _
                            "goods.IsRecipe, goods.TaxGroup, goods.Deleted, " & _
                            "goods.IsVeryUsed, goods.GroupID, vatgroups.VATValue " & _
                            "{3}", codeSort, displayedPriceOut, whereClause, havingClause)

        Dim topRecord As Integer
        If Me.CMPosition <> 0 Then
            topRecord = Me.CMPosition
        End If

        dsNomenclature = New DataSet()
        dsNomenclature.Locale = CultureInfo.InvariantCulture

        Try
            dsNomenclature = dbReplication.ExecuteDataset(sql, Me.TableName)
        Catch ex As ConstraintException
            m_hasCstrOrArgExOnLoad = True
            Busy(False)
            Exit Sub
        End Try

        dsNomenclature.Tables(Me.TableName).Columns("ID").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("CodeSort").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut1").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut2").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut3").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut4").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut5").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut6").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut7").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut8").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut9").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("PriceOut10").ReadOnly = False
        dsNomenclature.Tables(Me.TableName).Columns("VATValue").ReadOnly = False

        Try
            dsNomenclature.Tables(Me.TableName).PrimaryKey = New DataColumn() _
                                    {dsNomenclature.Tables(Me.TableName).Columns("ID")}

        Catch ex As ArgumentException
            m_hasCstrOrArgExOnLoad = True
            Busy(False)
            Exit Sub
        End Try

        Me.dvNomenclature = dsNomenclature.Tables(Me.TableName).DefaultView

        ' No ID = 1 filter is applied here, so a recipe load does not refresh DefaultGood.
        dvID = New DataView(dsNomenclature.Tables(Me.TableName))
        dvID.Sort = "IsVeryUsed, CodeSort, Code, Name, Measure1, PriceIn, " & _
            "PriceOut, Quantity, ID"

        dvName = New DataView(dsNomenclature.Tables(Me.TableName))
        dvName.Sort = "IsVeryUsed, Name, CodeSort, Code, Measure1, PriceIn, " & _
            "PriceOut, Quantity, ID"
        dvCode = New DataView(dsNomenclature.Tables(Me.TableName))

        dvCode.Sort = "IsVeryUsed, CodeSort, Code, Name, Measure1, PriceIn, " & _
            "PriceOut, Quantity, ID"
        If Me.SortColumn = String.Empty Then
            Me.SortColumn = "Name"
            Me.OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
        ElseIf Me.dvNomenclature.Sort = String.Empty Then
            Me.OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
        End If
        If Not Me.GetFilter = String.Empty Then
            dvNomenclature.RowFilter = Me.GetFilter
        End If
        Try
            ' An error while restoring the position is shown and does not stop the load.
            If topRecord <> 0 Then
                CMPosition = topRecord
            End If
        Catch ex As Exception
            ErrorReport.ShowError(ex, Me.ExceptionName & ".LoadRecipe")
        End Try
        ' No FillAutoCompleteSource call is made, so auto-complete keeps the names from the last
        ' Load.
        Busy(False)

    End Sub
    ''' <summary>
    ''' Get price expression for price group.
    ''' </summary>
    ''' <param name="displayPriceOut">Price group.</param>
    ''' <returns>Price expression for price group name.</returns>
    Private Function GetPriceOutSelectPart(displayPriceOut As GoodPriceGroup) As String
        Dim result As String

        ' The two last-price groups return a correlated subquery. Every other value, None
        ' included, becomes a column name whose number is the group's numeric value plus one, so a
        ' value of 1 selects goods.PriceOut2.
        Select Case displayPriceOut
            Case GoodPriceGroup.LastSalePrice
                result = GetLastSalePriceStatement(m_partnerIDLastPrice)

            Case GoodPriceGroup.LastOfferPrice
                result = GetLastOfferPriceStatement(m_partnerIDLastPrice)

            Case Else
                result = "goods.PriceOut" & (displayPriceOut + 1).ToString()
        End Select

        Return result
    End Function

    Public Overloads Sub LoadRecipe(ByVal objectID As Integer,
                                    ByVal showAll As Boolean,
                                    ByVal showAvailable As Boolean)
        ' Unlike the plain LoadRecipe, these settings are stored and stay in effect for later
        ' loads.
        m_showAll = showAll
        m_showAvailableItems = showAvailable
        LoadRecipe(objectID)
    End Sub

    ''' <summary>
    ''' Get then statement that returns the last selling price 
    ''' set for the nomenclature for the selected partner.
    ''' </summary>
    ''' <param name="partnerID">ID partner.</param>
    ''' <returns>Statement.</returns>
    Public Function GetLastSalePriceStatement(ByVal partnerID As Integer) As String
        Dim result As String
        Dim statement As String

        ' The condition accepts any of six operation type numbers, written into the text as
        ' constants.
        statement = String.Format("(op.OperType = {0} OR " & _
                                  vbNewLine & "                op.OperType = {1} OR " & _
                                  vbNewLine & "                op.OperType = {2} OR " & _
                                  vbNewLine & "                op.OperType = {3} OR " & _
                                  vbNewLine & "                op.OperType = {4} OR " & _
                                  vbNewLine & "                op.OperType = {5})", _
                                   2, 16, 13, 14, 19, 34)

        ' The result is an expression for Load's select list. It is correlated through goods.ID,
        ' so it only works inside a query that has goods in its FROM clause. When the partner has
        ' no matching operation, ISNULL or IFNULL falls back to goods.PriceOut2.
        Select Case Me.dbReplication.DatabaseType
            Case Data.Database.DatabaseTypes.MSSQL
                ' MSSQL picks the newest operation by date; the higher ID decides between
                ' operations on the same date.
                result = String.Format("ISNULL((SELECT TOP 1 op.PriceOut" & _
                                       vbNewLine & "                        FROM (SELECT ID, OperType, PartnerID, GoodID, [Date], PriceOut FROM operations) op" & _
                                       vbNewLine & "                        WHERE {0} " & _
                                       vbNewLine & "                            AND op.PartnerID = {1}" & _
                                       vbNewLine & "                            AND goods.ID = op.GoodID " & _
                                       vbNewLine & "                        ORDER BY op.Date DESC, op.ID DESC), goods.PriceOut2)", statement, partnerID)

            Case Data.Database.DatabaseTypes.MySQL
                ' MySQL uses no op alias here, so "op." is stripped from the condition. Rows are
                ' ordered by OperType first, so among several types the lowest type number wins
                ' before dates are compared.
                result = String.Format("IFNULL(" _
                                       & vbNewLine & "                        (SELECT PriceOut FROM operations " _
                                       & vbNewLine & "                        WHERE {0} " _
                                       & vbNewLine & "                            AND PartnerID = {1}" _
                                       & vbNewLine & "                            AND goods.ID = GoodID " _
                                       & vbNewLine & "                        ORDER BY OperType, PartnerID, Date DESC, ID DESC LIMIT 1), goods.PriceOut2)",
                                       statement.Replace("op.", ""), partnerID)

            Case Else
                ' Other database types order only by operation ID, so the operation with the
                ' highest ID wins whatever its date.
                result = String.Format("ISNULL((SELECT TOP 1 op.PriceOut" & _
                                       vbNewLine & "                        FROM (SELECT ID, OperType, PriceOut, PartnerID, GoodID, [Date] FROM operations) op" & _
                                       vbNewLine & "                        WHERE {0}" & _
                                       vbNewLine & "                            AND op.PartnerID = {1}" & _
                                       vbNewLine & "                            AND goods.ID = op.GoodID " & _
                                       vbNewLine & "                        ORDER BY op.ID DESC), goods.PriceOut2)", statement, partnerID)
        End Select

        Return result
    End Function

    ''' <summary>
    ''' Same shape as GetLastSalePriceStatement, but only operation type 13 is considered. PriceOut2
    ''' is again the fallback.
    ''' </summary>
    Public Function GetLastOfferPriceStatement(partnerID As Integer) As String
        Dim result As String
        Dim statement As String

        ' Only one type is accepted, so ordering by OperType changes nothing in the MySQL branch
        ' and the newest date decides.
        statement = String.Format("(op.OperType = {0})", 13)

        Select Case Me.dbReplication.DatabaseType
            Case Data.Database.DatabaseTypes.MSSQL
                result = String.Format("ISNULL((SELECT TOP 1 op.PriceOut" & _
                                       vbNewLine & "                        FROM (SELECT ID, OperType, PartnerID, GoodID, [Date], PriceOut FROM operations) op" & _
                                       vbNewLine & "                        WHERE {0} " & _
                                       vbNewLine & "                            AND op.PartnerID = {1}" & _
                                       vbNewLine & "                            AND goods.ID = op.GoodID " & _
                                       vbNewLine & "                        ORDER BY op.Date DESC, op.ID DESC), goods.PriceOut2)", statement, partnerID)

            Case Data.Database.DatabaseTypes.MySQL
                result = String.Format("IFNULL(" _
                                       & vbNewLine & "                        (SELECT PriceOut FROM operations " _
                                       & vbNewLine & "                        WHERE {0} " _
                                       & vbNewLine & "                            AND PartnerID = {1}" _
                                       & vbNewLine & "                            AND goods.ID = GoodID " _
                                       & vbNewLine & "                        ORDER BY OperType, PartnerID, Date DESC, ID DESC LIMIT 1), goods.PriceOut2)",
                                       statement.Replace("op.", ""), partnerID)

            Case Else
                result = String.Format("ISNULL((SELECT TOP 1 op.PriceOut" & _
                                       vbNewLine & "                        FROM (SELECT ID, OperType, PriceOut, PartnerID, GoodID, [Date] FROM operations) op" & _
                                       vbNewLine & "                        WHERE {0}" & _
                                       vbNewLine & "                            AND op.PartnerID = {1}" & _
                                       vbNewLine & "                            AND goods.ID = op.GoodID " & _
                                       vbNewLine & "                        ORDER BY op.ID DESC), goods.PriceOut2)", statement, partnerID)
        End Select


        Return result
    End Function
    ''' <summary>
    ''' Reads one good straight from the goods table into Good, without touching the loaded list.
    ''' When no row matches, Good keeps its previous value.
    ''' </summary>
    Public Overrides Sub LoadSingleRow(ByVal itemID As Integer)
        Dim sql As String
        Dim goodSingleRow As TGood
        Dim sqlReader As IDataReader

        goodSingleRow = New TGood

        sql = "SELECT * FROM goods WHERE ID = ?"
        ' The reader is opened before the Try, so if ExecuteReader throws there is nothing to
        ' close. Once it is open, Finally closes it even when a conversion fails, and that
        ' exception then reaches the caller.
        sqlReader = dbReplication.ExecuteReader(sql, New Object() {itemID})
        Try
        If sqlReader.Read Then
            goodSingleRow.ID = sqlReader("ID")
            goodSingleRow.Code = sqlReader("Code").ToString
            goodSingleRow.Name = sqlReader("Name").ToString
            goodSingleRow.DisplayName = sqlReader("Name2").ToString
            goodSingleRow.BarCode1 = sqlReader("BarCode1").ToString
            goodSingleRow.BarCode2 = sqlReader("BarCode2").ToString
            goodSingleRow.BarCode3 = sqlReader("BarCode3").ToString
            goodSingleRow.Catalog1 = sqlReader("Catalog1").ToString
            goodSingleRow.Catalog2 = sqlReader("Catalog2").ToString
            goodSingleRow.Catalog3 = sqlReader("Catalog3").ToString
            goodSingleRow.Measure1 = sqlReader("Measure1").ToString
            goodSingleRow.Measure2 = sqlReader("Measure2").ToString
            ' Numeric fields go through ToString and CDbl, which parses the text using the current
            ' culture.
            goodSingleRow.Ratio = CDbl(sqlReader("Ratio").ToString)
            goodSingleRow.PriceIn = CDbl(sqlReader("PriceIn").ToString)
            goodSingleRow.PriceOut1 = CDbl(sqlReader("PriceOut1").ToString)
            goodSingleRow.PriceOut2 = CDbl(sqlReader("PriceOut2").ToString)
            goodSingleRow.PriceOut3 = CDbl(sqlReader("PriceOut3").ToString)
            goodSingleRow.PriceOut4 = CDbl(sqlReader("PriceOut4").ToString)
            goodSingleRow.PriceOut5 = CDbl(sqlReader("PriceOut5").ToString)
            goodSingleRow.PriceOut6 = CDbl(sqlReader("PriceOut6").ToString)
            goodSingleRow.PriceOut7 = CDbl(sqlReader("PriceOut7").ToString)
            goodSingleRow.PriceOut8 = CDbl(sqlReader("PriceOut8").ToString)
            goodSingleRow.PriceOut9 = CDbl(sqlReader("PriceOut9").ToString)
            goodSingleRow.PriceOut10 = CDbl(sqlReader("PriceOut10").ToString)
            goodSingleRow.MinQtty = CDbl(sqlReader("MinQtty").ToString)
            goodSingleRow.NominalQtty = CDbl(sqlReader("NormalQtty").ToString)
            goodSingleRow.Description = sqlReader("Description").ToString
            goodSingleRow.Type = CInt(sqlReader("Type"))
            goodSingleRow.IsRecipe = CBool(sqlReader("IsRecipe"))
            goodSingleRow.VATGroupID = CInt(sqlReader("TaxGroup"))
            goodSingleRow.IsVeryUsed = CBool(sqlReader("IsVeryUsed"))
            goodSingleRow.Discontinued = CBool(sqlReader("Deleted"))
            goodSingleRow.GroupID = CInt(sqlReader("GroupID"))

            ' VATValue is not read because this query has no join to vatgroups, so it is set to 0.
            ' WeightQtty and Search are cleared so that nothing from a previous barcode scan
            ' remains.
            goodSingleRow.VATValue = 0.0

            goodSingleRow.WeightQtty = 0
            goodSingleRow.Search = String.Empty

            Good = goodSingleRow
        End If
        Finally
            sqlReader.Close()
        End Try
    End Sub

#Region "Sort and Filters"
    ''' <summary>
    ''' Runs on every list change. An existing sort with the expected keys is left alone, whether
    ''' the first key is ascending or descending, so a user's descending choice survives. Any other
    ''' sort is reset to ascending on SortColumn.
    ''' </summary>
    Protected Overrides Sub OnDataViewSortChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Handles dvNomenclature.ListChanged
        ' Setting Sort raises ListChanged again, so this handler runs a second time. On that pass
        ' it finds the expected expression and leaves it, which ends the cycle. A SortColumn with
        ' no case here leaves the sort unchanged.
        Select Case Me.SortColumn
            Case "Code"
                ' The empty branch keeps an existing Code sort in either direction.
                If dvNomenclature.Sort = "IsVeryUsed, CodeSort, Code, Name, Measure1, PriceIn, PriceOut, Quantity, ID" OrElse dvNomenclature.Sort = "IsVeryUsed, CodeSort DESC, Code, Name, Measure1, PriceIn, PriceOut, Quantity, ID" Then
                Else
                    dvNomenclature.Sort = "IsVeryUsed, CodeSort, Code, Name, Measure1, PriceIn, " & _
                                           "PriceOut, Quantity, ID"
                End If
            Case "Name"
                If dvNomenclature.Sort = "IsVeryUsed, Name, CodeSort, Code, Measure1, PriceIn, PriceOut, Quantity, ID" OrElse dvNomenclature.Sort = "IsVeryUsed, Name DESC, CodeSort, Code, Measure1, PriceIn, PriceOut, Quantity, ID" Then

                Else
                    dvNomenclature.Sort = "IsVeryUsed, Name, CodeSort, Code, Measure1, PriceIn, " & _
                                           "PriceOut, Quantity, ID"
                End If
            Case "Measure1"
                If dvNomenclature.Sort = "IsVeryUsed, Measure1, CodeSort, Code, Name, PriceIn, PriceOut, Quantity, ID" OrElse dvNomenclature.Sort = "IsVeryUsed, Measure1 DESC, CodeSort, Code, Name, PriceIn, PriceOut, Quantity, ID" Then

                Else
                    dvNomenclature.Sort = "IsVeryUsed, Measure1, CodeSort, Code, Name, PriceIn, " & _
                                           "PriceOut, Quantity, ID"
                End If
            Case "PriceIn"
                If dvNomenclature.Sort = "IsVeryUsed, PriceIn, CodeSort, Code, Name, Measure1, PriceOut, Quantity, ID" OrElse dvNomenclature.Sort = "IsVeryUsed, PriceIn DESC, CodeSort, Code, Name, Measure1, PriceOut, Quantity, ID" Then

                Else
                    dvNomenclature.Sort = "IsVeryUsed, PriceIn, CodeSort, Code, Name, Measure1, " & _
                                           "PriceOut, Quantity, ID"
                End If
            Case "PriceOut", "PriceOut1", "PriceOut2", "PriceOut3", "PriceOut4", "PriceOut5", "PriceOut6", "PriceOut7", "PriceOut8", "PriceOut9", "PriceOut10"
                ' One template serves all price columns. For SortColumn "PriceOut3" the expected
                ' sort is IsVeryUsed, PriceOut3, CodeSort, Code, Name, Measure1, PriceIn,
                ' Quantity, ID.
                If dvNomenclature.Sort = String.Format("IsVeryUsed, {0}, CodeSort, Code, Name, Measure1, PriceIn, Quantity, ID", SortColumn) OrElse dvNomenclature.Sort = String.Format("IsVeryUsed, {0} DESC, CodeSort, Code, Name, Measure1, PriceIn, Quantity, ID", SortColumn) Then

                Else
                    dvNomenclature.Sort = String.Format("IsVeryUsed, {0}, CodeSort, Code, Name, Measure1, " & _
                        "PriceIn, Quantity, ID", SortColumn)
                End If
            Case "Catalog1"
                If dvNomenclature.Sort = "IsVeryUsed, Catalog1, CodeSort, Code, Name, Measure1, PriceOut, Quantity, ID" OrElse dvNomenclature.Sort = "IsVeryUsed, Catalog1 DESC, CodeSort, Code, Name, Measure1, PriceOut, Quantity, ID" Then

                Else
                    dvNomenclature.Sort = "IsVeryUsed, Catalog1, CodeSort, Code, Name, Measure1, " & _
                                           "PriceOut, Quantity, ID"
                End If
            Case "BarCode1"
                If dvNomenclature.Sort = "IsVeryUsed, BarCode1, CodeSort, Code, Name, Measure1, PriceOut, Quantity, ID" OrElse dvNomenclature.Sort = "IsVeryUsed, BarCode1 DESC, CodeSort, Code, Name, Measure1, PriceOut, Quantity, ID" Then

                Else
                    dvNomenclature.Sort = "IsVeryUsed, BarCode1, CodeSort, Code, Name, Measure1, " & _
                                           "PriceOut, Quantity, ID"
                End If
            Case "Quantity"
                ' The Quantity sort keeps both PriceIn and PriceOut and moves ID to the end.
                If dvNomenclature.Sort = "IsVeryUsed, Quantity, CodeSort, Code, Name, Measure1, PriceIn, PriceOut, ID" OrElse dvNomenclature.Sort = "IsVeryUsed, Quantity DESC, CodeSort, Code, Name, Measure1, PriceIn, PriceOut, ID" Then

                Else
                    dvNomenclature.Sort = "IsVeryUsed, Quantity, CodeSort, Code, Name, Measure1, " & _
                                           "PriceIn, PriceOut, ID"
                End If
        End Select
    End Sub
#End Region

#Region "Operations"

    ''' <summary>
    ''' In non-Lot mode every object needs one store row per good, because the non-Lot Load joins
    ''' store with inner joins. Without these rows a new good would not appear for any object. Each
    ''' row starts with quantity 0, lot " " and LotID 1.
    ''' </summary>
    Public Overrides Function Add(Optional ByVal skipUserInterface As Boolean = False) As Boolean
        ' The base Add runs first. The store rows below use Good.ID as it stands after the base
        ' Add returns.
        If Not MyBase.Add() Then
            Return False
        End If

        If Config.Lot = False Then
            Dim objectsData As New DataSet()

            Try
                ' Every object in the objects table gets a row. The list of objects is read
                ' through dbReplication, and the rows are written through dbApplication.
                objectsData = dbReplication.ExecuteDataset("SELECT ID FROM objects", "objects")
                Dim sql As String
                Dim i As Integer = 0
                For Each ObjectRow As DataRow In objectsData.Tables("objects").Rows
                    sql = "INSERT INTO store (ObjectID, GoodID, Qtty, Price, Lot, LotID) " & _
                          " VALUES ( ?, ?, ?, ?, ?, ?) "
                    ' The values by position are the object ID, the good ID, quantity 0, price 0,
                    ' lot text " " and LotID 1.
                    dbApplication.ExecuteNonQuery(sql, New Object() {CInt(ObjectRow("ID")), Good.ID, 0, 0, " ", 1})
                    i += 1
                Next
                ' New store rows get LotOrder equal to their own ID.
                sql = "UPDATE store SET LotOrder = ID WHERE LotOrder IS NULL"
                ' This update is not limited to the new good: every store row whose LotOrder is
                ' still NULL is set.
                dbApplication.ExecuteNonQuery(sql)


                objectsData.Dispose()

            Catch ex As DatabaseConnectionException
                ' Known database errors each show their own warning, are logged under the Add
                ' label and clear the busy state before returning False.
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                WriteError(ex, Me.ExceptionName + ".Add")
                Busy(False)
                Return False
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                WriteError(ex, Me.ExceptionName + ".Add")
                Busy(False)
                Return False
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
                WriteError(ex, Me.ExceptionName + ".Add")
                Busy(False)
                Return False
            Catch ex As Exception
                ' Other errors use ErrorReport with the add-error text instead of a message box.
                ' In every failure case here the base Add has already run, and the store rows
                ' inserted before the failure remain.
                ErrorReport.ShowError(ex, Me.ExceptionName + ".Add", Resources.Dictionary.GetResource("strAddErrorItem"))
                Busy(False)
                Return False
            End Try
        End If

        Dim goodRevaluation As New Revaluation(Me.dbApplication, Config)
        ' Runs in both modes, outside any Try, so its exceptions reach the caller.
        goodRevaluation.SaveRevaluationDate(Good)

        Busy(False)
        Return True
    End Function

    ''' <summary>
    ''' Rows.Find depends on the primary key that Load sets on ID.
    ''' </summary>
    Protected Overrides Sub UpdateInternal()
        Dim rowid As Object
        rowid = Me.Good.ID
        Dim dr As DataRow = dsNomenclature.Tables(Me.TableName).Rows.Find(rowid)
        ' A good that is not in the loaded list, for example one that Load filtered out, is left
        ' alone. Auto-complete is not touched either.
        If dr Is Nothing Then Exit Sub
        ' Mirrors Load's Deleted filter: unless ShowAllItems is on, a good just marked
        ' discontinued leaves the list and auto-complete at once.
        If Not m_showAll AndAlso Good.Discontinued Then
            RemoveFromAutoCompleteSource(dr("Name").ToString)
            dsNomenclature.Tables(Me.TableName).Rows.Remove(dr)
            Exit Sub
        End If
        ' LoadRecipe leaves PriceOut read-only, so it is unlocked here before writing.
        dr.Table.Columns("PriceOut").ReadOnly = False
        dr("Code") = Me.Good.Code

        ' With CodeSort on, the cached CodeSort is numeric: "125" gives 125, "12A" gives 0. With
        ' it off, CodeSort holds the code text.
        If Config.CodeSort Then
            ' Val keeps a fractional part, so "12.5" gives 12.5.
            dr("CodeSort") = IIf(IsNumeric(Me.Good.Code),
                                 Val(Me.Good.Code), 0)
        Else
            ' CodeSortNumeric is optional and is written only when the table has that column.
            If dr.Table.Columns.Contains("CodeSortNumeric") Then
                dr("CodeSortNumeric") =
                    If(IsNumeric(Me.Good.Code),
                                 Val(Me.Good.Code), 0.0)
            End If

            dr("CodeSort") = Me.Good.Code
        End If

        ' The old name is kept before it is overwritten, so the auto-complete entry can be
        ' replaced below.
        Dim oldName As String = dr("Name").ToString
        dr("Name") = Me.Good.Name
        dr("Name2") = Me.Good.DisplayName
        dr("Barcode1") = Me.Good.BarCode1
        dr("Barcode2") = Me.Good.BarCode2
        dr("Barcode3") = Me.Good.BarCode3

        dr("Measure1") = Me.Good.Measure1
        dr("Measure2") = Me.Good.Measure2
        dr("Catalog1") = Me.Good.Catalog1
        dr("Catalog2") = Me.Good.Catalog2
        dr("Catalog3") = Me.Good.Catalog3
        dr("Ratio") = Me.Good.Ratio
        dr("PriceOut1") = Me.Good.PriceOut1
        dr("PriceOut2") = Me.Good.PriceOut2
        dr("PriceOut3") = Me.Good.PriceOut3
        dr("PriceOut4") = Me.Good.PriceOut4
        dr("PriceOut5") = Me.Good.PriceOut5
        dr("PriceOut6") = Me.Good.PriceOut6
        dr("PriceOut7") = Me.Good.PriceOut7
        dr("PriceOut8") = Me.Good.PriceOut8
        dr("PriceOut9") = Me.Good.PriceOut9
        dr("PriceOut10") = Me.Good.PriceOut10

        dr("PriceOut") = GetPriceOutFromPriceGroup(m_displayPriceOut)
        dr("MinQtty") = Me.Good.MinQtty

        dr("NormalQtty") = Me.Good.NominalQtty
        dr("Description") = Me.Good.Description
        ' Quantity, IsRecipe and PriceIn are not rewritten; they keep the values from the last
        ' load or insert.
        dr("Type") = Me.Good.Type
        dr("IsVeryUsed") = CInt(Me.Good.IsVeryUsed)
        dr("Deleted") = CInt(Me.Good.Discontinued)
        dr("GroupID") = Me.Good.GroupID
        dr("TaxGroup") = Me.Good.VATGroupID
        dr("VATValue") = Me.Good.VATValue

        ' @region #648 regarding update of autocompletesource
        If oldName <> Me.Good.Name Then
            RemoveFromAutoCompleteSource(oldName)
            AddToAutoCompleteSource()
        End If
    End Sub

    ''' <summary>
    ''' Normalises the current good before saving. Empty text fields are stored as a single space;
    ''' FillNomenclature trims them back to empty.
    ''' </summary>
    Public Overrides Sub Validate()
        Try
            goodStruct.Code = Good.Code
            goodStruct.Name = Good.Name
            goodStruct.BarCode1 = Good.BarCode1
            goodStruct.BarCode2 = Good.BarCode2
            goodStruct.BarCode3 = Good.BarCode3
            goodStruct.Catalog1 = Good.Catalog1
            goodStruct.Catalog2 = Good.Catalog2
            goodStruct.Catalog3 = Good.Catalog3
            goodStruct.Measure1 = Good.Measure1
            goodStruct.Measure2 = Good.Measure2
            goodStruct.Ratio = Good.Ratio
            goodStruct.PriceIn = Good.PriceIn
            goodStruct.PriceOut1 = Good.PriceOut1
            goodStruct.PriceOut2 = Good.PriceOut2
            goodStruct.PriceOut3 = Good.PriceOut3
            goodStruct.PriceOut4 = Good.PriceOut4
            goodStruct.PriceOut5 = Good.PriceOut5
            goodStruct.PriceOut6 = Good.PriceOut6
            goodStruct.PriceOut7 = Good.PriceOut7
            goodStruct.PriceOut8 = Good.PriceOut8
            goodStruct.PriceOut9 = Good.PriceOut9
            goodStruct.PriceOut10 = Good.PriceOut10
            goodStruct.MinQtty = Good.MinQtty
            goodStruct.NominalQtty = Good.NominalQtty
            goodStruct.Type = Good.Type
            goodStruct.IsRecipe = Good.IsRecipe.ToString
            goodStruct.VATGroupID = Good.VATGroupID
            goodStruct.VATValue = Good.VATValue
            goodStruct.Description = Good.Description

            ' The code is validated before the empty check, so a code that ValidateCodeField
            ' empties is also stored as " ".
            goodStruct.Code = ValidateCodeField(goodStruct.Code)

            If Good.Code = String.Empty Then
                goodStruct.Code = " "
            End If

            If Good.Name = String.Empty Then
                goodStruct.Name = " "
            End If

            ' The single-space placeholder is not String.Empty, but IsNullOrWhiteSpace still
            ' treats it as blank. IsBarcodeDuplicated therefore never reports a placeholder
            ' barcode as a duplicate.
            If Good.BarCode1 = String.Empty Then
                goodStruct.BarCode1 = " "
            End If

            If Good.BarCode2 = String.Empty Then
                goodStruct.BarCode2 = " "
            End If

            If Good.BarCode3 = String.Empty Then
                goodStruct.BarCode3 = " "
            End If

            If Good.Catalog1 = String.Empty Then
                goodStruct.Catalog1 = " "
            End If

            If Good.Catalog2 = String.Empty Then
                goodStruct.Catalog2 = " "
            End If

            ' A placeholder Catalog3 is one character long, so IsLabeledItem reports the good as
            ' not labeled.
            If Good.Catalog3 = String.Empty Then
                goodStruct.Catalog3 = " "
            End If

            If Good.Measure1 = String.Empty Then
                goodStruct.Measure1 = " "
            End If

            If Good.Measure2 = String.Empty Then
                goodStruct.Measure2 = " "
            End If

            If Good.Description = String.Empty Then
                goodStruct.Description = " "
            End If

            ' Minimum and nominal quantities are swapped when reversed: Min 50 with Nominal 10
            ' becomes Min 10 with Nominal 50. A zero on either side means "not set", and no swap
            ' happens.
            If Good.MinQtty <> 0 AndAlso Good.NominalQtty <> 0 AndAlso
                    Good.MinQtty > Good.NominalQtty Then
                Dim tmp As Double = Good.NominalQtty
                goodStruct.NominalQtty = Good.MinQtty
                goodStruct.MinQtty = tmp
            End If

            ' Runs after Name is normalised, so an empty display name becomes the name, or " ".
            If Me.goodStruct.DisplayName.Trim = String.Empty Then
                Me.goodStruct.DisplayName = Me.goodStruct.Name
            End If
        Catch ex As Exception
            ' Any exception is shown and swallowed. Validate returns nothing, so callers get no
            ' signal that normalisation stopped part way.
            ErrorReport.ShowError(ex, Me.ExceptionName + ".Validate")
        End Try
    End Sub

    ''' <summary>
    ''' Values are logged by position. Errors are shown and logged but not rethrown, so Edit carries
    ''' on after a failed log entry.
    ''' </summary>
    Public Overrides Sub LogNomenclatureData(nomenclatureActionSource As Common.TNomenclatureActionSource, nomenclatureAction As String)

        Try
            Dim logData As List(Of Object) = New List(Of Object)()
            Dim g As TGood = Me.Good

            ' The order differs from the Edit parameters: PriceIn is included, while DisplayName
            ' and Type are not. Anything reading the log must use this order.
            logData.AddRange(New Object() _
            {
                g.Code,
                g.Name,
                g.BarCode1,
                g.BarCode2,
                g.BarCode3,
                g.Catalog1,
                g.Catalog2,
                g.Catalog3,
                g.Measure1,
                g.Measure2,
                g.Ratio,
                g.PriceIn,
                g.PriceOut1,
                g.PriceOut2,
                g.PriceOut3,
                g.PriceOut4,
                g.PriceOut5,
                g.PriceOut6,
                g.PriceOut7,
                g.PriceOut8,
                g.PriceOut9,
                g.PriceOut10,
                g.MinQtty,
                g.NominalQtty,
                g.Description,
                CInt(g.IsRecipe),
                g.VATGroupID,
                CInt(g.IsVeryUsed),
                g.GroupID,
                CInt(g.Discontinued)
            })

            ' Passes the resource label for goods, the action source, the action letter, the
            ' good's ID and name, and the values to the base overload.
            LogNomenclatureData(Resources.Dictionary.GetResource("strGoods"), nomenclatureActionSource, nomenclatureAction, g.ID, g.Name, logData)
            g = Nothing
        Catch ex As DatabaseConnectionException
            ' Each known error is logged and shown as a warning; other exceptions are only logged.
            WriteError(ex, Me.ExceptionName + ".LogNomenclatureData")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch ex As DatabaseNoSpaceException
            WriteError(ex, Me.ExceptionName + ".LogNomenclatureData")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch ex As DatabaseCorruptedException
            WriteError(ex, Me.ExceptionName + ".LogNomenclatureData")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch ex As ReplicationIdentityRangeException
            WriteError(ex, Me.ExceptionName + ".LogNomenclatureData")
            MIMessageBox.Show(Resources.Dictionary.GetResource("strReplicationIdentityRangeException"), Resources.Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch ex As DatabaseTriggerMessageException
            WriteError(ex, Me.ExceptionName + ".LogNomenclatureData")
            MIMessageBox.Show(ex.Message, Resources.Dictionary.GetResource("strWarning"), MIMessageBoxButtons.OK, MIMessageBoxIcon.Warning)
        Catch ex As Exception
            WriteError(ex, Me.ExceptionName + ".LogNomenclatureData")
        End Try
    End Sub

    ''' <summary>
    ''' The hidden state is put on the good before the base Hide runs: discontinued, and no longer
    ''' very used.
    ''' </summary>
    Public Overrides Sub Hide()
        ' The flags are changed on g, and g is assigned back to Good before the base Hide, so the
        ' base sees a discontinued good that is not very used.
        Dim g As TGood = Me.Good
        g.Discontinued = True
        g.IsVeryUsed = False
        Me.Good = g
        MyBase.Hide()
    End Sub

    ''' <summary>
    ''' Looks up the loaded list by exact match on any barcode or catalogue field. On a hit the
    ''' current good is filled from the first matching row, and the view stays filtered to the
    ''' matches. On a miss the previous filter is restored. IsFoundByBarcode2 and WeightQtty are
    ''' reset on every call, so stale values from an earlier scan never carry over.
    ''' </summary>
    Public Function FindByBarcode(ByVal search As String) As Boolean
        Dim fDvFilter As String
        Dim newSearch As String
        goodStruct.IsFoundByBarcode2 = False
        ' Blank input returns before the filter is saved or changed, and before WeightQtty is
        ' reset.
        If Trim(search) = String.Empty Then
            Return False
        End If

        ' The caller's filter is captured before DetectWeightBarCode, because that call replaces
        ' RowFilter.
        fDvFilter = Me.dvNomenclature.RowFilter

        goodStruct.WeightQtty = 0
        ' WeightQtty is passed by reference, so a matched weight template writes the weight
        ' straight into the current good. When a template matches, the returned text is the
        ' template itself.
        newSearch = DetectWeightBarCode(search, goodStruct.WeightQtty)

        ' When a template matched, search becomes the template text; otherwise it stays the
        ' scanned code.
        If newSearch <> search Then
            search = newSearch
        End If


        search = QualifyRowFilter(search)

        Dim filter As String
        ' Each of the six columns is compared for exact equality. Example: scanning
        ' "2123456012347" against a stored template "2123456WW.WWWC" first turns search into that
        ' template text, which then equals the good's stored Barcode1.
        filter = "Barcode1 = '" & search & "' OR "
        filter += "Barcode2 = '" & search & "' OR "
        filter += "Barcode3 = '" & search & "' OR "
        filter += "Catalog1 = '" & search & "' OR "
        filter += "Catalog2 = '" & search & "' OR "
        filter += "Catalog3 = '" & search & "'"

        Me.dvNomenclature.RowFilter = filter
        If Me.dvNomenclature.Count > 0 Then
            ' IsFoundByBarcode2 is set only when the first match came from Barcode2, after
            ' weight-template substitution.
            If search = dvNomenclature(0)("BarCode2").ToString.Trim Then
                goodStruct.IsFoundByBarcode2 = True
            End If
            ' FillNomenclature does not touch IsFoundByBarcode2 or WeightQtty, so the values set
            ' above survive the fill.
            Me.FillNomenclature(0)
            Return True
        Else
            'Добавяне на код от ред в Barcode3
            Me.dvNomenclature.RowFilter = "Barcode3 LIKE '%" & search & "%'"
            If Me.dvNomenclature.Count > 0 Then
                ' Barcode3 holds a comma-separated list. The LIKE filter only narrows the
                ' candidates, and the split makes the match exact: "123" must equal a whole entry,
                ' not part of "91234". Only the first candidate row is examined.
                Dim barCodes As String() = CStr(dvNomenclature(0)("Barcode3")).Split(","c)
                ' Entries are compared exactly and untrimmed. "123, 456" splits into "123" and "
                ' 456", and " 456" does not equal "456".
                For Each BarCode As String In barCodes
                    If BarCode = search Then
                        Me.FillNomenclature(0)
                        Return True
                    End If
                Next
            End If
            ' Reached after both the exact search and the LIKE search fail. A hit in Barcode3
            ' returns before this line and keeps the LIKE filter.
            Me.dvNomenclature.RowFilter = fDvFilter

            Return False
        End If
    End Function

    ''' <summary>
    ''' First searches the lot text in store, limited to the current object when one is set. Then it
    ''' searches lot serial numbers. Lot ID 1 is skipped, since Add gives every default store row
    ''' LotID 1. An empty result gives 0, and any error returns False.
    ''' </summary>
    Public Function FindByLot(ByVal lotCriteria As String) As Boolean
        If lotCriteria.Trim = String.Empty Then
            Return False
        End If
        Dim sql As String
        sql = "SELECT GoodID FROM store WHERE Lot = ?"
        If m_ObjectID > 0 Then
            ' The object ID is appended as a number. Without an object, every store row is
            ' searched.
            sql &= " AND ObjectID = " & m_ObjectID
        End If

        Dim p() As Object
        p = New Object() {lotCriteria}
        Dim number As Integer
        Try
            ' ExecuteScalar takes the first returned GoodID. A positive value moves the list to
            ' that good through Find.
            number = dbApplication.ExecuteScalar(sql, p)
            If number > 0 Then
                Me.Find(number)
                Return True
            End If
            number = 0
            ' The second search reuses the same parameter, this time compared with lots.SerialNo.
            sql = "SELECT store.GoodID FROM store, lots WHERE LotID IN (SELECT ID FROM lots WHERE SerialNo = ? AND ID > 1)"
            number = dbApplication.ExecuteScalar(sql, p)
            If number > 0 Then
                Me.Find(number)
                Return True
            End If
        Catch ex As Exception
            ' Any error ends the search with False; nothing is shown or logged.
            Return False
        End Try
        Return False
    End Function

    ''' <summary>
    ''' Only codes starting with "2" are treated as weight barcodes. They are tested against
    ''' catalogue templates that start with "2" and end with "ww.wwwc". On a match the template
    ''' itself is returned, so FindByBarcode can find the good by its stored template, and the
    ''' weight goes out through Weight. Otherwise Barcode comes back unchanged.
    ''' </summary>
    Public Function DetectWeightBarCode(ByVal Barcode As String, ByRef Weight As Double) As String
        Dim Arg As String
        Dim KeyField As String
        Dim k As Integer

        Arg = Barcode
        ' Left with Len("2") takes the first character, so "2123..." goes on to the template
        ' search and "4600..." returns unchanged.
        KeyField = Left(Barcode, Len("2"))
        If KeyField <> "2" Then
            Return Arg
        End If

        ' This overwrites the view's RowFilter and leaves it set. FindByBarcode saves the caller's
        ' filter before calling here and replaces this filter right after.
        Me.dvNomenclature.RowFilter = "(Barcode1 LIKE '2%' AND Barcode1 LIKE '%ww.wwwc') OR " &
                                      "(Barcode2 LIKE '2%' AND Barcode2 LIKE '%ww.wwwc') OR" &
                                      "(Barcode3 LIKE '2%' AND Barcode3 LIKE '%ww.wwwc')"

        If Me.dvNomenclature.Count > 0 Then
            ' The first row whose Barcode1, then Barcode2, then Barcode3 fits the scanned code
            ' wins.
            For k = 0 To Me.dvNomenclature.Count - 1
                ' PatternBarCodeMatch writes Weight only on a match, so failed attempts leave it
                ' at the value it had before the call.
                If PatternBarCodeMatch(Barcode, dvNomenclature(k)("Barcode1"), Weight) Then
                    Arg = dvNomenclature(k)("Barcode1")
                    Return Arg
                End If
                If PatternBarCodeMatch(Barcode, dvNomenclature(k)("Barcode2"), Weight) Then
                    Arg = dvNomenclature(k)("Barcode2")
                    Return Arg
                End If
                If PatternBarCodeMatch(Barcode, dvNomenclature(k)("Barcode3"), Weight) Then
                    Arg = dvNomenclature(k)("Barcode3")
                    Return Arg
                End If
            Next k
        End If

        ' With no fitting template the original code is returned, and the view keeps the template
        ' filter until the caller replaces it.
        Return Arg
    End Function

    ''' <summary>
    ''' Matches a scanned code against a weight template. Model positions marked W carry weight
    ''' digits and C marks a check position, which is not verified. Every other position must match
    ''' Arg exactly. The dot is dropped from the template before lengths are compared; its place
    ''' among the W positions sets where the decimal point goes in Value. Returns False, with Value
    ''' unchanged, when lengths differ or a fixed digit differs.
    ''' </summary>
    Public Function PatternBarCodeMatch(ByVal Arg As String, ByVal Model As String,
                                        ByRef Value As Double) _
                                        As Boolean
        Dim i As Integer
        Dim Key As String
        Dim Mask As String
        PatternBarCodeMatch = False
        ' Upper-casing makes lowercase templates such as ww.wwwc behave like WW.WWWC.
        Model = UCase(Model)
        Key = String.Empty
        Mask = String.Empty
        ' Key records only the W and dot positions. It is used just to find how many weight digits
        ' come before the decimal point.
        For i = 1 To Len(Model)
            If Mid(Model, i, 1) = "W" Then
                Key = Key & "0"
            End If
            If Mid(Model, i, 1) = "." Then
                Key = Key & "."
            End If
        Next
        Model = Model.Replace(".", "")
        ' Lengths are compared without the dot: "2123456WW.WWWC" counts as 13 characters, the same
        ' as the scan "2123456012347".
        If Len(Arg) = Len(Model) Then
            For i = 1 To Len(Arg)
                ' A W or C position accepts any character; every other position must hold the same
                ' character in the scan.
                If (Mid(Model, i, 1) <> "W" And Mid(Model, i, 1) <> "C") Then
                    If Mid(Arg, i, 1) <> Mid(Model, i, 1) Then
                        Exit Function
                    End If
                End If
            Next i
        Else
            Exit Function
        End If

        For i = 1 To Len(Arg)
            If Mid(Model, i, 1) = "W" Then
                Mask = Mask & Mid(Arg, i, 1)
            End If
        Next
        ' A template with no W yields an empty Mask, so the function returns False even when every
        ' fixed position matched.
        If Mask <> String.Empty Then
            ' Worked example: model "2123456WW.WWWC" gives Key "00.000" and, without the dot,
            ' "2123456WWWWWC" (13 characters). Scanning "2123456012347" gives Mask "01234". The
            ' dot goes after InStr(Key, ".") - 1 = 2 digits, so Mask becomes "01.234" and Value is
            ' 1.234.
            Mask = Left(Mask, InStr(Key, ".") - 1) & "." & Mid(Mask, InStr(Key, "."))
            ' Val always reads the period as the decimal separator, whatever the current culture.
            Value = Val(Mask)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Adds the goods name to autocomplete source
    ''' </summary>
    Public Sub AddToAutoCompleteSource()
        ' The collection is created on demand, because items can be added before any Load has
        ' filled it.
        If autoCompleteStrings Is Nothing Then
            autoCompleteStrings = New AutoCompleteStringCollection
        End If
        ' There is no duplicate check, so two goods with the same name give two entries.
        autoCompleteStrings.Add(Me.Good.Name)
    End Sub

    ''' <summary>
    ''' Removes goods name from autocomplete source.
    ''' </summary>
    ''' <param name="goodName">The name</param>
    Public Sub RemoveFromAutoCompleteSource(ByVal goodName As String)
        If Not Me.autoCompleteStrings Is Nothing Then
            ' Remove takes out one matching entry, so when two goods share a name the other entry
            ' remains.
            Me.autoCompleteStrings.Remove(goodName)
        End If
    End Sub

    ''' <summary>
    ''' Returns False when a barcode has disallowed characters or repeats another good's barcode and
    ''' the user or setting refuses it. The optional controls only receive focus and selection; a
    ''' textbox is used in preference to its combo box.
    ''' </summary>
    Public Function ValidateBarcodes(Optional ByRef tbBarcode1 As MITextBox = Nothing,
                      Optional ByRef cmbBarcode1 As MIComboBox = Nothing,
                      Optional ByRef tbBarcode2 As MITextBox = Nothing,
                      Optional ByRef cmbBarcode2 As MIComboBox = Nothing,
                      Optional ByRef tbBarcode3 As MITextBox = Nothing,
                      Optional ByRef tabNomenclatures As MITabControl = Nothing) As Boolean

        Dim dublicatedInBarcode3 As String()
        ' Split always returns at least one element, so an empty Barcode3 gives one empty entry.
        ' That entry passes the character check, and IsBarcodeDuplicated treats it as blank.
        dublicatedInBarcode3 = Me.Good.BarCode3.Split(","c)

        Dim message As String
        Dim repeatableBarcode1 As Boolean
        Dim repeatableBarcode2 As Boolean
        Dim repeatableBarcode3 As String

        ' Allowed characters are letters, digits, "-", ".", ",", whitespace, "$", "(", ")", "{"
        ' and "}". Any other character rejects the barcode before the duplicate checks run.
        If Not Me.Config.AllowSpecialSymbols Then
            Dim dataValidatorPattern As Regex
            ' Example: "ABC-12.5" passes, while "12/34" or "#100" is rejected.
            dataValidatorPattern = New Regex("[^-a-zA-Z0-9.,\s$(){}]")
            If dataValidatorPattern.IsMatch(Me.Good.BarCode1) Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strSpecialSymbolInCodeError"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Stop)

                If tabNomenclatures IsNot Nothing Then
                    ' Tab 0 is selected so the barcode field is on screen before it receives
                    ' focus.
                    tabNomenclatures.SelectedIndex = 0
                End If

                If tbBarcode1 IsNot Nothing Then
                    tbBarcode1.SelectAll()
                    tbBarcode1.Focus()
                ElseIf cmbBarcode1 IsNot Nothing Then
                    cmbBarcode1.SelectAll()
                    cmbBarcode1.Focus()
                End If

                Return False
            End If
            If dataValidatorPattern.IsMatch(Me.Good.BarCode2) Then
                MIMessageBox.Show(Resources.Dictionary.GetResource("strSpecialSymbolInCodeError"),
                                  Resources.Dictionary.GetResource("strWarning"),
                                  MIMessageBoxButtons.OK, MIMessageBoxIcon.Stop)

                If tabNomenclatures IsNot Nothing Then
                    tabNomenclatures.SelectedIndex = 0
                End If

                If tbBarcode2 IsNot Nothing Then
                    tbBarcode2.SelectAll()
                    tbBarcode2.Focus()
                ElseIf cmbBarcode2 IsNot Nothing Then
                    cmbBarcode2.SelectAll()
                    cmbBarcode2.Focus()
                End If

                Return False
            End If
            ' Each comma-separated Barcode3 entry is checked on its own. tbBarcode3 must be passed
            ' whenever Barcode3 can fail here or in the duplicate check below, because it is used
            ' without a Nothing check.
            For Each barcode3 As String In dublicatedInBarcode3
                ' Entries are checked one by one, and only the first rejected entry is selected in
                ' tbBarcode3.
                If dataValidatorPattern.IsMatch(barcode3) Then
                    MIMessageBox.Show(Resources.Dictionary.GetResource("strSpecialSymbolInCodeError"),
                                      Resources.Dictionary.GetResource("strWarning"),
                                      MIMessageBoxButtons.OK, MIMessageBoxIcon.Stop)

                    tbBarcode3.Focus()
                    ' IndexOf finds the first occurrence of the entry in the box's text, and the
                    ' selection starts there.
                    tbBarcode3.Select(tbBarcode3.Text.IndexOf(barcode3), barcode3.Length)

                    Return False
                End If
            Next
        End If

        ' The duplicate checks stop at the first field that repeats, so only one field is reported
        ' per call. With the Allow setting no database lookup is made at all.
        repeatableBarcode1 = (Config.GoodDuplicateBarcode <> Setup.Configuration.CheckMatching.Allow) AndAlso
                             IsBarcodeDuplicated(Me.Good.BarCode1, Me.Good.ID)

        ' Once Barcode1 has repeated, no query is made for Barcode2, because only one field is
        ' reported per call.
        repeatableBarcode2 = (Not repeatableBarcode1) AndAlso
                             (Config.GoodDuplicateBarcode <> Setup.Configuration.CheckMatching.Allow) AndAlso
                             IsBarcodeDuplicated(Me.Good.BarCode2, Me.Good.ID)

        repeatableBarcode3 = String.Empty
        ' The loop stops at the first Barcode3 entry that repeats and keeps that entry, so it can
        ' be selected in tbBarcode3 later.
        If (Not repeatableBarcode1) AndAlso (Not repeatableBarcode2) AndAlso
           (dublicatedInBarcode3.Length > 0) AndAlso (Config.GoodDuplicateBarcode <> Setup.Configuration.CheckMatching.Allow) Then
            For Each barcode3 As String In dublicatedInBarcode3
                If IsBarcodeDuplicated(barcode3, Me.Good.ID) Then
                    repeatableBarcode3 = barcode3
                    Exit For
                End If
            Next
        End If

        If repeatableBarcode1 Then
            ' The field number 1 is inserted into the resource text as its format argument.
            message = String.Format(Resources.Dictionary.GetResource("strErrBarcode"), "1")

            If Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.Show Then
                ' In Show mode, Yes accepts the duplicate and No sends the user back to the field.
                ' Ticking the checkbox turns the answer into a saved setting: Yes switches to
                ' Allow, No switches to AutoCheck.
                Select Case MIMessageBox.Show(message, Resources.Dictionary.GetResource("strWarning"),
                                              MIMessageBoxButtons.YesNoCancel,
                                              MIMessageBoxIcon.Question,
                                              Resources.Dictionary.GetResource("strDontAskMeAgain"),
                                              False)
                    ' Any answer other than No, Cancel included, leaves this Select without
                    ' returning, so the duplicate is accepted. The later flags are then False, so
                    ' the method returns True.
                    Case MIMessageBox.DialogResult.Yes
                        If MIMessageBox.CheckBoxChecked Then
                            ' Config is changed in memory and saved through dbApp, so later calls
                            ' apply the stored choice without asking.
                            Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.Allow
                            Config.SaveChanges(dbApp)
                        End If

                    Case MIMessageBox.DialogResult.No
                        If MIMessageBox.CheckBoxChecked Then
                            Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.AutoCheck
                            Config.SaveChanges(dbApp)
                        End If

                        If tabNomenclatures IsNot Nothing Then
                            tabNomenclatures.SelectedIndex = 0
                        End If

                        If tbBarcode1 IsNot Nothing Then
                            tbBarcode1.SelectAll()
                            tbBarcode1.Focus()
                        ElseIf cmbBarcode1 IsNot Nothing Then
                            cmbBarcode1.SelectAll()
                            cmbBarcode1.Focus()
                        End If

                        Return False
                End Select

            ElseIf Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.AutoCheck Then
                ' AutoCheck rejects without asking: a red status message takes the place of the
                ' dialog, and the field receives focus.
                SetMDITempStatusWithColor.Invoke(Resources.Dictionary.GetResource("strErrDuplicateBarcode"), Color.Red)

                If tabNomenclatures IsNot Nothing Then
                    tabNomenclatures.SelectedIndex = 0
                End If

                If tbBarcode1 IsNot Nothing Then
                    tbBarcode1.SelectAll()
                    tbBarcode1.Focus()
                ElseIf cmbBarcode1 IsNot Nothing Then
                    cmbBarcode1.SelectAll()
                    cmbBarcode1.Focus()
                End If

                Return False
            End If
        End If

        If repeatableBarcode2 Then
            ' The Barcode2 handling repeats the Barcode1 logic with field number 2 and the
            ' Barcode2 controls.
            message = String.Format(Resources.Dictionary.GetResource("strErrBarcode"), "2")

            If Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.Show Then
                Select Case MIMessageBox.Show(message, Resources.Dictionary.GetResource("strWarning"),
                                              MIMessageBoxButtons.YesNoCancel,
                                              MIMessageBoxIcon.Question,
                                              Resources.Dictionary.GetResource("strDontAskMeAgain"),
                                              False)
                    Case MIMessageBox.DialogResult.Yes
                        If MIMessageBox.CheckBoxChecked Then
                            Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.Allow
                            Config.SaveChanges(dbApp)
                        End If

                    Case MIMessageBox.DialogResult.No
                        If MIMessageBox.CheckBoxChecked Then
                            Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.AutoCheck
                            Config.SaveChanges(dbApp)
                        End If

                        If tabNomenclatures IsNot Nothing Then
                            tabNomenclatures.SelectedIndex = 0
                        End If

                        If tbBarcode2 IsNot Nothing Then
                            tbBarcode2.SelectAll()
                            tbBarcode2.Focus()
                        ElseIf cmbBarcode2 IsNot Nothing Then
                            cmbBarcode2.SelectAll()
                            cmbBarcode2.Focus()
                        End If

                        Return False
                End Select

            ElseIf Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.AutoCheck Then
                SetMDITempStatusWithColor.Invoke(Resources.Dictionary.GetResource("strErrDuplicateBarcode"), Color.Red)

                If tabNomenclatures IsNot Nothing Then
                    tabNomenclatures.SelectedIndex = 0
                End If

                If tbBarcode2 IsNot Nothing Then
                    tbBarcode2.SelectAll()
                    tbBarcode2.Focus()
                ElseIf cmbBarcode2 IsNot Nothing Then
                    cmbBarcode2.SelectAll()
                    cmbBarcode2.Focus()
                End If

                Return False
            End If
        End If

        If Not IsNullOrWhiteSpace(repeatableBarcode3) Then
            message = Resources.Dictionary.GetResource("strErrBarcode")

            If Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.Show Then
                Select Case MIMessageBox.Show(message, Resources.Dictionary.GetResource("strWarning"),
                                              MIMessageBoxButtons.YesNoCancel,
                                              MIMessageBoxIcon.Question,
                                              Resources.Dictionary.GetResource("strDontAskMeAgain"),
                                              False)
                    Case MIMessageBox.DialogResult.Yes
                        If MIMessageBox.CheckBoxChecked Then
                            Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.Allow
                            Config.SaveChanges(dbApp)
                        End If

                    Case MIMessageBox.DialogResult.No
                        If MIMessageBox.CheckBoxChecked Then
                            Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.AutoCheck
                            Config.SaveChanges(dbApp)
                        End If

                        If tabNomenclatures IsNot Nothing Then
                            tabNomenclatures.SelectedIndex = 0
                        End If

                        tbBarcode3.Focus()
                        tbBarcode3.Select(tbBarcode3.Text.IndexOf(repeatableBarcode3), repeatableBarcode3.Length)

                        Return False
                End Select

            ElseIf Config.GoodDuplicateBarcode = Setup.Configuration.CheckMatching.AutoCheck Then
                SetMDITempStatusWithColor.Invoke(Resources.Dictionary.GetResource("strErrDuplicateBarcode"), Color.Red)

                If tabNomenclatures IsNot Nothing Then
                    tabNomenclatures.SelectedIndex = 0
                End If

                tbBarcode3.Focus()
                tbBarcode3.Select(tbBarcode3.Text.IndexOf(repeatableBarcode3), repeatableBarcode3.Length)

                Return False
            End If
        End If

        ' Reached when no check rejected, or when every duplicate found was accepted in the
        ' dialog.
        Return True
    End Function

    ''' <summary>
    ''' Reports whether another non-discontinued good already uses this barcode. Barcode3 counts
    ''' when the code is one whole entry of its comma list. goodID 0 checks every good, and blank
    ''' input is never a duplicate.
    ''' </summary>
    Public Function IsBarcodeDuplicated(ByVal barcode As String, ByVal goodID As Integer) As Boolean
        If IsNullOrWhiteSpace(barcode) Then
            Return False
        End If

        Dim repeatableBarcode1 As String = String.Empty
        Dim repeatableBarcode2 As String = String.Empty
        Dim repeatableBarcode3 As String = String.Empty
        Dim idCondition = String.Empty

        If Not goodID = 0 Then
            ' The ID is appended as a number so the good being edited is not counted as its own
            ' duplicate.
            idCondition = " AND ID <> " & goodID
        Else
            idCondition = String.Empty
        End If

        ' Each query returns the matching value or nothing, and no row counts as no match. Only
        ' rows with deleted = 0 are searched, so a code held only by discontinued goods is free.
        repeatableBarcode1 = DatabaseReplication.ExecuteScalar("SELECT Barcode1 FROM " & Me.TableName & " WHERE Barcode1 = ? AND deleted = 0" & idCondition, New Object() {barcode})
        repeatableBarcode2 = DatabaseReplication.ExecuteScalar("SELECT Barcode2 FROM " & Me.TableName & " WHERE Barcode2 = ? AND deleted = 0" & idCondition, New Object() {barcode})
        ' The four patterns cover the whole field, the first entry, a middle entry and the last
        ' entry. For "123" they are "123", "123,%", "%,123,%" and "%,123". A plain "%123%" would
        ' also hit "91234".
        repeatableBarcode3 = DatabaseReplication.ExecuteScalar("SELECT Barcode3 FROM " & Me.TableName & " WHERE deleted = 0 AND ((Barcode3 LIKE ?" & idCondition & ") OR (Barcode3 LIKE ?" & idCondition & ") OR (Barcode3 LIKE ?" & idCondition & ") OR (Barcode3 LIKE ?" & idCondition & "))",
                                                               New Object() {barcode, barcode & ",%", "%," & barcode & ",%", "%," & barcode})

        ' One hit in any of the three columns is enough.
        Return (Not IsNullOrWhiteSpace(repeatableBarcode1) OrElse
                Not IsNullOrWhiteSpace(repeatableBarcode2) OrElse
                Not IsNullOrWhiteSpace(repeatableBarcode3))
    End Function

    ''' <summary>
    ''' fields is both input and output. On entry it holds the columns to check; on return it holds
    ''' the columns where the barcode was found, or None. Unlike the overload above, no good is
    ''' excluded by ID. Blank input or an empty mask returns False and leaves fields unchanged.
    ''' </summary>
    Public Function IsBarcodeDuplicated(ByVal barcode As String, ByRef fields As TBarcodes, ByVal Optional isSearchAll As Boolean = False) As Boolean
        If IsNullOrWhiteSpace(barcode) OrElse CInt(fields) = 0 Then
            Return False
        End If

        ' selectedFields keeps the request, because fields is reused for the result.
        Dim selectedFields As TBarcodes = fields
        Dim execute As String
        ' Cleared here so the flags added below record only the columns that actually matched.
        fields = TBarcodes.None

        If (selectedFields And TBarcodes.Barcode1) <> 0 Then
            execute = String.Format("SELECT COUNT({0}) FROM {1} WHERE {0} = ? AND deleted = 0", "Barcode1", TableName)
            If CInt(DatabaseReplication.ExecuteScalar(execute, New Object() {barcode})) > 0 Then
                fields = fields Or TBarcodes.Barcode1
            End If
        End If

        ' Without isSearchAll the search stops at the first column that matched. Example: asking
        ' for Barcode1 Or Barcode3 (1 + 4 = 5) when the code is in both gives fields = Barcode1
        ' (1); with isSearchAll it gives 5.
        If fields = TBarcodes.None OrElse isSearchAll Then
            If (selectedFields And TBarcodes.Barcode2) <> 0 Then
                execute = String.Format("SELECT COUNT({0}) FROM {1} WHERE {0} = ? AND deleted = 0", "Barcode2", TableName)
                If CInt(DatabaseReplication.ExecuteScalar(execute, New Object() {barcode})) > 0 Then
                    fields = fields Or TBarcodes.Barcode2
                End If
            End If
        End If

        If fields = TBarcodes.None OrElse isSearchAll Then
            If (selectedFields And TBarcodes.Barcode3) <> 0 Then
                ' Barcode3 uses the same four LIKE patterns as the other overload, so only whole
                ' comma-separated entries match.
                execute = String.Format("SELECT COUNT({0}) FROM {1} WHERE deleted = 0 AND (({0} LIKE ?) OR ({0} LIKE ?) OR ({0} LIKE ?) OR ({0} LIKE ?))", "Barcode3", TableName)
                If CInt(DatabaseReplication.ExecuteScalar(execute, New Object() {barcode, barcode & ",%", "%," & barcode & ",%", "%," & barcode})) > 0 Then
                    fields = fields Or TBarcodes.Barcode3
                End If
            End If
        End If

        Return fields <> TBarcodes.None
    End Function

    ''' <summary>
    ''' Reports whether another non-discontinued good already uses this catalogue code in Catalog1,
    ''' Catalog2 or any Catalog3 slot. goodID 0 (an unsaved good) checks against every good. Blank
    ''' input is never a duplicate.
    ''' </summary>
    Public Function IsCatalogDuplicated(ByVal catalog As String, ByVal goodID As Integer) As Boolean
        If IsNullOrWhiteSpace(catalog) Then
            Return False
        End If

        Dim repeatableCatalog1 As String = String.Empty
        Dim repeatableCatalog2 As String = String.Empty
        Dim repeatableCatalog3 As String = String.Empty
        Dim idCondition = String.Empty

        If Not goodID = 0 Then
            ' The ID is appended as a number, as in IsBarcodeDuplicated, so the good being edited
            ' is not counted.
            idCondition = " AND ID <> " & goodID
        Else
            idCondition = String.Empty
        End If

        repeatableCatalog1 = DatabaseReplication.ExecuteScalar("SELECT Catalog1 FROM " & Me.TableName & " WHERE Catalog1 = ? AND deleted = 0" & idCondition, New Object() {catalog})
        repeatableCatalog2 = DatabaseReplication.ExecuteScalar("SELECT Catalog2 FROM " & Me.TableName & " WHERE Catalog2 = ? AND deleted = 0" & idCondition, New Object() {catalog})
        ' Catalog3 is compared slot by slot: 12 slots of 15 characters starting at 1, 16, ... 166,
        ' each trimmed. The ID condition is repeated inside every OR branch so it applies to each
        ' alternative.
        repeatableCatalog3 = DatabaseReplication.ExecuteScalar("SELECT Catalog3 FROM " & Me.TableName &
                                                               " WHERE deleted = 0 AND (" &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 1, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 16, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 31, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 46, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 61, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 76, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 91, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 106, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 121, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 136, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 151, 15))) = ?" & idCondition & ") OR " &
                                                               "(RTRIM(LTRIM(SUBSTRING(Catalog3, 166, 15))) = ?" & idCondition & "))", New Object() {catalog, catalog, catalog, catalog, catalog, catalog, catalog, catalog, catalog, catalog, catalog, catalog})

        ' Catalog1, Catalog2 and the Catalog3 slots are separate queries, and any non-blank result
        ' counts as a duplicate.
        Return (Not IsNullOrWhiteSpace(repeatableCatalog1) OrElse
                Not IsNullOrWhiteSpace(repeatableCatalog2) OrElse
                Not IsNullOrWhiteSpace(repeatableCatalog3))
    End Function

#End Region

#Region "AutoCompleteSource"
    Private Sub FillAutoCompleteSource()
        ' A new collection replaces the old one, so names added through AddToAutoCompleteSource
        ' since the last fill are rebuilt from the rows rather than kept.
        autoCompleteStrings = New AutoCompleteStringCollection()
        Dim aStrings As List(Of String) = New List(Of String)()

        ' Tables(0) is the goods table that Load filled.
        For Each row As DataRow In dsNomenclature.Tables(0).Rows
            ' A missing Deleted value counts as discontinued, so that name is left out.
            If Not CBool(IIf(IsDBNull(row("Deleted")), -1, row("Deleted"))) Then
                ' A DBNull name is added as an empty string.
                aStrings.Add(IIf(IsDBNull(row("Name")), String.Empty, row("Name")))
            End If
        Next

        ' All names are added in a single AddRange call after the loop.
        autoCompleteStrings.AddRange(aStrings.ToArray)
    End Sub

    ''' <summary>
    ''' None and any group without its own column, including the last-price groups, fall back to
    ''' PriceOut2. Rows added or edited in memory then show PriceOut2 until the next Load.
    ''' </summary>
    Private Function GetPriceOutFromPriceGroup(ByVal priceGroup As GoodPriceGroup) As Double
        ' In-memory counterpart of GetPriceOutSelectPart. AddInternal and UpdateInternal use it to
        ' fill PriceOut from the current good.
        Select Case priceGroup
            Case GoodPriceGroup.SalePrice1
                Return Good.PriceOut1
            Case GoodPriceGroup.SalePrice2, GoodPriceGroup.None
                Return Good.PriceOut2
            Case GoodPriceGroup.SalePrice3
                Return Good.PriceOut3
            Case GoodPriceGroup.SalePrice4
                Return Good.PriceOut4
            Case GoodPriceGroup.SalePrice5
                Return Good.PriceOut5
            Case GoodPriceGroup.SalePrice6
                Return Good.PriceOut6
            Case GoodPriceGroup.SalePrice7
                Return Good.PriceOut7
            Case GoodPriceGroup.SalePrice8
                Return Good.PriceOut8
            Case GoodPriceGroup.SalePrice9
                Return Good.PriceOut9
            Case GoodPriceGroup.SalePrice10
                Return Good.PriceOut10
            Case Else
                Return Good.PriceOut2
        End Select
    End Function
#End Region

    Protected Overrides Sub LoadPropertiesState()
        ' GetEntryAssembly is Nothing when no managed executable started the process, for example
        ' inside a designer. Saved state is then neither read nor written.
        If Not System.Reflection.Assembly.GetEntryAssembly Is Nothing Then
            MyBase.LoadPropertiesState()

            ' With no saved value, ShowAvailable reads as False. This runs from the constructor,
            ' before m_Config is assigned.
            m_showAvailableItems = CBool(m_statePersistency.ReadState(TableName, "ShowAvailable", False))
        End If
    End Sub

    Protected Overrides Sub SavePropertiesState()
        If Not System.Reflection.Assembly.GetEntryAssembly Is Nothing Then
            ' This class's own state is written before the base state, the reverse of the order
            ' used when loading.
            m_statePersistency.WriteState(TableName, "ShowAvailable", m_showAvailableItems)

            MyBase.SavePropertiesState()
        End If
    End Sub

#Region "IDisposable"

    Public Shadows Sub Dispose()
        ' Shadows rather than Overrides: a call through a base-class reference goes straight to
        ' the base Dispose, and this method only forwards to it.
        MyBase.Dispose()
    End Sub

#End Region

    ''' <summary>
    ''' Flag values are powers of two so columns can be combined, as in Barcode1 Or Barcode3.
    ''' </summary>
    <Flags()>
    Public Enum TBarcodes
        ''' <summary>
        ''' None serves both as an empty request and as the result when nothing matched.
        ''' </summary>
        None = 0
        Barcode1 = 1
        Barcode2 = 2
        ''' <summary>
        ''' Barcode3 matches by whole comma-separated entry, while Barcode1 and Barcode2 match by
        ''' the whole field.
        ''' </summary>
        Barcode3 = 4
    End Enum
End Class
End Namespace
