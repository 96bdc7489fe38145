Imports System.ComponentModel

Namespace Nomenclatures
    Partial Public MustInherit Class Nomenclature

        ''' <summary>
        ''' The group of the current record; nomenclatures without groups answer 1.
        ''' </summary>
        Friend MustOverride Property GroupID() As Integer

        ''' <summary>
        ''' Puts the current record, just inserted into the database, into the loaded data set.
        ''' </summary>
        Protected MustOverride Sub AddInternal()

        ''' <summary>
        ''' Writes the current record, just updated in the database, into its loaded row.
        ''' </summary>
        Protected MustOverride Sub UpdateInternal()

        ''' <summary>
        ''' Makes the row at recordIndex of the view the current record.
        ''' </summary>
        Protected MustOverride Sub FillNomenclature(ByVal recordIndex As Integer)

        ''' <summary>
        ''' Keeps the row's values in SearchArray, from which GetSearchArray takes the key of the
        ''' sort in force.
        ''' </summary>
        Protected MustOverride Sub FillSearchArray(ByVal dv As DataView, ByVal rowIndex As Integer)

        ''' <summary>
        ''' The values of the kept row in the order of the view's sort keys, for DataView.Find.
        ''' </summary>
        Protected MustOverride Function GetSearchArray() As Object()

        ''' <summary>
        ''' The INSERT of the current record, its values returned in params.
        ''' </summary>
        Protected MustOverride Function GetInsertSQL(ByRef params() As Object) As String

        ''' <summary>
        ''' Sets the view's sort after SortColumn; runs on every change of the list.
        ''' </summary>
        Protected MustOverride Sub OnDataViewSortChanged(ByVal sender As Object, ByVal args As ListChangedEventArgs)

    End Class
End Namespace
