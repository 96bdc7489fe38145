Imports System.Globalization
Imports System.IO
Imports Telbebex.Resources

Public Class DictionaryTests

    <Fact>
    Public Sub GetResource_FindsAKeyAndGivesEmptyForAMissingOne()
        ' Dictionary.Culture is shared state, so each test sets it before reading.
        Dictionary.Culture = New CultureInfo("en-US")
        Assert.Equal("Delivery", Dictionary.GetResource("strDeliveryOp"))
        ' A missing key gives an empty string, not the key and not an exception.
        Assert.Equal(String.Empty, Dictionary.GetResource("strNoSuchKey"))
    End Sub

    <Fact>
    Public Sub GetResource_FallsBackToEnglishForAnUntranslatedText()
        Dictionary.Culture = New CultureInfo("en-US")
        Dictionary.UseENresourceStore = True
        ' The resource is read under en-US with the English store enabled before ResourcePath
        ' moves to the temporary folder, whose file holds only bg values.
        Dictionary.GetResource("strDeliveryOp")
        Dim folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(Path.Combine(folder, "Resources"))
        ' The bg value "not translated" for strDeliveryOp is expected to give the English
        ' "Delivery", while strSaleOp's real translation is returned as written.
        File.WriteAllText(Path.Combine(folder, "Resources", "Dictionary.xml"),
            "<TranslationDictionaries><Dictionary Product=""All"">" &
            "<Data Key=""strDeliveryOp""><Values><Value Lang=""bg"">not translated</Value></Values></Data>" &
            "<Data Key=""strSaleOp""><Values><Value Lang=""bg"">Продажба</Value></Values></Data>" &
            "</Dictionary></TranslationDictionaries>")
        Try
            Dictionary.ResourcePath = folder
            Dictionary.Culture = New CultureInfo("bg-BG")
            Assert.Equal("Delivery", Dictionary.GetResource("strDeliveryOp"))
            Assert.Equal("Продажба", Dictionary.GetResource("strSaleOp"))
        Finally
            ' The path and culture are restored even when an assertion fails, so later tests see
            ' the default dictionary.
            Dictionary.ResourcePath = Nothing
            Dictionary.Culture = New CultureInfo("en-US")
            Directory.Delete(folder, True)
        End Try
    End Sub

End Class
