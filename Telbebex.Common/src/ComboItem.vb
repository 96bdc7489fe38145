''' <summary>
''' An item of a combo box or of a context menu: the shown Name, the Value it stands for (an ID)
''' and a Type text that tells the caller what kind of value it is.
''' </summary>
Public Class ComboItem

    Public Value As Integer
    Public Name As String = String.Empty
    Public Type As String = String.Empty

    Public Sub New()
    End Sub

    Public Sub New(ByVal value As Integer, ByVal name As String, ByVal type As String)
        Me.Value = value
        Me.Name = name
        Me.Type = type
    End Sub

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
