Imports System.ComponentModel

Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures
''' <summary>
''' Nomenclature over the "registration" table. It reads from the replication database and writes
''' through the application database, and keeps the IsDefault flag, stored as -1, on a single row,
''' with ID 1 as the fallback default.
''' </summary>
Public Class ObjectsRegistrations
    Inherits Nomenclature

#Region "Constructor"
    ''' <summary>
    ''' Constructor
    ''' </summary>
    ''' <param name="dbApp">Application DB</param>
    ''' <param name="dbRepl">Replication DB</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByRef currentConfig As Configuration)

        TableName = "registration"
        NameID = ""
        ExceptionName = "ObjectsRegistrations"
        NomenclatureNameColumn = "Company"
        NameIndex = 1
        NomenclatureCodeColumn = "Code"
        HasGroups = False
        m_Config = currentConfig
        dbApplication = dbApp
        dbReplication = dbRepl
        ' Five slots, 0 to 4: Company, CodeSort, MOL, ID and Code, as filled by FillSearchArray.
        ReDim SearchArray(4)
    End Sub
#End Region

#Region "Properties"
    Private ObjRegisterStruct As TObjectRegistration
    ''' <summary>
    ''' Shared, so every instance sees the registration read by the last Load of any instance.
    ''' </summary>
    Private Shared m_defaultObjectRegistration As TObjectRegistration

    Public Shared ReadOnly Property DefaultObjectRegistration() As TObjectRegistration
        Get
            Return m_defaultObjectRegistration
        End Get
    End Property

    Public Property ObjectRegistration() As TObjectRegistration
        Get
            ObjectRegistration = ObjRegisterStruct
        End Get
        Set(ByVal Value As TObjectRegistration)
            ObjRegisterStruct = Value
        End Set
    End Property

    Public Overrides Property NomenclatureID() As Integer
        Get
            Return ObjectRegistration.ID
        End Get
        Set(ByVal Value As Integer)
            ObjRegisterStruct.ID = Value
        End Set
    End Property

    Friend Overrides Property GroupID() As Integer
        Get
            ' There are no groups, so every registration reports group 1 and the setter ignores
            ' the value.
            Return 1
        End Get
        Set(ByVal value As Integer)

        End Set
    End Property

    Public SelectedObjects As New ArrayList
#End Region

#Region "Methods"

    ''' <summary>
    ''' Method for formatting Insert statement
    ''' </summary>
    ''' <param name="params">new object values</param>
    ''' <returns>Insert statement</returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetInsertSQL(ByRef params() As Object) As String

        Dim sSQL As String
        sSQL = "INSERT INTO " & TableName & " (Code, Company, MOL, City, Address, Phone, Fax, eMail, TaxNo, Bulstat, " & _
            " BankName, BankCode, BankAcct, BankVATAcct, IsDefault, UserID, UserRealTime, [Deleted], Note1, Note2) VALUES " & _
            "(?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ? ,?, ?, ?)"
        ' Values are positional and must follow the column list one for one. CInt(True) is -1, so
        ' IsDefault is stored as -1 or 0, which is what the default queries look for. Deleted is
        ' always 0 on insert.
        params = New Object() {ObjectRegistration.Code, ObjectRegistration.Company, ObjectRegistration.MOL, _
                        ObjectRegistration.City, ObjectRegistration.Address, ObjectRegistration.Phone, ObjectRegistration.Fax, _
                        ObjectRegistration.email, ObjectRegistration.TaxNo, ObjectRegistration.Bulstat, ObjectRegistration.BankName, _
                        ObjectRegistration.BankCode, ObjectRegistration.BankAcct, ObjectRegistration.BankVATAcct, _
                        CInt(ObjectRegistration.IsDefault), Config.ActiveUserID, Now, 0, ObjectRegistration.Note1, ObjectRegistration.Note2}
        Return sSQL
    End Function

    ''' <summary>
    ''' Add new object registration
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub AddInternal()

        Dim newRow As DataRow

        newRow = dsNomenclature.Tables(TableName).NewRow
        newRow.Item("ID") = ObjectRegistration.ID
        newRow.Item("Code") = ObjectRegistration.Code
        ' With Config.CodeSort on, "0042" gives 42 and "A12" gives 0. Otherwise the code text is kept.
        newRow.Item("CodeSort") = IIf(Config.CodeSort, IIf(IsNumeric(ObjectRegistration.Code), Val(ObjectRegistration.Code), 0), ObjectRegistration.Code)
        newRow.Item("Company") = ObjectRegistration.Company
        newRow.Item("MOL") = ObjectRegistration.MOL
        newRow.Item("City") = ObjectRegistration.City
        newRow.Item("Address") = ObjectRegistration.Address
        newRow.Item("Phone") = ObjectRegistration.Phone
        newRow.Item("Fax") = ObjectRegistration.Fax
        newRow.Item("eMail") = ObjectRegistration.email
        newRow.Item("TaxNo") = ObjectRegistration.TaxNo
        newRow.Item("Bulstat") = ObjectRegistration.Bulstat
        newRow.Item("BankName") = ObjectRegistration.BankName
        newRow.Item("BankCode") = ObjectRegistration.BankCode
        newRow.Item("BankAcct") = ObjectRegistration.BankAcct
        newRow.Item("BankVATAcct") = ObjectRegistration.BankVATAcct
        newRow.Item("IsDefault") = ObjectRegistration.IsDefault
        newRow.Item("Note1") = ObjectRegistration.Note1
        newRow.Item("Note2") = ObjectRegistration.Note2
        dsNomenclature.Tables(TableName).Rows.Add(newRow)

    End Sub

    ''' <summary>
    ''' Edit object registration
    ''' </summary>
    ''' <remarks></remarks>
    Protected Overrides Sub UpdateInternal()

        Dim keyFields As Object
        Dim Row As DataRow
        keyFields = ObjectRegistration.ID
        ' The row with this ID must be in the loaded table, because the lines below use the result
        ' directly.
        Row = dsNomenclature.Tables(TableName).Rows.Find(keyFields)

        Row.Item("ID") = ObjectRegistration.ID
        Row.Item("Code") = ObjectRegistration.Code
        If Config.CodeSort Then
            Row.Item("CodeSort") = IIf(IsNumeric(ObjectRegistration.Code), Val(ObjectRegistration.Code), 0)
        Else
            ' With Config.CodeSort off, CodeSort holds the code text itself, matching "Code AS
            ' CodeSort" in Load.
            Row.Item("CodeSort") = ObjectRegistration.Code
        End If
        Row.Item("Company") = ObjectRegistration.Company
        Row.Item("MOL") = ObjectRegistration.MOL
        Row.Item("City") = ObjectRegistration.City
        Row.Item("Address") = ObjectRegistration.Address
        Row.Item("Phone") = ObjectRegistration.Phone
        Row.Item("Fax") = ObjectRegistration.Fax
        Row.Item("eMail") = ObjectRegistration.email
        Row.Item("TaxNo") = ObjectRegistration.TaxNo
        Row.Item("Bulstat") = ObjectRegistration.Bulstat
        Row.Item("BankName") = ObjectRegistration.BankName
        Row.Item("BankCode") = ObjectRegistration.BankCode
        Row.Item("BankAcct") = ObjectRegistration.BankAcct
        Row.Item("BankVATAcct") = ObjectRegistration.BankVATAcct
        Row.Item("IsDefault") = CInt(ObjectRegistration.IsDefault)
        Row.Item("Note1") = ObjectRegistration.Note1
        Row.Item("Note2") = ObjectRegistration.Note2
    End Sub

    ''' <summary>
    ''' Delete registration
    ''' </summary>
    ''' <returns>True/False (Succeeded/Failed)</returns>
    ''' <remarks></remarks>
    Public Overrides Function Delete() As Boolean

        'set the first (default) object as default if current object is default
        If ObjectRegistration.IsDefault Then
            SetFirstAsDefault()
        End If
        Return MyBase.Delete()
    End Function ' Delete

    ''' <summary>
    ''' Method for checking if the choosen registration is set as default
    ''' registration in the basic users
    ''' </summary>
    ''' <returns>Return the code of the offending database (Replication)</returns>
    ''' <remarks></remarks>
    Friend Overrides Function IsUsed() As TDatabase

        ' An ID of 0 tests as False, so a registration that has never been saved is never reported
        ' as used. Any configuration row whose value equals this ID under that key makes the
        ' registration count as used in the replication database.
        If ObjRegisterStruct.ID Then
            If Not dbReplication.ExecuteScalar("SELECT UserID FROM configuration WHERE [Key] = ? AND [Value] = ?", "configkey49", ObjRegisterStruct.ID.ToString) Is Nothing Then
                Return TDatabase.Replicationdb
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Fills the search array with necessary values before add/edit of a row in the dataview
    ''' Activates the logic which determine the right place of this row in the dataview
    ''' </summary>
    ''' <param name="dv">Current dataview - important when more than 1 dataview is used</param>
    ''' <param name="RowIndex">The index of the changed row</param>
    ''' <remarks></remarks>
    Protected Overrides Sub FillSearchArray(ByVal dv As DataView, ByVal RowIndex As Integer)

        SearchArray(0) = dv(RowIndex).Item("Company")
        SearchArray(1) = dv(RowIndex).Item("CodeSort")
        SearchArray(2) = dv(RowIndex).Item("MOL")
        SearchArray(3) = dv(RowIndex).Item("ID")
        SearchArray(4) = dv(RowIndex).Item("Code")
    End Sub

    ''' <summary>
    ''' Returns the current array with values for search
    ''' </summary>
    ''' <returns>Array of objects</returns>
    ''' <remarks></remarks>
    Protected Overrides Function GetSearchArray() As Object()

        ' Each array lists the values in the same column order as the sort string that
        ' OnDataViewSortChanged sets for that column, so a search with it lands on the right row.
        ' For example, the Code sort "CodeSort, Code, Company, MOL, ID" takes slots 1, 4, 0, 2, 3.
        ' A change to any sort string must be mirrored here.
        Select Case SortColumn
            Case "Code"
                GetSearchArray = New Object() {SearchArray(1), SearchArray(4), SearchArray(0), SearchArray(2), SearchArray(3)}
            Case "Company"
                GetSearchArray = New Object() {SearchArray(0), SearchArray(1), SearchArray(4), SearchArray(2), SearchArray(3)}
            Case "MOL"
                GetSearchArray = New Object() {SearchArray(2), SearchArray(1), SearchArray(4), SearchArray(0), SearchArray(3)}
            Case Else
                ' For any other sort column there is no search key.
                GetSearchArray = Nothing
        End Select
    End Function

    ''' <summary>
    ''' Loads all codes
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Load()
        Init()
        Dim active As Integer
        Dim sSQLstring As String = String.Empty

        ' For an Integer, Nothing is 0, so position 0 is neither saved nor restored.
        If Not CMPosition = Nothing Then
            active = CMPosition
        End If
        dsNomenclature = New DataSet
        ' Invariant culture keeps sorting, filtering and Find comparisons the same whatever the
        ' user's regional settings are.
        dsNomenclature.Locale = Globalization.CultureInfo.InvariantCulture

        'create sql command
        sSQLstring = "SELECT "

        If Config.CodeSort Then
            ' Numeric codes sort by value, so "9" comes before "10". Codes that are not numeric
            ' all get 0 and are then ordered by Code, the next sort key. With CodeSort off, text
            ' order puts "10" before "9".
            sSQLstring &= "CASE IsNumeric(Code) WHEN 1 THEN CAST(Code AS float) ELSE 0 END AS CodeSort, "
        Else
            sSQLstring &= "Code AS CodeSort, "
        End If

        sSQLstring &= "ID, Code, Company, MOL, City, Address, Phone, Fax, eMail, TaxNo, Bulstat, " & _
            " BankName, BankCode, BankAcct, BankVATAcct, IsDefault, UserID, UserRealTime, Note1, Note2, [Deleted] FROM " & TableName

        ' Rows marked Deleted are never loaded.
        sSQLstring &= " WHERE [Deleted] = 0"

        dsNomenclature = dbReplication.ExecuteDataset(sSQLstring, TableName)
        ' CodeSort comes from a SQL expression, and AddInternal and UpdateInternal write to both
        ' columns, so both are made writable here.
        dsNomenclature.Tables(TableName).Columns("CodeSort").ReadOnly = False
        dsNomenclature.Tables(TableName).Columns("ID").ReadOnly = False
        ' Rows.Find in UpdateInternal needs this key.
        dsNomenclature.Tables(TableName).PrimaryKey = New DataColumn() {dsNomenclature.Tables(TableName).Columns("ID")}
        dvNomenclature = dsNomenclature.Tables(TableName).DefaultView

        ' dataview by ID
        dvID = New DataView(dsNomenclature.Tables(TableName))
        dvID.Sort = "ID, CodeSort, Code, Company, MOL"
        ' The cached default is the row with ID 1, not the row flagged IsDefault. It is set only
        ' when that row is loaded. Otherwise it keeps whatever an earlier Load put there.
        dvID.RowFilter = "ID = 1"
        If dvID.Count > 0 Then
            m_defaultObjectRegistration.ID = dvID(0).Item("ID")
            m_defaultObjectRegistration.Code = dvID(0).Item("Code")
            m_defaultObjectRegistration.Company = dvID(0).Item("Company")
            m_defaultObjectRegistration.MOL = dvID(0).Item("MOL")
            m_defaultObjectRegistration.City = dvID(0).Item("City")
            m_defaultObjectRegistration.Address = dvID(0).Item("Address")
            m_defaultObjectRegistration.Phone = dvID(0).Item("Phone")
            m_defaultObjectRegistration.Fax = dvID(0).Item("Fax")
            m_defaultObjectRegistration.email = dvID(0).Item("eMail")
            m_defaultObjectRegistration.TaxNo = dvID(0).Item("TaxNo")
            m_defaultObjectRegistration.Bulstat = dvID(0).Item("Bulstat")
            m_defaultObjectRegistration.BankCode = dvID(0).Item("BankCode")
            m_defaultObjectRegistration.BankName = dvID(0).Item("BankName")
            m_defaultObjectRegistration.BankAcct = dvID(0).Item("BankAcct")
            m_defaultObjectRegistration.BankVATAcct = dvID(0).Item("BankVATAcct")
            m_defaultObjectRegistration.IsDefault = dvID(0).Item("IsDefault")
            m_defaultObjectRegistration.Note1 = dvID(0).Item("Note1")
            m_defaultObjectRegistration.Note2 = dvID(0).Item("Note2")
        End If
        dvID.RowFilter = String.Empty

        ' dataview by Code
        dvCode = New DataView(dsNomenclature.Tables(TableName))
        dvCode.Sort = "CodeSort, Code, Company, MOL, ID"

        ' dataview by name
        dvName = New DataView(dsNomenclature.Tables(TableName))
        dvName.Sort = "Company, CodeSort, Code, MOL, ID"


        ' The first load defaults to sorting by Company. The handler turns the sort column into
        ' the full sort string.
        If SortColumn = String.Empty Then
            SortColumn = "Company"
            OnDataViewSortChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemChanged, 0))
        ElseIf dvNomenclature.Sort = String.Empty Then
            ' if sort column is empty
            OnDataViewSortChanged(Me, New ComponentModel.ListChangedEventArgs(ComponentModel.ListChangedType.ItemChanged, 0))
        End If

        If Not GetFilter() = String.Empty Then
            dvNomenclature.RowFilter = GetFilter()
        End If

        If Not active = Nothing Then
            CMPosition = active
        End If

    End Sub

    ''' <summary>
    ''' Loads single row from the DB table
    ''' Not impelemnted here 
    ''' </summary>
    ''' <param name="itemID">ID to search for</param>
    ''' <remarks></remarks>
    Public Overrides Sub LoadSingleRow(ByVal itemID As Integer)

    End Sub

    ''' <summary>
    ''' Change event when the dataview is sorted
    ''' </summary>
    ''' <param name="sender">the main dataview</param>
    ''' <param name="args"></param>
    ''' <remarks></remarks>
    Protected Overrides Sub OnDataViewSortChanged(ByVal sender As Object, ByVal args As ComponentModel.ListChangedEventArgs) Handles dvNomenclature.ListChanged

        Select Case SortColumn
            Case "Code"
                ' Setting Sort raises ListChanged again, and this handler also handles
                ' dvNomenclature.ListChanged. Leaving when the sort already matches stops the
                ' handler from calling itself over and over.
                If dvNomenclature.Sort = "CodeSort, Code, Company, MOL, ID" Then Exit Sub
                dvNomenclature.Sort = "CodeSort, Code, Company, MOL, ID"
            Case "Company"
                If dvNomenclature.Sort = "Company, CodeSort, Code, MOL, ID" Then Exit Sub
                dvNomenclature.Sort = "Company, CodeSort, Code, MOL, ID"
            Case "MOL"
                If dvNomenclature.Sort = "MOL, CodeSort, Code, Company, ID" Then Exit Sub
                dvNomenclature.Sort = "MOL, CodeSort, Code, Company, ID"
            Case Else
                Exit Sub
        End Select
    End Sub

    ''' <summary>
    ''' method that removes redundant symbols and white spaces from the end of an string type data
    ''' </summary>
    ''' <remarks></remarks>
    Public Overrides Sub Validate()
        ObjRegisterStruct.Code = ObjectRegistration.Code
        ObjRegisterStruct.Company = ObjectRegistration.Company
        ObjRegisterStruct.MOL = ObjectRegistration.MOL
        ObjRegisterStruct.City = ObjectRegistration.City
        ObjRegisterStruct.Address = ObjectRegistration.Address
        ObjRegisterStruct.Phone = ObjectRegistration.Phone
        ObjRegisterStruct.Fax = ObjectRegistration.Fax
        ObjRegisterStruct.email = ObjectRegistration.email
        ObjRegisterStruct.Bulstat = ObjectRegistration.Bulstat
        ObjRegisterStruct.TaxNo = ObjectRegistration.TaxNo
        ObjRegisterStruct.BankName = ObjectRegistration.BankName
        ObjRegisterStruct.BankCode = ObjectRegistration.BankCode
        ObjRegisterStruct.BankAcct = ObjectRegistration.BankAcct
        ObjRegisterStruct.BankVATAcct = ObjectRegistration.BankVATAcct
        ObjRegisterStruct.Note1 = ObjectRegistration.Note1
        ObjRegisterStruct.Note2 = ObjectRegistration.Note2

        'the registration code is mandatory and the others can`t be null in DB
        ObjRegisterStruct.Code = ValidateCodeField(ObjRegisterStruct.Code)
        ' ObjectRegistration returns ObjRegisterStruct, so this test sees the code after
        ' ValidateCodeField has changed it, not the value the caller typed.
        If ObjectRegistration.Code = String.Empty Then ObjRegisterStruct.Code = " "
        If ObjectRegistration.Company = String.Empty Then ObjRegisterStruct.Company = " "
        If ObjectRegistration.MOL = String.Empty Then ObjRegisterStruct.MOL = " "
        If ObjectRegistration.City = String.Empty Then ObjRegisterStruct.City = " "
        If ObjectRegistration.Address = String.Empty Then ObjRegisterStruct.Address = " "
        If ObjectRegistration.Phone = String.Empty Then ObjRegisterStruct.Phone = " "
        If ObjectRegistration.Fax = String.Empty Then ObjRegisterStruct.Fax = " "
        If ObjectRegistration.TaxNo = String.Empty Then ObjRegisterStruct.TaxNo = " "
        If ObjectRegistration.email = String.Empty Then ObjRegisterStruct.email = " "
        If ObjectRegistration.Bulstat = String.Empty Then ObjRegisterStruct.Bulstat = " "
        If ObjectRegistration.BankName = String.Empty Then ObjRegisterStruct.BankName = " "
        If ObjectRegistration.BankCode = String.Empty Then ObjRegisterStruct.BankCode = " "
        If ObjectRegistration.BankAcct = String.Empty Then ObjRegisterStruct.BankAcct = " "
        If ObjectRegistration.BankVATAcct = String.Empty Then ObjRegisterStruct.BankVATAcct = " "
        If ObjectRegistration.Note1 = String.Empty Then ObjRegisterStruct.Note1 = " "
        If ObjectRegistration.Note2 = String.Empty Then ObjRegisterStruct.Note2 = " "

    End Sub

    ''' <summary>
    ''' Fill the ObjRegStruct with data from the DataView
    ''' </summary>
    ''' <param name="recordIndex">index of the row which is filled</param>
    ''' <remarks></remarks>
    Protected Overrides Sub FillNomenclature(ByVal recordIndex As Integer)

        ' recordIndex is a position in the sorted and filtered view, not in the table.
        ObjRegisterStruct.ID = dvNomenclature(recordIndex).Item("ID")
        ObjRegisterStruct.Code = dvNomenclature(recordIndex).Item("Code")
        ObjRegisterStruct.Company = dvNomenclature(recordIndex).Item("Company")
        ObjRegisterStruct.MOL = dvNomenclature(recordIndex).Item("MOL")
        ObjRegisterStruct.City = dvNomenclature(recordIndex).Item("City")
        ObjRegisterStruct.Address = dvNomenclature(recordIndex).Item("Address")
        ObjRegisterStruct.Phone = dvNomenclature(recordIndex).Item("Phone")
        ObjRegisterStruct.Fax = dvNomenclature(recordIndex).Item("Fax")
        ObjRegisterStruct.email = dvNomenclature(recordIndex).Item("eMail")
        ObjRegisterStruct.Bulstat = dvNomenclature(recordIndex).Item("Bulstat")
        ObjRegisterStruct.TaxNo = dvNomenclature(recordIndex).Item("TaxNo")
        ObjRegisterStruct.BankAcct = dvNomenclature(recordIndex).Item("BankAcct")
        ObjRegisterStruct.BankName = dvNomenclature(recordIndex).Item("BankName")
        ObjRegisterStruct.BankCode = dvNomenclature(recordIndex).Item("BankCode")
        ObjRegisterStruct.BankVATAcct = dvNomenclature(recordIndex).Item("BankVATAcct")
        ObjRegisterStruct.IsDefault = dvNomenclature(recordIndex).Item("IsDefault")
        ObjRegisterStruct.Note1 = dvNomenclature(recordIndex).Item("Note1")
        ObjRegisterStruct.Note2 = dvNomenclature(recordIndex).Item("Note2")
    End Sub

    ''' <summary>
    ''' Writes record in DB
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function Edit() As Boolean

        Dim sSQLstring As String
        Dim defaultID As Long

        Try
            Busy(True)

            'if registration is default set others as necessary
            If ObjectRegistration.IsDefault Then
                ' All flags are cleared first, and then the UPDATE below writes -1 for this row
                ' only, so exactly one row stays marked as default.
                ClearDefaults()

            Else
                ' if this was default, set first as default
                defaultID = CInt(dbReplication.ExecuteScalar("SELECT TOP 1 ID FROM " & TableName & " WHERE IsDefault=-1"))
                ' Unticking the default on the current default row moves the flag to the row with
                ' ID 1.
                If ObjectRegistration.ID = defaultID Then
                    SetFirstAsDefault()

                    'set the ObjectRegistration.IsDefault so on Edit dialog there is a check in the default checkbox
                    If ObjectRegistration.ID = 1 Then
                        ObjRegisterStruct.IsDefault = True
                    End If
                End If
            End If '  Switch.IsDefault

            sSQLstring = "UPDATE " & TableName & _
                         "  SET Code = ?, Company = ?, MOL = ?, City = ?, Address = ?, Phone = ?, Fax = ?, eMail = ?, TaxNo = ?, Bulstat = ?, BankName = ?, BankCode = ?, BankAcct = ?, BankVATAcct = ?, IsDefault = ?, Note1 = ?, Note2 = ?, UserID = ?, UserRealTime = ? WHERE ID = ?"

            ' Writes go to dbApplication, while Load and the lookups read dbReplication.
            ' Parameters follow the SET list, with ID last.
            dbApplication.ExecuteNonQuery(sSQLstring, ObjectRegistration.Code, ObjectRegistration.Company, ObjectRegistration.MOL, _
                     ObjectRegistration.City, ObjectRegistration.Address, ObjectRegistration.Phone, ObjectRegistration.Fax, _
                     ObjectRegistration.email, ObjectRegistration.TaxNo, ObjectRegistration.Bulstat, ObjectRegistration.BankName, _
                     ObjectRegistration.BankCode, ObjectRegistration.BankAcct, ObjectRegistration.BankVATAcct, _
                     CInt(ObjectRegistration.IsDefault), ObjectRegistration.Note1, ObjectRegistration.Note2, Config.ActiveUserID, DateAndTime.Now, ObjectRegistration.ID)

            ' The cached row is changed only after the database UPDATE has succeeded.
            UpdateInternal()

        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, ExceptionName & ".Edit", "")
            Busy(False)
            Return False
        End Try

        Busy(False)
        Return True
    End Function ' Edit

    ''' <summary>
    ''' Inserts new record in DB
    ''' Additional functionality on set the current record as default
    ''' </summary>
    ''' <param name="skipUserInterface">(optional) suppress showing the exception message to the user</param>
    ''' <returns>True/False (Succeeded/Failed)</returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function Add(Optional ByVal skipUserInterface As Boolean = False) As Boolean

        If ObjectRegistration.IsDefault Then
            ' Existing flags are cleared before the insert, so the new row becomes the only
            ' default.
            ClearDefaults()
        End If
        Return MyBase.Add(skipUserInterface)
    End Function ' Add

    ''' <summary>
    ''' The Find Criterias should be only Name, Bulstat Number and TaxNo for search
    ''' </summary>
    ''' <param name="Search">the values we are searching for</param>
    ''' <returns>custom structure  with all necessary information for rows matching the search criterias</returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function QuickFind(ByVal Search As String) As INomenclature.SearchResultsType

        ' A string that passes BULSTAT validation searches only the Bulstat column. Any other
        ' string uses the base search.
        If Partners.ValidateBULSTAT(Search) Then
            Return FindInternal("Bulstat", Search, False)
        Else

            Return MyBase.QuickFind(Search)
        End If

    End Function

    ''' <summary>
    ''' The Find Criterias should be only Name, Bulstat Number and TaxNo for search
    ''' </summary>
    ''' <param name="Search">the values we are searching for</param>
    ''' <param name="isExactMatch">(optional) search should be performed to retrieve exact match</param>
    ''' <returns>custom structure with all necessary information for rows matching the search criterias</returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function Find(ByVal Search As String, Optional ByVal isExactMatch As Boolean = False) As INomenclature.SearchResultsType

        If Partners.ValidateBULSTAT(Search) Then
            Return FindInternal("Bulstat", Search, False)
        Else

            Return MyBase.Find(Search, isExactMatch)
        End If

    End Function

    ''' <summary>
    ''' The Find Criterias should be only Name, Bulstat Number and TaxNo for search
    ''' </summary>
    ''' <param name="sSearch">the values we are searching for</param>
    ''' <returns>custom structure with all necessary information for rows matching the search criterias</returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function Search(ByVal sSearch As String) As INomenclature.SearchResultsType

        If Partners.ValidateBULSTAT(sSearch) Then
            Return FindInternal("Bulstat", sSearch, False)
        Else

            Return MyBase.Search(sSearch)
        End If

    End Function

    ''' <summary>
    ''' method that changes the IsDefault for the first object in the array
    ''' </summary>
    ''' <returns>true/false</returns>
    ''' <remarks></remarks>
    Private Function SetFirstAsDefault() As Boolean
        ' If the flags cannot be cleared, the method stops with False and ID 1 is not marked.
        If Not ClearDefaults() Then Return False

        Try
            'set the first registration as default
            dbApplication.ExecuteNonQuery("UPDATE " & TableName & " SET IsDefault = -1 WHERE ID = 1")
            ' The cached rows are updated as well, so the list shows the new default without a
            ' reload.
            For i As Integer = 0 To dsNomenclature.Tables(TableName).Rows.Count - 1
                If CLng(dsNomenclature.Tables(TableName).Rows(i).Item("ID")) = 1 Then dsNomenclature.Tables(TableName).Rows(i).Item("IsDefault") = -1
            Next
            Return True
        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, ExceptionName & ".SetFirstAsDefault", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' method that cleans the IsDefault property
    ''' sets it false for all registrations
    ''' </summary>
    ''' <returns>true/false</returns>
    ''' <remarks></remarks>
    Private Function ClearDefaults() As Boolean
        Try
            ' There is no WHERE, so the flag is cleared on every row in the table, including rows
            ' marked Deleted.
            dbApplication.ExecuteNonQuery("UPDATE " & TableName & " SET IsDefault = 0")
            For i As Integer = 0 To dsNomenclature.Tables(TableName).Rows.Count - 1
                dsNomenclature.Tables(TableName).Rows(i).Item("IsDefault") = 0
            Next
            Return True
        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, ExceptionName & ".ClearDefaults", "")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' method that returning a TobjectRegistration variable with the data of the default ObjectRegistration
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DefaultObject(Optional ByVal userID As Integer = 0, Optional ByVal getRealDefault As Boolean = False) As TObjectRegistration

        DefaultObject = New TObjectRegistration

        Dim sSQL As String
        Dim Reader As IDataReader

        Dim sViewCriteria As String = String.Empty
        sSQL = " SELECT ID, Code, Company, MOL, City, Address, Phone, Fax, eMail, TaxNo, Bulstat, " & _
            " BankName, BankCode, BankAcct, BankVATAcct, IsDefault, UserID, Note1, Note2 FROM " & TableName & " WHERE "
        ' With getRealDefault, or when the user has no registration configured (0 or less), the
        ' row flagged -1 is read. Otherwise the user's configured ID is read.
        If getRealDefault OrElse Config.GetObjectRegID(userID) <= 0 Then
            sViewCriteria = "IsDefault = -1"
        Else
            sViewCriteria = "ID = " & Config.GetObjectRegID(userID)
        End If
        sSQL = sSQL & sViewCriteria

        Try
            Reader = dbReplication.ExecuteReader(sSQL)

            ' If several rows match, the last one read wins. If none match, an empty new
            ' TObjectRegistration is returned.
            While Reader.Read
                DefaultObject.Address = Reader("Address")
                DefaultObject.BankAcct = Reader("BankAcct")
                DefaultObject.BankCode = Reader("BankCode")
                DefaultObject.BankName = Reader("BankName")
                DefaultObject.BankVATAcct = Reader("BankVATAcct")
                DefaultObject.Bulstat = Reader("Bulstat")
                DefaultObject.TaxNo = Reader("TaxNo")
                DefaultObject.City = Reader("City")
                DefaultObject.Code = Reader("Code")
                DefaultObject.Company = Reader("Company")
                DefaultObject.email = Reader("eMail")
                DefaultObject.Fax = Reader("Fax")
                DefaultObject.ID = Reader("ID")
                DefaultObject.IsDefault = Reader("IsDefault")
                DefaultObject.MOL = Reader("MOL")
                DefaultObject.Phone = Reader("Phone")
                DefaultObject.TaxNo = Reader("TaxNo")
                DefaultObject.Note1 = Reader("Note1")
                DefaultObject.Note2 = Reader("Note2")
            End While

            Reader.Close()
            Reader.Dispose()
        Catch ex As Exception
            Controls.ErrorReport.ShowError(ex, ExceptionName & ".Add", "")
        End Try

    End Function
#End Region ' Methods

End Class
End Namespace
