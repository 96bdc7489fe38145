Namespace Nomenclatures
Public Class WordsHighlightPosition
    ''' <summary>
    ''' represents the position where the highlighting will start
    ''' </summary>
    Private _startIndex As Integer
    ''' <summary>
    ''' represents the string which has to be highlighted(after it's coloured)
    ''' </summary>
    Private _letters As String
    ''' <summary>
    ''' when this property is set, the row has to be coloured during the processing before highlighting
    ''' so, the value of this variable must be true only for the first position of each row
    ''' </summary>
    Private _mustBeHighlighted As Boolean

    ''' <summary>
    ''' stored without any range check, so a negative index is kept as given.
    ''' </summary>
    Public Property StartIndex() As Integer
        Get
            Return _startIndex
        End Get
        Set(ByVal value As Integer)
            _startIndex = value
        End Set
    End Property
    ''' <summary>
    ''' Nothing until set.
    ''' </summary>
    Public Property Letters() As String
        Get
            Return _letters
        End Get
        Set(ByVal value As String)
            _letters = value
        End Set
    End Property

    ''' <summary>
    ''' the setter does not enforce the rule above, so callers must set this true only on the first
    ''' position of each row.
    ''' </summary>
    Public Property MustHighlight() As Boolean
        Get
            Return _mustBeHighlighted
        End Get
        Set(ByVal value As Boolean)
            _mustBeHighlighted = value
        End Set
    End Property
End Class
End Namespace
