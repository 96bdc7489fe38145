Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources

Public Class NumberToTextTests

    ''' <summary>
    ''' Every test in the class looks up resources through Dictionary under en-US, and the expected
    ''' texts below assume that culture.
    ''' </summary>
    Public Sub New()
        Dictionary.Culture = New CultureInfo("en-US")
    End Sub

    ''' <summary>
    ''' The same amount, 1234.56, is converted for each country with English passed as the language.
    ''' Most expected texts still come out in the country's own language. Only the Georgian and
    ''' Syrian texts spell the 56 cents out; the others print them as digits.
    ''' </summary>
    <Theory>
    <InlineData(TCountry.Bulgaria, "Thousand two hundred thirty and four leva and 56 stotinki")>
    <InlineData(TCountry.Russia, "Одна тысяча двести тридцать четыре рубля 56 копеек")>
    <InlineData(TCountry.Ukraine, "Одна тисяча двісті тридцять чотири гривні 56  копійок")>
    <InlineData(TCountry.Latvia, "Viena tūkstots divsimt trīsdesmit četri eiro 56 centi")>
    <InlineData(TCountry.Romania, "Una mie două sute treizeci si patru lei 56 bani")>
    <InlineData(TCountry.Georgia, "ერთი ათას ორას ოცდათოთხმეტი ლარი და  ორმოცდათექვსმეტი თეთრი")>
    <InlineData(TCountry.UnitedKingdom, "One thousand two hundred thirty four pounds 56 pennies")>
    <InlineData(TCountry.Syria, "فقط ألف ومائتان وأربع وثلاثون ليرة سورية وستة وخمسون قرشاً لا غير")>
    Public Sub Convert_WritesTheAmountInTheCountrysLanguage(ByVal country As TCountry, ByVal expected As String)
        Assert.Equal(expected, NumberToText.Convert(1234.56, TLanguage.English, country))
    End Sub

    <Fact>
    Public Sub Convert_BulgarianJoinsThousandsAndUnitsWithTheConjunction()
        ' With 2002.05, "and" joins the thousands to the units. The 5 cents print as "5", not
        ' "05".
        Assert.Equal("Two thousand and two leva and 5 stotinki", NumberToText.Convert(2002.05, TLanguage.English, TCountry.Bulgaria))
    End Sub

    <Fact>
    Public Sub Convert_ArabicTakesTheNounFormTheCountAsksFor()
        ' The count 3 takes the plural noun ليرات and 15 takes the singular ليرة, as Arabic
        ' counting requires.
        Assert.Equal("فقط ثلاث ليرات سورية لا غير", NumberToText.Convert(3, TLanguage.Arabic, TCountry.Syria))
        Assert.Equal("فقط خمس عشرة ليرة سورية لا غير", NumberToText.Convert(15, TLanguage.Arabic, TCountry.Syria))
        ' GetLanguage is shared state. It is saved here and restored in the Finally block, so the
        ' switch to Arabic reaches only the Bahrain call and no later test.
        Dim language As DelegateGetLanguage = GetLanguage
        Try
            GetLanguage = Function() CInt(TLanguage.Arabic).ToString()
            Assert.Contains("دنانير بحرينية", NumberToText.Convert(3, TLanguage.Arabic, TCountry.Bahrain))
        Finally
            GetLanguage = language
        End Try
    End Sub

    <Fact>
    Public Sub Convert_NegativeAmountsAndLatvianAndGeorgianMillionsAreWritten()
        ' The Russian negative amount gets a "минус" prefix. Georgian writes the million word in
        ' two forms: a shorter one when more groups follow (2500300) and the full one when the
        ' number ends on it (3000000).
        Assert.Equal("минус Пять рублей 50 копеек", NumberToText.Convert(-5.5, TLanguage.Russian, TCountry.Russia))
        Assert.Equal("Divi miljoni  eiro 00 centi", NumberToText.Convert(2000000, TLanguage.English, TCountry.Latvia))
        Assert.Equal("ორი მილიონ ხუთასი ათას სამასი ლარი და  00 თეთრი", NumberToText.Convert(2500300, TLanguage.English, TCountry.Georgia))
        Assert.Equal("სამი მილიონი ლარი და  00 თეთრი", NumberToText.Convert(3000000, TLanguage.English, TCountry.Georgia))
    End Sub

    <Fact>
    Public Sub CutOffZeroAndOddMoneyInWords_ChangeHowTheCentsAreWritten()
        ' CutOffZero and OddMoneyInWords are set on an instance, yet they change what the shared
        ' Convert returns. The Finally block puts them back to True and False for the tests that
        ' follow.
        Dim converter As New NumberToText()
        Try
            ' With CutOffZero on, a whole amount ends in "only". Once it is off, the zero cents
            ' are written as "00 pennies".
            Assert.Equal("Twenty one pounds only", NumberToText.Convert(21, TLanguage.English, TCountry.UnitedKingdom))
            converter.CutOffZero = False
            Assert.Equal("Twenty one pounds 00 pennies", NumberToText.Convert(21, TLanguage.English, TCountry.UnitedKingdom))
            converter.OddMoneyInWords = True
            Assert.Equal("Один рубль двадцать пять копеек", NumberToText.Convert(1.25, TLanguage.Russian, TCountry.Russia))
        Finally
            converter.CutOffZero = True
            converter.OddMoneyInWords = False
        End Try
    End Sub

End Class
