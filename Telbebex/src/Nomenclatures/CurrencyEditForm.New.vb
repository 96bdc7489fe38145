Namespace Nomenclatures
Partial Public Class CurrencyEditForm
    Inherits NomenclaturesEditForm

    ''' <summary>
    ''' The edit form of currencyClass's current currency (edit) or of a new currency.
    ''' </summary>
    Public Sub New(ByVal currencyClass As Currency, ByVal groupsClass As Groups, ByVal edit As Boolean)
        MyBase.New(currencyClass, groupsClass, edit)
        InitializeComponent()
        m_Currency = currencyClass
        AddHandler tbCurrRate.LostFocus, AddressOf TbCurrRate_LostFocus
    End Sub

End Class
End Namespace
