''' <summary>
''' The server or the database can't be reached.
''' </summary>
Public Class DatabaseConnectionException
    Inherits Exception

    Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' The server has no room left for the data.
''' </summary>
Public Class DatabaseNoSpaceException
    Inherits Exception

    Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' A table of the database is damaged.
''' </summary>
Public Class DatabaseCorruptedException
    Inherits Exception

    Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' A replicated database ran out of its range of IDs.
''' </summary>
Public Class ReplicationIdentityRangeException
    Inherits Exception

    Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
        MyBase.New(message, inner)
    End Sub
End Class

''' <summary>
''' A trigger refused the change with a message for the user.
''' </summary>
Public Class DatabaseTriggerMessageException
    Inherits Exception

    Public Sub New(ByVal message As String, Optional ByVal inner As Exception = Nothing)
        MyBase.New(message, inner)
    End Sub
End Class
