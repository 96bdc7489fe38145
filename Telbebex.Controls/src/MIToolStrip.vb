''' <summary>
''' Gives menus a plain MIToolStripMenuItem subclass and a host that places a new MITextBox in a
''' strip, exposing it typed through TextBox.
''' </summary>
Public Class MIToolStripMenuItem
    Inherits ToolStripMenuItem
End Class

''' <summary>
''' A menu item holding an MITextBox.
''' </summary>
Public Class MIToolStripTextBox
    Inherits ToolStripControlHost

    Public Sub New(ByVal text As String)
        MyBase.New(New MITextBox())
        Me.Text = text
    End Sub

    Public ReadOnly Property TextBox() As MITextBox
        Get
            Return CType(Control, MITextBox)
        End Get
    End Property

End Class
