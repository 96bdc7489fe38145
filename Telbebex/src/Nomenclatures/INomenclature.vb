Imports Telbebex.Common

Namespace Nomenclatures

    ''' <summary>
    ''' The calls every nomenclature answers, whatever table it keeps.
    ''' </summary>
    Public Interface INomenclature

        ''' <summary>
        ''' ExactMatch: the found record's value equals the searched text; PartialMatch: it only
        ''' begins with it, or nothing was found.
        ''' </summary>
        Enum SearchResultsType
            ExactMatch
            PartialMatch
        End Enum

        Sub Init()
        Sub DeleteInternal()
        Sub ChangeGroup(ByVal ID As Long, ByVal GroupID As Long)
        Function GetFilter() As String
        Function IsUsed() As TDatabase
        Function FindInternal(ByVal ColumnName As String, ByVal searchString As String, ByVal isExactMatch As Boolean) As SearchResultsType

    End Interface

End Namespace
