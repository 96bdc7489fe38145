Imports Telbebex.Common

Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits NomenclaturesEditForm

    ''' <summary>
    ''' The edit form of goodsClass's current good (edit) or of a new good in its group.
    ''' </summary>
    Public Sub New(ByVal goodsClass As Goods, ByVal groupsClass As Groups, ByVal edit As Boolean)
        ' The base constructor stores the shared Goods and Groups and picks Add or Edit. For a new
        ' good it also zeroes the ID of the current record before InitializeComponent runs.
        MyBase.New(goodsClass, groupsClass, edit)
        InitializeComponent()
        ' Keeps its own references to the same objects the base holds, so code in this class can
        ' use them.
        m_Good = goodsClass
        m_Groups = groupsClass

        ' The completion handler is attached as soon as the client is created.
        client = New ClubTelbebexClient()
        AddHandler client.ClubRequestCompleted, AddressOf OnGetSingleItemCompleted

        ' All ten price boxes and both quantity boxes share one LostFocus handler.
        AddHandler tbPriceOut1.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut2.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut3.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut4.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut5.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut6.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut7.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut8.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut9.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbPriceOut10.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbNominalQtty.LostFocus, AddressOf TextBox_LostFocus
        AddHandler tbMinQtty.LostFocus, AddressOf TextBox_LostFocus

        ' The lists are filled here, before OnLoad runs InitFormControls, SerializationRestore and
        ' FillEditFields. That order lets those later steps select values in lists that are
        ' already filled.
        FillBaseMeasureCombo(cbMeasure1, 0)
        FillExtraMeasureCombo(cbMeasure2, 0)
        FillTypeCombo(0)
        FillVATCombo(0)
        FillStateCombo()
        SetPermissions()
    End Sub

End Class
End Namespace
