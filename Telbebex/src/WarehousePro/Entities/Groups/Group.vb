' Plain data holder for a goods group's ID, code, name and a new-record flag, with no logic of its
' own.
Namespace WarehousePro.Entities.Groups
    Public Class Group

        ''' <summary>
        ''' Shared constant that this class never assigns to Code; a new Group's Code starts as
        ''' Nothing.
        ''' </summary>
        Public Const DEFAULTGROUPCODE As String = "-1"

        Dim _groupID As Integer
        Dim _groupCode As String
        Dim _groupName As String
        Dim _isNew As Boolean

        Public Property GroupID() As Integer
            Get
                Return _groupID
            End Get
            Set(value As Integer)
                _groupID = value
            End Set
        End Property

        Public Property Code() As String
            Get
                Return _groupCode
            End Get
            Set(value As String)
                _groupCode = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return _groupName
            End Get
            Set(value As String)
                _groupName = value
            End Set
        End Property

        ''' <summary>
        ''' Only stored here; nothing in this class sets or reads it.
        ''' </summary>
        Public Property IsNew() As Boolean
            Get
                Return _isNew
            End Get
            Set(value As Boolean)
                _isNew = value
            End Set
        End Property


    End Class
End Namespace
