Namespace WarehousePro.Entities
Public Class VATGroup
  ''' <summary>
  ''' Stays True until a loader sets it to False for rows read from the database.
  ''' </summary>
  Private _isNew As Boolean = True
  Private _vatGroupID As Integer
  Private _code As String = String.Empty
  Private _name As String = String.Empty
  Private _vatValue As Double

  Public Property IsNew() As Boolean
    Get
      Return _isNew
    End Get
    Set(ByVal value As Boolean)
      _isNew = value
    End Set
  End Property

  Public Property VATGroupID() As Integer
    Get
      Return _vatGroupID
    End Get
    Set(ByVal value As Integer)
      _vatGroupID = value
    End Set
  End Property

  Public Property Code() As String
    Get
      Return _code
    End Get
    Set(ByVal value As String)
      _code = value
    End Set
  End Property

  Public Property Name() As String
    Get
      Return _name
    End Get
    Set(ByVal value As String)
      _name = value
    End Set
  End Property

  Public Property VATValue() As Double
    Get
      Return _vatValue
    End Get
    Set(ByVal value As Double)
      _vatValue = value
    End Set
  End Property

  ''' <summary>
  ''' Returns a fresh instance on each call, with IsNew True, ID 0 and a zero VAT value;
  ''' GetDefaultVATGroup falls back to it when no row is found.
  ''' </summary>
  Public Shared ReadOnly Property Empty() As VATGroup
    Get
      Return New VATGroup With {.Name = String.Empty, .VATValue = 0}
    End Get
  End Property
End Class
End Namespace
