''' <summary>
''' A visual theme offered in the settings: its display name and the skin it loads.
''' </summary>
Public Class Themes
    Public ThemeName As String
    Public FileName As String
End Class
