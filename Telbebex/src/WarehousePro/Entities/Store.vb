' Holds a store's editable fields before StoreDBL inserts them into the objects table. The
' constructor sets defaults, and assigning Name also fills PrintName while PrintName is still
' empty.
Imports Telbebex.Common.CommonModule

Namespace WarehousePro.Entities
    Public Class Store
        Dim _code As String
        Dim _name As String
        Dim _priceGroup As GoodPriceGroup
        Dim _priority As Integer
        Dim _groupID As Integer
        Dim _disabled As Boolean
        Dim _printName As String

        ''' <summary>
        ''' The defaults are price group 1, priority 0, group -1, and empty code and print name.
        ''' Name starts as Nothing and Disabled as False.
        ''' </summary>
        Public Sub New()
            _code = String.Empty
            _priceGroup = 1
            _priority = 0
            _groupID = -1
            _printName = String.Empty
        End Sub

        Public Property Code() As String
            Get
                Return _code
            End Get
            Set(value As String)
                _code = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _name
            End Get
            Set(value As String)
                _name = value
                ' Only the first non-empty Name is copied, e.g. setting Name to "Bar" and then
                ' "Hall" leaves PrintName as "Bar". A Nothing PrintName also compares equal to
                ' String.Empty here.
                If PrintName = String.Empty Then
                    PrintName = value
                End If
            End Set
        End Property

        Public Property PriceGroup() As GoodPriceGroup
            Get
                Return _priceGroup
            End Get
            Set(value As GoodPriceGroup)
                _priceGroup = value
            End Set
        End Property

        Public Property Priority() As Integer
            Get
                Return _priority
            End Get
            Set(value As Integer)
                _priority = value
            End Set
        End Property

        Public Property GroupID() As Integer
            Get
                Return _groupID
            End Get
            Set(value As Integer)
                _groupID = value
            End Set
        End Property


        Public Property Disabled() As Boolean
            Get
                Return _disabled
            End Get
            Set(value As Boolean)
                _disabled = value
            End Set
        End Property

        Public Property PrintName() As String
            Get
                Return _printName
            End Get
            Set(value As String)
                _printName = value
            End Set
        End Property

    End Class
End Namespace
