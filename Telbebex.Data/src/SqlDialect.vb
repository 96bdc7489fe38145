Imports System.Text

''' <summary>
''' Rewrites the SQL Server forms that the program's SQL uses and MySQL lacks: [name] quoting,
''' N'text', SELECT TOP n, ISNULL(a, b), IIF, GETDATE(), LEN, IsNumeric(x), CAST(x AS float) (a
''' double there), WITH (NOLOCK), 'dd.MM.yyyy' dates (and times), SET DATEFORMAT, ALTER COLUMN with
''' a type and the server's list of databases (master.dbo.sysdatabases). Other text inside quotes is
''' left as it is.
''' </summary>
Friend Class SqlDialect

    ''' <summary>
    ''' Marks the parenthesis of an IsNumeric call, which closes as a REGEXP test of a number.
    ''' </summary>
    Private Const IsNumericMark As String = "IsNumeric"
    ''' <summary>
    ''' A MySQL string literal for REGEXP. It allows optional spaces, an optional sign, digits with
    ''' an optional point or a point followed by digits, an optional exponent and optional spaces,
    ''' so ' -1.5e3 ' matches while '1,5' and '' do not.
    ''' </summary>
    Private Const NumberPattern As String = "'^[[:space:]]*[-+]?([0-9]+[.]?[0-9]*|[.][0-9]+)([eE][-+]?[0-9]+)?[[:space:]]*$'"
    ''' <summary>
    ''' A 'dd.MM.yyyy' date literal, with or without its 'HH:mm:ss' time, which SQL Server
    ''' (dateformat dmy) takes for a date and MySQL refuses; it is written 'yyyy-MM-dd'.
    ''' </summary>
    Private Shared ReadOnly DayMonthYear As New RegularExpressions.Regex("^'(\d{2})\.(\d{2})\.(\d{4})( \d{2}:\d{2}(:\d{2})?)?'$")

    ''' <summary>
    ''' Text is a '...' or "..." literal and Quoted a backtick name (a [name] is turned into one).
    ''' Word is a run of letters, digits, _, @ or $, Space is a run of white space, and Symbol is
    ''' any other single character.
    ''' </summary>
    Private Enum TokenKind
        Text
        Quoted
        Word
        Space
        Symbol
    End Enum

    Private Class Token
        Public Kind As TokenKind
        Public Value As String

        Public Sub New(ByVal kind As TokenKind, ByVal value As String)
            Me.Kind = kind
            Me.Value = value
        End Sub
    End Class

    ''' <summary>
    ''' One pass over the tokens writes each token, or its MySQL form, to output. The TOP and
    ''' CONVERT branches edit the token list ahead of i, so those tokens are met already changed.
    ''' limits holds one entry per open parenthesis above an entry for the statement; each entry is
    ''' Nothing, a TOP count written as LIMIT when that level ends, or IsNumericMark.
    ''' </summary>
    Public Shared Function ToMySql(ByVal sql As String) As String
        Dim tokens As List(Of Token) = Tokenize(sql)
        Dim output As New StringBuilder
        Dim limits As New Stack(Of String)
        ' The statement-level entry. A ')' pops only while another entry lies above it, and ';'
        ' and the end of the text pop it to write its LIMIT.
        limits.Push(Nothing)
        ' Set by ISNUMERIC so that the next '(' pushes IsNumericMark instead of Nothing.
        Dim isNumericCall As Boolean = False
        Dim i As Integer = 0
        While i < tokens.Count
            Dim t As Token = tokens(i)
            If t.Kind = TokenKind.Word Then
                Dim word As String = t.Value.ToUpperInvariant()
                Dim nextIndex As Integer = SkipSpace(tokens, i + 1)
                Dim isCall As Boolean = nextIndex < tokens.Count AndAlso tokens(nextIndex).Value = "("
                ' N is dropped only when a literal follows it with no space, so N'abc' becomes
                ' 'abc' while a name N, or N 'abc', stays.
                If word = "N" AndAlso i + 1 < tokens.Count AndAlso tokens(i + 1).Kind = TokenKind.Text Then
                    i += 1
                    Continue While
                ElseIf word = "SELECT" Then
                    ' For SELECT TOP 5 a FROM t, j stops on TOP and k on 5; TOP, 5 and the spaces
                    ' after them are removed, giving SELECT a FROM t with 5 held as this level's
                    ' limit. DISTINCT is stepped over and kept. For TOP (5) the count is the token
                    ' after '(' and k moves onto ')'.
                    Dim j As Integer = nextIndex
                    If j < tokens.Count AndAlso tokens(j).Value.ToUpperInvariant() = "DISTINCT" Then j = SkipSpace(tokens, j + 1)
                    If j < tokens.Count AndAlso tokens(j).Value.ToUpperInvariant() = "TOP" Then
                        Dim k As Integer = SkipSpace(tokens, j + 1)
                        Dim count As String = tokens(k).Value
                        If count = "(" Then
                            count = tokens(k + 1).Value
                            k += 2
                        End If
                        ' Replaces the entry of the current level, so a TOP inside a parenthesised
                        ' subquery gets its LIMIT before that subquery's ')', not at the end of
                        ' the statement.
                        limits.Pop()
                        limits.Push(count)
                        tokens.RemoveRange(j, SkipSpace(tokens, k + 1) - j)
                    End If
                    output.Append(t.Value)
                ElseIf word = "SET" AndAlso nextIndex < tokens.Count AndAlso tokens(nextIndex).Value.ToUpperInvariant() = "DATEFORMAT" Then
                    ' How SQL Server reads dates; the 'dd.MM.yyyy' dates are rewritten for MySQL instead.
                    i = SkipSpace(tokens, SkipSpace(tokens, nextIndex + 1) + 1)
                    ' i resumes at the first token after the format word, e.g. the ';' of SET
                    ' DATEFORMAT dmy;, which is still written.
                    Continue While
                ElseIf word = "ALTER" AndAlso nextIndex < tokens.Count AndAlso tokens(nextIndex).Value.ToUpperInvariant() = "COLUMN" AndAlso _
                        Not {"SET", "DROP"}.Contains(tokens(SkipSpace(tokens, SkipSpace(tokens, nextIndex + 1) + 1)).Value.ToUpperInvariant()) Then
                    ' SQL Server changes a column's type with ALTER COLUMN, MySQL with MODIFY COLUMN.
                    output.Append("MODIFY")
                ElseIf word = "MASTER" AndAlso String.Concat(tokens.Skip(i).Take(5).Select(Function(x) x.Value)).ToUpperInvariant() = "MASTER.DBO.SYSDATABASES" Then
                    ' MySQL lists its databases in information_schema, beside its own system ones.
                    output.Append("(SELECT SCHEMA_NAME AS name FROM information_schema.SCHEMATA WHERE SCHEMA_NAME NOT IN ('mysql', 'information_schema', 'performance_schema', 'sys')) AS sysdatabases")
                    ' master, ., dbo, . and sysdatabases are five tokens, matched only when
                    ' written with no spaces between them.
                    i += 5
                    Continue While
                ElseIf isCall AndAlso word = "ISNULL" AndAlso CountArguments(tokens, nextIndex) = 2 Then
                    ' Only the two-argument form is renamed; the argument list that follows is
                    ' written unchanged.
                    output.Append("IFNULL")
                ElseIf isCall AndAlso word = "IIF" Then
                    output.Append("IF")
                ElseIf isCall AndAlso word = "GETDATE" Then
                    output.Append("NOW")
                ElseIf isCall AndAlso word = "CONVERT" AndAlso CountArguments(tokens, nextIndex) = 3 Then
                    ' The list is rewritten before its '(' is reached, so CONVERT(varchar, d, 104)
                    ' is read on as DATE_FORMAT( d, '%d.%m.%Y').
                    ConvertToDateFormat(tokens, nextIndex)
                    output.Append("DATE_FORMAT")
                ElseIf isCall AndAlso word = "LEN" Then
                    output.Append("CHAR_LENGTH")
                ElseIf isCall AndAlso word = "ISNUMERIC" Then
                    ' IsNumeric(x) becomes ((x) REGEXP '...'). This '(' opens the test, the call's
                    ' own '(' carries the mark, and its ')' writes the closing part.
                    output.Append("(")
                    isNumericCall = True
                ElseIf word = "FLOAT" AndAlso output.ToString().TrimEnd().ToUpperInvariant().EndsWith(" AS") Then
                    output.Append("DOUBLE")
                ElseIf word = "WITH" AndAlso isCall AndAlso nextIndex + 2 < tokens.Count AndAlso _
                        tokens(nextIndex + 1).Value.ToUpperInvariant() = "NOLOCK" AndAlso tokens(nextIndex + 2).Value = ")" Then
                    ' Needs '(', NOLOCK and ')' next to each other. WITH, the spaces after it and
                    ' the three tokens are skipped, while the spaces before WITH stay, so FROM t
                    ' WITH (NOLOCK) WHERE leaves FROM t  WHERE.
                    i = nextIndex + 3
                    Continue While
                Else
                    output.Append(t.Value)
                End If
            ElseIf t.Kind = TokenKind.Text AndAlso DayMonthYear.IsMatch(t.Value) Then
                ' The pattern is anchored, so only a literal that is a whole date is changed:
                ' 'dd.MM.yyyy HH:mm' becomes 'yyyy-MM-dd HH:mm', with the time carried over as $4.
                output.Append(DayMonthYear.Replace(t.Value, "'$3-$2-$1$4'"))
            ElseIf t.Kind = TokenKind.Symbol AndAlso t.Value = "(" Then
                limits.Push(If(isNumericCall, IsNumericMark, Nothing))
                isNumericCall = False
                output.Append(t.Value)
            ElseIf t.Kind = TokenKind.Symbol AndAlso t.Value = ")" AndAlso limits.Count > 1 Then
                Dim limit As String = limits.Pop()
                ' Compared by reference with the constant pushed above, not by value.
                If limit Is IsNumericMark Then
                    output.Append(") REGEXP ").Append(NumberPattern).Append(")")
                Else
                    ' E.g. (SELECT TOP 1 a FROM t) ends as (SELECT a FROM t LIMIT 1).
                    AppendLimit(output, limit)
                    output.Append(t.Value)
                End If
            ElseIf t.Kind = TokenKind.Symbol AndAlso t.Value = ";" AndAlso limits.Count = 1 Then
                ' A ';' outside all parentheses ends a statement. Its LIMIT goes before the ';'
                ' and a fresh entry starts the next statement.
                AppendLimit(output, limits.Pop())
                limits.Push(Nothing)
                output.Append(t.Value)
            Else
                output.Append(t.Value)
            End If
            i += 1
        End While
        ' The last statement, which needs no ';', gets its LIMIT here.
        AppendLimit(output, limits.Pop())
        Return output.ToString()
    End Function

    ''' <summary>
    ''' CONVERT(char, date, 104) and its style 101 become DATE_FORMAT(date, '%d.%m.%Y') and
    ''' DATE_FORMAT(date, '%m/%d/%Y'): the type and its comma go, the style becomes the format.
    ''' </summary>
    Private Shared Sub ConvertToDateFormat(ByVal tokens As List(Of Token), ByVal openIndex As Integer)
        ' commas collects the commas at the call's own depth, and close stops on the matching ')'.
        ' The caller has counted three arguments, so commas has two entries.
        Dim depth As Integer = 0
        Dim commas As New List(Of Integer)
        Dim close As Integer
        For close = openIndex To tokens.Count - 1
            If tokens(close).Value = "(" Then depth += 1
            If tokens(close).Value = ")" Then depth -= 1
            If depth = 1 AndAlso tokens(close).Value = "," Then commas.Add(close)
            If depth = 0 Then Exit For
        Next
        Dim style As String = tokens(SkipSpace(tokens, commas(1) + 1)).Value
        ' The style and the spaces before it are replaced by the format. Any style other than 101,
        ' 104 included, gives '%d.%m.%Y'.
        tokens.RemoveRange(commas(1) + 1, close - commas(1) - 1)
        tokens.Insert(commas(1) + 1, New Token(TokenKind.Text, If(style = "101", " '%m/%d/%Y'", " '%d.%m.%Y'")))
        ' The type and the first comma go last, since removing them first would shift the indexes
        ' held in commas.
        tokens.RemoveRange(openIndex + 1, commas(0) - openIndex)
    End Sub

    ''' <summary>
    ''' Trailing white space is cut so that LIMIT follows after one space, and a count of Nothing
    ''' adds nothing. The whole builder is rebuilt from its text.
    ''' </summary>
    Private Shared Sub AppendLimit(ByVal output As StringBuilder, ByVal count As String)
        If count Is Nothing Then Exit Sub
        Dim text As String = output.ToString().TrimEnd()
        output.Length = 0
        output.Append(text).Append(" LIMIT ").Append(count)
    End Sub

    ''' <summary>
    ''' Returns the first non-space index at or after index, or tokens.Count when only spaces
    ''' remain.
    ''' </summary>
    Private Shared Function SkipSpace(ByVal tokens As List(Of Token), ByVal index As Integer) As Integer
        While index < tokens.Count AndAlso tokens(index).Kind = TokenKind.Space
            index += 1
        End While
        Return index
    End Function

    ''' <summary>
    ''' The number of arguments of the call whose "(" stands at openIndex.
    ''' </summary>
    Private Shared Function CountArguments(ByVal tokens As List(Of Token), ByVal openIndex As Integer) As Integer
        Dim depth As Integer = 0
        ' Starts at 1, so () counts as one argument. Only commas at depth 1 count, so ISNULL(a,
        ' f(b, c)) has 2. Without a matching ')', the commas seen so far decide.
        Dim count As Integer = 1
        For i As Integer = openIndex To tokens.Count - 1
            Select Case tokens(i).Value
                Case "("
                    depth += 1
                Case ")"
                    depth -= 1
                    If depth = 0 Then Return count
                Case ","
                    If depth = 1 Then count += 1
            End Select
        Next
        Return count
    End Function

    Private Shared Function Tokenize(ByVal sql As String) As List(Of Token)
        Dim tokens As New List(Of Token)
        Dim i As Integer = 0
        While i < sql.Length
            Dim c As Char = sql(i)
            Dim start As Integer = i
            ' A doubled quote character stays inside the literal, and a backslash skips the next
            ' character except in backtick names. An unclosed quote runs to the end of the text,
            ' and Math.Min keeps the substring within the string.
            If c = "'"c OrElse c = """"c OrElse c = "`"c Then
                i += 1
                While i < sql.Length
                    If sql(i) = c Then
                        If i + 1 < sql.Length AndAlso sql(i + 1) = c Then
                            i += 2
                            Continue While
                        End If
                        Exit While
                    End If
                    If sql(i) = "\"c AndAlso c <> "`"c Then i += 1
                    i += 1
                End While
                i += 1
                tokens.Add(New Token(If(c = "`"c, TokenKind.Quoted, TokenKind.Text), sql.Substring(start, Math.Min(i, sql.Length) - start)))
            ElseIf c = "["c Then
                ' The first ']' ends the name, which is rewritten as a backtick name.
                Dim close As Integer = sql.IndexOf("]"c, i)
                If close < 0 Then close = sql.Length - 1
                tokens.Add(New Token(TokenKind.Quoted, "`" & sql.Substring(i + 1, close - i - 1) & "`"))
                i = close + 1
            ElseIf Char.IsWhiteSpace(c) Then
                While i < sql.Length AndAlso Char.IsWhiteSpace(sql(i))
                    i += 1
                End While
                tokens.Add(New Token(TokenKind.Space, sql.Substring(start, i - start)))
            ElseIf Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "@"c OrElse c = "$"c Then
                While i < sql.Length AndAlso (Char.IsLetterOrDigit(sql(i)) OrElse sql(i) = "_"c OrElse sql(i) = "@"c OrElse sql(i) = "$"c)
                    i += 1
                End While
                tokens.Add(New Token(TokenKind.Word, sql.Substring(start, i - start)))
            Else
                ' Each other character is its own Symbol, so <> or >= arrive as two tokens.
                tokens.Add(New Token(TokenKind.Symbol, c.ToString()))
                i += 1
            End If
        End While
        Return tokens
    End Function

End Class
