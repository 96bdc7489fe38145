' Spells a money amount in words for a chosen country and appends the currency and subunit names.
' Convert picks a speller by country: a table-driven path (dig2word with Russian_num2str and
' int2str3) for Russian, English, Ukrainian and Latvian, a resource-driven speller in
' NumberToTextBG, a recursive Romanian speller, a Georgian speller, and an Arabic converter. The
' table-driven path reads the Shared m_Language, so Convert sets it before each dig2word call. The
' Shared flags m_CutOffZero and m_OddMoneyInWords shape that path's output for every caller. The
' Arabic currency list is filled lazily and read by position.
Imports Telbebex.Common.CommonModule

Imports Telbebex.Resources
Public Class NumberToText

    ''' <summary>
    ''' Number of integer digits that both Russian_num2str and NumberToTextBG pad to: fifteen digits
    ''' split into five groups of three, from trillions down to units. NumberToTextBG throws when
    ''' the integer part is longer, and Russian_num2str rejects magnitudes of 10^15 and above.
    ''' </summary>
    Private Const MAX_DIGITS As Integer = 15

    ''' <summary>
    ''' Picks the language and currency by country and returns the spelled amount. Each branch
    ''' assigns m_Language before calling dig2word, because dig2word and every table lookup under it
    ''' read that Shared field. The Romanian, Georgian, Bulgarian and Arabic spellers do not read
    ''' it.
    ''' </summary>
    Public Shared Function Convert(value As Double, lang As CommonModule.TLanguage, country As CommonModule.TCountry) As String
        Dim sumInWord As String = String.Empty
        ' Fills the Arabic currency list on first use, since the Syria and Kuwait branches index
        ' into it.
        Call ArabicLanguage()
        Select Case country

            Case TCountry.Bulgaria
                ' m_Language is set here, but NumberToTextBG takes every word from resource
                ' strings, so this output depends on the loaded resource dictionary rather than on
                ' the word tables in this class.
                m_Language = Conv_Language.Bulgarian
                sumInWord = NumberToTextBG(value)

            Case TCountry.Russia
                m_Language = Conv_Language.Russian
                sumInWord = dig2word(value, Conv_Currency.RUB)
            Case TCountry.Kenya
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.KSH)
            Case TCountry.Uganda
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.UGX)
            Case TCountry.Malawi
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.MWK)

            Case TCountry.Rwanda
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.RFW)
            Case TCountry.Tanzania
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.TZS)
            Case Telbebex.Common.CommonModule.TCountry.SouthSudan, Telbebex.Common.CommonModule.TCountry.USASales, Telbebex.Common.CommonModule.TCountry.Aruba
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.USD)

            ' Romania and Moldova share the Romanian speller with lei as the currency and "M" as
            ' the gender. m_Language keeps whatever the previous call set, which this speller
            ' never reads.
            Case TCountry.Romania, TCountry.Moldova
                sumInWord = RO_NumberToText(value, "LEI", "M")

            Case TCountry.Kazakhstan
                m_Language = Conv_Language.Russian
                sumInWord = dig2word(value, Conv_Currency.KZT)
            Case TCountry.Belarus
                m_Language = Conv_Language.Russian
                sumInWord = dig2word(value, Conv_Currency.BYN)
            Case TCountry.Georgia
                ' Georgian amounts go through their own speller, which has the lari and tetri
                ' words built in, so m_Language is not touched.
                sumInWord = GeorgianDig2Word(value)
            Case TCountry.Ukraine
                m_Language = Conv_Language.Ukrainian
                sumInWord = dig2word(value, Conv_Currency.UAH)
            Case TCountry.SouthAfrica
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.ZAR)
            Case Telbebex.Common.CommonModule.TCountry.Turkey

                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.TRL)
            Case TCountry.Mexico
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.MXN)
            Case TCountry.Zambia
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.ZMW)
            Case TCountry.UAE
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.AED)
            Case TCountry.UK
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.GBP)
            Case TCountry.Latvia
                m_Language = Conv_Language.Latvain
                sumInWord = dig2word(value, Conv_Currency.EUR)
            Case TCountry.Oman
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.OMR)
            Case TCountry.Cuba
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.CUC)
            Case TCountry.EU
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.EUR)
            Case TCountry.Kyrgyzstan
                m_Language = Conv_Language.Russian
                sumInWord = dig2word(value, Conv_Currency.KGS)
            Case TCountry.Uzbekistan
                m_Language = Conv_Language.Russian
                sumInWord = dig2word(value, Conv_Currency.UZS)
            Case TCountry.Syria
                m_Language = Conv_Language.Arabic
                ' Index 0 is the Syria entry, because ArabicLanguage adds it first.
                Dim arabicConverter As New NumberToWordArabic(value, currencies(0))
                sumInWord = arabicConverter.ConvertToArabic
            Case TCountry.Turkmenistan
                m_Language = Conv_Language.Russian

                sumInWord = dig2word(value, Conv_Currency.TMT)

            Case Telbebex.Common.CommonModule.TCountry.Kuwait

                ' The UI language comes from the GetLanguage delegate and GetCultureName turns it
                ' into a culture name. Only "en-US" and "zu-ZA" select the English spelling; any
                ' other culture gets Arabic with currencies(3), the Kuwaiti entry. Passing
                ' TCountry.Kuwait makes dig2word scale the cents to thousandths.
                Dim currentLanguage = Telbebex.Common.CommonModule.GetLanguage.Invoke()

                Dim culturename = GetCultureName(currentLanguage, False)
                If culturename = "en-US" Or culturename = "zu-ZA" Then
                    m_Language = Conv_Language.English
                    sumInWord = dig2word(value, Conv_Currency.KWD, TCountry.Kuwait)
                Else
                    Dim arabicConverter As New NumberToWordArabic(value, currencies(3))
                    sumInWord = arabicConverter.ConvertToArabic()
                End If

            Case Telbebex.Common.CommonModule.TCountry.Bahrain

                ' Same culture test as Kuwait. The Arabic branch builds a new Bahraini currency
                ' object on each call instead of reading the shared list, which has no Bahraini
                ' entry.
                Dim currentLanguage = Telbebex.Common.CommonModule.GetLanguage.Invoke()

                Dim culturename = GetCultureName(currentLanguage, False)

                If culturename = "en-US" Or culturename = "zu-ZA" Then
                    m_Language = Conv_Language.English
                    sumInWord = dig2word(value, Conv_Currency.BHD, TCountry.Bahrain)
                Else
                    Dim arabicConverter As New NumberToWordArabic(value, New CurrencyInfoArabic(CurrencyInfoArabic.Currencies.Bahraini))
                    sumInWord = arabicConverter.ConvertToArabic()

                End If
            Case Telbebex.Common.CommonModule.TCountry.Nigeria
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.NGN)
            ' Every other country, such as Universal, is spelled in English with euro names.
            Case Else
                m_Language = Conv_Language.English
                sumInWord = dig2word(value, Conv_Currency.EUR)
        End Select


        Return sumInWord
    End Function
    ''' <summary>
    ''' Called from Convert and from the constructor. Because currencies is Shared, the first call
    ''' in the process fills it for every later caller.
    ''' </summary>
    Private Shared Sub ArabicLanguage()
        ' Runs once, because after the first fill the list holds five entries. Convert picks
        ' entries by position (0 and 3), so the order of the Add calls must stay as it is.
        If currencies.Count >= 5 Then
            Exit Sub
        End If
        currencies.Add(New CurrencyInfoArabic(CurrencyInfoArabic.Currencies.Syria))
        currencies.Add(New CurrencyInfoArabic(CurrencyInfoArabic.Currencies.UAE))
        currencies.Add(New CurrencyInfoArabic(CurrencyInfoArabic.Currencies.SaudiArabia))
        currencies.Add(New CurrencyInfoArabic(CurrencyInfoArabic.Currencies.Kuwaiti))
        currencies.Add(New CurrencyInfoArabic(CurrencyInfoArabic.Currencies.Gold))


    End Sub
    ''' <summary>
    ''' Splits the amount into lari and tetri and spells both through under1000. The value becomes a
    ''' Decimal; a negative value gets a minus prefix and is negated. Tetri are the first two
    ''' decimals truncated, not rounded, so 2.349 gives 2 lari and 34 tetri. The integer part is
    ''' built in up to three stages (millions, thousands, rest), and the later Trim drops the
    ''' leading space that under1000 puts before a lone units word.
    ''' </summary>
    Public Shared Function GeorgianDig2Word(ByVal amount As Double) As String

        Dim Result As String = ""
        Dim mamed As Decimal = amount
        If mamed < 0 Then
            Result &= "მინუს "
            mamed = -mamed
        End If
        ' Truncate keeps the integer part of the non-negative Decimal, and assigning it to a Long
        ' limits the lari part to the Long range.
        Dim latis As Long = Math.Truncate(mamed)
        Dim TetriInGeo As Decimal = Math.Truncate((mamed - latis) * 100)
        ' For zero lari a fixed stem is written first. The Else branch below then calls
        ' under1000(0), which returns ateuli(0), the ending that completes the stem.
        Result &= If(latis = 0, "ნულ", "")
        If latis >= 1000000 Then
            ' The millions count is spelled by under1000, followed by the million stem. The rest
            ' below a million follows, and a zero rest gives the stem the ending "ი".
            Result &= under1000(latis \ 1000000) & " მილიონ"
            latis = latis Mod 1000000
            If latis > 0 Then Result &= " "
        End If
        ' Thousands: under1000 spells the count and the thousand stem follows it. A zero rest
        ' closes the stem with "ი". For 2500 the output is under1000(2), the stem, then
        ' under1000(500).
        If latis >= 1000 Then
            Dim d1 As Long = latis \ 1000
            If d1 > 0 Then Result &= under1000(d1) & " "
            Result &= "ათას"
            Dim d1000 As Long = latis Mod 1000
            If d1000 > 0 Then
                Result &= " " & under1000(d1000)
            Else
                Result &= "ი"
            End If
        Else
            Result &= under1000(latis)
        End If

        Result = Result.Trim

        Dim strTetri As String = String.Empty
        ' A zero tetri part is written as the digits "00"; any other value is spelled in words.
        If TetriInGeo = 0 Then
            strTetri = "00"
        Else
            strTetri = under1000(TetriInGeo).Trim
        End If
        Result &= " ლარი და  " & strTetri & " თეთრი"
        Return Result
    End Function
    ''' <summary>
    ''' Spells 0 to 999 in the Georgian base-twenty scheme. The hundreds digit picks a stem from
    ''' aseuli plus "ას", (dm Mod 100) \ 20 picks a multiple of twenty from oceuli, and dm Mod 20
    ''' picks the rest from ateuli, with "და" between them when both a score and a rest exist.
    ''' Because 100 is a multiple of 20, dm Mod 20 equals the remainder within the last two digits.
    ''' For 57 the result is oceuli(2), then "და", then ateuli(17).
    ''' </summary>
    Private Shared Function under1000(ByVal dm As Long) As String
        Dim Result As String
        Dim d1 As Long = (dm Mod 1000) \ 100
        Dim Result2 As String = If(d1 > 0, aseuli(d1) & "ას", "")
        ' A space separates the hundreds part from what follows. When the last two digits are
        ' zero, the ending ateuli(0) attaches straight to the hundreds stem, as for 500.
        If dm Mod 100 > 0 Then Result2 &= " "
        Dim d2 As Long = (dm Mod 100) \ 20
        If d2 > 0 Then
            Result2 &= oceuli(d2)
        End If
        Result2 &= If(dm Mod 20 > 0 AndAlso d2 > 0, "და", "") & ateuli(dm Mod 20)

        Result = Result2
        Return Result
    End Function

#Region "Russian digits to word"
    ''' <summary>
    ''' Selects the word tables and currency names the dig2word path uses. The table lookups return
    ''' an empty string for None, Bulgarian and Arabic.
    ''' </summary>
    Private Enum Conv_Language
        Russian
        English
        None
        Bulgarian
        Ukrainian
        Latvain
        Arabic
    End Enum

    ''' <summary>
    ''' Key passed from Convert through dig2word to GetCurrencyInWord, which returns the
    ''' comma-separated word forms for that currency.
    ''' </summary>
    Private Enum Conv_Currency
        RUB = 1
        USD = 2
        EUR = 3
        BGN = 4
        KSH = 5
        KZT = 6
        BYN = 7
        TZS = 8
        UAH = 9
        GEL = 10
        ZAR = 11
        RFW = 12
        TRL = 13
        MXN = 14
        ZMW = 15
        GBP = 16
        AED = 17
        OMR = 18
        CUC = 19
        KGS = 20
        SAR = 21
        TMT = 22
        KWD = 23
        BHD = 24
        NGN = 25
        UZS = 26
        UGX = 27
        MWK = 28
    End Enum

    ''' <summary>
    ''' Gender requested from int2str3. It decides which forms of one and two are written into the
    ''' units table before a lookup.
    ''' </summary>
    Private Enum TGender
        Male = 1
        Female = 2
        Nomale = 3
    End Enum
    ''' <summary>
    ''' The units tables hold the words for 1 to 19 at index n-1, so callers pass the value minus
    ''' one. int2str3 overwrites slots 0 and 1 with gendered forms, so the initial values in those
    ''' slots last only until its first call.
    ''' </summary>
    Private Shared ruUnitsInWords As String() = New String(18) {"один", "два", "три", "четыре", "пять", "шесть", "семь", "восемь", _
        "девять", "десять", "одиннадцать", "двенадцать", "тринадцать", "четырнадцать", "пятнадцать", "шестнадцать", _
        "семнадцать", "восемнадцать", "девятнадцать"}
    Private Shared lvUnitsInWords As String() = New String(18) {"viens", "divi", "trīs", "četri", "pieci", "seši", "septiņi", "astoņi", _
     "deviņi", "desmit", "vienpadsmit", "divpadsmit", "trīspadsmit", "četrpadsmit", "piecpadsmit", "sešpadsmit", _
     "septiņpadsmit", "astoņpadsmit", "deviņpadsmit"}
    Private Shared enUnitsInWords As String() = New String(18) {"one", "two", "three", "four", "five", "six", "seven", "eight", _
     "nine", "ten", "eleven", "twelve", "thirteen", "fourteen", "fifteen", "sixteen", _
     "seventeen", "eighteen", "nineteen"}
    Private Shared ukUnitsInWords As String() = New String(18) {"один", "два", "три", "чотири", "п'ять", "шість", "сім", "вісім", _
        "дев'ять", "десять", "одинадцять", "дванадцять", "Тринадцять ", " чотирнадцять ", " п'ятнадцять ", " шістнадцять ", _
        " сімнадцять ", " вісімнадцять ", " дев'ятнадцять "}
    ''' <summary>
    ''' The tens tables start at twenty: index 0 is 20 and index 7 is 90, so int2str3 subtracts 2
    ''' from the tens digit.
    ''' </summary>
    Private Shared ruTensInWords As String() = New String(7) {"двадцать", "тридцать", "сорок", "пятьдесят", "шестьдесят", "семьдесят", "восемьдесят", "девяносто"}

    Private Shared lvTensInWords As String() = New String(7) {"divdesmit", "trīsdesmit", "četrdesmit", "piecdesmit", "sešdesmit", "septiņdesmit", "astoņdesmit", "deviņdesmit"}
    Private Shared enTensInWords As String() = New String(7) {"twenty", "thirty", "forty", "fifty", "sixty", "seventy", "eighty", "ninety"}
    Private Shared ukTensInWords As String() = New String(7) {"двадцять", "тридцять", "сорок", "п'ятдесят", "шістдесят", "сімдесят", "вісімдесят", "дев'яносто"}

    ''' <summary>
    ''' The hundreds tables hold 100 to 900 at index hundreds digit minus one. The English entries
    ''' already include the word for hundred.
    ''' </summary>
    Private Shared ruHundrInWords As String() = New String(8) {"сто", "двести", "триста", "четыреста", "пятьсот", "шестьсот", "семьсот", "восемьсот", "девятьсот"}
    Private Shared lvHundrInWords As String() = New String(8) {"simt", "divsimt", "trīssimt", "četrsimt", "piecsimt", "sešsimt", "septiņsimt", "astoņsimt", "deviņsimt"}
    Private Shared enHundrInWords As String() = New String(8) {"one hundred", "two hundred", "three hundred", "four hundred", "five hundred", "six hundred", "seven hundred", "eight hundred", "nine hundred"}
    Private Shared ukHundrInWords As String() = New String(8) {"сто", "двісті", "триста", "чотириста", "п'ятсот", "шістсот", "сімсот", "вісімсот", "дев'ятсот"}

    ''' <summary>
    ''' Index layout shared by the four tables: 0 minus, 1 zero, 2 thousand stem, 3 million, 4
    ''' billion, 5 trillion. Russian_num2str appends the case endings.
    ''' </summary>
    Private Shared ruGreateUnitsInWords As String() = {"минус", "нуль", "тысяч", "миллион", "миллиард", "триллион"}
    Private Shared enGreateUnitsInWords As String() = {"minus", "zero", "thousand", "million", "billion", "trillion"}
    Private Shared ukGreateUnitsInWords As String() = {"мінус", "нуль", "тисяч", "мільйон", "мільярд", "трильйон"}
    Private Shared lvGreateUnitsInWords As String() = {"mīnus", "nulle", "tūksto", "miljon", "miljard", "triljon"}


    ''' <summary>
    ''' The constructor only fills the Shared Arabic list. Instances give access to the CutOffZero
    ''' and OddMoneyInWords properties, whose backing fields are Shared.
    ''' </summary>
    Public Sub New()
        Call ArabicLanguage()
    End Sub
    ''' <summary>
    ''' Looks up the units table for the language and returns an empty string for languages without
    ''' one. An index outside 0..18 raises IndexOutOfRangeException, which int2str3 swallows for
    ''' numbers ending in 00.
    ''' </summary>
    Private Shared Function UnitsInWords(language As Conv_Language, index As Integer) As String

        Select Case language
            Case Conv_Language.Russian
                Return ruUnitsInWords(index)
            Case Conv_Language.English
                Return enUnitsInWords(index)

            Case Conv_Language.Ukrainian
                Return ukUnitsInWords(index)
            Case Conv_Language.Latvain
                Return lvUnitsInWords(index)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Same lookup for the tens table; indexes 0 to 7 cover twenty to ninety.
    ''' </summary>
    Private Shared Function TensInWords(language As Conv_Language, index As Integer) As String
        Select Case language
            Case Conv_Language.Russian
                Return ruTensInWords(index)
            Case Conv_Language.English
                Return enTensInWords(index)

            Case Conv_Language.Ukrainian
                Return ukTensInWords(index)
            Case Conv_Language.Latvain
                Return lvTensInWords(index)
            Case Else
                Return ""
        End Select
    End Function

    Private Shared Function HundrInWords(language As Conv_Language, index As Integer) As String
        Select Case language
            Case Conv_Language.Russian
                Return ruHundrInWords(index)
            Case Conv_Language.English
                Return enHundrInWords(index)
            Case Conv_Language.Ukrainian
                Return ukHundrInWords(index)
            Case Conv_Language.Latvain
                Return lvHundrInWords(index)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Same lookup for the large-unit words, indexed as described on ruGreateUnitsInWords.
    ''' </summary>
    Private Shared Function GreateUnitsInWords(language As Conv_Language, index As Integer) As String
        Select Case language
            Case Conv_Language.Russian
                Return ruGreateUnitsInWords(index)
            Case Conv_Language.English
                Return enGreateUnitsInWords(index)
            Case Conv_Language.Ukrainian
                Return ukGreateUnitsInWords(index)
            Case Conv_Language.Latvain
                Return lvGreateUnitsInWords(index)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Get currency name in word. In russian language - "Рубль,Рубля,Рублей"
    ''' </summary>
    Private Shared Function GetCurrencyInWord(currency As Conv_Currency, language As Conv_Language, cents As Boolean) As String
        ' dig2word splits the result on commas. For the main currency, entries 1, 2 and 3 are the
        ' forms used after a count ending in one, in two to four, and otherwise; later entries are
        ' not read. The subunit list needs a fourth entry, appended on its own when the amount has
        ' no subunits and CutOffZero is set: "only" in English or "00 копеек" in Russian.
        ' Languages without a case of their own fall to the Case Else text.
        Select Case currency
            Case Conv_Currency.RUB
                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "рубль,рубля,рублей"
                        Case Conv_Language.Latvain
                            Return "rublis,rubļa,rubļu"
                        Case Else
                            Return "rouble,roubles,roubles"
                    End Select

                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "копейка,копейки,копеек,00 копеек"

                        Case Conv_Language.Latvain
                            Return "kapeika,kapeikas,kapeiku,00 kapeikas"
                        Case Else
                            Return "kopeck,kopecks,kopecks,only"
                    End Select

                End If
            Case Conv_Currency.USD
                If Not cents Then

                    Select Case language
                        Case Conv_Language.Russian
                            Return "доллар,доллара,долларов"
                        Case Conv_Language.Latvain
                            Return "dolārs,dolāra,dolāru"
                        Case Else
                            Return "dollar,dollars,dollars"

                    End Select
                Else

                    Select Case language
                        Case Conv_Language.Russian
                            Return "цент,цента,центов,00 центов"

                        Case Conv_Language.Latvain
                            Return "cents,centa,centi,00 centi"
                        Case Else
                            Return "cent,cents,cents,only"

                    End Select

                End If
            Case Conv_Currency.EUR
                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "евро,евро,евро"
                        Case Conv_Language.Latvain
                            Return "eiro,eiro,eiro"
                        Case Else
                            Return "euro,euros,euros"

                    End Select
                Else

                    Select Case language
                        Case Conv_Language.Russian
                            Return "цент,цента,центов,00 центов"

                        Case Conv_Language.Latvain
                            Return "cents,centa,centi,00 centi"
                        Case Else
                            Return "cent,cents,cents,only"
                    End Select

                End If
            Case Conv_Currency.TZS

                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "танзанийский шиллинг,танзанийский шиллингов,танзанийский шиллингов"

                        Case Else
                            Return "tanzanian shilling,tanzanian shillings,tanzanian shillings"

                    End Select

                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "цент,цента,центов,ровно"

                        Case Else
                            Return "cent,cents,cents,only"

                    End Select

                End If
            Case Conv_Currency.KSH

                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "кенийский шиллинг,кенийских шиллингов,кенийских шиллингов"

                        Case Else
                            Return "kenyan shilling,kenyan shillings,kenyan shillings"
                    End Select

                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "цент,цента,центов,ровно"
                        Case Else
                            Return "cent,cents,cents,only"
                    End Select
                End If

            Case Conv_Currency.RFW

                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "руандский франк,руандский франков,руандский франков"
                        Case Else
                            Return "rwanda franc,rwanda francs,rwanda francs"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "цент,цента,центов,ровно"
                        Case Else
                            Return "centim,centimes,centimes,only"
                    End Select
                End If
            Case Conv_Currency.UGX

                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "угандийский шиллинг,угандийских шиллингов,угандийских шиллингов"
                        Case Else
                            Return "ugandan shilling,ugandan shillings,ugandan shillings"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "цент,цента,центов,ровно"
                        Case Else
                            Return "cent,cents,cents,only"
                    End Select
                End If
            Case Conv_Currency.MWK

                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "malawian kwacha,malawian kwachas,malawian kwachas"
                        Case Else
                            Return "malawian kwacha,malawian kwachas,malawian kwachas"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "tambala,tambalas,tambalas,only"
                        Case Else
                            Return "tambala,tambalas,tambalas,only"
                    End Select
                End If

            Case Conv_Currency.KZT
                If Not cents Then

                    Select Case language
                        Case Conv_Language.Russian
                            Return "тенге,тенге,тенге"
                        Case Else
                            Return "kazakhstani tenge,kazakhstani tenge,kazakhstani tenge"
                    End Select

                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "тиын,тиын,тиын,ровно"
                        Case Else
                            Return "tiin,tiin,tiin,only"
                    End Select

                End If
            Case Conv_Currency.BYN
                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "белорусский рубль,белорусских рубля,белорусских рублей"
                        Case Else
                            Return "belarusian rouble,belarusian roubles,belarusian roubles"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "копейка,копейки,копеек,00 копеек"
                        Case Else
                            Return "kopeck,kopecks,kopecks,only"
                    End Select
                End If
            Case Conv_Currency.UAH
                If Not cents Then
                    Select Case language
                        Case Conv_Language.Ukrainian
                            Return "гривня,гривні,гривень"
                        Case Else
                            Return "Ukrainian Hryvnia,Ukrainian Hryvnia,Ukrainian Hryvnia"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Ukrainian
                            Return "копійка, копійки, копійок, 00 копійок"
                        Case Else
                            Return "kopeck,kopecks,kopecks,only"
                    End Select
                End If
            Case Conv_Currency.GEL
                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "ла́ри,ла́ри,ла́ри"
                        Case Else
                            Return "lari,lari,lari"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "тетри,тетри,тетри,ровно"
                        Case Else
                            Return "tetri,tetri,tetri,tetri,only"
                    End Select
                End If
            Case Conv_Currency.ZAR
                If Not cents Then
                    Return "rand,rands,rands,rands,only"
                Else
                    Return "cent,cents,cents,only"
                End If
            Case Conv_Currency.GBP
                If Not cents Then
                    Return "pound,pounds,pounds,pounds,only"
                Else
                    Return "penny,pennies,pennies,only"
                End If
            Case Conv_Currency.AED
                If Not cents Then
                    Return "dirham,dirhams,dirhams,dirhams,only"
                Else
                    Return "fils,fils,fils,only"
                End If
            Case Conv_Currency.OMR
                If Not cents Then
                    Return "rial,rials,rials,rials,only"
                Else
                    Return "baisa,baisa,baisa,only"
                End If
            Case Conv_Currency.CUC

                If Not cents Then
                    Return "peso,pesos,pesos,pesos,only"
                Else
                    Return "centavo,centavos,centavos,only"
                End If

            Case Conv_Currency.TRL
                If Not cents Then
                    Return "TRY,TRY,TRY"
                Else
                    Return "KR,KR,KR,only"
                End If
            Case Conv_Currency.MXN
                If Not cents Then
                    Return "peso,pesos,pesos"
                Else
                    Return "centavro,centavros,centavros,only"
                End If
            Case Conv_Currency.ZMW
                If Not cents Then
                    Return "ZK,ZK,ZK"
                Else
                    Return "K,K,K,only"
                End If
            Case Conv_Currency.KGS
                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "сом,сом,сом"
                        Case Else
                            Return "KGS,KGS,KGS"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "тыйын,тыйын,тыйын,00 тыйын"
                        Case Else
                            Return "KGS,KGS,KGS,only"
                    End Select
                End If

            Case Conv_Currency.UZS
                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "сум,сум,сум"
                        Case Else
                            Return "UZS,UZS,UZS"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "тийин,тийин,тийин,00 тийин"
                        Case Else
                            Return "UZS,UZS,UZS,only"
                    End Select
                End If
            Case Conv_Currency.TMT
                If Not cents Then
                    Select Case language
                        Case Conv_Language.Russian
                            Return "манат,манат,манат"
                        Case Else
                            Return "manat,manat,manat"
                    End Select
                Else
                    Select Case language
                        Case Conv_Language.Russian
                            Return "тенге,тенге,тенге,ровно"
                        Case Else
                            Return "tenge,tenges,tenges,only"
                    End Select
                End If

            Case Conv_Currency.KWD
                If Not cents Then
                    Return "Kuwaiti Dinar,Kuwaiti Dinars,Kuwaiti Dinars,Kuwaiti Dinars,only"
                Else
                    Return "fil,fils,fils,only"
                End If
            Case Conv_Currency.BHD
                If Not cents Then
                    Return "Bahraini Dinar,Bahraini Dinars,Bahraini Dinars,Bahraini Dinars,only"
                Else
                    Return "fil,fils,fils,only"
                End If

            Case Conv_Currency.NGN
                If Not cents Then
                    Return "Nigerian Naira,Nigerian Nairas,Nigerian Nairas,Nigerian Nairas,only"
                Else
                    Return "kobo,kobos,kobos,only"
                End If
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' The property belongs to an instance but writes the Shared field. Setting it on any instance
    ''' changes the output of every later dig2word call, including calls from the Shared Convert.
    ''' </summary>
    Public Property CutOffZero As Boolean
        Get
            Return m_CutOffZero
        End Get
        Set(value As Boolean)
            m_CutOffZero = value
        End Set
    End Property
    ' cut zero in Cents ( 1,00 leva = one leva ) or no cut zero ( 1,00 leva = one leva zero cents)
    Private Shared m_CutOffZero As Boolean = True


    ' 125 тенге 1 тыйын

    Public Property OddMoneyInWords As Boolean
        Get
            Return m_OddMoneyInWords
        End Get
        Set(value As Boolean)
            m_OddMoneyInWords = value
        End Set
    End Property
    ''' <summary>
    ''' Backs OddMoneyInWords. When True, dig2word spells the subunit amount in words; when False,
    ''' the default, it writes the number as digits. Like m_CutOffZero it is Shared, so one setting
    ''' applies to all callers.
    ''' </summary>
    Private Shared m_OddMoneyInWords As Boolean = False

    ''' <summary>
    ''' Read by dig2word, Russian_num2str, int2str3 and the table lookups. Convert overwrites it on
    ''' each call, so conversions running at the same time share one value.
    ''' </summary>
    Private Shared m_Language As Conv_Language = Conv_Language.English
    Private Shared m_Currency As Conv_Currency = Conv_Currency.EUR


    ''' <summary>
    ''' Filled by ArabicLanguage; Convert reads entries 0 and 3 by position.
    ''' </summary>
    Private Shared currencies As New List(Of CurrencyInfoArabic)()

    ''' <summary>
    ''' Georgian hundreds stems by hundreds digit. Slots 0 and 1 are empty, so for 100 under1000
    ''' produces only the suffix it appends.
    ''' </summary>
    Private Shared aseuli As String() = New String(10) {"", "", "ორ", "სამ", "ოთხ", "ხუთ", "ექვს", "შვიდ", "რვა", "ცხრა", "ათ"}
    ''' <summary>
    ''' Georgian words for 0 to 19. Slot 0 holds only an ending, which under1000 uses when nothing
    ''' follows a stem.
    ''' </summary>
    Private Shared ateuli As String() = New String(19) {"ი", "ერთი", "ორი", "სამი", "ოთხი", "ხუთი", "ექვსი", "შვიდი", "რვა", "ცხრა", _
        "ათი", "თერთმეტი", "თორმეტი", "ცამეტი", "თოთხმეტი", "თხუთმეტი", "თექვსმეტი", "ჩვიდმეტი", "თვრამეტი", "ცხრამეტი"}
    ''' <summary>
    ''' Georgian multiples of twenty, indexed by (n Mod 100) \ 20; slot 0 is empty.
    ''' </summary>
    Private Shared oceuli As String() = New String(4) {"", "ოც", "ორმოც", "სამოც", "ოთხმოც"}

    ''' <summary>
    ''' Spells the whole part with Russian_num2str in m_Language, then appends the currency form and
    ''' then the subunit part. The whole part is stored in an Integer, so amounts beyond its range
    ''' raise OverflowException. Cents come from the fraction of the absolute value, rounded half up
    ''' to two places, and a carry to 100 moves one unit to the whole part. The optional country
    ''' matters only for Kuwait and Bahrain.
    ''' </summary>
    Private Shared Function dig2word(ParamSumma As Double, currency As Conv_Currency, Optional country As CommonModule.TCountry = CommonModule.TCountry.Universal) As String

        Dim StrSum As String
        Dim Cents As Double = 0
        Dim intCents As Integer = 0
        Dim SummaRoubles As Integer = 0
        Dim tmp As Double
        Dim idx As Integer = 0
        Dim CentsFraction As Double = 0
        Dim NumberGender As TGender = TGender.Male
        Dim CurrencyArr() As String = Split(GetCurrencyInWord(currency, m_Language, False), ",")
        Dim CentsArr() As String = Split(GetCurrencyInWord(currency, m_Language, True), ",")

        Cents = ParamSumma
        SummaRoubles = Fix(Cents)

        tmp = Math.Abs(Cents) - Int(Math.Abs(Cents))
        ' CInt rounds halves to even, so 12.5 becomes 12 and leaves a difference of 0.5. The next
        ' step turns that difference into a correction of 1, so exact halves round up. For 13.5,
        ' CInt gives 14, the difference is -0.5 and the correction is 0.
        CentsFraction = (tmp * 100) - CInt(tmp * 100)
        ' Получение дробной части суммы в копейках или центах
        CentsFraction = CInt(IIf(CentsFraction < 0.5, 0, 1))

        intCents = CInt(tmp * 100) + CentsFraction

        ' For 3.996 the fraction times 100 rounds to 100, so the amount becomes 4 units and 0
        ' cents.
        If intCents >= 100 Then
            SummaRoubles = SummaRoubles + 1
            intCents = intCents - 100
        End If

        Select Case country
            Case TCountry.Kuwait, TCountry.Bahrain

                ' Dinar subunits are thousandths, so the two-digit cents are scaled up: 1.25
                ' becomes 250. Only two decimals of the input survive, so the last digit is always
                ' zero.
                intCents = intCents * 10
        End Select


        ' Получение суммы прописью в рублях или долларах

        StrSum = Russian_num2str(SummaRoubles, NumberGender)
        ' English takes the third, plural form for any count above one. Other languages use the
        ' Slavic rule through ExtractLastDigit: 1 and 21 give form 1; 2 to 4 and 22 to 24 give
        ' form 2; 0, 5 to 20 and 25 give form 3. A negative count also lands on form 3.
        If m_Language = Conv_Language.English And SummaRoubles > 1 Then
            idx = 3
        Else
            idx = ExtractLastDigit(SummaRoubles)
            idx = IIf(idx = 1, idx, IIf((idx > 1) And (idx < 5), 2, 3))
        End If

        ' idx runs from 1 to 3, hence the minus one into the zero-based array.
        StrSum = StrSum & " " & CurrencyArr(idx - 1).Replace("  ", " ")

        ' The subunit form uses the Slavic rule even in English. That works because the English
        ' lists repeat the plural in entries 2 and 3.
        If intCents > 0 Then
            ' Получение суммы прописью в копейках или центах
            idx = ExtractLastDigit(intCents)
            idx = IIf(idx = 1, idx, IIf((idx > 1) And (idx < 5), 2, 3))
            If m_OddMoneyInWords Then
                ' Russian kopecks take feminine gender, so one and two use their feminine forms.
                ' LCase removes the capital that Russian_num2str puts on the first letter.
                StrSum &= " " & LCase(Russian_num2str(intCents, IIf(currency = Conv_Currency.RUB, TGender.Female, TGender.Male))) & " " & CentsArr(idx - 1)
            Else
                StrSum &= " " & Trim(intCents) & " " & CentsArr(idx - 1)
            End If

        Else
            ' With no subunits and CutOffZero set, the fourth entry is appended on its own, so 5
            ' English dollars reads "Five dollars only". Without CutOffZero the digits 00 and the
            ' third form follow: "Five dollars 00 cents".
            If m_CutOffZero Then

                idx = 4
                StrSum = StrSum & " " & CentsArr(idx - 1)
            Else

                idx = 3
                StrSum = StrSum & " 00 " & CentsArr(idx - 1)

            End If
        End If

        Return StrSum
    End Function
    ''' <summary>
    ''' Spells an integer in m_Language with a capital first letter. Each of the five digit groups
    ''' is spelled by int2str3 and followed by its scale word, with a case ending chosen from the
    ''' group's last digits. Magnitudes of 10^15 or more return an empty string. In Russian, 2005021
    ''' gives groups 0, 0, 2, 5 and 21 and reads "Два миллиона пять тысяч двадцать один".
    ''' </summary>
    Private Shared Function Russian_num2str(inNumber As Double, gender As TGender) As String
        Dim longNum, strNum As String
        Dim numGroup1, numGroup2, numGroup3, numGroup4, numGroup5 As Integer
        Dim strGroup1, strGroup2, strGroup3, strGroup4, strGroup5 As String
        Dim StrGreateDividers As String

        If inNumber <= -1000000000000000 Or inNumber >= 1000000000000000 Then
            Return ""
        End If

        StrGreateDividers = ""
        strGroup1 = ""
        strGroup2 = ""
        strGroup3 = ""
        strGroup4 = ""
        strGroup5 = ""
        strNum = ""


        longNum = Fix(Math.Abs(inNumber))
        ' Fix and Abs drop the fraction and the sign. The zero padding puts trillions at Mid
        ' offset 1, billions at 4, millions at 7, thousands at 10 and units at 13.
        longNum = New String("0"c, MAX_DIGITS - Len(longNum)) & longNum
        numGroup1 = Mid(longNum, 1, 3)
        numGroup2 = Mid(longNum, 4, 3)
        numGroup3 = Mid(longNum, 7, 3)
        numGroup4 = Mid(longNum, 10, 3)
        numGroup5 = Mid(longNum, 13, 3)

        ' Составление строки прописью

        StrGreateDividers = IIf(inNumber < 0, GreateUnitsInWords(m_Language, 0) & " ", "").ToString
        ' The zero word is the default for the units group and is replaced whenever the number is
        ' non-zero. For 1000, int2str3(0) returns an empty string, so no zero word appears.
        strGroup1 = GreateUnitsInWords(m_Language, 1)

        If inNumber <> 0 Then strGroup1 = int2str3(numGroup5, gender)
        If numGroup4 <> 0 Then
            ' Thousands use feminine one and two. In Russian and Ukrainian, a group ending in one
            ' (as ExtractLastDigit counts it) adds "а", two to four add "и", and anything else
            ' leaves the bare stem. Latvian adds "ts" or "ši" in the same cases; English adds
            ' nothing.
            strGroup2 = int2str3(numGroup4, TGender.Female) & " " & GreateUnitsInWords(m_Language, 2)
            Select Case m_Language
                Case Conv_Language.Ukrainian, Conv_Language.Russian
                    Select Case ExtractLastDigit(numGroup4) - 1
                        Case 0
                            strGroup2 &= "а"
                        Case 1, 2, 3
                            strGroup2 &= "и"
                    End Select
                Case Conv_Language.Latvain
                    Select Case ExtractLastDigit(numGroup4) - 1
                        Case 0
                            strGroup2 &= "ts"
                        Case 1, 2, 3
                            strGroup2 &= "ši"
                    End Select
            End Select

            strGroup2 &= " "


        End If

        If numGroup3 <> 0 Then
            ' Millions in Russian and Ukrainian take no ending after one, "а" after two to four
            ' and "ов" otherwise. For 11, ExtractLastDigit returns 11, so it takes "ов". Latvian
            ' uses "s", "i" and "u".
            strGroup3 = int2str3(numGroup3, TGender.Male) & " " & GreateUnitsInWords(m_Language, 3)
            Select Case m_Language
                Case Conv_Language.Russian, Conv_Language.Ukrainian
                    Select Case ExtractLastDigit(numGroup3) - 1
                        Case 0

                        Case 1, 2, 3
                            strGroup3 &= "а"
                        Case Else
                            strGroup3 &= "ов"
                    End Select
                Case Conv_Language.Latvain
                    Select Case ExtractLastDigit(numGroup3) - 1
                        Case 0
                            strGroup3 &= "s"
                        Case 1, 2, 3
                            strGroup3 &= "i"
                        Case Else
                            strGroup3 &= "u"
                    End Select

            End Select
            strGroup3 &= " "
        End If

        If numGroup2 <> 0 Then
            ' Billions take the same endings as millions.
            strGroup4 = int2str3(numGroup2, TGender.Male) & " " & GreateUnitsInWords(m_Language, 4)
            Select Case m_Language
                Case Conv_Language.Russian, Conv_Language.Ukrainian
                    Select Case ExtractLastDigit(numGroup2) - 1
                        Case 0

                        Case 1, 2, 3
                            strGroup4 &= "а"
                        Case Else
                            strGroup4 &= "ов"
                    End Select
                Case Conv_Language.Latvain
                    Select Case ExtractLastDigit(numGroup2) - 1
                        Case 0
                            strGroup4 &= "s"
                        Case 1, 2, 3
                            strGroup4 &= "i"
                        Case Else
                            strGroup4 &= "u"
                    End Select

            End Select
            strGroup4 &= " "
        End If


        If numGroup1 <> 0 Then
            ' Trillions get case endings only in Russian; other languages keep the bare stem.
            strGroup5 = int2str3(numGroup1, TGender.Male) & " " & GreateUnitsInWords(m_Language, 5)
            If (m_Language = Conv_Language.Russian) Then
                Select Case ExtractLastDigit(numGroup1) - 1
                    Case 0

                    Case 1, 2, 3
                        strGroup5 &= "а"
                    Case Else
                        strGroup5 &= "ов"
                End Select
            End If
            strGroup5 &= " "
        End If

        ' Groups are joined from trillions down to units. The minus word is then put in lower case
        ' ahead of the capitalised number, as in "минус Пять".
        strNum = strGroup5 & strGroup4 & strGroup3 & strGroup2 & strGroup1
        ' приведение первого символа в верхний регистр
        strNum = StrGreateDividers & UCase(Left(strNum, 1)) & Mid(strNum, 2)

        Return strNum
    End Function


    ''' <summary>
    ''' Spells 1 to 999 from the value's decimal string. When the value exceeds 99, its first digit
    ''' picks the hundreds word. The last two digits pick a units word when below 20, or else a tens
    ''' word plus an optional units word. For 347 the hundreds index is 2, the tens index is 4 - 2 =
    ''' 2 and the units index is 7 - 1 = 6. An empty result for zero means empty groups add nothing.
    ''' </summary>
    Private Shared Function int2str3(inNumber As Long, gender As TGender) As String

        Dim s1 As String


        If inNumber = 0 Then
            Return ""
        End If


        ' The gendered forms of one and two are written into slots 0 and 1 of the language's
        ' shared units table before every lookup, so those slots hold whatever the last call wrote.
        Select Case m_Language
            Case Conv_Language.Russian
                Select Case gender
                    Case TGender.Male
                        ruUnitsInWords(0) = "один"
                        ruUnitsInWords(1) = "два"
                    Case TGender.Female
                        ruUnitsInWords(0) = "одна"
                        ruUnitsInWords(1) = "две"
                    Case TGender.Nomale
                        ruUnitsInWords(0) = "одно"
                        ruUnitsInWords(1) = "два"
                End Select
            Case Conv_Language.Ukrainian
                Select Case gender
                    Case TGender.Male
                        ukUnitsInWords(0) = "одна"
                        ukUnitsInWords(1) = "дві"
                    Case TGender.Female
                        ukUnitsInWords(0) = "одна"
                        ukUnitsInWords(1) = "дві"
                    Case TGender.Nomale
                        ukUnitsInWords(0) = "одна"
                        ukUnitsInWords(1) = "дві"
                End Select
            Case Conv_Language.Latvain

                Select Case gender
                    Case TGender.Male
                        lvUnitsInWords(0) = "viens"
                        lvUnitsInWords(1) = "divi"
                    Case TGender.Female
                        lvUnitsInWords(0) = "viena"
                        lvUnitsInWords(1) = "divas"
                    Case TGender.Nomale
                        lvUnitsInWords(0) = "viens"
                        lvUnitsInWords(1) = "divi"

                End Select
        End Select




        Dim strInNumber As String = inNumber
        ' Left(strInNumber, 1) is the hundreds digit only because the value has three digits
        ' whenever it exceeds 99.
        s1 = IIf(inNumber > 99, HundrInWords(m_Language, CInt(Left(strInNumber, 1)) - 1) & " ", "").ToString

        Dim s2 As String

        ' For a value ending in 00 the index is -1, so the array access fails. On Error Resume
        ' Next skips the assignment, s2 keeps the empty string set just before, and 300 yields
        ' only the hundreds word.
        If CLng(Right(strInNumber, 2)) < 20 Then
            On Error Resume Next
            s2 = ""
            s2 = UnitsInWords(m_Language, CInt(Right(strInNumber, 2)) - 1)
            On Error GoTo 0
        Else
            ' A tens digit of 2 to 9 maps to index 0 to 7.
            s2 = TensInWords(m_Language, CInt(Left(Right(strInNumber, 2), 1)) - 2)
            If CLng(Right(inNumber, 1)) > 0 Then
                s2 = s2 & " " & UnitsInWords(m_Language, CInt(Right(strInNumber, 1)) - 1)
            End If
        End If

        Return s1 & s2
    End Function

    ''' <summary>
    ''' Returns the last two digits when they are 20 or less, and the final digit otherwise, so 11
    ''' to 19 stay whole and land in the "many" forms. For example, 12 and 112 give 12, 20 gives 20,
    ''' 21 gives 1 and 23 gives 3. Callers compare the result with 1 and with 2 to 4 to choose a
    ''' case form.
    ''' </summary>
    Private Shared Function ExtractLastDigit(number As Integer) As Integer
        Dim res As Integer = CInt(Right(Trim(number), 2))
        Return IIf(res > 20, res Mod 10, res)
    End Function


#End Region

#Region "Bulgarian digit to word"
    ''' <summary>
    ''' Spells a non-negative amount with word lists read from the resource dictionary; each list is
    ''' a comma-separated string split into a fixed maximum number of pieces. The integer part is
    ''' padded to fifteen digits and walked from the trillions group down to units. Each group
    ''' appends hundreds, tens, teens and units words, an "and" word where needed, and its scale
    ''' word; the subunits follow as digits. Negative input and integer parts longer than fifteen
    ''' digits throw ArgumentException.
    ''' </summary>
    Private Shared Function NumberToTextBG(Number As Double) As String

        Dim Negatives(9) As String, TeensDigits(9) As String, TensDigits(7) As String
        Dim HundredsDigits(9) As String, SingleCount(2) As String, FemaleSingleCount(2) As String
        Dim ThousandCount(6) As String, MilionCount(6) As String
        Dim m_Number As String, strNumberToText As String, TrunNumeber As Double
        Dim Sum As String
        Dim intAfterPoint As Byte, LenNumber As Integer
        Dim GroupsOfThree As Byte, i As Integer, iChar As Integer
        Dim iHundred As Byte, iTen As Byte, iUnit As Byte, iTeens As Byte
        Dim bolFirst As Boolean, bolAnd As Boolean, bolNOTEmpty As Boolean
        Dim TeensArray() As Byte = {30, 40, 50, 60, 70, 80, 90}
        Dim strCurrency As String, strCents As String, strAnd As String

        strNumberToText = ""
        strAnd = ""
        strCents = ""
        strCurrency = ""

        ' The loop only puts the resource loads in sequence; step 3 loads nothing. Negatives is
        ' indexed by unit digit, and its entry 0 serves as the zero word.
        For i = 0 To 9
            Select Case i
                Case 0
                    Sum = Telbebex.Resources.Dictionary.GetResource("IDS_Ones")
                    Negatives = Sum.Split(New Char() {CChar(",")}, 10)
                Case 1
                    Sum = Telbebex.Resources.Dictionary.GetResource("IDS_OnesCount")
                    SingleCount = Sum.Split(New Char() {CChar(",")}, 3)
                Case 2
                    Sum = Telbebex.Resources.Dictionary.GetResource("IDS_OnesCountFem")
                    FemaleSingleCount = Sum.Split(New Char() {CChar(",")}, 3)
                Case 4
                    Sum = Telbebex.Resources.Dictionary.GetResource("IDS_Teens")
                    TeensDigits = Sum.Split(New Char() {CChar(",")}, 10)
                Case 5
                    Sum = Telbebex.Resources.Dictionary.GetResource("IDS_Tens")
                    TensDigits = Sum.Split(New Char() {CChar(",")}, 9)
                Case 6
                    Sum = Telbebex.Resources.Dictionary.GetResource("IDS_Hundrets")
                    HundredsDigits = Sum.Split(New Char() {CChar(",")}, 10)
                Case 7
                    Sum = Telbebex.Resources.Dictionary.GetResource("IDS_Thousands")
                    ThousandCount = Sum.Split(New Char() {CChar(",")}, 7)
                Case 8
                    Sum = Telbebex.Resources.Dictionary.GetResource("IDS_ThousandsCount")
                    MilionCount = Sum.Split(New Char() {CChar(",")}, 7)
                Case 9
                    strCurrency = Telbebex.Resources.Dictionary.GetResource("IDS_Currency")
                    strCents = Telbebex.Resources.Dictionary.GetResource("IDS_CurrencyCents")
                    strAnd = Telbebex.Resources.Dictionary.GetResource("IDS_AndString")

            End Select
        Next

        If Number < 0 Then
            Throw New ArgumentException()
        End If

        ' Subunits are the decimal fraction times 100, rounded to whole digits by the "00" format,
        ' so 3.07 gives 7.
        intAfterPoint = System.Convert.ToByte(Format(CDbl(System.Convert.ToDecimal(Number) - Decimal.Floor(System.Convert.ToDecimal(Number))) * 100, "00"))
        TrunNumeber = CDbl(Decimal.Truncate(System.Convert.ToDecimal(Number)))

        m_Number = TrunNumeber.ToString

        If m_Number.Length > MAX_DIGITS Then
            Throw New ArgumentException()
        End If

        m_Number = m_Number.PadLeft(MAX_DIGITS, "0"c)

        ' MAX_DIGITS is a multiple of three, so this always yields five groups.
        If Len(m_Number) Mod 3 <> 0 Then
            GroupsOfThree = Len(m_Number) \ 3 + 1
        Else
            GroupsOfThree = Len(m_Number) \ 3
        End If

        For i = 1 To GroupsOfThree

            ' Group i covers digits 3i-2 to 3i. iChar counts down from 5 for trillions to 1 for
            ' units, and iChar minus one indexes the scale word tables.
            LenNumber = System.Convert.ToInt32(m_Number.Substring(i * 3 - 3, 3))
            iHundred = LenNumber \ 100
            iTen = System.Convert.ToInt32((LenNumber Mod 100) \ 10)
            iUnit = System.Convert.ToInt32(LenNumber Mod 10)
            iTeens = System.Convert.ToInt32(LenNumber Mod 100)


            bolFirst = True

            iChar = 6 - i

            ' bolAnd becomes True once a higher group is non-zero. It then decides whether the
            ' "and" word goes before a round-hundreds units group, such as the 200 in 1200.
            If iChar = 1 And bolAnd = True And iHundred > 0 And iTeens = 0 Then
                strNumberToText = strNumberToText & " " & strAnd
            End If
            strNumberToText = strNumberToText & HundredsDigits(iHundred)

            ' The "and" word also comes before 1 to 20 and before the round tens 30 to 90 when a
            ' hundreds word or a higher group came first, as in 120 or 1005.
            If (iTeens >= 1 And iTeens <= 20 Or Array.IndexOf(TeensArray, iTeens) <> -1) And (iHundred <> 0 Or bolAnd = True) Then
                strNumberToText = strNumberToText & " " & strAnd
            End If

            ' A tens digit above one is followed by the "and" word when a non-zero unit comes
            ' next. A tens digit of one picks a teens word and sets bolFirst to False, so no unit
            ' word follows.
            If iTen > 1 Then
                strNumberToText = strNumberToText & TensDigits(iTen - 1)
                If iUnit > 0 Then
                    strNumberToText = strNumberToText & " " & strAnd
                End If
            ElseIf iTen = 1 Then
                bolFirst = False
                strNumberToText = strNumberToText & TeensDigits(iTeens - 10)
            End If

            If iUnit >= 3 And iUnit <= 9 And bolFirst = True Then
                strNumberToText = strNumberToText & Negatives(iUnit)
            End If

            ' A single one in the thousands group (iChar 2) is dropped, so 1000 reads as the scale
            ' word alone; other groups use SingleCount(1).
            If iUnit = 1 And bolFirst = True Then
                bolNOTEmpty = (iChar <> 2 Or LenNumber > 1)
                If bolNOTEmpty Then
                    strNumberToText = strNumberToText & SingleCount(iUnit)
                End If
            End If

            ' Two takes SingleCount(2) in the thousands group and FemaleSingleCount(2) in every
            ' other group.
            If iUnit = 2 And bolFirst = True Then
                If iChar = 2 Then
                    strNumberToText = strNumberToText & SingleCount(iUnit)
                Else
                    strNumberToText = strNumberToText & FemaleSingleCount(iUnit)
                End If
            End If

            ' Non-zero groups above units get a scale word: the ThousandCount entry when the group
            ' is exactly one, the MilionCount entry otherwise.
            If iChar > 1 And LenNumber > 0 Then
                bolAnd = True
                If LenNumber > 1 Then
                    strNumberToText = strNumberToText & MilionCount(iChar - 1)
                Else
                    strNumberToText = strNumberToText & ThousandCount(iChar - 1)
                End If
            End If
        Next

        strNumberToText = strNumberToText.Trim

        ' A zero integer part gives the zero word from Negatives(0). This also keeps the Substring
        ' calls below from running on an empty string.
        If strNumberToText = "" Then
            strNumberToText = Negatives(0).Trim
        End If

        ' Rewrites SingleCount(2) followed by the plural thousands word, MilionCount(1), into the
        ' FemaleSingleCount(2) form.
        strNumberToText = strNumberToText.Replace((SingleCount(2).Trim & " " & MilionCount(1).Trim), (FemaleSingleCount(2).Trim & " " & MilionCount(1).Trim))

        ' Subunits are written as digits after the "and" word, and the first letter is
        ' capitalised.
        If intAfterPoint > 0 Then
            strNumberToText = strNumberToText.Substring(0, 1).ToUpperInvariant() + strNumberToText.Substring(1) + " " + strCurrency + " " + strAnd + " " + intAfterPoint.ToString + " " + strCents
        Else
            strNumberToText = strNumberToText.Substring(0, 1).ToUpperInvariant() + strNumberToText.Substring(1) + " " + strCurrency
        End If
        ' Two replacements, one for a capitalised first word and one for a lower-case first word,
        ' swap Negatives(2) followed by the currency for SingleCount(2). After that, everything
        ' past the first character, currency and subunit words included, is lower-cased.
        strNumberToText = strNumberToText.Replace((Negatives(2).Trim.Substring(0, 1).ToUpperInvariant() + Negatives(2).Trim.Substring(1) + " " + strCurrency), (SingleCount(2).Trim.Substring(0, 1).ToUpperInvariant() + SingleCount(2).Trim.Substring(1) + " " + strCurrency))

        strNumberToText = strNumberToText.Replace((Negatives(2).Trim.Substring(0, 1) + Negatives(2).Trim.Substring(1) + " " + strCurrency), (SingleCount(2).Trim.Substring(0, 1).ToUpperInvariant() + SingleCount(2).Trim.Substring(1) + " " + strCurrency))
        strNumberToText = strNumberToText.Substring(0, 1) + strNumberToText.Substring(1).ToLower
        Return strNumberToText
    End Function

#End Region

#Region "Romanian digit to word"

    ''' <summary>
    ''' Sparse Romanian word table filled by RO_InitTextArrays. It holds 1 to 20, the round tens and
    ''' the round hundreds at their own value, plus special forms at 901 to 909 reached through
    ''' RO_GetNum. Other slots stay Nothing.
    ''' </summary>
    Private Shared ronum As String()

    ''' <summary>
    ''' Rebuilt on every RO_NumberToText call.
    ''' </summary>
    Private Shared Sub RO_InitTextArrays()
        ReDim ronum(909)          'definire matrice de cuvinte pentru citirea numerelor

        ronum(0) = ""
        ronum(1) = "unu"
        ronum(2) = "doi"
        ronum(3) = "trei"
        ronum(4) = "patru"
        ronum(5) = "cinci"
        ronum(6) = "şase"
        ronum(7) = "şapte"
        ronum(8) = "opt"
        ronum(9) = "nouă"
        ronum(10) = "zece"
        ronum(11) = "unsprezece"
        ronum(12) = "doisprezece"
        ronum(13) = "treisprezece"
        ronum(14) = "patrusprezece"
        ronum(15) = "cincisprezece"
        ronum(16) = "şaisprezece"
        ronum(17) = "şaptesprezece"
        ronum(18) = "optsprezece"
        ronum(19) = "nouăsprezece"
        ronum(20) = "douăzeci"
        ronum(30) = "treizeci"
        ronum(40) = "patruzeci"
        ronum(50) = "cincizeci"
        ronum(60) = "şaizeci"
        ronum(70) = "şaptezeci"
        ronum(80) = "optzeci"
        ronum(90) = "nouăzeci"
        ronum(100) = "una suta"
        ronum(200) = "două sute"
        ronum(300) = "trei sute"
        ronum(400) = "patru sute"
        ronum(500) = "cinci sute"
        ronum(600) = "şase sute"
        ronum(700) = "şapte sute"
        ronum(800) = "opt sute"
        ronum(900) = "nouă sute"

        ronum(901) = "una"
        ronum(902) = "două"
        ronum(903) = "douăsprezece"
        ronum(904) = "mii"
        ronum(905) = "mie"
        ronum(906) = "milioane"
        ronum(907) = "milion"
        ronum(908) = "miliarde"
        ronum(909) = "miliard"
    End Sub

    ''' <summary>
    ''' Rounds to two decimals and spells the whole part with RO_Spell. It then appends the currency
    ''' word, the subunit digits and the subunit word. Val selects lei, rubles, USD or euros, and
    ''' sex selects the gender RO_Spell uses. Zero returns an empty string, and amounts of
    ''' 2,000,000,000 or more return a single space. With the defaults, 12.5 gives "Doisprezece lei
    ''' 50 bani".
    ''' </summary>
    Public Shared Function RO_NumberToText(num As Double, Optional Val As String = "LEI", Optional sex As String = "M", Optional Cnt As String = "") As String
        Dim cents As Double
        Dim whole As Long
        Dim longWhole As String = ""
        Dim CentsL As String = ""
        Dim strWhole As String = ""
        Dim cur1 As String = "", cur2 As String = ""
        Dim Result As String = ""
        Dim Result2 As String = ""
        Dim bani As String = "", leu As String = ""

        RO_InitTextArrays()

        RO_NumberToText = ""

        If num = 0 Then
            Exit Function
        End If

        ' The variable named bani receives the main currency's singular and leu receives the
        ' subunit's singular. Each replaces the plural only when its count is one.
        If (Trim(Val)) = "" Or Val = "LEI" Then
            cur1 = " lei "
            cur2 = " bani "
            bani = " leu "
            leu = " bani"
        ElseIf Val = "RUR" Then
            cur1 = " ruble "
            cur2 = " copeici "
            bani = " rubla "
            leu = " copeica"
        ElseIf Val = "USD" Then
            cur1 = " USD "
            cur2 = " centi "
            bani = " USD "
            leu = " cent"
        ElseIf Val = "EUR" Then
            cur1 = " EUR "
            cur2 = " euro centi "
            bani = " EUR "
            leu = " euro cent"
        End If


        ' Format rounds to two places, and the string converts back to a Double for the arithmetic
        ' below.
        cents = Format(num, "0.00")

        If (num < 0) Then
            cents = -cents
            Result = "minus "
        End If

        If cents >= 2000000000 Then
            RO_NumberToText = " "
            Exit Function
        End If

        whole = Fix(cents)        'partea cu leul intreg
        strWhole = RO_Spell(whole, sex)

        If Trim(strWhole) <> "" Then
            longWhole = strWhole
        Else
            longWhole = "Zero"
        End If

        ' A whole part of exactly one becomes the article that matches sex and takes the singular
        ' currency word.
        If Fix(cents) = 1 Then
            cur1 = bani
            If sex = "M" Then
                longWhole = "Un"
            Else
                longWhole = "O"
            End If
        End If


        ' The subunits stay as digits, taken from the rounded fraction times 100.
        CentsL = Left(Fix(Format((cents - whole) * 100, "00")), 2)    'preia primele 2 cifre dupa virgula
        Dim vt As Integer = CInt(CDbl(CentsL))

        ' A subunit count of one takes the singular subunit word.
        If vt = 1 Then
            cur2 = leu
        Else
            cur2 = cur2
        End If

        Result = Result & Trim((longWhole & cur1 & CentsL & cur2))

        Result = UCase(Mid(Result, 1, 1)) + Mid(Result, 2)

        Result2 = Result

        Return Result2

    End Function

    ''' <summary>
    ''' Maps a key to a ronum index. The keys -1, -2 and -12 select the feminine forms of 1, 2 and
    ''' 12. The keys 1000, 1000000 and 1000000000 select the plural scale words, and the same keys
    ''' plus one select the singular. Any other key indexes ronum directly.
    ''' </summary>
    Private Shared Function RO_GetNum(Index As Long) As String
        Dim ind As Long
        Dim Result As String = ""

        Select Case Index
            Case -12
                ind = 903
            Case -1
                ind = 901
            Case -2
                ind = 902
            Case 1000
                ind = 904
            Case 1001
                ind = 905
            Case 1000000
                ind = 906
            Case 1000001
                ind = 907
            Case 1000000000
                ind = 908
            Case 1000000001
                ind = 909
            Case Else
                ind = Index
        End Select
        Result = ronum(ind)
        Return Result
    End Function

    ''' <summary>
    ''' Recursive Romanian speller. Values up to 999 are built from a hundreds word, then either a
    ''' word for 10 to 20 or a tens word joined to the unit with "si ". Larger values split off the
    ''' top group, spell it with a scale word passed as p_coef, and recurse on the rest.
    ''' p_num_before marks that something came before the unit, which keeps the singular scale word
    ''' out. For 47 in male gender the result is "patruzeci " followed by "si şapte".
    ''' </summary>
    Private Shared Function RO_Spell(p_num As Long, p_sex As String, Optional p_coef As Long = 0, Optional p_num_before As Long = 0) As String
        Dim num As Long
        Dim num_before As Long
        Dim rest As Long
        Dim result As String = ""

        num = p_num
        num_before = p_num_before

        If num >= 1 And num <= 999 Then
            If num >= 100 Then
                rest = num Mod 100
                result = RO_GetNum(num - rest) & " "
                num = rest
                num_before = 1
            End If

            If num >= 10 And num <= 20 Then
                ' In feminine gender, 12 uses the form stored at key -12.
                If num = 12 And p_sex = "F" Then
                    result = result & RO_GetNum(-num)                     '"douăsprezece" in loc de "doisprezece"
                Else
                    result = result & RO_GetNum(num)
                End If
                If p_coef <> 0 Then
                    result = result & " " & RO_GetNum(p_coef)
                End If

            Else
                If (num > 20) Then

                    rest = num Mod 10
                    result = result & RO_GetNum(num - rest) & " "
                    num_before = num - rest
                    num = rest
                End If

                ' Male gender, or units above two, use the plain words; feminine one and two use
                ' the negative keys.
                If num > 2 Or p_sex = "M" Then
                    If num_before >= 20 And _
                            num_before <= 99 And _
                            rest <> 0 Then
                        result = result & "si " & RO_GetNum(num)
                    Else
                        result = result & RO_GetNum(num)
                    End If
                Else
                    If num_before >= 20 And _
                            num_before <= 99 And _
                            rest <> 0 Then
                        result = result & "si " & RO_GetNum(-num)
                    Else
                        result = result & RO_GetNum(-num)
                    End If

                End If

                If p_coef <> 0 Then
                    ' CDbl(True) is -1 in Visual Basic, so Math.Abs turns the test into 1 or 0.
                    ' The key moves to the singular scale word only for a bare one: RO_Spell(1,
                    ' "F", 1000) gives "una mie" and RO_Spell(5, "F", 1000) gives "cinci mii".
                    result = result & " " & RO_GetNum(p_coef + Math.Abs(CDbl(num = 1 And num_before = 0)))
                End If
            End If

        ElseIf num >= 1000 And num <= 999999 Then
            rest = num Mod 1000
            num = num - rest
            ' Thousands are spelled in feminine gender with the thousand scale. Dividing by 1000
            ' is exact because the rest was subtracted first.
            result = RO_Spell(num / 1000, "F", 1000)

            If rest > 0 Then
                result = result & " " & RO_Spell(rest, p_sex)
            End If
        ElseIf num >= 1000000 And num <= 999999999 Then
            rest = num Mod 1000000
            num = num - rest

            If num = 1000000 Then
                result = "un milion"
            Else
                ' The tests hold when the millions count ends in 2, as in 2, 12 or 32 million.
                ' Those counts use feminine gender and the others masculine; p_num_before set to 1
                ' keeps the scale word plural.
                If num Mod 100000000 = 2000000 Or _
                        num Mod 10000000 = 2000000 Then
                    result = RO_Spell(num / (1000000), "F", 1000000, 1)
                Else
                    result = RO_Spell(num / (1000000), "M", 1000000, 1)
                End If

            End If

            result = result & " " & RO_Spell(rest, p_sex)
        ElseIf num >= 1000000000 And num <= 999999999999 Then
            rest = num Mod 1000000000
            num = num - rest

            ' Exactly one billion has a fixed phrase, and other multiples recurse with the plural
            ' scale word.
            If num = 1000000000 Then
                result = "un miliard"
            Else
                result = RO_Spell(num / (1000000000), "M", 1000000000, 1)

            End If
            If (rest > 0) Then
                result = result & " " & RO_Spell(rest, p_sex)
            End If

        End If

        Return result
    End Function
#End Region

End Class
