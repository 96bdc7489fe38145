''' <summary>
''' The rows of a report result handed on to make an operation from them.
''' </summary>
Public Class ImportOperationTable
    Inherits DataTable
End Class

''' <summary>
''' Reworks the table a report returns before it is shown.
''' </summary>
Public Interface IDataTablePostProcessor
End Interface
