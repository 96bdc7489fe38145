' Keeps a list of currencies (code, description, exchange rate, deleted flag) as a Nomenclature
' subclass, holding a DataSet in memory and writing changes to the database. Load reads every row
' from the replication database, makes ID the primary key, builds the sorted views and caches the
' row with ID 1 as the shared default currency. The public field an is the one working record:
' FillNomenclature fills it from the view, Validate normalizes it, and Edit, GetInsertSQL,
' AddInternal and UpdateInternal read it. Edit writes through the application database and records
' a history row when the exchange rate changes, then copies the change into the in-memory row.
' Load must run before AddInternal or UpdateInternal, because those methods need the table and the
' primary key it sets up.
Option Strict On
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Resources
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Setup

Namespace Nomenclatures

    Public Class Currency
        Inherits Nomenclature

        ''' <summary>
        ''' Working record for the currency being shown or edited; it is overwritten by each
        ''' FillNomenclature call, so read or validate it before moving to another row.
        ''' </summary>
        Public an As TCurrency
        Public SelectedCurrencies As New ArrayList
        ''' <summary>
        ''' Shared by every instance and set only when Load finds a row with ID 1; if no such row
        ''' exists it keeps whatever it held before.
        ''' </summary>
        Private Shared m_defaultCurrency As TCurrency

        ''' <summary>
        ''' Returns the values cached by the most recent Load of any Currency instance, not a live
        ''' row.
        ''' </summary>
        Public Shared ReadOnly Property DefaultCurrency() As TCurrency
            Get
                Return m_defaultCurrency
            End Get
        End Property

        '************************************************************
        Public Overrides Property NomenclatureID() As Integer
            Get
                Return an.ID
            End Get
            Set(ByVal Value As Integer)
                an.ID = Value
            End Set
        End Property

        ''' <summary>
        ''' Always reports group 1 and ignores assignments, in line with HasGroups being False in
        ''' the constructor.
        ''' </summary>
        Friend Overrides Property GroupID() As Integer
            Get
                Return 1
            End Get
            Set(ByVal Value As Integer)
            End Set
        End Property

        Public ReadOnly Property CurrencyDataSet() As DataSet
            Get
                Return dsNomenclature
            End Get
        End Property

        ''' <summary>
        ''' Sets the base-class metadata that the shared Nomenclature logic uses to find the table,
        ''' key and name column; currentConfig is passed ByRef but is only stored.
        ''' </summary>
        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByRef currentConfig As Configuration)
            TableName = "currencies"
            NameID = "CurrencyID"
            ExceptionName = "Currencies"
            NomenclatureNameColumn = "Currency"
            NameIndex = 0
            NomenclatureCodeColumn = ""
            HasGroups = False
            m_Config = currentConfig
            dbApplication = dbApp
            dbReplication = dbRepl

            ' Gives five slots (0 to 4); FillSearchArray fills only slots 0 to 3.
            ReDim SearchArray(4)
        End Sub

        Protected Overrides Sub AddInternal()
            ' The new row takes an.ID as it stands, so an.ID should already hold the row's key; a
            ' duplicate ID makes Rows.Add throw, because Load made ID the primary key.
            Dim row As DataRow = dsNomenclature.Tables(TableName).NewRow()

            row("ID") = an.ID
            row("Currency") = an.Currency
            row("Description") = an.Description
            row("ExchangeRate") = an.ExchangeRate
            row("Deleted") = an.Deleted
            dsNomenclature.Tables(TableName).Rows.Add(row)
        End Sub

        '************************************************************
        Public Overrides Function Edit() As Boolean

            ' Busy(True) is balanced by Busy(False) on the success path and in every Catch branch.
            Busy(True)
            Try
                ' The stored rate is read from the replication database before the update. For
                ' example, stored 1.95 and new 1.96 adds a history row with 1.96, today's date as
                ' dd.MM.yyyy text and user 1; an unchanged rate adds nothing.
                If CDbl(dbReplication.ExecuteScalar("SELECT ExchangeRate FROM currencies WHERE ID=" & an.ID)) <> an.ExchangeRate Then
                    Dim SQLCmd As String = "INSERT INTO currencieshistory (CurrencyID,ExchangeRate,[Date],UserID)" & _
                        " VALUES (?, ?, '" & Format(Now, "dd.MM.yyyy") & "',1)"
                    dbApplication.ExecuteNonQuery(SQLCmd, New Object() {an.ID, an.ExchangeRate})
                End If

                ' The positional placeholders must stay in the same order as the parameter array
                ' below, with ID last for the WHERE clause; CInt turns Deleted True into -1.
                Dim sql As String = "UPDATE " & TableName & "  " & _
                                    "SET  [Currency] = ?, " & _
                                                " Description = ?, " & _
                                                " ExchangeRate = ?, " & _
                                                " Deleted = ? " & _
                                     " WHERE ID = ?"

                dbApplication.ExecuteNonQuery(sql, New Object() {an.Currency, an.Description, an.ExchangeRate, CInt(an.Deleted), an.ID})
                ' Copies the saved values into the in-memory row so the views show the edit
                ' without a reload.
                UpdateInternal()

            Catch ex As DatabaseConnectionException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strNoConnection"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, ExceptionName & ".Edit")
                Busy(False)
                Return False
            Catch ex As DatabaseNoSpaceException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseSpaceIsFull"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, ExceptionName & ".Edit")
                Busy(False)
                Return False
            Catch ex As DatabaseCorruptedException
                MIMessageBox.Show(Resources.Dictionary.GetResource("strDatabaseIsCorrupted"), Resources.Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                WriteError(ex, ExceptionName & ".Edit")
                Busy(False)
                Return False
            Catch ex As Exception
                WriteError(ex, ExceptionName & ".Edit")
                Busy(False)
                Return False
            End Try

            Busy(False)
            Return True
        End Function

        '************************************************************
        Protected Overrides Sub FillNomenclature(ByVal recordIndex As Integer)
            ' recordIndex is a position in the sorted and filtered dvNomenclature, not in the
            ' underlying table.
            an.ID = CType(dvNomenclature(recordIndex)("ID"), Integer)
            an.Currency = CStr(dvNomenclature(recordIndex)("Currency"))
            an.Description = CStr(dvNomenclature(recordIndex)("Description"))
            an.ExchangeRate = CDbl(dvNomenclature(recordIndex)("ExchangeRate"))
            an.Deleted = CType(dvNomenclature(recordIndex)("Deleted"), Boolean)
        End Sub

        '************************************************************
        Protected Overrides Sub FillSearchArray(ByVal dv As DataView, ByVal RowIndex As Integer)
            ' Values are stored in a fixed order (Currency, Description, ExchangeRate, ID);
            ' GetSearchArray reorders them to match the active sort.
            SearchArray(0) = dv(RowIndex)("Currency")
            SearchArray(1) = dv(RowIndex)("Description")
            SearchArray(2) = dv(RowIndex)("ExchangeRate")
            SearchArray(3) = dv(RowIndex)("ID")
        End Sub

        '************************************************************
        Protected Overrides Function GetInsertSQL(ByRef params() As Object) As String
            ' ID is left out of the column list, so its value comes from the database; Deleted is
            ' passed as an integer, as in Edit.
            Dim sql As String = "INSERT INTO " & TableName & " ([Currency], Description, ExchangeRate, Deleted) VALUES (?, ?, ?, ?)"

            params = New Object() {an.Currency, an.Description, an.ExchangeRate, CInt(an.Deleted)}
            Return sql
        End Function

        '************************************************************
        Protected Overrides Function GetSearchArray() As Object()

            Dim oSearch() As Object

            ' The result follows the sort keys that OnDataViewSortChanged sets. For ExchangeRate,
            ' slots 2, 0, 1, 3 give rate, currency, description, ID, the same as "ExchangeRate,
            ' Currency, Description, ID". Any other SortColumn returns Nothing.
            Select Case SortColumn
                Case "Currency"
                    oSearch = New Object() {SearchArray(0), SearchArray(2), SearchArray(1), SearchArray(3)}
                Case "Description"
                    oSearch = New Object() {SearchArray(1), SearchArray(0), SearchArray(2), SearchArray(3)}
                Case "ExchangeRate"
                    oSearch = New Object() {SearchArray(2), SearchArray(0), SearchArray(1), SearchArray(3)}
                Case Else
                    oSearch = Nothing
            End Select

            Return oSearch
        End Function

        '************************************************************
        Public Overrides Sub Load()
            Dim lastPosition As Integer

            ' Keeps the current position so it can be restored after the views are rebuilt below.
            If CMPosition <> 0 Then
                lastPosition = CMPosition
            End If
            dsNomenclature = New DataSet

            dsNomenclature = dbReplication.ExecuteDataset("SELECT ID, [Currency], Description, ExchangeRate, [Deleted] FROM " & TableName, TableName)

            ' ID is made writable so AddInternal and UpdateInternal can assign it; the primary key
            ' is what lets Rows.Find in UpdateInternal work.
            dsNomenclature.Tables(TableName).Columns("ID").ReadOnly = False
            dsNomenclature.Tables(TableName).PrimaryKey = New DataColumn() {dsNomenclature.Tables(TableName).Columns("ID")}


            ' dvNomenclature is the table's DefaultView, so its ListChanged event drives
            ' OnDataViewSortChanged.
            dvNomenclature = dsNomenclature.Tables(TableName).DefaultView

            dvID = New DataView(dsNomenclature.Tables(TableName))
            dvID.Sort = "ID, Currency, ExchangeRate, Description"

            ' The filter is applied only briefly to find the default currency and is cleared right
            ' after, so dvID ends up unfiltered.
            dvID.RowFilter = "ID = 1"
            If dvID.Count > 0 Then
                m_defaultCurrency.ID = CInt(dvID(0)("ID"))
                m_defaultCurrency.Currency = CStr(dvID(0)("Currency"))
                m_defaultCurrency.ExchangeRate = CDbl(dvID(0)("ExchangeRate"))
                m_defaultCurrency.Description = CStr(dvID(0)("Description"))
            End If

            dvID.RowFilter = String.Empty

            ' dvName orders by currency code first and uses ID as the last tiebreaker.
            dvName = New DataView(dsNomenclature.Tables(TableName))
            dvName.Sort = "Currency, ExchangeRate, Description, ID"

            ' On the first load the sort defaults to Currency and is applied at once; on later
            ' loads it is applied again only if the new default view has no sort.
            If SortColumn = String.Empty Then
                SortColumn = "Currency"
                OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
            ElseIf dvNomenclature.Sort = String.Empty Then
                OnDataViewSortChanged(Me, New ListChangedEventArgs(ListChangedType.ItemChanged, 0))
            End If

            ' Applies the filter again, because the rebuilt default view starts without one.
            If GetFilter() <> String.Empty Then
                dvNomenclature.RowFilter = GetFilter()
            End If

            ' Comparing an Integer with Nothing tests against 0, so position 0 is never restored
            ' explicitly.
            If lastPosition <> Nothing Then
                CMPosition = lastPosition 'set the record that was selected last time
            End If

        End Sub

        '************************************************************
        Public Overrides Sub LoadSingleRow(ByVal itemID As Integer)
        End Sub

        '************************************************************
        Protected Overrides Sub OnDataViewSortChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs) Handles dvNomenclature.ListChanged
            ' Sorts by the chosen column, with the other columns and then ID as tiebreakers. If
            ' the view is already sorted ascending or descending on that column it returns early,
            ' which keeps a descending order the user chose. Setting Sort raises ListChanged
            ' again, and the early return stops that second pass from looping.
            Select Case SortColumn
                Case "Currency"
                    If dvNomenclature.Sort = "Currency, ExchangeRate, Description, ID" OrElse _
                       dvNomenclature.Sort = "Currency DESC, ExchangeRate, Description, ID" Then
                        Return
                    End If
                    dvNomenclature.Sort = "Currency, ExchangeRate, Description, ID"
                Case "ExchangeRate"
                    If dvNomenclature.Sort = "ExchangeRate, Currency, Description, ID" OrElse _
                       dvNomenclature.Sort = "ExchangeRate DESC, Currency, Description, ID" Then
                        Return
                    End If
                    dvNomenclature.Sort = "ExchangeRate, Currency, Description, ID"
                Case "Description"
                    If dvNomenclature.Sort = "Description, Currency, ExchangeRate, ID" OrElse _
                       dvNomenclature.Sort = "Description DESC, Currency, ExchangeRate, ID" Then
                        Return
                    End If
                    dvNomenclature.Sort = "Description, Currency, ExchangeRate, ID"
                Case Else
                    Return
            End Select
        End Sub

        '************************************************************
        Protected Overrides Sub UpdateInternal()
            Dim id As Object
            Dim row As DataRow

            id = an.ID
            ' Finds the row by the primary key set in Load; if no row has an.ID, row is Nothing
            ' and the assignments below throw NullReferenceException.
            row = dsNomenclature.Tables(TableName).Rows.Find(id)

            row("ID") = an.ID
            row("Currency") = an.Currency
            row("Description") = an.Description
            row("ExchangeRate") = an.ExchangeRate
            row("Deleted") = an.Deleted
        End Sub

        '************************************************************
        Public Overrides Sub Validate()

            an.Currency = an.Currency
            an.Description = an.Description
            an.ExchangeRate = CDbl(an.ExchangeRate.ToString)

            ' Empty text is replaced by a single space, so an empty string is never written for
            ' these columns.
            If an.Currency = String.Empty Then : an.Currency = " " : End If
            If an.Description = String.Empty Then : an.Description = " " : End If

        End Sub


        Public Overloads Overrides Function Delete() As Boolean
            Return MyBase.Delete()

        End Function

        Public Overloads Overrides Function Add(Optional ByVal skipUserInterface As Boolean = False) As Boolean
            Return MyBase.Add(skipUserInterface)

        End Function
    End Class
End Namespace
