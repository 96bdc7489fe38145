' Event argument that carries one Partner to handlers; the Partner can be set only through the
' constructor because the property setter is private.
Namespace WarehousePro.Entities
    Public Class PartnerEventArgs
        Inherits System.EventArgs

        Private _partnerData As Partner
        Public Property PartnerData() As Partner
            Get
                Return _partnerData
            End Get
            Private Set(ByVal value As Partner)
                _partnerData = value
            End Set
        End Property

        Public Sub New(ByVal partnerObj As Partner)
            Me.PartnerData = partnerObj
        End Sub

    End Class
End Namespace
