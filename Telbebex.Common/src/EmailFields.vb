''' <summary>
''' One e-mail waiting in CommonModule.EmailQueue: the subject, the body and the attached document.
''' </summary>
Public Class EmailFields
    Implements ICloneable

    Public Subject As String = String.Empty
    Public Body As String = String.Empty
    Public AttachmentFileName As String = String.Empty
    Public AttachmentStream As IO.MemoryStream
    Public IsMessageBox As Boolean

    Public Function Clone() As Object Implements ICloneable.Clone
        Return MemberwiseClone()
    End Function

End Class
