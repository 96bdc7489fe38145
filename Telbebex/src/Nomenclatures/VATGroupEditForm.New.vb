Namespace Nomenclatures
Partial Public Class VATGroupEditForm
    Inherits NomenclaturesEditForm

    ''' <summary>
    ''' The edit form of vatGroupClass's current VAT group (edit) or of a new VAT group.
    ''' </summary>
    Public Sub New(ByVal vatGroupClass As VATGroup, ByVal groupsClass As Groups, ByVal edit As Boolean)
        MyBase.New(vatGroupClass, groupsClass, edit)
        InitializeComponent()
        m_VATGroup = vatGroupClass
    End Sub

End Class
End Namespace
