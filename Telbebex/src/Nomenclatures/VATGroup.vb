Imports System.ComponentModel
Imports Telbebex.Common
Imports Telbebex.Data

Namespace Nomenclatures

    ''' <summary>
    ''' The VAT groups (vatgroups): code, name and rate in percent. They have no groups of their own.
    ''' </summary>
    Public Class VATGroup
        Inherits Nomenclature

        ''' <summary>
        ''' The current record that every method of this class reads or writes: LoadSingleRow and
        ''' FillNomenclature fill it, while Edit, GetInsertSQL, AddInternal and UpdateInternal take
        ''' their values from it, and NomenclatureID reads and sets its ID.
        ''' </summary>
        Public ar As TVATGroup
        Public SelectedVATGroups As New ArrayList

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByRef currentConfig As Setup.Configuration)
            TableName = "vatgroups"
            NameID = "TaxGroup"
            ExceptionName = "VATGroups"
            NomenclatureNameColumn = "Name"
            NomenclatureCodeColumn = "Code"
            NameIndex = 1
            HasGroups = False
            m_Config = currentConfig
            dbApplication = dbApp
            dbReplication = dbRepl
            ' Five slots, indices 0 to 4, are the ones FillSearchArray fills and GetSearchArray
            ' reads back.
            ReDim SearchArray(4)
        End Sub

        Public Overrides Property NomenclatureID() As Integer
            Get
                Return ar.ID
            End Get
            Set(ByVal value As Integer)
                ar.ID = value
            End Set
        End Property

        ''' <summary>
        ''' VAT groups have no groups, so every record reports group 1 and a set value is dropped.
        ''' </summary>
        Friend Overrides Property GroupID() As Integer
            Get
                Return 1
            End Get
            Set(ByVal value As Integer)
            End Set
        End Property

        ''' <summary>
        ''' A VAT group is in use while a good is in it.
        ''' </summary>
        Friend Overrides Function IsUsed() As TDatabase
            ' The count runs on the replication database and only needs to be above zero; the
            ' number of goods doesn't matter.
            If CInt(dbReplication.ExecuteScalar("SELECT COUNT(*) FROM goods WHERE TaxGroup = ?", ar.ID)) > 0 Then
                Return TDatabase.dbsOperations
            End If
            Return TDatabase.dbsNone
        End Function

        Public Overrides Sub Load()
            ' CodeSort is a copy of Code and IsVeryUsed is the constant 0, so both columns exist
            ' for the sort strings and SearchArray but IsVeryUsed never changes the order.
            dsNomenclature = dbReplication.ExecuteDataset("SELECT ID, Code, Code AS CodeSort, Name, VATValue, 0 AS IsVeryUsed FROM " & TableName, TableName)
            dsNomenclature.Tables(TableName).Columns("ID").ReadOnly = False
            ' ID becomes writable so AddInternal can store the new ID, and the primary key lets
            ' UpdateInternal find a row with Rows.Find, which needs a key.
            dsNomenclature.Tables(TableName).PrimaryKey = New DataColumn() {dsNomenclature.Tables(TableName).Columns("ID")}
            dvNomenclature = dsNomenclature.Tables(TableName).DefaultView

            dvID = New DataView(dsNomenclature.Tables(TableName))
            dvID.Sort = "IsVeryUsed, CodeSort, Code, Name, VATValue, ID"
            dvCode = New DataView(dsNomenclature.Tables(TableName))
            dvCode.Sort = dvID.Sort
            dvName = New DataView(dsNomenclature.Tables(TableName))
            dvName.Sort = "IsVeryUsed, Name, CodeSort, Code, VATValue, ID"

            ' With no chosen column, the list is sorted by name; the handler is then called
            ' directly so the sort applies now instead of waiting for a ListChanged event.
            If SortColumn = String.Empty Then SortColumn = "Name"
            OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
            If GetFilter() <> String.Empty Then dvNomenclature.RowFilter = GetFilter()
        End Sub

        Public Overrides Sub LoadSingleRow(ByVal itemID As Integer)
            ' When no row has this ID, ar keeps its previous values.
            Using ds As DataSet = dbReplication.ExecuteDataset("SELECT ID, Code, Name, VATValue FROM " & TableName & " WHERE ID = ?", itemID)
                If ds.Tables(0).Rows.Count > 0 Then
                    Dim row As DataRow = ds.Tables(0).Rows(0)
                    ar.ID = CInt(row("ID"))
                    ar.Code = row("Code").ToString()
                    ar.Name = row("Name").ToString()
                    ar.VATValue = CDbl(row("VATValue"))
                End If
            End Using
        End Sub

        Public Overrides Function Edit() As Boolean
            Busy(True)
            Try
                ' The UPDATE goes to the application database, and UpdateInternal then copies the
                ' same values into the loaded table. If either step throws, the error is logged
                ' and False is returned, and the UPDATE may already have run. If the ID isn't in
                ' the loaded table, Find gives Nothing and the row assignment throws, which ends
                ' in this Catch.
                dbApplication.ExecuteNonQuery("UPDATE " & TableName & " SET Code = ?, Name = ?, VATValue = ? WHERE ID = ?", ar.Code, ar.Name, ar.VATValue, ar.ID)
                UpdateInternal()
            Catch ex As Exception
                WriteError(ex, ExceptionName & ".Edit")
                Busy(False)
                Return False
            End Try
            Busy(False)
            Return True
        End Function

        Public Overrides Sub Validate()
            ' An empty or Nothing code or name is stored as a single space.
            If ar.Code Is Nothing OrElse ar.Code = String.Empty Then ar.Code = " "
            If ar.Name Is Nothing OrElse ar.Name = String.Empty Then ar.Name = " "
        End Sub

        Protected Overrides Function GetInsertSQL(ByRef params() As Object) As String
            ' Values follow the column order of the INSERT; ID is left out of it.
            params = New Object() {ar.Code, ar.Name, ar.VATValue}
            Return "INSERT INTO " & TableName & " (Code, Name, VATValue) VALUES (?, ?, ?)"
        End Function

        Protected Overrides Sub AddInternal()
            Dim row As DataRow = dsNomenclature.Tables(TableName).NewRow()
            ' ar.ID must already hold the new record's ID, because the primary key on ID rejects a
            ' duplicate.
            row("ID") = ar.ID
            row("Code") = ar.Code
            row("CodeSort") = ar.Code
            row("Name") = ar.Name
            row("VATValue") = ar.VATValue
            row("IsVeryUsed") = 0
            dsNomenclature.Tables(TableName).Rows.Add(row)
        End Sub

        Protected Overrides Sub UpdateInternal()
            Dim row As DataRow = dsNomenclature.Tables(TableName).Rows.Find(ar.ID)
            row("Code") = ar.Code
            ' CodeSort is updated together with Code so the code sort stays correct after an edit.
            row("CodeSort") = ar.Code
            row("Name") = ar.Name
            row("VATValue") = ar.VATValue
        End Sub

        Protected Overrides Sub FillNomenclature(ByVal recordIndex As Integer)
            ' recordIndex counts rows in dvNomenclature's current sort and filter, not in the
            ' table.
            ar.ID = CInt(dvNomenclature(recordIndex)("ID"))
            ar.Code = dvNomenclature(recordIndex)("Code").ToString()
            ar.Name = dvNomenclature(recordIndex)("Name").ToString()
            ar.VATValue = CDbl(dvNomenclature(recordIndex)("VATValue"))
        End Sub

        Protected Overrides Sub FillSearchArray(ByVal dv As DataView, ByVal rowIndex As Integer)
            SearchArray(0) = dv(rowIndex)("IsVeryUsed")
            SearchArray(1) = dv(rowIndex)("Code")
            SearchArray(2) = dv(rowIndex)("Name")
            SearchArray(3) = dv(rowIndex)("VATValue")
            SearchArray(4) = dv(rowIndex)("ID")
        End Sub

        ''' <summary>
        ''' In the order of the sort OnDataViewSortChanged sets for SortColumn.
        ''' </summary>
        Protected Overrides Function GetSearchArray() As Object()
            Select Case SortColumn
                Case "Code"
                    Return New Object() {SearchArray(0), SearchArray(1), SearchArray(1), SearchArray(2), SearchArray(3), SearchArray(4)}
                Case "Value"
                    ' Keys follow the sort "IsVeryUsed, VATValue, CodeSort, Code, Name, ID", so
                    ' slot 1 is given twice for CodeSort and Code: {0, 3, 1, 1, 2, 4}.
                    Return New Object() {SearchArray(0), SearchArray(3), SearchArray(1), SearchArray(1), SearchArray(2), SearchArray(4)}
                Case Else
                    Return New Object() {SearchArray(0), SearchArray(2), SearchArray(1), SearchArray(1), SearchArray(3), SearchArray(4)}
            End Select
        End Function

        Protected Overrides Sub OnDataViewSortChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Handles dvNomenclature.ListChanged
            Dim sort As String
            Select Case SortColumn
                Case "Code"
                    sort = "IsVeryUsed, CodeSort, Code, Name, VATValue, ID"
                Case "Value"
                    sort = "IsVeryUsed, VATValue, CodeSort, Code, Name, ID"
                Case Else
                    sort = "IsVeryUsed, Name, CodeSort, Code, VATValue, ID"
            End Select
            ' Setting Sort raises ListChanged, which calls this handler again; comparing first
            ' ends that second call without another assignment.
            If dvNomenclature.Sort <> sort Then dvNomenclature.Sort = sort
        End Sub

    End Class

End Namespace
