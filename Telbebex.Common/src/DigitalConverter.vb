Imports System.Globalization

''' <summary>
''' Writes the numbers typed into the edit boxes back in the program's form.
''' </summary>
Public NotInheritable Class DigitalConverter

    Private Sub New()
    End Sub

    ''' <summary>
    ''' Gives the text as a number with the given count of decimals, either "." or "," taken as the
    ''' decimal separator ("1,5" and 2 give "1.50" in English); text that is no number is given back
    ''' as it is.
    ''' </summary>
    Public Shared Function FormatDigit(ByVal text As String, ByVal decimals As Integer) As String
        Dim separator As String = CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator
        Dim value As Double
        If text Is Nothing OrElse Not Double.TryParse(text.Trim().Replace(",", separator).Replace(".", separator), NumberStyles.Float, CultureInfo.CurrentCulture, value) Then
            Return text
        End If
        Return value.ToString("F" & Math.Max(0, decimals), CultureInfo.CurrentCulture)
    End Function

End Class
