Imports System.Text.RegularExpressions

Partial Public Module CommonModule

    ''' <summary>
    ''' Where a nomenclature is found in use.
    ''' </summary>
    Public Enum TDatabase
        dbsNone
        dbsOperations
        Replicationdb
        ''' <summary>
        ''' tdOK has the same value as dbsNone, so a check against either name matches the other.
        ''' </summary>
        tdOK = dbsNone
    End Enum

    Public Enum TCountryGroups
        EU
        Bulgaria
        cgLabelWeightGoodsCountry
    End Enum

    Public Function CountryGroup(ByVal country As TCountry, ByVal group As TCountryGroups) As Boolean
        Select Case group
            Case TCountryGroups.EU
                ' EU membership is a lookup in this fixed list, and TCountry.EU itself counts as a
                ' member.
                Return Array.IndexOf(New TCountry() {TCountry.Bulgaria, TCountry.Romania, TCountry.Malta, TCountry.Greece, _
                    TCountry.Cyprus, TCountry.Spain, TCountry.Austria, TCountry.Germany, TCountry.Poland, TCountry.Latvia, _
                    TCountry.Finland, TCountry.EU}, country) >= 0
            ' Both the Bulgaria and the cgLabelWeightGoodsCountry groups land here, and each is
            ' true only for Bulgaria.
            Case Else
                Return country = TCountry.Bulgaria
        End Select
    End Function

    ''' <summary>
    ''' The name without the symbols a nomenclature name may not hold.
    ''' </summary>
    Public Function ClearName(ByVal name As String) As String
        ' Each listed symbol is removed wherever it stands, and the ends are trimmed, so " a:b; "
        ' gives "ab".
        Return Regex.Replace(name, "[!$%^&*~{}\[\]:;'<>?]", String.Empty).Trim()
    End Function

    Public Function GetDigitsOnly(ByVal text As String) As String
        ' \D matches every non-digit, so "+359 (2) 123" gives "3592123".
        Return Regex.Replace(text, "\D", String.Empty)
    End Function

End Module
