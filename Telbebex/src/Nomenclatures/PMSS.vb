Imports System.Globalization
Imports Telbebex.Common

Namespace Nomenclatures

    ''' <summary>
    ''' What the edit form asks before it looks a scanned product up in the club's catalogue.
    ''' </summary>
    Public NotInheritable Class PMSS

        Private Sub New()
        End Sub

        ''' <summary>
        ''' True for an EAN-8, UPC-A or EAN-13 number whose check digit is right.
        ''' </summary>
        Public Shared Function CheckBarcode(ByVal barcode As String) As Boolean
            If barcode Is Nothing OrElse Not MI_IsNumber(barcode) Then Return False
            Select Case barcode.Length
                Case 8, 12, 13
                    Return Barcodes.ComputeEAN13Checksum(barcode.Substring(0, barcode.Length - 1)) = barcode.Substring(barcode.Length - 1)
                Case Else
                    Return False
            End Select
        End Function

        ''' <summary>
        ''' The two-letter code of the program's language, in which the catalogue answers.
        ''' </summary>
        Public Shared Function GetLanguage(ByVal config As Setup.Configuration) As String
            Return New CultureInfo(GetCultureName(config.Language)).TwoLetterISOLanguageName
        End Function

    End Class

End Namespace
