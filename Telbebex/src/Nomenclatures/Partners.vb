Namespace Nomenclatures

    ''' <summary>
    ''' The partners' checks that the other nomenclatures' searches use.
    ''' </summary>
    Partial Public Class Partners

        ''' <summary>
        ''' True for a Bulgarian BULSTAT (EIK): 9 digits, or 13 for a branch, each part ending in
        ''' its check digit (weights 1-8, else 3-10, for the 9; 2 7 3 5, else 4 9 5 7, for the
        ''' last 4; a remainder of 10 twice gives 0).
        ''' </summary>
        Public Shared Function ValidateBULSTAT(ByVal bulstat As String) As Boolean
            If bulstat Is Nothing OrElse (bulstat.Length <> 9 AndAlso bulstat.Length <> 13) OrElse Not bulstat.All(AddressOf Char.IsDigit) Then Return False
            Dim d() As Integer = bulstat.Select(Function(c) AscW(c) - AscW("0"c)).ToArray()
            If CheckDigit(d, 0, {1, 2, 3, 4, 5, 6, 7, 8}, {3, 4, 5, 6, 7, 8, 9, 10}) <> d(8) Then Return False
            Return bulstat.Length = 9 OrElse CheckDigit(d, 8, {2, 7, 3, 5}, {4, 9, 5, 7}) = d(12)
        End Function

        Private Shared Function CheckDigit(ByVal d() As Integer, ByVal start As Integer, ByVal weights() As Integer, ByVal secondWeights() As Integer) As Integer
            Dim remainder As Integer = Enumerable.Range(0, weights.Length).Sum(Function(i) d(start + i) * weights(i)) Mod 11
            If remainder = 10 Then remainder = Enumerable.Range(0, weights.Length).Sum(Function(i) d(start + i) * secondWeights(i)) Mod 11
            Return If(remainder = 10, 0, remainder)
        End Function

    End Class

End Namespace
