''' <summary>
''' Measures texts for controls that size themselves before they are shown.
''' </summary>
Public NotInheritable Class GraphicsHelper

    Private Sub New()
    End Sub

    Public Shared Function MeasureString(ByVal text As String, ByVal font As Font) As SizeF
        Using bmp As New Bitmap(1, 1), g As Graphics = Graphics.FromImage(bmp)
            Return g.MeasureString(If(text, String.Empty), font)
        End Using
    End Function

End Class
