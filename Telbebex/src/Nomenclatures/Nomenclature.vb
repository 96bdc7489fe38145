' Manages one lookup table of records kept both in the application database and in an in-memory
' DataSet. The table is exposed to the UI through the main view dvNomenclature, and other views
' serve as lookups. Searches filter a lookup view and copy the key values of the chosen row with
' FillSearchArray. They then find that row in the sorted main view and store its index in
' m_CMPosition, and LoadNomenclature makes that row the current record. Add, Delete, Hide and
' ChangeGroup write to the database first and then update the in-memory table to match, with
' Busy(True)/Busy(False) around the work. Derived classes must set TableName, the databases and
' the column names before calling Init. The list position is loaded per table and saved again on
' Dispose.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Globalization
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Data
Imports System.ComponentModel
Imports Telbebex.Common
Imports System.Data
Imports System.Text


Namespace Nomenclatures
    Partial Public MustInherit Class Nomenclature
        Implements IDisposable, INomenclature


#Region "Private and Friend variables"
        Protected ComleteNoUpdate As Boolean 'Used to ignore autocomplete (see AddAutoCompleteValue function)
        Protected CompleteOldText As String = "" 'previouse value of the text in the combobox
        Protected dsComplete As DataSet
        Protected autoCompleteStrings As Windows.Forms.AutoCompleteStringCollection
        Protected dsNomenclature As DataSet
        ''' <summary>
        ''' Lookup view used by FindInternal for code searches; its RowFilter is overwritten on
        ''' every search.
        ''' </summary>
        Protected dvCode As DataView
        ''' <summary>
        ''' Lookup view used by FindInternal and Search for name searches; its RowFilter is
        ''' overwritten on every search.
        ''' </summary>
        Protected dvName As DataView
        ''' <summary>
        ''' Lookup view filtered to a single ID by Find(ID) and FindWithGroupChange. Key values read
        ''' from its rows are passed to dvNomenclature.Find, so it must cover the same table as the
        ''' main view.
        ''' </summary>
        Protected dvID As DataView
        ''' <summary>
        ''' Main view returned by GetDataSource. Its RowFilter is always rebuilt from GetFilter(),
        ''' and its Sort must match the key values FillSearchArray puts into SearchArray, so
        ''' OnDataViewSortChanged is raised before each Find.
        ''' </summary>
        Protected WithEvents dvNomenclature As DataView
        ''' <summary>
        ''' Search part of the main view's filter. Setting the SearchFilter property reapplies the
        ''' view filter. Writing this field directly needs an explicit dvNomenclature.RowFilter =
        ''' GetFilter() afterwards.
        ''' </summary>
        Protected m_SearchFilter As String
        ''' <summary>
        ''' Group part of the main view's filter, joined to the search part with AND by GetFilter.
        ''' It is cleared or replaced by several Find methods.
        ''' </summary>
        Protected m_GroupFilter As String
        Protected m_GroupCode As String
        ''' <summary>
        ''' Index of the current record inside dvNomenclature as currently sorted and filtered.
        ''' Failed searches set it to -1.
        ''' </summary>
        Protected m_CMPosition As Integer
        ''' <summary>
        ''' Key values for dvNomenclature.Find, filled from a lookup view row by FillSearchArray and
        ''' read back through GetSearchArray.
        ''' </summary>
        Protected SearchArray() As Object
        ''' <summary>
        ''' Set to the code or the name column just before OnDataViewSortChanged is raised, so the
        ''' main view is sorted on the column being searched.
        ''' </summary>
        Public SortColumn As String
        Friend TableName As String
        'Nomenclature table name

        Friend NameID As String 'Name of the ID field in the source table (operations)
        Friend ExceptionName As String
        'Used as TAG in error handlers
        Protected NomenclatureNameColumn As String
        Friend NameIndex As Integer
        Protected NomenclatureCodeColumn As String
        ''' <summary>
        ''' When True, QuickFind narrows the main view to matching rows; when False it only moves
        ''' the position.
        ''' </summary>
        Private m_ApplyFilter As Boolean
        ''' <summary>
        ''' Controls whether Init creates Groups, whether searches refresh m_GroupCode, and whether
        ''' Dispose releases the groups.
        ''' </summary>
        Public HasGroups As Boolean = True
        Friend ShowGroups As Boolean
        ''' <summary>
        ''' While True, Find(ID) and LoadNomenclature return without moving or loading a record.
        ''' </summary>
        Friend m_serializationFlag As Boolean
        Friend NomenclatureGroups As Groups
        ' A reference to the database object
        Protected dbApplication As Database
        Protected dbReplication As Database
        ' A reference to the configuration object
        Protected m_Config As Setup.Configuration

        ''' <summary>
        ''' Created and loaded by LoadPropertiesState; SavePropertiesState uses it only once
        ''' stateFileName has been set.
        ''' </summary>
        Protected m_statePersistency As ElementStatePersistency
        Protected stateFileName As String
        Private m_listPosition As Integer
        Private m_listScrollingIndex As Integer
#End Region

        ''' <summary>
        ''' Derived classes must fill TableName, the column names, dbApplication, dbReplication and
        ''' m_Config before Init or any search is used.
        ''' </summary>
        Protected Sub New()
        End Sub

        Public ReadOnly Property Config() As Setup.Configuration
            Get
                Return m_Config
            End Get
        End Property

        Public ReadOnly Property DatabaseApplication() As Database
            Get
                Return dbApplication
            End Get
        End Property

        Public ReadOnly Property DatabaseReplication() As Database
            Get
                Return dbReplication
            End Get
        End Property

        Public ReadOnly Property AutoCompleteSource() As Windows.Forms.AutoCompleteStringCollection
            Get
                Return autoCompleteStrings
            End Get
        End Property

        ' provide read-only property for a descendant to
        ' retrieve the Groups object and its methods
        Public ReadOnly Property Nomenclature_Groups() As Groups
            Get
                Return NomenclatureGroups
            End Get
        End Property

        Public Property ShowNomenclatureGroups() As Boolean
            Get
                Return ShowGroups
            End Get
            Set(ByVal value As Boolean)
                ShowGroups = value
            End Set
        End Property

        Friend Property SerializationFlag() As Boolean
            Get
                Return m_serializationFlag
            End Get
            Set(ByVal value As Boolean)
                m_serializationFlag = value
            End Set
        End Property

        Public ReadOnly Property NomenclatureDataSet() As DataSet
            Get
                Return dsNomenclature
            End Get
        End Property

        Public Property CMPosition() As Integer
            Get
                Return m_CMPosition
            End Get
            Set(ByVal Value As Integer)
                m_CMPosition = Value
            End Set
        End Property

        ''' <summary>
        ''' Turning the filter off goes through the SearchFilter setter, so the search part is
        ''' cleared and the main view is filtered by group only.
        ''' </summary>
        Public Property ApplyFilter() As Boolean
            Get
                ApplyFilter = m_ApplyFilter
            End Get
            Set(ByVal Value As Boolean)
                m_ApplyFilter = Value
                If Not m_ApplyFilter Then
                    SearchFilter = "" 'This will set SearchString to m_SearchString
                End If
            End Set
        End Property

        ''' <summary>
        ''' The setter rebuilds the main view's RowFilter immediately, so dvNomenclature must
        ''' already exist.
        ''' </summary>
        Public Property GroupFilter() As String
            Get
                GroupFilter = m_GroupFilter
            End Get
            Set(ByVal Value As String)
                m_GroupFilter = Value
                dvNomenclature.RowFilter = GetFilter()
            End Set
        End Property

        Public Property SearchFilter() As String
            Get
                SearchFilter = m_SearchFilter
            End Get
            Set(ByVal Value As String)
                m_SearchFilter = Value
                dvNomenclature.RowFilter = GetFilter()
            End Set
        End Property

        ''' <summary>
        ''' Only stores the value; it is not applied to the view. Searches refresh it from the
        ''' Groups object after they load a record.
        ''' </summary>
        Public Property GroupCode() As String
            Get
                GroupCode = m_GroupCode
            End Get
            Set(ByVal Value As String)
                m_GroupCode = Value
            End Set
        End Property

        ''' <summary>
        ''' Read from and written to the per-table state file together with ListScrollingIndex.
        ''' </summary>
        Friend Property ListPosition As Integer
            ' The position of the last record in the list
            Get
                Return m_listPosition
            End Get
            Set(ByVal value As Integer)
                m_listPosition = value
            End Set
        End Property

        Friend Property ListScrollingIndex As Integer
            ' The scrolling position of the last record in the list
            Get
                Return m_listScrollingIndex
            End Get
            Set(ByVal value As Integer)
                m_listScrollingIndex = value
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            Dispose(True)
        End Sub

        Private disposed As Boolean = False
        ''' <summary>
        ''' The disposed flag makes a second call do nothing. State is saved before the data objects
        ''' are released so the saved positions are the final ones. SavePropertiesState does nothing
        ''' if LoadPropertiesState never ran.
        ''' </summary>
        Private Sub Dispose(ByVal disposing As Boolean)
            ' Check to see if Dispose has already been called.
            If Not Me.disposed Then
                If disposing Then
                    ' release the managed resource by calling the Dispose
                    ' method on the other objects.
                    SavePropertiesState()
                    If Not IsNothing(dsNomenclature) Then DataDispose(dsNomenclature)
                    If Not IsNothing(dsComplete) Then DataDispose(dsComplete)
                    If Not IsNothing(dvCode) Then DataDispose(dvCode)
                    If Not IsNothing(dvName) Then DataDispose(dvName)
                    If Not IsNothing(dvID) Then DataDispose(dvID)
                    If Not IsNothing(dvNomenclature) Then DataDispose(dvNomenclature)
                    If HasGroups AndAlso Not IsNothing(NomenclatureGroups) Then NomenclatureGroups.Dispose()
                End If
            End If
            Me.disposed = True
        End Sub

        Public MustOverride Function Edit() As Boolean
        ''' <summary>
        ''' GetInsertSQL returns the statement and fills insertParameters by reference. The new
        ''' identity must be stored in NomenclatureID before logging and AddInternal, because both
        ''' work on the current record. Each known database exception shows its own warning, and
        ''' every failure returns False after Busy(False).
        ''' </summary>
        Public Overridable Function Add(Optional ByVal skipUserInterface As Boolean = False) As Boolean
            Dim strSQL As String
            Dim nomID As Integer
            Dim insertParameters() As Object = Nothing

            Busy(True)

            strSQL = GetInsertSQL(insertParameters)

            Try
                dbApplication.ExecuteNonQuerySpecial(strSQL, insertParameters)  ' Performs insert
                ' Reads the identity generated for TableName right after the insert, through the
                ' same database object.
                nomID = dbApplication.Identity(TableName) 'replicated dbs fix
                NomenclatureID = nomID

                If m_Config.MustLogAdvancedData Then
                    LogNomenclatureData(TNomenclatureActionSource.nasEdit, "A")
                End If

                AddInternal()
            Catch db As DatabaseConnectionException
                WriteError(db, ExceptionName & ".Add")
                MIMessageBox.Show(GetResource("strNoConnection"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As DatabaseNoSpaceException
                WriteError(ex, ExceptionName & ".Add")
                MIMessageBox.Show(GetResource("strDatabaseSpaceIsFull"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch dc As DatabaseCorruptedException
                WriteError(dc, ExceptionName & ".Add")
                MIMessageBox.Show(GetResource("strDatabaseIsCorrupted"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch lc As ReplicationIdentityRangeException
                WriteError(lc, ExceptionName & ".Add")
                MIMessageBox.Show(GetResource("strReplicationIdentityRangeException"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch TRex As DatabaseTriggerMessageException
                WriteError(TRex, ExceptionName & ".Add")
                MIMessageBox.Show(TRex.Message, GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Busy(False)
                Return False
            Catch ex As Exception
                WriteError(ex, ExceptionName & ".Add")
                Busy(False)
                Return False
            End Try

            Busy(False)
            Return True
        End Function

        ''' <summary>
        ''' With isRegulation18 set, every type except Currency and VATGroup is only marked deleted
        ''' through Hide. Otherwise the row is removed from the database and from the in-memory
        ''' table. Errors return False after Busy(False).
        ''' </summary>
        Public Overridable Function Delete() As Boolean
            Busy(True)
            Try
                If (Not TypeOf (Me) Is Currency) AndAlso (Not TypeOf (Me) Is VATGroup) AndAlso m_Config.isRegulation18 Then
                    ' artikul ne se iztrivat ako e upotreben v skladovite operacii
                    Hide()
                Else
                    ' Logging runs before the DELETE so it still sees the record's values.
                    If m_Config.MustLogAdvancedData Then
                        LogNomenclatureData(TNomenclatureActionSource.nasDeleteNomenclature, "D")
                    End If

                    dbApplication.ExecuteNonQuery("DELETE FROM " & TableName & " WHERE ID = " & NomenclatureID)
                    DeleteInternal()
                End If

            Catch db As DatabaseConnectionException
                MIMessageBox.Show(GetResource("strNoConnection"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(db, ExceptionName & ".Delete")
                Busy(False)
                Return False
            Catch nsp As DatabaseNoSpaceException
                MIMessageBox.Show(GetResource("strDatabaseSpaceIsFull"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(nsp, ExceptionName & ".Delete")
                Busy(False)
                Return False
            Catch dc As DatabaseCorruptedException
                MIMessageBox.Show(GetResource("strDatabaseIsCorrupted"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(dc, ExceptionName & ".Delete")
                Busy(False)
                Return False
            Catch ex As Exception
                WriteError(ex, ExceptionName & ".Delete")
                Busy(False)
                Return False
            End Try

            Busy(False)
            Return True
        End Function

        ''' <summary>
        ''' Rows.Find needs a primary key on the in-memory table; the row for NomenclatureID is
        ''' removed outright rather than marked as deleted.
        ''' </summary>
        Protected Sub DeleteInternal() Implements INomenclature.DeleteInternal
            Dim row As DataRow = dsNomenclature.Tables(TableName).Rows.Find(NomenclatureID)
            dsNomenclature.Tables(TableName).Rows.Remove(row)
        End Sub

        ''' <summary>
        ''' Returns PartialMatch without moving while the serialization flag is set or before dvID
        ''' exists. If the main view's group filter hides the record, that filter is switched to the
        ''' record's own group. For example, with a group filter of "GroupID=3" and a record in
        ''' group 5, the filter becomes "GroupID=5". If the lookup still fails, the search filter is
        ''' dropped and the lookup is tried again.
        ''' </summary>
        Public Function Find(ByVal ID As Long) As INomenclature.SearchResultsType
            If m_serializationFlag Then Return INomenclature.SearchResultsType.PartialMatch


            If dvID Is Nothing Then Return INomenclature.SearchResultsType.PartialMatch
            dvID.RowFilter = "ID = " & ID
            If dvID.Count > 0 Then
                If Not String.IsNullOrEmpty(m_GroupFilter) Then
                    ' When the record does not pass the group filter, the group filter is replaced
                    ' so the record becomes visible in the view.
                    If dvID.Table.Select("ID = " & ID & " AND (" & m_GroupFilter & ")").Length = 0 Then
                        m_GroupFilter = "GroupID=" & dvID(0)("GroupID").ToString
                        dvNomenclature.RowFilter = GetFilter()
                    End If
                End If

                FillSearchArray(dvID, 0)
                ' use this event to force a dataview sorting
                Call OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
                ' The main view's sort has just been refreshed so that its order matches the key
                ' values in SearchArray.
                Dim loc As Integer = dvNomenclature.Find(GetSearchArray())

                If Not (loc > dvNomenclature.Table.Rows.Count Or loc < 0) Then
                    m_CMPosition = loc
                    'Moved LoadNomenclature after record position is set
                    LoadNomenclature(loc)
                    ' GetGroupCode is called after LoadNomenclature has run for the found row.
                    If HasGroups Then m_GroupCode = NomenclatureGroups.GetGroupCode(GroupID)
                    Return INomenclature.SearchResultsType.ExactMatch
                Else
                    ' try removing the search filter
                    m_SearchFilter = ""
                    dvNomenclature.RowFilter = GetFilter()

                    loc = dvNomenclature.Find(GetSearchArray)
                    If Not (loc > dvNomenclature.Table.Rows.Count Or loc < 0) Then
                        m_CMPosition = loc
                        'Moved LoadNomenclature after record position is set
                        LoadNomenclature(loc)
                        If HasGroups Then m_GroupCode = NomenclatureGroups.GetGroupCode(GroupID)
                        Return INomenclature.SearchResultsType.ExactMatch
                    End If
                End If
            End If

            Return INomenclature.SearchResultsType.PartialMatch
        End Function

        ''' <summary>
        ''' Clears both filters and leaves the main view unfiltered, so any row in the table can be
        ''' positioned no matter which group or search was active before.
        ''' </summary>
        Public Overridable Function FindWithGroupChange(ByVal ID As Integer) As INomenclature.SearchResultsType

            m_SearchFilter = "" 'kogato ne e prazno ne namira ID (za primer ot NIV, BOM)
            m_GroupFilter = ""
            If dvNomenclature Is Nothing Then Return INomenclature.SearchResultsType.PartialMatch
            dvNomenclature.RowFilter = ""
            dvID.RowFilter = "ID = " & ID

            If dvID.Count > 0 AndAlso dvNomenclature.Count > 0 Then
                FillSearchArray(dvID, 0)
                Dim loc As Integer = dvNomenclature.Find(GetSearchArray)
                If Not (loc > dvNomenclature.Table.Rows.Count Or loc < 0) Then
                    m_CMPosition = loc
                    'Moved LoadNomenclature after record position is set
                    LoadNomenclature(loc)
                    If HasGroups Then m_GroupCode = NomenclatureGroups.GetGroupCode(GroupID)
                    Return INomenclature.SearchResultsType.ExactMatch
                End If
            End If

            Return INomenclature.SearchResultsType.PartialMatch
        End Function

        ''' <summary>
        ''' Empty text clears the position and the group code. Both filters are dropped so every row
        ''' can be found. Numeric text sorts by and searches the code column only. Other text tries
        ''' the code column first and falls back to the name column when that gives only a partial
        ''' match. For example, "123" searches codes only, while "Milk" searches codes and then
        ''' names.
        ''' </summary>
        Public Overridable Function Find(ByVal searchString As String, Optional ByVal isExactMatch As Boolean = False) As INomenclature.SearchResultsType
            If searchString = "" Then
                m_CMPosition = -1
                m_GroupCode = ""
                Return INomenclature.SearchResultsType.PartialMatch
            End If

            m_SearchFilter = "" 'kogato ne e prazno ne namira ID (za primer ot NIV, BOM)
            m_GroupFilter = "" 'kogato ima grupa ne se namira artikul (za primer ot sklad, mesto)
            dvNomenclature.RowFilter = ""

            Dim returnedValue As INomenclature.SearchResultsType
            Dim searchForCode As Boolean
            searchForCode = IsNumeric(searchString)
            If searchForCode Then
                SortColumn = NomenclatureCodeColumn
                Call OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
            Else
                SortColumn = NomenclatureNameColumn
                Call OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
            End If
            returnedValue = FindInternal(NomenclatureCodeColumn, searchString, isExactMatch)

            If returnedValue = INomenclature.SearchResultsType.PartialMatch AndAlso Not searchForCode Then
                returnedValue = FindInternal(NomenclatureNameColumn, searchString, isExactMatch)
            End If

            If HasGroups Then m_GroupCode = NomenclatureGroups.GetGroupCode(GroupID)

            Return returnedValue
        End Function

        ''' <summary>
        ''' Empty column or text clears the position and sets GroupID to 0. The code column is
        ''' searched in dvCode and any other column in dvName. The result is ExactMatch only when
        ''' the loaded row's trimmed value equals the text, ignoring case. A partial match still
        ''' moves to and loads the candidate row.
        ''' </summary>
        Protected Friend Function FindInternal(ByVal ColumnName As String, ByVal searchString As String, Optional ByVal isExactMatch As Boolean = False) As INomenclature.SearchResultsType
            If ColumnName = String.Empty OrElse searchString = String.Empty Then
                m_CMPosition = -1
                GroupID = 0
                Return INomenclature.SearchResultsType.PartialMatch
            End If

            Dim loc As Integer
            Dim selectedView As DataView

            If ColumnName = NomenclatureCodeColumn Then
                selectedView = dvCode
            Else
                selectedView = dvName
            End If

            Dim searchStringQualifiedFilter As String = QualifyRowFilter(searchString)

            ' A qualified string that starts with "[*]" has those three characters replaced by %,
            ' so "[*]abc" becomes "%abc" and matches anywhere in the value.
            If searchStringQualifiedFilter.StartsWith("[*]") Then
                searchStringQualifiedFilter = "%" & searchStringQualifiedFilter.Substring(3)
            End If

            ' An exact match omits the trailing %, otherwise the pattern is a prefix match. For
            ' example, the code column with "12" and a group filter of GroupID=3 gives "<code>
            ' LIKE '12%' AND GroupID=3".
            If GroupFilter <> String.Empty Then
                selectedView.RowFilter = ColumnName & " LIKE '" & searchStringQualifiedFilter & _
                    If(isExactMatch = True, "'", "%'") & " AND " & GroupFilter
            Else
                selectedView.RowFilter = ColumnName & " LIKE '" & searchStringQualifiedFilter & _
                    If(isExactMatch = True, "'", "%'")
            End If

            ' Picks the first candidate whose code value is numeric, or whose value equals the
            ' text exactly; otherwise row 0 is used. For example, a code search "12" that finds
            ' "12A" and then "120" picks "120".
            If selectedView.Count > 0 Then
                Dim foundIndex As Integer = 0
                For i As Integer = 0 To selectedView.Count - 1
                    'izpuskat se artikuli s bukva vuv vstroen nuliv kod
                    If (ColumnName = NomenclatureCodeColumn AndAlso IsNumeric(selectedView(i)(ColumnName))) OrElse
                        CStr(selectedView(i)(ColumnName)) = searchString Then
                        foundIndex = i
                        Exit For
                    End If
                Next
                FillSearchArray(selectedView, foundIndex)
                loc = dvNomenclature.Find(GetSearchArray())

                ' A negative result from DataView.Find means the row is not in the filtered main
                ' view, so only a partial match is reported.
                If loc > dvNomenclature.Table.Rows.Count Or loc < 0 Then
                    Return INomenclature.SearchResultsType.PartialMatch
                Else
                    m_CMPosition = loc
                    LoadNomenclature(loc)
                    If String.Compare(dvNomenclature(loc)(ColumnName).ToString().Trim(), searchString, True, CultureInfo.CurrentUICulture()) = 0 Then
                        Return INomenclature.SearchResultsType.ExactMatch
                    Else
                        Return INomenclature.SearchResultsType.PartialMatch
                    End If
                End If
            Else
                ' No candidate matched the LIKE filter, so no record is current.
                m_CMPosition = -1
                GroupID = 0
            End If

            Return INomenclature.SearchResultsType.PartialMatch
        End Function

        Private Function INomenclature_FindInternal(ByVal ColumnName As String, ByVal searchString As String, ByVal isExactMatch As Boolean) As INomenclature.SearchResultsType Implements INomenclature.FindInternal
            Return FindInternal(ColumnName, searchString, isExactMatch)
        End Function

        ''' <summary>
        ''' Empty text clears the position, GroupID and search filter. MI_IsNumber chooses the code
        ''' column, and a type without a code column reports no match. With ApplyFilter on, the main
        ''' view is narrowed to rows that start with the text. Otherwise the view is unfiltered by
        ''' search and FindInternal only moves the position.
        ''' </summary>
        Public Overridable Function QuickFind(ByVal searchString As String) As INomenclature.SearchResultsType
            If searchString = "" Then
                m_CMPosition = -1
                GroupID = 0
                SearchFilter = ""
                Return INomenclature.SearchResultsType.PartialMatch
            End If

            Dim searchColumn As String

            If MI_IsNumber(searchString) Then
                If NomenclatureCodeColumn = String.Empty Then
                    m_CMPosition = -1
                    GroupID = 0
                    SearchFilter = ""
                    Return INomenclature.SearchResultsType.PartialMatch
                End If

                SortColumn = NomenclatureCodeColumn
                searchColumn = NomenclatureCodeColumn
            Else
                SortColumn = NomenclatureNameColumn
                searchColumn = NomenclatureNameColumn

            End If


            Call OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))

            If m_ApplyFilter Then
                Dim qualifiedString As String = QualifyRowFilter(searchString)
                If qualifiedString.StartsWith("[*]") Then
                    qualifiedString = "%" & qualifiedString.Substring(3)
                End If
                ' For example, text "ab" on name column Name gives the search filter "Name LIKE
                ' 'ab%'", which GetFilter joins with any group filter.
                m_SearchFilter = searchColumn & " LIKE '" & qualifiedString & "%'"
                dvNomenclature.RowFilter = GetFilter()

                ' Ako ima pulno syvpadenie be s %
                If dvNomenclature.Count > 0 AndAlso
                   String.Compare(dvNomenclature(0)(searchColumn).ToString(), searchString, True, CultureInfo.CurrentUICulture()) = 0 Then
                    Return INomenclature.SearchResultsType.ExactMatch
                Else
                    CMPosition = -1
                    Return INomenclature.SearchResultsType.PartialMatch
                End If
            Else
                m_SearchFilter = ""
                dvNomenclature.RowFilter = GetFilter()
                Return FindInternal(searchColumn, searchString)
            End If
        End Function

        ''' <summary>
        ''' Name-only search that leaves the main view's filters as they are. No % is appended, so
        ''' unlike FindInternal the pattern is not widened to a prefix. If the matching row is
        ''' filtered out of the main view, Find fails and PartialMatch is returned without moving.
        ''' </summary>
        Public Overridable Function Search(ByVal searchString As String) As INomenclature.SearchResultsType
            Dim mI_str As String
            Dim loc As Integer
            If searchString = String.Empty Then Return INomenclature.SearchResultsType.PartialMatch

            mI_str = QualifyRowFilter(searchString)

            dvName.RowFilter = NomenclatureNameColumn & " LIKE '" & mI_str & "'"
            If dvName.Count > 0 Then
                FillSearchArray(dvName, 0)
                loc = dvNomenclature.Find(GetSearchArray)
                If Not (loc > dvNomenclature.Table.Rows.Count Or loc < 0) Then
                    m_CMPosition = loc
                    LoadNomenclature(loc)

                    If String.Compare(dvNomenclature(loc)(NomenclatureNameColumn).ToString().Trim(), searchString, True, CultureInfo.CurrentUICulture()) = 0 Then
                        Return INomenclature.SearchResultsType.ExactMatch
                    Else
                        Return INomenclature.SearchResultsType.PartialMatch
                    End If
                Else
                    Return INomenclature.SearchResultsType.PartialMatch
                End If
            Else
                Return INomenclature.SearchResultsType.PartialMatch
            End If
        End Function

        ''' <summary>
        ''' Joins the group and search parts with AND, or returns whichever one is set. For example,
        ''' "GroupID=2" and "Name LIKE 'a%'" give "GroupID=2 AND Name LIKE 'a%'". VB string
        ''' comparison treats Nothing as empty, so unset fields count as empty.
        ''' </summary>
        Friend Function GetFilter() As String
            If m_GroupFilter <> String.Empty And m_SearchFilter <> String.Empty Then
                GetFilter = m_GroupFilter & " AND " & m_SearchFilter
            ElseIf m_GroupFilter <> String.Empty And m_SearchFilter = String.Empty Then
                GetFilter = m_GroupFilter
            ElseIf m_GroupFilter = String.Empty And m_SearchFilter <> "" Then
                GetFilter = m_SearchFilter
            Else
                GetFilter = String.Empty
            End If
        End Function

        Private Function INomenclature_GetFilter() As String Implements INomenclature.GetFilter
            Return GetFilter()
        End Function

        ''' <summary>
        ''' Trims the code and drops any listed characters before the first valid one. A run of
        ''' listed characters shrinks to its first character, and one trailing listed character is
        ''' then removed. For example, "-12..5/" becomes "12.5/" and then "12.5". Any exception
        ''' returns the untrimmed input.
        ''' </summary>
        Friend Function ValidateCodeField(ByVal codeValue As String) As String
            Dim invalidCharacters As ArrayList = New ArrayList(New String() {".", ",", "+", "-", "/", "\", "*", "%"})
            Dim result As String
            Dim correctedCodeValue As String = codeValue.Trim
            Dim isCharacterInvalid As Boolean = True

            result = String.Empty

            Try
                For i As Integer = 0 To correctedCodeValue.Length - 1
                    ' If the character is an invalid character
                    If invalidCharacters.IndexOf(correctedCodeValue(i).ToString()) >= 0 Then
                        If Not isCharacterInvalid Then
                            ' Add the invalid character only if the last analyzed character 
                            ' was a valid character
                            result &= correctedCodeValue(i)
                            isCharacterInvalid = True
                        End If
                    Else
                        result &= correctedCodeValue(i)
                        isCharacterInvalid = False
                    End If
                Next

                If Not String.IsNullOrEmpty(result) Then
                    Dim singleInvalidCharacter As String

                    ' Remove all invalid characters at the end of the result string
                    For Each singleInvalidCharacter In invalidCharacters
                        ' After the first loop the result starts with a valid character and ends
                        ' with at most one listed character, so removing it never empties the
                        ' string.
                        If result.Substring(result.Length - 1, 1) = singleInvalidCharacter Then
                            result = result.Substring(0, result.Length - 1)
                        End If
                    Next
                End If

                Return result
            Catch ex As Exception
                ' If an exception occurs return the input value
                Return codeValue
            End Try
        End Function

        ''' <summary>
        ''' Uses a parameterized UPDATE, then writes the same GroupID into the in-memory row found
        ''' by primary key. When advanced logging is on, Find(ID) first makes the changed record
        ''' current, which can also replace the group filter. Errors are reported and the method
        ''' exits after Busy(False).
        ''' </summary>
        Friend Sub ChangeGroup(ByVal ID As Long, ByVal GroupID As Long)
            Busy(True)

            Try
                dbApplication.ExecuteNonQuery("UPDATE " & TableName & " SET GroupID = ? WHERE ID = ? ",
                                              New Object() {GroupID, ID})
                dsNomenclature.Tables(TableName).Rows.Find(ID)("GroupID") = GroupID

                If m_Config.MustLogAdvancedData Then
                    Find(ID)
                    LogNomenclatureData(TNomenclatureActionSource.nasChangeGroup, "E")
                End If

            Catch db As DatabaseConnectionException
                MIMessageBox.Show(GetResource("strNoConnection"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(db, ExceptionName & ".ChangeGroup")
                Busy(False)
                Exit Sub
            Catch nsp As DatabaseNoSpaceException
                MIMessageBox.Show(GetResource("strDatabaseSpaceIsFull"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(nsp, ExceptionName & ".ChangeGroup")
                Busy(False)
                Exit Sub
            Catch dc As DatabaseCorruptedException
                MIMessageBox.Show(GetResource("strDatabaseIsCorrupted"), GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(dc, ExceptionName & ".ChangeGroup")
                Busy(False)
                Exit Sub
            Catch ex As Exception
                WriteError(ex, ExceptionName & ".ChangeGroup")
                Busy(False)
                Exit Sub
            End Try

            Busy(False)
        End Sub

        Private Sub INomenclature_ChangeGroup(ByVal ID As Long, ByVal GroupID As Long) Implements INomenclature.ChangeGroup
            ChangeGroup(ID, GroupID)
        End Sub

        Public Function GetDataSource() As Object
            Return (dvNomenclature)
        End Function

        ''' <summary>
        ''' An index outside the main view returns 0 quietly; other errors are reported and also
        ''' return 0.
        ''' </summary>
        Public Function GetID(ByVal RowIndex As Integer) As Integer
            Try
                GetID = dvNomenclature(RowIndex)("ID")
            Catch ex As IndexOutOfRangeException
                Return 0
            Catch ex As Exception
                ErrorReport.ShowError(ex, ExceptionName & ".GetID", "")
                Return 0
            End Try
        End Function

        ''' <summary>
        ''' Must run after TableName and both databases are set. The groups table name is TableName
        ''' plus "groups", so "items" gives "itemsgroups".
        ''' </summary>
        Protected Sub Init()
            If HasGroups Then
                NomenclatureGroups = New Groups(dbApplication, dbReplication, TableName & "groups", TableName)
                NomenclatureGroups.Load()
            End If
        End Sub

        Private Sub INomenclature_Init() Implements INomenclature.Init
            Init()
        End Sub

        ''' <summary>
        ''' Looks for any row in the operations table with a nonzero PartnerID whose NameID column
        ''' equals the current NomenclatureID. An empty NameID skips the query and returns dbsNone.
        ''' Errors are reported and return dbsNone, and Finally clears Busy on every path.
        ''' </summary>
        Friend Overridable Function IsUsed() As TDatabase
            Busy(True)
            Try
                ' vuvedeno - razdelno pokazvane na upotreba - artikul (vhodqshta faktura)  i pokupnik
                If NameID <> "" AndAlso
                        CLng(dbApplication.ExecuteScalar(" SELECT TOP 1 ID FROM operations " &
                                                             "WHERE PartnerID<>0 AND " & NameID & " = ?",
                                                             New Object() {NomenclatureID})) > 0 Then
                    Return TDatabase.dbsOperations
                End If
            Catch ex As Exception
                ErrorReport.ShowError(ex, ExceptionName & ".IsUsed", "")
                Return TDatabase.dbsNone
            Finally
                Busy(False)
            End Try

            Return TDatabase.dbsNone
        End Function

        Private Function INomenclature_IsUsed() As TDatabase Implements INomenclature.IsUsed
            Return IsUsed()
        End Function

        ' navigation
        Public Sub LoadNomenclature(ByVal recordIndex As Integer)
            ' Does nothing while serializing, when the view is empty, or when the index is above
            ' Count. Only InvalidCastException from FillNomenclature is handled here; other
            ' exceptions reach the caller.
            If m_serializationFlag Then Exit Sub
            If recordIndex > dvNomenclature.Count Or dvNomenclature.Count = 0 Then Exit Sub

            Try
                FillNomenclature(recordIndex)
            Catch ex As InvalidCastException
                ErrorReport.ShowError(ex, ExceptionName & ".LoadNomenclature", "")
            End Try
        End Sub

        ' sorts the dataview
        Public Sub SortByString(ByVal Sort As String)
            ' m_CMPosition counts rows in the sorted view, so after a new Sort the same index can
            ' point to a different row.
            dvNomenclature.Sort = Sort
        End Sub

        Public Function GetMaxCode() As Long
            Dim C As Object

            Dim Plus As String = String.Empty

            ' For SQL Server Compact, 'e0' is appended to the code text before IsNumeric is
            ' applied.
            If dbApplication.DatabaseType = Database.DatabaseTypes.MS_Compact Then
                Plus = " + 'e0'"
            End If
            ' Takes the largest numeric code among rows not marked deleted, counting non-numeric
            ' codes as 0.
            Dim SQL As String = "SELECT MAX(CASE IsNumeric(" & NomenclatureCodeColumn & Plus & ") " &
                 "WHEN 1 THEN CAST(" & NomenclatureCodeColumn &
                 " AS FLOAT) ELSE 0 END) FROM " & TableName & " WHERE deleted = 0"
            Try
                C = dbApplication.ExecuteScalar(SQL)
            Catch ex As Exception
                ErrorReport.ShowError(ex, "Telbebex.Nomenclatures.Nomenclature.GetMaxCode", "")
                Return 0
            End Try

            If Not (IsDBNull(C)) Then
                Dim retVal As Long = 0
                ' TryParse with default styles accepts only integer text, so a maximum of 125
                ' returns 125, while a maximum whose text has a decimal part or an exponent
                ' returns 0.
                Long.TryParse(C.ToString(), retVal)
                Return retVal
            Else
                Return 0
            End If
        End Function

        Protected Overridable Sub LoadPropertiesState()
            ' Skipped when there is no entry assembly. stateFileName then stays Nothing, so
            ' SavePropertiesState writes nothing either.
            If Assembly.GetEntryAssembly() Is Nothing Then
                Exit Sub
            End If

            ' One state file per table, for example "items_XML.dat" for TableName "items". Missing
            ' values default to 0.
            stateFileName = TableName & "_XML.dat"
            m_statePersistency = New ElementStatePersistency()

            m_statePersistency.Load(stateFileName)
            m_listPosition = m_statePersistency.ReadState(TableName, "ListPosition", 0)
            m_listScrollingIndex = m_statePersistency.ReadState(TableName, "ListScrollIndex", 0)
        End Sub

        Protected Overridable Sub SavePropertiesState()
            If stateFileName Is Nothing Then
                Exit Sub
            End If

            m_statePersistency.WriteState(TableName, "ListPosition", m_listPosition)
            m_statePersistency.WriteState(TableName, "ListScrollIndex", m_listScrollingIndex)

            m_statePersistency.Save(stateFileName)
        End Sub

        ''' <summary>
        ''' Skipped when there are no info items. Each field is escaped and the fields are joined
        ''' with ';'. The entry has the form type/NNN/action/ID/name/fields. For example, type
        ''' "Item", source 7, action "E", ID 42, name "A/B" and info {"x;y","z"} give
        ''' "Item/007/E/42/A\/B/x\;y;z". Errors are reported, not rethrown.
        ''' </summary>
        Public Sub LogNomenclatureData(ByVal nomenclatureType As String,
                                       ByVal nomenclatureActionSource As TNomenclatureActionSource,
                                       ByVal nomenclatureAction As String,
                                       ByVal nomenclatureID As Integer,
                                       ByVal nomenclatureName As String,
                                       ByVal nomenclatureInfo As List(Of Object))

            Try
                ' If nomenclatureInfo list is empty, finish function
                If nomenclatureInfo.Count = 0 Then
                    Exit Sub
                End If

                Dim logData As StringBuilder = New StringBuilder
                For Each currentRecord As String In nomenclatureInfo
                    logData.Append(EscapeInvalidCharacters(currentRecord) & ";")
                Next

                ' The last character that is added is ";"
                logData.Length -= 1

                dbApplication.ApplicationLog(EscapeInvalidCharacters(nomenclatureType) & "/" _
                                             & Format(CInt(nomenclatureActionSource), "000") & "/" _
                                             & EscapeInvalidCharacters(nomenclatureAction) & "/" _
                                             & nomenclatureID & "/" _
                                             & EscapeInvalidCharacters(nomenclatureName) & "/" _
                                             & logData.ToString(),
                                             m_Config.ActiveUserID)

            Catch ex As Exception
                ErrorReport.ShowError(ex, ExceptionName & ".LogNomenclatureData", "")
                Exit Sub
            End Try
        End Sub


        ''' <summary>
        ''' The base version does nothing, so the log calls in Add, Delete, ChangeGroup and Hide
        ''' write no entry unless a derived class overrides it.
        ''' </summary>
        Public Overridable Sub LogNomenclatureData(ByVal nomenclatureActionSource As TNomenclatureActionSource,
                                      ByVal nomenclatureAction As String)
        End Sub

        ''' <summary>
        ''' Blank or whitespace input becomes empty. ';' and '/' are prefixed with '\' so they
        ''' cannot be read as field or part separators, for example "a;b/c" becomes "a\;b\/c".
        ''' </summary>
        Private Function EscapeInvalidCharacters(ByVal logData As String) As String
            If IsNullOrWhiteSpace(logData) Then
                Return String.Empty
            End If

            logData = logData.Replace(";", "\;")
            logData = logData.Replace("/", "\/")

            Return logData
        End Function


        ''' <summary>
        ''' Logs the action without checking MustLogAdvancedData, then sets deleted = -1. For the
        ''' registration table the in-memory row is removed. For other tables isveryused is also
        ''' reset and the in-memory row is refreshed with UpdateInternal. Errors are reported and
        ''' not returned to the caller.
        ''' </summary>
        Public Overridable Sub Hide()
            Busy(True)

            Try
                LogNomenclatureData(TNomenclatureActionSource.nasDeleteNomenclatureFromMainForm, "E")

                If TableName = "registration" Then
                    dbApplication.ExecuteNonQuery("UPDATE " & TableName & " SET deleted = -1 WHERE ID = " & NomenclatureID)
                    DeleteInternal()
                Else
                    dbApplication.ExecuteNonQuery("UPDATE " & TableName & " SET deleted = -1, isveryused = 0 WHERE ID = " & NomenclatureID)
                    UpdateInternal()
                End If
            Catch ex As Exception
                ErrorReport.ShowError(ex, ExceptionName & ".Hide", "")
            End Try

            Busy(False)
        End Sub

        Public MustOverride Sub Validate()
        Public MustOverride Sub Load()
        Public MustOverride Sub LoadSingleRow(ByVal itemID As Integer)
        ''' <summary>
        ''' Identifies the current record; every statement here that works on one row by ID, and
        ''' DeleteInternal's Rows.Find, use it.
        ''' </summary>
        Public MustOverride Property NomenclatureID() As Integer

    End Class
End Namespace
