''' <summary>
''' Base form of the program's windows: a localizable form that takes the current skin when it loads.
''' </summary>
Public Class MIForm
    Inherits MILocalizableForm

    Private m_Modal As Boolean

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        SkinManager.SkinForm(Me)
        m_Modal = Modal
        MyBase.OnLoad(e)
    End Sub

    ''' <summary>
    ''' Mono learns a dialog's owner from the window manager, and without one (Xvfb) gives the focus
    ''' back to no window when the dialog closes, so the keys go nowhere. The form below it gets the
    ''' focus back on its active control, as on Windows.
    ''' </summary>
    Protected Overrides Sub OnHandleDestroyed(ByVal e As EventArgs)
        MyBase.OnHandleDestroyed(e)
        If m_Modal Then FocusFormBelow(Me)
    End Sub

    Friend Shared Sub FocusFormBelow(ByVal dialog As Form)
        Dim below As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) f IsNot dialog AndAlso f.Visible)
        If dialog.Owner Is Nothing AndAlso below IsNot Nothing AndAlso below.ActiveControl IsNot Nothing Then below.ActiveControl.Focus()
    End Sub

End Class
