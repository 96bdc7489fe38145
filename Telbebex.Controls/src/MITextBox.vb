Public Class MITextBox
    Inherits TextBox

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal container As IContainer)
        MyClass.New()
        container.Add(Me)
    End Sub

    Public Property BrowseButton() As Boolean

    Public Property Browse_Button() As Button

    ''' <summary>
    ''' Hint text for the empty box.
    ''' </summary>
    Public Property Cue() As String

    Public Property EnableEmpty() As Boolean

    Public Property IsOperational() As Boolean

    ''' <summary>
    ''' Takes only digits, the decimal point, the comma and the minus sign, besides control keys.
    ''' </summary>
    Public Property NumbersOnly() As Boolean

    ''' <summary>
    ''' Enter in a multi-line box breaks the line with CR LF, as on Windows; Mono's box would put a
    ''' plain LF, which the callers' vbCrLf never finds.
    ''' </summary>
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        If NumbersOnly AndAlso Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse ".,-".IndexOf(e.KeyChar) >= 0) Then
            e.Handled = True
        ElseIf Multiline AndAlso Not [ReadOnly] AndAlso e.KeyChar = ControlChars.Cr Then
            SelectedText = vbCrLf
            e.Handled = True
        End If
        MyBase.OnKeyPress(e)
    End Sub

End Class
