''' <summary>
''' The names of a currency and of its part in the Arabic forms a count needs: one, two (dual),
''' three to ten (plural) and eleven to ninety-nine (accusative singular).
''' </summary>
Public Class CurrencyInfoArabic

    Public Enum Currencies
        Syria
        UAE
        SaudiArabia
        Kuwaiti
        Gold
        Bahraini
    End Enum

    Public ReadOnly Name() As String
    Public ReadOnly IsNameFeminine As Boolean
    Public ReadOnly PartName() As String
    Public ReadOnly IsPartNameFeminine As Boolean
    Public ReadOnly PartPrecision As Integer

    Public Sub New(ByVal currency As Currencies)
        Select Case currency
            Case Currencies.Syria
                Name = New String() {"ليرة سورية", "ليرتان سوريتان", "ليرات سورية", "ليرة سورية"}
                IsNameFeminine = True
                PartName = New String() {"قرش", "قرشان", "قروش", "قرشاً"}
                PartPrecision = 100
            Case Currencies.UAE
                Name = New String() {"درهم إماراتي", "درهمان إماراتيان", "دراهم إماراتية", "درهماً إماراتياً"}
                PartName = New String() {"فلس", "فلسان", "فلوس", "فلساً"}
                PartPrecision = 100
            Case Currencies.SaudiArabia
                Name = New String() {"ريال سعودي", "ريالان سعوديان", "ريالات سعودية", "ريالاً سعودياً"}
                PartName = New String() {"هللة", "هللتان", "هللات", "هللة"}
                IsPartNameFeminine = True
                PartPrecision = 100
            Case Currencies.Kuwaiti
                Name = New String() {"دينار كويتي", "ديناران كويتيان", "دنانير كويتية", "ديناراً كويتياً"}
                PartName = New String() {"فلس", "فلسان", "فلوس", "فلساً"}
                PartPrecision = 1000
            Case Currencies.Bahraini
                Name = New String() {"دينار بحريني", "ديناران بحرينيان", "دنانير بحرينية", "ديناراً بحرينياً"}
                PartName = New String() {"فلس", "فلسان", "فلوس", "فلساً"}
                PartPrecision = 1000
            Case Else
                Name = New String() {"غرام", "غرامان", "غرامات", "غراماً"}
                PartName = New String() {"ملغرام", "ملغرامان", "ملغرامات", "ملغراماً"}
                PartPrecision = 1000
        End Select
    End Sub

End Class

''' <summary>
''' Writes an amount in Arabic words: "فقط", the whole part with the currency's name, "و" and
''' the part with its name, then "لا غير".
''' </summary>
Public Class NumberToWordArabic

    ''' <summary>
    ''' Amount to convert, stored without its sign, so a negative amount reads the same as the
    ''' positive one and no word for minus is ever written.
    ''' </summary>
    Private ReadOnly m_number As Decimal
    ''' <summary>
    ''' Supplies the noun forms, their genders and how many parts make one whole, all used by
    ''' ConvertToArabic.
    ''' </summary>
    Private ReadOnly m_currency As CurrencyInfoArabic

    ''' <summary>
    ''' Indexed by value 1 to 10, with index 0 empty; the "Masculine" array holds the forms used
    ''' before masculine nouns.
    ''' </summary>
    Private Shared ReadOnly OnesMasculine() As String = {"", "واحد", "اثنان", "ثلاثة", "أربعة", "خمسة", "ستة", "سبعة", "ثمانية", "تسعة", "عشرة"}
    Private Shared ReadOnly OnesFeminine() As String = {"", "واحدة", "اثنتان", "ثلاث", "أربع", "خمس", "ست", "سبع", "ثمان", "تسع", "عشر"}
    ''' <summary>
    ''' Indexed by the tens digit, so entries 0 and 1 stay empty because GroupInWords handles 10 to
    ''' 19 separately.
    ''' </summary>
    Private Shared ReadOnly Tens() As String = {"", "", "عشرون", "ثلاثون", "أربعون", "خمسون", "ستون", "سبعون", "ثمانون", "تسعون"}
    Private Shared ReadOnly Hundreds() As String = {"", "مائة", "مائتان", "ثلاثمائة", "أربعمائة", "خمسمائة", "ستمائة", "سبعمائة", "ثمانمائة", "تسعمائة"}
    ''' <summary>
    ''' Row scale-1 of InWords, so thousands, millions and billions, each in the same four forms as
    ''' CurrencyInfoArabic.Name.
    ''' </summary>
    Private Shared ReadOnly Groups()() As String = { _
        New String() {"ألف", "ألفان", "آلاف", "ألفاً"}, _
        New String() {"مليون", "مليونان", "ملايين", "مليوناً"}, _
        New String() {"مليار", "ملياران", "مليارات", "ملياراً"}}

    Public Sub New(ByVal number As Decimal, ByVal currency As CurrencyInfoArabic)
        m_number = Math.Abs(number)
        m_currency = currency
    End Sub

    Public Function ConvertToArabic() As String
        ' CLng throws OverflowException when the whole part exceeds Long's range.
        Dim whole As Long = CLng(Decimal.Truncate(m_number))
        ' Decimal.Round rounds half to even. For example, 1.005 at precision 100 gives 0.5 parts,
        ' which rounds to 0, while 12.999 gives 99.9, which rounds to 100.
        Dim part As Long = CLng(Decimal.Round((m_number - whole) * m_currency.PartPrecision))
        ' Rounding can reach a full unit, so 12.999 at precision 100 carries to whole 13 and part
        ' 0, and "100 parts" is never written.
        If part >= m_currency.PartPrecision Then
            whole += 1
            part -= m_currency.PartPrecision
        End If

        Dim result As String = "فقط " & CountWith(whole, m_currency.Name, m_currency.IsNameFeminine)
        ' Only a zero part is dropped; a zero whole is still written as "صفر" with the singular
        ' noun.
        If part > 0 Then
            result &= " و" & CountWith(part, m_currency.PartName, m_currency.IsPartNameFeminine)
        End If
        Return result & " لا غير"
    End Function

    ''' <summary>
    ''' The number in words followed by the noun in the form the number asks for.
    ''' </summary>
    Private Shared Function CountWith(ByVal number As Long, ByVal noun() As String, ByVal feminine As Boolean) As String
        ' Zero and one put the singular noun first, with "one" after it in the noun's gender. Two
        ' is written by the dual noun alone, with no numeral. Every other count gives the numeral,
        ' then the form chosen by NounForm; for example, 15 masculine gives "خمسة عشر" with
        ' noun(3).
        If number = 0 Then Return "صفر " & noun(0)
        If number = 1 Then Return noun(0) & " " & If(feminine, OnesFeminine(1), OnesMasculine(1))
        If number = 2 Then Return noun(1)
        Return InWords(number, feminine) & " " & NounForm(number, noun)
    End Function

    ''' <summary>
    ''' Picks the form from the last two digits. 3 to 10 take the plural and 11 to 99 the
    ''' accusative. Anything else takes the singular, so 100, 102 and 1000 all take noun(0).
    ''' </summary>
    Private Shared Function NounForm(ByVal number As Long, ByVal noun() As String) As String
        Dim lastTwo As Long = number Mod 100
        If lastTwo >= 3 AndAlso lastTwo <= 10 Then Return noun(2)
        If lastTwo >= 11 Then Return noun(3)
        If lastTwo = 2 AndAlso number < 100 Then Return noun(1)
        Return noun(0)
    End Function

    ''' <summary>
    ''' Splits the number into three-digit groups from the lowest up, where scale 0 is units and
    ''' scales 1 to 3 index Groups. The number must be below one trillion, since Groups has no row
    ''' past billions.
    ''' </summary>
    Private Shared Function InWords(ByVal number As Long, ByVal feminine As Boolean) As String
        Dim scale As Integer = 0
        Dim parts As New List(Of String)
        While number > 0
            Dim group As Integer = CInt(number Mod 1000)
            ' Empty groups add nothing, so 1,000,005 reads as million and five, with no thousands
            ' word.
            If group > 0 Then
                ' Only the lowest group follows the counted noun's gender. Higher groups count the
                ' masculine group words, so they pass False.
                If scale = 0 Then
                    parts.Insert(0, GroupInWords(group, feminine))
                ElseIf group = 1 Then
                    parts.Insert(0, Groups(scale - 1)(0))
                ElseIf group = 2 Then
                    parts.Insert(0, Groups(scale - 1)(1))
                Else
                    ' 25,000 gives "خمسة وعشرون" with NounForm(25) = "ألفاً", and 3,000 gives
                    ' "ثلاثة آلاف".
                    parts.Insert(0, GroupInWords(group, False) & " " & NounForm(group, Groups(scale - 1)))
                End If
            End If
            ' Inserting each group at the front keeps the highest group first; 2005 joins to
            ' "ألفان وخمسة".
            number \= 1000
            scale += 1
        End While
        Return String.Join(" و", parts)
    End Function

    ''' <summary>
    ''' 1 to 999; three to ten take the form opposite to the noun's gender, kept in the array named
    ''' after the noun's gender.
    ''' </summary>
    Private Shared Function GroupInWords(ByVal number As Integer, ByVal feminine As Boolean) As String
        Dim parts As New List(Of String)
        ' Hundreds words are the same for both genders.
        If number >= 100 Then parts.Add(Hundreds(number \ 100))
        Dim rest As Integer = number Mod 100
        Dim ones() As String = If(feminine, OnesFeminine, OnesMasculine)
        If rest > 0 AndAlso rest <= 10 Then
            parts.Add(ones(rest))
        ElseIf rest = 11 Then
            ' For 11 and 12, both halves agree with the noun. For 13 to 19, the unit takes the
            ' opposite form and the ten word matches the noun: 13 feminine gives "ثلاث عشرة".
            parts.Add(If(feminine, "إحدى عشرة", "أحد عشر"))
        ElseIf rest = 12 Then
            parts.Add(If(feminine, "اثنتا عشرة", "اثنا عشر"))
        ElseIf rest > 12 AndAlso rest < 20 Then
            parts.Add(If(feminine, OnesFeminine(rest - 10) & " عشرة", OnesMasculine(rest - 10) & " عشر"))
        ElseIf rest >= 20 Then
            ' Units come before tens, joined by "و", so 21 masculine gives "واحد وعشرون" and 30
            ' gives the tens word alone.
            If rest Mod 10 > 0 Then
                parts.Add(ones(rest Mod 10) & " و" & Tens(rest \ 10))
            Else
                parts.Add(Tens(rest \ 10))
            End If
        End If
        ' Joins hundreds and the rest, so 305 masculine gives "ثلاثمائة وخمسة" and an exact
        ' hundred gives only the hundreds word.
        Return String.Join(" و", parts)
    End Function

End Class
