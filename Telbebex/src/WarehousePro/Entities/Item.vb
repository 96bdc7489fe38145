' Defines Item, an in-memory record of one stock good, and ItemsDBL, which inserts such a record
' as a row of the goods table through the dbApp Database. AddItem turns an Item into a positional
' parameter array whose order must match the column list of its INSERT statement, and several
' properties are stored under differently named columns. The Name and Measure1 setters fill
' PrintName and Measure2 while those are still empty, so the order in which properties are
' assigned decides the stored values.
Imports Telbebex.Data
Imports Telbebex.Common

Namespace WarehousePro.Entities

Public Class ItemsDBL
    Dim SQL As String
    Dim _dbApp As Database
    Dim _dbrepl As Database
    Dim _config As Setup.Configuration

    Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Setup.Configuration)
        _dbApp = dbApp
        _dbrepl = dbRepl
        _config = cfg
    End Sub

#Region "CRUD Operations"
    ''' <summary>
    ''' Inserts one row with 32 columns, binding itemObj's values by position; adding a column means
    ''' adding a ? marker and an array entry at the same position in both lists.
    ''' </summary>
    Sub AddItem(ByVal itemObj As Item, Optional ByVal closeConnection As Boolean = True)
        SQL = "INSERT INTO goods (Code, Name, Name2, Barcode1, Barcode2, Barcode3, Catalog1, Catalog2, Catalog3, " & _
              "Measure1, Measure2, Ratio, PriceIn, PriceOut1, PriceOut2, PriceOut3, PriceOut4, " & _
              "PriceOut5, PriceOut6, PriceOut7, PriceOut8, PriceOut9, PriceOut10, MinQtty, NormalQtty, " & _
              "Description, Type, IsRecipe, TaxGroup, IsVeryUsed, GroupID, [Deleted]) VALUES (?, ?, ?, ?, ?, ?, " & _
              "?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"

        ' Type is sent as its enum's integer value, and IsRecipe as CInt of a Boolean, which in
        ' Visual Basic gives -1 for True and 0 for False.
        Dim itemColl As Object()
        With itemObj
            ' Properties map to columns as follows: PrintName to Name2, UnitPrice to PriceIn,
            ' WholesalePrice and RetailPrice to PriceOut1 and PriceOut2, PriceGroup1 through
            ' PriceGroup8 to PriceOut3 through PriceOut10, VATGroupID to TaxGroup, Priority to
            ' IsVeryUsed and Disabled to Deleted.
            itemColl = New Object() {
                .Code, _
                .Name, _
                .PrintName, _
                .Barcode1, _
                .Barcode2, _
                .Barcode3, _
                .Catalog1, _
                .Catalog2, _
                .Catalog3, _
                .Measure1, _
                .Measure2, _
                .Ratio, _
                .UnitPrice, _
                .WholesalePrice, _
                .RetailPrice, _
                .PriceGroup1, _
                .PriceGroup2, _
                .PriceGroup3, _
                .PriceGroup4, _
                .PriceGroup5, _
                .PriceGroup6, _
                .PriceGroup7, _
                .PriceGroup8, _
                .MinQtty, _
                .NormalQtty, _
                .Description, _
                CInt(.Type), _
                CInt(.IsRecipe), _
                .VATGroupID, _
                .Priority, _
                .GroupID, _
                .Disabled}
        End With

        ' closeConnection is True by default and selects ExecuteNonQuery; False sends the same
        ' statement and parameters to ExecuteNonQuerySpecial instead.
        If closeConnection Then
            _dbApp.ExecuteNonQuery(SQL, itemColl)
        Else
            _dbApp.ExecuteNonQuerySpecial(SQL, itemColl)
        End If

    End Sub

#End Region

End Class

''' <summary>
''' Property bag whose field initializers set the values an unassigned Item is inserted with, for
''' example Ratio 1, VATGroupID 1, GroupID -1 and Disabled 0.
''' </summary>
Public Class Item

#Region "Variables and Properties"

    Private _code As String = String.Empty
    Property Code() As String
        Get
            Return _code
        End Get
        Set(value As String)
            _code = value
        End Set
    End Property

    Private _name As String = String.Empty
    Public Property Name() As String
        Get
            Return _name
        End Get
        Set(value As String)
            _name = value
            ' _printName starts as Nothing, which Visual Basic's string = treats as equal to
            ' String.Empty, so the first non-empty Name is copied to PrintName. Later Name changes
            ' leave it alone: Name = "Bolt" then Name = "Nut" leaves PrintName "Bolt". Setting
            ' PrintName after Name overrides the copy, and setting it before Name keeps it.
            If PrintName = String.Empty Then
                PrintName = value
            End If
        End Set
    End Property

    Private _barcode1 As String = String.Empty
    Property Barcode1() As String
        Get
            Return _barcode1
        End Get
        Set(value As String)
            _barcode1 = value
        End Set
    End Property

    Private _barcode2 As String = String.Empty
    Property Barcode2() As String
        Get
            Return _barcode2
        End Get
        Set(value As String)
            _barcode2 = value
        End Set
    End Property

    Private _barcode3 As String = String.Empty
    Property Barcode3() As String
        Get
            Return _barcode3
        End Get
        Set(value As String)
            _barcode3 = value
        End Set
    End Property

    Private _catalog1 As String = String.Empty
    Property Catalog1() As String
        Get
            Return _catalog1
        End Get
        Set(value As String)
            _catalog1 = value
        End Set
    End Property

    Private _catalog2 As String = String.Empty
    Property Catalog2() As String
        Get
            Return _catalog2
        End Get
        Set(value As String)
            _catalog2 = value
        End Set
    End Property

    Private _catalog3 As String = String.Empty
    Property Catalog3() As String
        Get
            Return _catalog3
        End Get
        Set(value As String)
            _catalog3 = value
        End Set
    End Property

    Private _measure1 As String = String.Empty
    Property Measure1() As String
        Get
            Return _measure1
        End Get
        Set(value As String)
            _measure1 = value
            ' Same rule as for Name: Measure2 takes the first non-empty Measure1 and then keeps it
            ' unless set directly. For example, Measure1 = "box" then Measure1 = "pcs" leaves
            ' Measure2 "box".
            If Measure2 = String.Empty Then
                Measure2 = value
            End If
        End Set
    End Property

    Private _measure2 As String = String.Empty
    Property Measure2() As String
        Get
            Return _measure2
        End Get
        Set(value As String)
            _measure2 = value
        End Set
    End Property

    Private _ratio As Double = 1
    Property Ratio() As Double
        Get
            Return _ratio
        End Get
        Set(value As Double)
            _ratio = value
        End Set
    End Property

    Private _unitPrice As Double = 0
    Property UnitPrice() As Double
        Get
            Return _unitPrice
        End Get
        Set(value As Double)
            _unitPrice = value
        End Set
    End Property

    Private _wholesalePrice As Double = 0
    Property WholesalePrice() As Double
        Get
            Return _wholesalePrice
        End Get
        Set(value As Double)
            _wholesalePrice = value
        End Set
    End Property

    Private _retailPrice As Double = 0
    Property RetailPrice() As Double
        Get
            Return _retailPrice
        End Get
        Set(value As Double)
            _retailPrice = value
        End Set
    End Property

    Private _priceGroup1 As Double = 0
    Property PriceGroup1() As Double
        Get
            Return _priceGroup1
        End Get
        Set(value As Double)
            _priceGroup1 = value
        End Set
    End Property

    Private _priceGroup2 As Double = 0
    Property PriceGroup2() As Double
        Get
            Return _priceGroup2
        End Get
        Set(value As Double)
            _priceGroup2 = value
        End Set
    End Property

    Private _priceGroup3 As Double = 0
    Property PriceGroup3() As Double
        Get
            Return _priceGroup3
        End Get
        Set(value As Double)
            _priceGroup3 = value
        End Set
    End Property

    Private _priceGroup4 As Double = 0
    Property PriceGroup4() As Double
        Get
            Return _priceGroup4
        End Get
        Set(value As Double)
            _priceGroup4 = value
        End Set
    End Property

    Private _priceGroup5 As Double = 0
    Property PriceGroup5() As Double
        Get
            Return _priceGroup5
        End Get
        Set(value As Double)
            _priceGroup5 = value
        End Set
    End Property

    Private _priceGroup6 As Double = 0
    Property PriceGroup6() As Double
        Get
            Return _priceGroup6
        End Get
        Set(value As Double)
            _priceGroup6 = value
        End Set
    End Property

    Private _priceGroup7 As Double = 0
    Property PriceGroup7() As Double
        Get
            Return _priceGroup7
        End Get
        Set(value As Double)
            _priceGroup7 = value
        End Set
    End Property

    Private _priceGroup8 As Double = 0
    Property PriceGroup8() As Double
        Get
            Return _priceGroup8
        End Get
        Set(value As Double)
            _priceGroup8 = value
        End Set
    End Property

    Private _minQtty As Double = 0
    Property MinQtty() As Double
        Get
            Return _minQtty
        End Get
        Set(value As Double)
            _minQtty = value
        End Set
    End Property

    Private _normalQtty As Double = 0
    Property NormalQtty() As Double
        Get
            Return _normalQtty
        End Get
        Set(value As Double)
            _normalQtty = value
        End Set
    End Property

    Private _description As String = String.Empty
    Property Description() As String
        Get
            Return _description
        End Get
        Set(value As String)
            _description = value
        End Set
    End Property

    ''' <summary>
    ''' Has no initializer, so it holds the enum's zero value until set, and AddItem stores it as
    ''' that integer.
    ''' </summary>
    Private _type As CommonModule.GoodType
    Property Type() As CommonModule.GoodType
        Get
            Return _type
        End Get
        Set(value As CommonModule.GoodType)
            _type = value
        End Set
    End Property

    Private _isRecipe As Boolean = False
    Property IsRecipe() As Boolean
        Get
            Return _isRecipe
        End Get
        Set(value As Boolean)
            _isRecipe = value
        End Set
    End Property

    Private _vatGroupID As Integer = 1
    Property VATGroupID() As Integer
        Get
            Return _vatGroupID
        End Get
        Set(value As Integer)
            _vatGroupID = value
        End Set
    End Property


    Private _priority As Integer = 0
    Property Priority() As Integer
        Get
            Return _priority
        End Get
        Set(value As Integer)
            _priority = value
        End Set
    End Property

    ''' <summary>
    ''' Stays -1 until assigned, and AddItem writes whatever value is here into GroupID without
    ''' checking it.
    ''' </summary>
    Private _groupID As Integer = -1
    Property GroupID() As Integer
        Get
            Return _groupID
        End Get
        Set(value As Integer)
            _groupID = value
        End Set
    End Property

    ''' <summary>
    ''' This is an Integer here, unlike the Boolean in Currency, and AddItem writes it unchanged
    ''' into the Deleted column.
    ''' </summary>
    Private _disabled As Integer
    Property Disabled() As Integer
        Get
            Return _disabled
        End Get
        Set(value As Integer)
            _disabled = value
        End Set
    End Property

    ''' <summary>
    ''' Left as Nothing rather than String.Empty, unlike the other string fields; the Name setter
    ''' depends on string comparison treating Nothing as empty. If Name is never set, PrintName
    ''' stays Nothing when passed for Name2.
    ''' </summary>
    Private _printName As String
    Property PrintName() As String
        Get
            Return _printName
        End Get
        Set(value As String)
            _printName = value
        End Set
    End Property
#End Region

End Class
End Namespace
