''' <summary>
''' Grid of the nomenclature lists. Its columns are always made by the forms; every type selects
''' whole rows, and all but General are read-only.
''' </summary>
Public Class MIDataGridView
    Inherits DataGridView

    Public Enum DataGridViewType
        General
        List
        Locator
        [ReadOnly]
    End Enum

    Private m_Type As DataGridViewType = DataGridViewType.General

    Public Sub New()
        MyBase.New()
        AutoGenerateColumns = False
        SelectionMode = DataGridViewSelectionMode.FullRowSelect
    End Sub

    Public Property Type() As DataGridViewType
        Get
            Return m_Type
        End Get
        Set(ByVal value As DataGridViewType)
            m_Type = value
            If value <> DataGridViewType.General Then
                [ReadOnly] = True
            End If
        End Set
    End Property

End Class

Public Class MIDataGridViewTextBoxColumn
    Inherits DataGridViewTextBoxColumn
End Class
