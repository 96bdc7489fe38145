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

    ''' <summary>
    ''' The rows, counted as the forms count them: the None filter stands for every row (Mono's
    ''' own collection counts none for it).
    ''' </summary>
    Public Shadows ReadOnly Property Rows() As MIDataGridViewRowCollection
        Get
            Return CType(MyBase.Rows, MIDataGridViewRowCollection)
        End Get
    End Property

    Private m_List As IBindingList

    Protected Overrides Sub OnDataSourceChanged(ByVal e As EventArgs)
        MyBase.OnDataSourceChanged(e)
        If m_List IsNot Nothing Then RemoveHandler m_List.ListChanged, AddressOf List_ListChanged
        m_List = TryCast(DataSource, IBindingList)
        If m_List IsNot Nothing Then AddHandler m_List.ListChanged, AddressOf List_ListChanged
    End Sub

    ''' <summary>
    ''' A row added to an empty list becomes the current one, as the list's position says (Mono's
    ''' grid leaves no current row then).
    ''' </summary>
    Private Sub List_ListChanged(ByVal sender As Object, ByVal e As ListChangedEventArgs)
        If e.ListChangedType <> ListChangedType.ItemAdded OrElse Not IsHandleCreated Then Exit Sub
        Dim column As DataGridViewColumn = Columns.Cast(Of DataGridViewColumn)().FirstOrDefault(Function(c) c.Visible)
        If CurrentCell Is Nothing AndAlso column IsNot Nothing AndAlso BindingContext IsNot Nothing AndAlso DataSource IsNot Nothing Then
            Dim position As Integer = BindingContext(DataSource, DataMember).Position
            If position >= 0 AndAlso position < MyBase.Rows.Count Then CurrentCell = MyBase.Rows(position).Cells(column.Index)
        End If
    End Sub

    ''' <summary>
    ''' Set while the grid still holds a row that its list has deleted: Mono's grid moves the current
    ''' cell before it takes the row away, onto rows the list no longer holds, so the move is told
    ''' once the row is gone.
    ''' </summary>
    Private m_Deleting As Boolean

    Protected Overrides Sub OnCurrentCellChanged(ByVal e As EventArgs)
        m_Deleting = m_List IsNot Nothing AndAlso MyBase.Rows.Count > m_List.Count
        If Not m_Deleting Then MyBase.OnCurrentCellChanged(e)
    End Sub

    Protected Overrides Sub OnRowsRemoved(ByVal e As DataGridViewRowsRemovedEventArgs)
        MyBase.OnRowsRemoved(e)
        If m_Deleting Then OnCurrentCellChanged(EventArgs.Empty)
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso m_List IsNot Nothing Then RemoveHandler m_List.ListChanged, AddressOf List_ListChanged
        MyBase.Dispose(disposing)
    End Sub

    Protected Overrides Function CreateRowsInstance() As DataGridViewRowCollection
        Return New MIDataGridViewRowCollection(Me)
    End Function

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

Public Class MIDataGridViewRowCollection
    Inherits DataGridViewRowCollection

    Public Sub New(ByVal owner As DataGridView)
        MyBase.New(owner)
    End Sub

    Public Shadows Function GetRowCount(ByVal includeFilter As DataGridViewElementStates) As Integer
        If includeFilter = DataGridViewElementStates.None Then Return Count
        Return MyBase.GetRowCount(includeFilter)
    End Function

End Class

Public Class MIDataGridViewTextBoxColumn
    Inherits DataGridViewTextBoxColumn
End Class
