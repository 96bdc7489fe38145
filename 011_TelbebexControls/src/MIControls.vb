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
