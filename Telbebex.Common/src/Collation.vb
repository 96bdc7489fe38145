''' <summary>
''' Checks of the users' codes, names and passwords as they are typed.
''' </summary>
Public Module Collation

    ''' <summary>
    ''' Under regulation N-18 an operator's code is a number (digits only, not all zeros);
    ''' otherwise any code passes.
    ''' </summary>
    Public Function Regulation18ValidateUserCode(ByVal isRegulation18 As Boolean, ByVal code As String) As Boolean
        If Not isRegulation18 Then Return True
        code = If(code, String.Empty).Trim()
        Return code <> String.Empty AndAlso code.All(AddressOf Char.IsDigit) AndAlso code.TrimStart("0"c) <> String.Empty
    End Function

    ''' <summary>
    ''' Under regulation N-18 an operator's name says who the operator is: it holds a letter.
    ''' </summary>
    Public Function Regulation18ValidateUserName(ByVal isRegulation18 As Boolean, ByVal name As String) As Boolean
        If Not isRegulation18 Then Return True
        Return If(name, String.Empty).Any(AddressOf Char.IsLetter)
    End Function

    ''' <summary>
    ''' Shows the password's strength in the three bars: one point each for eight or more
    ''' characters, a digit, upper and lower case letters together, and a character that is neither;
    ''' any password shows the low bar, two points the middle one too, four the high one.
    ''' </summary>
    Public Sub ValidatePasswordStrength(ByVal password As String, ByVal low As Control, ByVal middle As Control, ByVal high As Control)
        password = If(password, String.Empty)
        Dim score As Integer = 0
        If password.Length >= 8 Then score += 1
        If password.Any(AddressOf Char.IsDigit) Then score += 1
        If password.Any(AddressOf Char.IsUpper) AndAlso password.Any(AddressOf Char.IsLower) Then score += 1
        If password.Any(Function(c) Not Char.IsLetterOrDigit(c)) Then score += 1
        low.Visible = password.Length > 0
        middle.Visible = password.Length > 0 AndAlso score >= 2
        high.Visible = password.Length > 0 AndAlso score >= 4
    End Sub

End Module
