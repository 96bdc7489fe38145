Public Class MIButton
    Inherits Button

    ''' <summary>
    ''' Marks a button that stands beside a combo box.
    ''' </summary>
    Public Property IsComboButton() As Boolean

End Class

Public Class MITouchButton
    Inherits Button

    Public Property Trimming() As StringTrimming = StringTrimming.None

End Class

Public Class MILabel
    Inherits Label
End Class

Public Class MIComboBox
    Inherits ComboBox

    ''' <summary>
    ''' As on Windows, a list that the system draws keeps its font's item height: under Mono the
    ''' designers' smaller ItemHeight leaves the drop-down list's items without their text.
    ''' </summary>
    Public Shadows Property ItemHeight() As Integer
        Get
            Return MyBase.ItemHeight
        End Get
        Set(ByVal value As Integer)
            If DrawMode <> DrawMode.Normal Then MyBase.ItemHeight = value
        End Set
    End Property

End Class

Public Class MICheckBox
    Inherits CheckBox
End Class

Public Class MIRadioButton
    Inherits RadioButton
End Class

Public Class MIGroupBox
    Inherits GroupBox
End Class

Public Class MIPanel
    Inherits Panel
End Class

Public Class MISplitter
    Inherits Splitter
End Class

Public Class MITabControl
    Inherits TabControl
End Class
