Imports System.ComponentModel
Imports Telbebex.Common
Imports Telbebex.Data

Namespace Nomenclatures

    ''' <summary>
    ''' The objects (shops, stores) with the price group their sales use, in the objects' groups.
    ''' </summary>
    Public Class Objects
        Inherits Nomenclature

        ''' <summary>
        ''' Keeps one object record in objectStruct and a loaded table of the objects not marked
        ''' deleted, reading from the replication database and writing to the application database.
        ''' Load fills that table, keys it on ID and builds three sorted views. FillNomenclature and
        ''' LoadSingleRow copy a row into objectStruct, while Edit updates the database and then the
        ''' loaded row. GetInsertSQL and AddInternal supply the insert and the new loaded row.
        ''' GetSearchArray orders the keys FillSearchArray stores to match the sort
        ''' OnDataViewSortChanged gives the main view.
        ''' </summary>
        Private objectStruct As TObject

        ''' <summary>
        ''' Sets the table and column names the inherited code works with and sizes SearchArray
        ''' before any search fills it; the configuration and both databases are only stored here.
        ''' </summary>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByRef currentConfig As Setup.Configuration)
            TableName = "objects"
            NameID = "ObjectID"
            ExceptionName = "Objects"
            NomenclatureNameColumn = "Name"
            NomenclatureCodeColumn = "Code"
            NameIndex = 1
            m_Config = currentConfig
            dbApplication = dbApp
            dbReplication = dbRepl
            ReDim SearchArray(4)
        End Sub

        Public Property [Object]() As TObject
            Get
                Return objectStruct
            End Get
            Set(ByVal value As TObject)
                objectStruct = value
            End Set
        End Property

        Public Overrides Property NomenclatureID() As Integer
            Get
                Return objectStruct.ID
            End Get
            Set(ByVal value As Integer)
                objectStruct.ID = value
            End Set
        End Property

        Friend Overrides Property GroupID() As Integer
            Get
                Return objectStruct.GroupID
            End Get
            Set(ByVal value As Integer)
                objectStruct.GroupID = value
            End Set
        End Property

        Public Overrides Sub Load()
            Init()
            ' Only rows with Deleted = 0 are read, so an object disabled through Edit stays in the
            ' loaded table until the next Load and is gone after it.
            dsNomenclature = dbReplication.ExecuteDataset("SELECT ID, Code, Name, Name2, PriceGroup, IsVeryUsed, GroupID, Deleted FROM " & TableName & " WHERE Deleted = 0", TableName)
            dsNomenclature.Tables(TableName).Columns("ID").ReadOnly = False
            ' The primary key on ID is what lets UpdateInternal find the edited row with
            ' Rows.Find.
            dsNomenclature.Tables(TableName).PrimaryKey = New DataColumn() {dsNomenclature.Tables(TableName).Columns("ID")}
            dvNomenclature = dsNomenclature.Tables(TableName).DefaultView

            ' dvID and dvCode share one sort and dvName has another; each starts with IsVeryUsed,
            ' and because FillRow writes -1 for a very-used object, ascending order puts those
            ' rows ahead of the ones with 0.
            dvID = New DataView(dsNomenclature.Tables(TableName))
            dvID.Sort = "IsVeryUsed, Code, Name, ID"
            dvCode = New DataView(dsNomenclature.Tables(TableName))
            dvCode.Sort = dvID.Sort
            dvName = New DataView(dsNomenclature.Tables(TableName))
            dvName.Sort = "IsVeryUsed, Name, Code, ID"

            ' Name is the default sort; the handler is called directly so dvNomenclature is sorted
            ' by SortColumn at once, and it ignores the arguments passed.
            If SortColumn = String.Empty Then SortColumn = "Name"
            OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
            If GetFilter() <> String.Empty Then dvNomenclature.RowFilter = GetFilter()
        End Sub

        Public Overrides Sub LoadSingleRow(ByVal itemID As Integer)
            ' Reads the row whatever its Deleted value and fills objectStruct only, leaving the
            ' loaded table alone; when no row has that ID, objectStruct keeps its old values.
            Using ds As DataSet = dbReplication.ExecuteDataset("SELECT ID, Code, Name, Name2, PriceGroup, IsVeryUsed, GroupID, Deleted FROM " & TableName & " WHERE ID = ?", itemID)
                If ds.Tables(0).Rows.Count > 0 Then FillFromRow(ds.Tables(0).Rows(0))
            End Using
        End Sub

        Public Overrides Function Edit() As Boolean
            Busy(True)
            Try
                ' Booleans go in as CInt values, -1 for True and 0 for False, and DisplayName is
                ' stored in Name2. UpdateInternal runs only after the update succeeds, so a failed
                ' update leaves the loaded row as it was.
                dbApplication.ExecuteNonQuery("UPDATE " & TableName & " SET Code = ?, Name = ?, Name2 = ?, PriceGroup = ?, IsVeryUsed = ?, GroupID = ?, Deleted = ? WHERE ID = ?",
                                              objectStruct.Code, objectStruct.Name, objectStruct.DisplayName, CInt(objectStruct.PriceGroup),
                                              CInt(objectStruct.IsVeryUsed), objectStruct.GroupID, CInt(objectStruct.Disabled), objectStruct.ID)
                UpdateInternal()
            Catch ex As Exception
                WriteError(ex, ExceptionName & ".Edit")
                Busy(False)
                Return False
            End Try
            Busy(False)
            Return True
        End Function

        ''' <summary>
        ''' Empty Code and Name become a single space; a blank DisplayName takes Name after Name has
        ''' been filled, so DisplayName "  " with Name "Shop 1" becomes "Shop 1", and with an empty
        ''' Name becomes " ".
        ''' </summary>
        Public Overrides Sub Validate()
            If String.IsNullOrEmpty(objectStruct.Code) Then objectStruct.Code = " "
            If String.IsNullOrEmpty(objectStruct.Name) Then objectStruct.Name = " "
            If String.IsNullOrEmpty(objectStruct.DisplayName) OrElse objectStruct.DisplayName.Trim() = String.Empty Then objectStruct.DisplayName = objectStruct.Name
        End Sub

        Protected Overrides Function GetInsertSQL(ByRef params() As Object) As String
            ' The parameters follow the column order of the INSERT; ID is not among them, and
            ' AddInternal later takes it from objectStruct.ID, which must hold the new ID by then.
            params = New Object() {objectStruct.Code, objectStruct.Name, objectStruct.DisplayName, CInt(objectStruct.PriceGroup),
                                   CInt(objectStruct.IsVeryUsed), objectStruct.GroupID, CInt(objectStruct.Disabled)}
            Return "INSERT INTO " & TableName & " (Code, Name, Name2, PriceGroup, IsVeryUsed, GroupID, Deleted) VALUES (?, ?, ?, ?, ?, ?, ?)"
        End Function

        Protected Overrides Sub AddInternal()
            Dim row As DataRow = dsNomenclature.Tables(TableName).NewRow()
            row("ID") = objectStruct.ID
            FillRow(row)
            dsNomenclature.Tables(TableName).Rows.Add(row)
        End Sub

        Protected Overrides Sub UpdateInternal()
            FillRow(dsNomenclature.Tables(TableName).Rows.Find(objectStruct.ID))
        End Sub

        Private Sub FillRow(ByVal row As DataRow)
            row("Code") = objectStruct.Code
            row("Name") = objectStruct.Name
            row("Name2") = objectStruct.DisplayName
            row("PriceGroup") = CInt(objectStruct.PriceGroup)
            row("IsVeryUsed") = CInt(objectStruct.IsVeryUsed)
            row("GroupID") = objectStruct.GroupID
            row("Deleted") = CInt(objectStruct.Disabled)
        End Sub

        ''' <summary>
        ''' Takes Object so both a DataRow from LoadSingleRow and a DataRowView from
        ''' FillNomenclature can be read by column name; strings are trimmed, and a nonzero Deleted
        ''' or IsVeryUsed reads as True.
        ''' </summary>
        Private Sub FillFromRow(ByVal row As Object)
            objectStruct.ID = CInt(row("ID"))
            objectStruct.Code = row("Code").ToString().Trim()
            objectStruct.Name = row("Name").ToString().Trim()
            objectStruct.DisplayName = row("Name2").ToString().Trim()
            objectStruct.PriceGroup = CType(CInt(row("PriceGroup")), GoodPriceGroup)
            objectStruct.IsVeryUsed = CBool(row("IsVeryUsed"))
            objectStruct.GroupID = CInt(row("GroupID"))
            objectStruct.Disabled = CBool(row("Deleted"))
        End Sub

        Protected Overrides Sub FillNomenclature(ByVal recordIndex As Integer)
            FillFromRow(dvNomenclature(recordIndex))
        End Sub

        ''' <summary>
        ''' Stores the keys of one view row in the column order of dvCode's sort; GetSearchArray
        ''' rearranges them.
        ''' </summary>
        Protected Overrides Sub FillSearchArray(ByVal dv As DataView, ByVal rowIndex As Integer)
            SearchArray(0) = dv(rowIndex)("IsVeryUsed")
            SearchArray(1) = dv(rowIndex)("Code")
            SearchArray(2) = dv(rowIndex)("Name")
            SearchArray(3) = dv(rowIndex)("ID")
        End Sub

        Protected Overrides Function GetSearchArray() As Object()
            ' Example: keys IsVeryUsed 0, Code "A1", Name "Shop", ID 7 give {0, "A1", "Shop", 7}
            ' under the Code sort and {0, "Shop", "A1", 7} otherwise, each matching the sort
            ' OnDataViewSortChanged sets.
            If SortColumn = "Code" Then
                Return New Object() {SearchArray(0), SearchArray(1), SearchArray(2), SearchArray(3)}
            End If
            Return New Object() {SearchArray(0), SearchArray(2), SearchArray(1), SearchArray(3)}
        End Function

        Protected Overrides Sub OnDataViewSortChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Handles dvNomenclature.ListChanged
            Dim sort As String = If(SortColumn = "Code", "IsVeryUsed, Code, Name, ID", "IsVeryUsed, Name, Code, ID")
            ' Setting Sort raises ListChanged on this view, which runs this handler again; the
            ' comparison stops that second run from setting the sort once more.
            If dvNomenclature.Sort <> sort Then dvNomenclature.Sort = sort
        End Sub

    End Class

End Namespace
