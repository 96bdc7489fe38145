Imports Telbebex.Common
Imports Telbebex.Data

Partial Public Class Configuration

    Private m_AllowSpecialSymbols As Boolean

    ''' <summary>
    ''' Whether codes, names and barcodes may hold characters beyond letters, digits and the usual
    ''' separators; off unless the session turns it on.
    ''' </summary>
    Public Property AllowSpecialSymbols() As Boolean
        Get
            Return m_AllowSpecialSymbols
        End Get
        Set(ByVal value As Boolean)
            m_AllowSpecialSymbols = value
        End Set
    End Property

    ''' <summary>
    ''' Bulgaria's sales software regulation N-18 is in force: records once made stay, so the
    ''' nomenclatures are hidden rather than deleted.
    ''' </summary>
    Public ReadOnly Property isRegulation18() As Boolean
        Get
            Return Country = TCountry.Bulgaria
        End Get
    End Property

    ''' <summary>
    ''' The level of the user; a user not in the table counts as the lowest level.
    ''' </summary>
    Public Function GetActiveUserLevelAsUserLevel(ByVal db As Database, ByVal userID As Integer) As UserLevel
        Dim level As Object = db.ExecuteScalar("SELECT UserLevel FROM users WHERE ID = ?", userID)
        If level Is Nothing OrElse IsDBNull(level) Then Return UserLevel.User
        Return CType(CInt(level), UserLevel)
    End Function

    ''' <summary>
    ''' The price group the object sells at, which is the one its users may change.
    ''' </summary>
    Public Function GetLockedObjectPriceGroup(ByVal db As Database, ByVal objectID As Integer) As GoodPriceGroup
        Dim priceGroup As Object = db.ExecuteScalar("SELECT PriceGroup FROM objects WHERE ID = ?", objectID)
        If priceGroup Is Nothing OrElse IsDBNull(priceGroup) Then Return GoodPriceGroup.NotSet
        Return CType(CInt(priceGroup), GoodPriceGroup)
    End Function

End Class
