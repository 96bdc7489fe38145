''' <summary>
''' Base form of the program's windows: a localizable form that takes the current skin when it loads.
''' </summary>
Public Class MIForm
    Inherits MILocalizableForm

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        SkinManager.SkinForm(Me)
        MyBase.OnLoad(e)
    End Sub

End Class
