' Recognises, validates and splits scanned marking codes (GS1 DataMatrix and several fixed-length
' layouts), then links them to goods rows and to the EGAISExcise table. A raw scan is usually
' passed through BarcodePatch, which strips GS and CR characters, classifies the string with
' CheckGS1Datamatrix and puts GS separators back at the fixed offsets of the detected layout.
' ShowDatamatrixForm and GetItemByDataMatrix then cut GTIN, serial, price or weight from that
' string by absolute character offsets. CheckExistingExcise looks the code up in EGAISExcise,
' creating the table when the database reports it missing, and SaveDatamatrixIntoEgaisExcisesTable
' records the status after a sale, write-off or restricted income.
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources
Imports System.Text
Imports System.Text.RegularExpressions

Namespace Nomenclatures

''' <summary>
''' The instance keeps only a database handle and a country. CheckGS1Datamatrix and
''' isTobaccoDatamatrix are Shared, and CheckGS1Datamatrix also keeps its own cache in Static locals
''' that every caller shares.
''' </summary>
Public Class ExciseLabeling

    ''' <summary>
    ''' The instance country from the constructor. ShowDatamatrixForm uses it for parsing and
    ''' GetItemByDataMatrix uses it in the MilkPattern branch, while other methods take a country
    ''' parameter instead.
    ''' </summary>
    Private m_Country As TCountry
    ''' <summary>
    ''' Every EGAISExcise query, update and CREATE TABLE in CheckExistingExcise and
    ''' SaveDatamatrixIntoEgaisExcisesTable runs through this handle.
    ''' </summary>
    Private dbApplication As Database
    Private formattedDateFrom As String
    Private formattedDateTo As String

    ''' <summary>
    ''' Total length of the plain tobacco code: 14 GTIN characters plus 15 more, the same 14+15
    ''' split that DatamatrixTobaccoMask and the TabacoPattern regex (14+7+4+4) use.
    ''' </summary>
    Private Const DatamatrixTobacoLength As Integer = 29
    ''' <summary>
    ''' Group 1 is the 14-digit GTIN after "01", and group 2 is the serial after "21" up to the
    ''' first GS (char 29). After that GS comes either "8005" with 1 to 10 digits (group 3 and group
    ''' 4) or any run of non-GS characters. A single leading GS is optional.
    ''' </summary>
    Private Const DatamatrixFootWearMask As String = "^(?:[\x1D]?)01([0-9]{14})21([^\x1D]*)[\x1D]((?:8005([0-9]{1,10})|(?:[^\x1D]*)))"
    Private Const GS1DataMatrixMask As String = "^01([0-9]{14})21"
    ''' <summary>
    ''' Exactly 14 digits followed by exactly 15 characters of any kind, so the string must be 29
    ''' characters long to match.
    ''' </summary>
    Private Const DatamatrixTobaccoMask As String = "^([0-9]{14})(.{15})$"
    ''' <summary>
    ''' Fixed lengths passed to ExtractFromDataMatrix and ExtractSerialFromGS1. Changing one shifts
    ''' every substring cut that uses it.
    ''' </summary>
    Public Const GTINLenth As Integer = 14
    Public Const SerialTobacoLength As Integer = 7
    Public Const SerialFootWearLength As Integer = 13
    Public Const MRPTobacoLength As Integer = 4
    Public Const BlockMRPTobacoLength As Integer = 6
    Public Const MilkLength As Integer = 6
    ''' <summary>
    ''' Values SaveDatamatrixIntoEgaisExcisesTable writes to the Status column are only 0, 1 and 2.
    ''' TableNotFound (-1) is set in memory by CheckExistingExcise when a lookup fails, and it stops
    ''' the insert.
    ''' </summary>
    Enum eExciseStatus As Integer
        TableNotFound = -1
        NewExcise = 0
        Sold
        WriteOFF
    End Enum
    Private m_DataMatrixType As eLabeledItemsType = eLabeledItemsType.unknownType
    ''' <summary>
    ''' Passed ByRef through the lookup and save methods. CheckExistingExcise overwrites ItemId and
    ''' Status from the database row, and the save method sets ObjectID, so callers see these fields
    ''' change.
    ''' </summary>
    Structure ExciseStructure
        Public ItemId As Long
        Public ObjectID As Long
        Public FORMA As String
        Public FORMB As String
        Public Status As eExciseStatus
        Public Excise As String
        Public ItemType As eLabeledItemsType
        Public GTIN As String
        Public Serial As String
    End Structure

    Structure LabeledItem
        Public Excise As String
        Public Prefix As String
        Public GTIN As String
        Public Serial As String
        Public MRP As Double
        Public LabelType As eLabeledItemsType
    End Structure


    ''' <summary>
    ''' Both values are kept for the lifetime of the instance. No query runs here.
    ''' </summary>
    Public Sub New(ByVal db As Database, ByVal country As TCountry)
        dbApplication = db
        m_Country = country
    End Sub
    ''' <summary>
    ''' Returns the trimmed code when it passes every check, otherwise an empty string, and shows a
    ''' warning for the TEST and character-set failures. Input that is empty or only spaces is
    ''' returned exactly as given.
    ''' </summary>
    Public Function CheckTobacoDatamatrix(ByVal Value As String) As String
        Dim I As Long, arr() As Byte

        If Not Trim(Value) = "" Then
            Value = Trim(Value)                             'Пробелы слева и справа
            ' A wrong length blanks Value without a message. The later checks then see "" and do
            ' nothing: Right("",4) is not "TEST", and GetBytes("") gives an empty array whose
            ' UBound is -1, so the loop never runs.
            If Len(Value) <> DatamatrixTobacoLength Then         'Длина строки
                Value = ""
            End If
            ' The comparison is case-sensitive, so only a code ending in uppercase "TEST" is
            ' rejected.
            If Right(Value, 4) = UCase("TEST") Then
                MIMessageBox.Show("Отсканированный Datamatrix не прошёл валидацию! Отложите пачку в сторону для дальнейшего анализа!",
                        Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Value = ""
            End If
            ' Allowed characters for the plain tobacco code. Any byte not in this list raises the
            ' keyboard-layout warning and clears the result at the first bad byte.
            Dim strLatinChars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789!""%&'()*+-./_,:;=<>?"
            arr = Encoding.ASCII.GetBytes(Value)            'Массив кодов
            For I = 0 To UBound(arr)                        'Проверка диапазона текста
                ' InStr is 1-based and returns 0 when the character is absent, so subtracting 1
                ' turns "not found" into -1.
                If InStr(1, strLatinChars, ChrW(arr(I))) - 1 = -1 Then
                    MIMessageBox.Show(Dictionary.GetResource("strWrongKeyboardLayout"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    Value = ""
                    Exit For
                End If
            Next
        End If
        CheckTobacoDatamatrix = Value
    End Function

    ''' <summary>
    ''' Same contract as CheckTobacoDatamatrix (trimmed value or ""), but with no length rule. When
    ''' Validate is True, the prefix check of IsFootWearDatamatrix replaces it.
    ''' </summary>
    Public Function CheckFootWearDatamatrix(ByVal Value As String, Optional ByVal Validate As Boolean = True) As String
        Dim I As Long, arr() As Byte

        If Not Trim(Value) = "" Then
            Value = Trim(Value)                             'Пробелы слева и справа

            If Validate Then
                ' A failed prefix check blanks Value silently, and the remaining checks then pass
                ' over the empty string.
                If Not IsFootWearDatamatrix(Value) Then Value = ""
            End If
            If Right(Value, 4) = UCase("TEST") Then
                MIMessageBox.Show("Отсканированный Datamatrix не прошёл валидацию! Отложите коробку/Датаматрикс в сторону для дальнейшего анализа!",
                        Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Value = ""
            End If
            Dim strLatinChars As String = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789!""%&'*()+-./_,:;=<>?"
            arr = Encoding.ASCII.GetBytes(Value)            'Массив кодов
            For I = 0 To UBound(arr)                        'Проверка диапазона текста
                ' Byte 29 (GS) is accepted in addition to the listed characters, so codes that
                ' BarcodePatch has already split with GS separators still pass.
                If InStr(1, strLatinChars, ChrW(arr(I))) - 1 = -1 AndAlso arr(I) <> 29 Then
                    MIMessageBox.Show(Dictionary.GetResource("strWrongKeyboardLayout"), Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                    Value = ""
                    Exit For
                End If
            Next
        End If
        CheckFootWearDatamatrix = Value
    End Function


    ''' <summary>
    ''' A pure shape test with no trimming or GS removal. For example, "12345678901234" followed by
    ''' any 15 characters matches, and a 30-character string does not. Any exception is logged and
    ''' reported as False.
    ''' </summary>
    Public Shared Function isTobaccoDatamatrix(ByVal Value As String) As Boolean
        Try
            Return Regex.Match(Value, DatamatrixTobaccoMask, RegexOptions.IgnoreCase).Success
        Catch ex As Exception
            WriteError(ex, "ExciseLabeling.isTobaccoDatamatrix")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Checks only fixed positions in the trimmed value: "01" at characters 1 and 2, and "21" at
    ''' characters 17 and 18, which is where the serial identifier follows a 14-digit GTIN. Nothing
    ''' else in the string is examined.
    ''' </summary>
    Public Function IsFootWearDatamatrix(ByVal Value As String) As Boolean
        'Проверка Datamatrix на обувь
        Dim Validate As Boolean
        Try
            Validate = False
            If Not Trim(Value) = "" Then
                Value = Trim(Value)
                If Mid(Value, 1, 2) = "01" AndAlso Mid(Value, 17, 2) = "21" Then
                    Validate = True
                End If
            Else
                Validate = False
            End If
            Return Validate
        Catch ex As Exception
            WriteError(ex, "ExciseLabeling.IsFootWearDatamatrix")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Classifies a code into an eGS1ValidationResult after removing GS characters and trimming.
    ''' Fixed-length tobacco and certificate shapes are tested first. Strings of the form "01"+14
    ''' characters+"21" then go through an ordered series of footwear, tobacco and milk tests, and
    ''' Ukraine alone adds a post-office test. Any exception returns notExists.
    ''' </summary>
    Public Shared Function CheckGS1Datamatrix(ByVal value As String, ByVal country As TCountry) As eGS1ValidationResult
        ' Static locals persist across calls and are shared by every caller of this Shared method.
        ' The cache key is only the cleaned string, so a repeated string returns the earlier
        ' result even when a different country is passed.
        Static lastValue As String
        Static lastResult As eGS1ValidationResult
        Try
            Dim tValue As String = value
            Dim BarcodeType As eGS1ValidationResult = eGS1ValidationResult.notExists
            ' Removing GS before matching lets raw scans and strings already split by BarcodePatch
            ' classify the same way, and lets them hit the same cache entry.
            tValue = Trim(Replace(tValue, Chr(29), ""))
            If Not tValue = "" Then
                ' This early exit happens before any pattern is tried. Empty input skips it and
                ' goes straight to the exit label, which caches "" as notExists.
                If tValue = lastValue Then
                    CheckGS1Datamatrix = lastResult
                    Exit Function
                End If
                ' 14 digits, 7, 4 and 4 characters, 29 in total. Such a string ends here and never
                ' reaches the Ukraine post-office test.
                If Regex.Match(tValue, "^(\d{14})(.{7})(.{4})(.{4})$", RegexOptions.ExplicitCapture).Success Then
                    BarcodeType = eGS1ValidationResult.TabacoPattern
                ElseIf Regex.Match(tValue, "^(\w{2})\-(.{6})\-(.{10})$", RegexOptions.ExplicitCapture).Success Then
                    BarcodeType = eGS1ValidationResult.CertificatePatern
                Else
                    ' The remaining tests apply only to strings with "01" at characters 1 and 2
                    ' and "21" at characters 17 and 18. Each regex that matches jumps to
                    ' exitFunction, so the order of the tests below decides the result.
                    If BarcodeType = eGS1ValidationResult.notExists AndAlso (Mid(tValue, 1, 2) = "01" AndAlso Mid(tValue, 17, 2) = "21") Then
                        BarcodeType = eGS1ValidationResult.FootWeareCodeProduct
                        ' "8005" at character 26 means a 7-character serial (characters 19 to 25)
                        ' followed by that identifier. This test beats every regex below it.
                        If Mid(tValue, 26, 4) = "8005" Then
                            BarcodeType = eGS1ValidationResult.FootWearQR_Code
                            GoTo exitFunction
                        End If
                        ' The numbers in each pattern are field widths. Here the serial is 13
                        ' characters, the 91 field 4 and the 92 field 88, for 2+14+2+13+2+4+2+88 =
                        ' 127 characters in all.
                        If Regex.Match(tValue, "^(01)(\d{14})(21)(.{13})(91)(.{4})(92)(.{88})$", RegexOptions.ExplicitCapture).Success Then
                            BarcodeType = eGS1ValidationResult.FootWear_21_91_92_88
                            GoTo exitFunction
                        End If
                        If Regex.Match(tValue, "^(01)(\d{14})(21)(.{13})(91)(.{4})(92)(.{44})$", RegexOptions.ExplicitCapture).Success Then
                            BarcodeType = eGS1ValidationResult.FootWear_21_91_92_44
                            GoTo exitFunction
                        End If
                        If Regex.Match(tValue, "^(01)(\d{14})(21)(.{20})(91)(.{4})(92)(.{44})$", RegexOptions.ExplicitCapture).Success Then
                            BarcodeType = eGS1ValidationResult.FootWear_21_20_91_92_44
                            GoTo exitFunction
                        End If
                        If Regex.Match(tValue, "^(01)(\d{14})(21)(.{6})(93)(.{4})$", RegexOptions.ExplicitCapture).Success Then
                            BarcodeType = eGS1ValidationResult.FootWear_21_6_93
                            GoTo exitFunction
                        End If
                        If Regex.Match(tValue, "^(01)(\d{14})(21)(.{6})(93)(.{4})(3103)(\d{6})$", RegexOptions.ExplicitCapture).Success Then
                            BarcodeType = eGS1ValidationResult.FootWearWeight
                            GoTo exitFunction
                        End If
                        If Regex.Match(tValue, "^(01)(\d{14})(21)(.{13})(93)(.{4})$", RegexOptions.ExplicitCapture).Success Then
                            BarcodeType = eGS1ValidationResult.FootWear_13char
                            GoTo exitFunction
                        End If

                        ' These two 7-character-serial tobacco shapes are only recognised for
                        ' Belarus. For other countries such strings fall through to the positional
                        ' "93" tests.
                        If country = TCountry.Belarus Then
                            If Regex.Match(tValue, "^(01)(\d{14})(21)(.{7})(93)(.{4})$", RegexOptions.ExplicitCapture).Success Then
                                BarcodeType = eGS1ValidationResult.TabacoBy_7Char
                                GoTo exitFunction
                            End If
                            If Regex.Match(tValue, "^(01)(\d{14})(21)(.{7})(93)(.{4})(335)(\d{7})$", RegexOptions.ExplicitCapture).Success Then
                                BarcodeType = eGS1ValidationResult.TabacoByWithWeight
                                GoTo exitFunction
                            End If

                        End If
                        If Regex.Match(tValue, "^(01)(\d{14})(21)(.{6})(91)(.{4})(92)(.{44})$", RegexOptions.ExplicitCapture).Success Then
                            BarcodeType = eGS1ValidationResult.FootWearSerial
                            GoTo exitFunction
                        End If
                        ' If no regex matched, the position of a "93" after the serial gives the
                        ' serial length. Every test runs and a later match overrides an earlier
                        ' one. For example, "93" at both 26 and 29 ends as FootWear_6char, because
                        ' the check at 29 runs after the one at 26.
                        If Mid(tValue, 26, 2) = "93" Then
                            BarcodeType = eGS1ValidationResult.MilkPattern
                            If country = TCountry.Georgia Then
                                CheckGS1Datamatrix = eGS1ValidationResult.FootWearQR_Code
                            End If
                        End If
                        ' "93" at character 27 means the serial occupies characters 19 to 26 (8
                        ' characters). Each later position adds one serial character, up to 13 at
                        ' position 32.
                        If Mid(tValue, 27, 2) = "93" Then BarcodeType = eGS1ValidationResult.FootWear_4char
                        If Mid(tValue, 28, 2) = "93" Then BarcodeType = eGS1ValidationResult.FootWear_5char
                        If Mid(tValue, 29, 2) = "93" Then BarcodeType = eGS1ValidationResult.FootWear_6char
                        If Mid(tValue, 30, 2) = "93" Then BarcodeType = eGS1ValidationResult.FootWear_7char
                        If Mid(tValue, 31, 2) = "93" Then BarcodeType = eGS1ValidationResult.FootWear_8char
                        If Mid(tValue, 32, 2) = "93" Then BarcodeType = eGS1ValidationResult.FootWear_9char
                        ' "17" at character 32 followed by "93" at character 40 is classified as
                        ' FootWear_9char, just like "93" at position 32.
                        If Mid(tValue, 32, 2) = "17" AndAlso Mid(tValue, 40, 2) = "93" Then BarcodeType = eGS1ValidationResult.FootWear_9char
                    End If
                    ' This test runs after the footwear tests when none of them jumped out, so a
                    ' match overrides the footwear result. It accepts one to six groups of 4
                    ' letters and 6 digits, each optionally followed by a tab.
                    If country = TCountry.Ukraine Then
                        If Regex.Match(tValue, "^(([A-Za-z]{4})([0-9]{6})[\t]?){1,6}$", RegexOptions.ExplicitCapture).Success Then
                            BarcodeType = eGS1ValidationResult.PostOffice_Patern
                        End If
                    End If
                End If
            End If
' Every exit except the cache hit and the exception stores the cleaned string and its result for
' the next call.
exitFunction:
            lastValue = tValue
            lastResult = BarcodeType
            CheckGS1Datamatrix = BarcodeType
        Catch
            CheckGS1Datamatrix = eGS1ValidationResult.notExists
        End Try
    End Function

    ''' <summary>
    ''' Returns the code with GS (char 29) separators rebuilt at the fixed offsets of its detected
    ''' layout. Types with no Case, for example notExists, return an empty string. Because value is
    ''' ByRef, the caller's string also loses its GS and CR characters.
    ''' </summary>
    Public Function BarcodePatch(ByRef value As String, ByVal country As TCountry) As String
        BarcodePatch = String.Empty
        value = Replace(value, Chr(29), "")
        value = Replace(value, Chr(13), "")
        ' Classification runs on the cleaned value. Callers such as ShowDatamatrixForm classify
        ' the patched result again, and that second call strips the GS characters and gets a cache
        ' hit.
        Select Case CheckGS1Datamatrix(value, country)
            Case eGS1ValidationResult.TabacoPattern : BarcodePatch = value
            ' For example, 01+GTIN(14)+21+serial(13) fills characters 1 to 31, then "91"+4 fills
            ' 32 to 37, and "92"+88 starts at 38. The output is 31 characters, GS, 6 characters,
            ' GS, 90 characters.
            Case eGS1ValidationResult.FootWear_21_91_92_88
                BarcodePatch = Mid(value, 1, 31) & Chr(29)
                BarcodePatch &= Mid(value, 32, 6) & Chr(29)
                BarcodePatch &= Mid(value, 38, 90)
            Case eGS1ValidationResult.FootWear_21_91_92_44
                BarcodePatch = Mid(value, 1, 31) & Chr(29)
                BarcodePatch &= Mid(value, 32, 6) & Chr(29)
                BarcodePatch &= Mid(value, 38, 46)
            ' The final Mid length of 120 simply takes the rest of the string. Mid returns
            ' whatever remains when fewer characters are left.
            Case eGS1ValidationResult.FootWear_9char
                BarcodePatch = Mid(value, 1, 31) & Chr(29) & Mid(value, 32, 6) & Chr(29) & Mid(value, 38, 120)
            Case eGS1ValidationResult.FootWear_21_20_91_92_44
                BarcodePatch = Mid(value, 1, 38) & Chr(29)
                BarcodePatch &= Mid(value, 39, 6) & Chr(29)
                BarcodePatch &= Mid(value, 45, 46)
            ' 01+14+21+6 gives 24 characters, so the GS goes before the "93" field at 25, which
            ' holds 6 characters.
            Case eGS1ValidationResult.FootWear_21_6_93
                BarcodePatch = Mid(value, 1, 24) & Chr(29)
                BarcodePatch &= Mid(value, 25, 6)
            ' Same split as FootWear_21_6_93 plus a second GS before "3103" and its 6 weight
            ' digits (characters 31 to 40).
            Case eGS1ValidationResult.FootWearWeight
                BarcodePatch = Mid(value, 1, 24) & Chr(29)
                BarcodePatch &= Mid(value, 25, 6) & Chr(29)
                BarcodePatch &= Mid(value, 31, 10)
            Case eGS1ValidationResult.FootWear_13char
                BarcodePatch = Mid(value, 1, 31) & Chr(29)
                BarcodePatch &= Mid(value, 32, 6)
            Case eGS1ValidationResult.TabacoBy_7Char
                BarcodePatch = Mid(value, 1, 25) & Chr(29)
                BarcodePatch &= Mid(value, 26, 6)
            Case eGS1ValidationResult.TabacoByWithWeight
                BarcodePatch = Mid(value, 1, 25) & Chr(29)
                BarcodePatch &= Mid(value, 26, 6) & Chr(29)
                BarcodePatch &= Mid(value, 32, 10)
            Case eGS1ValidationResult.FootWearSerial
                BarcodePatch = Mid(value, 1, 24) & Chr(29)
                BarcodePatch &= Mid(value, 25, 6) & Chr(29)
                BarcodePatch &= Mid(value, 31, 46)
            ' With the "93" field at 26, the serial is characters 19 to 25 and the GS is inserted
            ' after character 25.
            Case eGS1ValidationResult.MilkPattern
                BarcodePatch = Mid(value, 1, 25) & Chr(29) & Mid(value, 26, 120)
            ' Each FootWear_Nchar type inserts the GS right before its "93". For 4char, "93" was
            ' found at 27, so the split is after character 26, and so on up to 8char at 31.
            Case eGS1ValidationResult.FootWear_4char : BarcodePatch = Mid(value, 1, 26) & Chr(29) & Mid(value, 27, 120)
            Case eGS1ValidationResult.FootWear_5char : BarcodePatch = Mid(value, 1, 27) & Chr(29) & Mid(value, 28, 120)
            Case eGS1ValidationResult.FootWear_6char : BarcodePatch = Mid(value, 1, 28) & Chr(29) & Mid(value, 29, 120)
            Case eGS1ValidationResult.FootWear_7char : BarcodePatch = Mid(value, 1, 29) & Chr(29) & Mid(value, 30, 120)
            Case eGS1ValidationResult.FootWear_8char : BarcodePatch = Mid(value, 1, 30) & Chr(29) & Mid(value, 31, 120)
            ' Layout: 25 characters (01, GTIN, 21, 7-character serial), GS, "8005" with 6 digits
            ' (10 characters), GS, the next 6 characters, GS, then the rest. In the patched string
            ' the 6 digits therefore sit at characters 31 to 36.
            Case eGS1ValidationResult.FootWearQR_Code
                BarcodePatch = Mid(value, 1, 25) & Chr(29)
                BarcodePatch &= Mid(value, 26, 10) & Chr(29)
                BarcodePatch &= Mid(value, 36, 6) & Chr(29)
                BarcodePatch &= Mid(value, 42, 120)
            ' Certificate and post-office codes carry no GS separators and are returned after
            ' GS/CR removal only.
            Case eGS1ValidationResult.CertificatePatern : BarcodePatch = value
            Case eGS1ValidationResult.PostOffice_Patern : BarcodePatch = value
        End Select
    End Function

    ''' <summary>
    ''' Counts non-overlapping occurrences by measuring how much the length shrinks when they are
    ''' removed. For example, "a,b,c" with "," gives (5 − 3) / 1 = 2.
    ''' </summary>
    Private Function GetStringCount(ByVal sInput As String, ByVal sFind As String) As Integer
        GetStringCount = (Len(sInput) - Len(Replace(sInput, sFind, ""))) / Len(sFind)
    End Function

    ''' <summary>
    ''' StartPosition is zero-based and converted for the 1-based Mid. For example, offset 21 with
    ''' length 4 returns characters 22 to 25. Offsets past the end yield "" rather than an error.
    ''' </summary>
    Public Function ExtractFromDataMatrix(ByVal Datamatrix As String, ByVal StartPosition As Integer, ByVal Length As Integer) As String
        'Получение любого элемента из склеенной строки Datamatrix
        'Данные к этому этапу поточного сканирования поступают полностью
        Return Mid(Datamatrix, StartPosition + 1, Length)
    End Function

    ''' <summary>
    ''' Returns regex group 2 of DatamatrixFootWearMask: the characters after "01"+GTIN+"21" up to
    ''' the first GS.
    ''' </summary>
    Public Function ExtractSerialFromFootwear(ByVal Datamatrix As String) As String
        Dim match As Match = Regex.Match(Datamatrix, DatamatrixFootWearMask, RegexOptions.IgnoreCase)
        Try
            Return match.Groups(2).Value
        Catch ex As Exception
            WriteError(ex, "ExciseLabeling.ExtractSerialFromFootwear")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Skips one leading GS if present, then reads from character 19, just past "01"+14-digit
    ''' GTIN+"21". For example, with SerialLength 13, characters 19 to 31 are returned. Only the
    ''' first character is checked for a GS.
    ''' </summary>
    Public Function ExtractSerialFromGS1(ByVal Datamatrix As String, ByVal SerialLength As Integer) As String
        Dim startString As String = Datamatrix
        If Left(startString, 1) = Chr(29) Then startString = Mid(startString, 2)
        Return Mid(startString, 19, SerialLength)
    End Function
    ''' <summary>
    ''' Decodes a base-80 price. Each character's 0-based position in CodeTable is its digit value,
    ''' the most significant digit comes first, and the total is divided by 100. For example, "BA"
    ''' gives 1×80 + 0 = 80, which is 0.80.
    ''' </summary>
    Public Function ExtractMRPTobacco(ByVal CodedValue As String) As Double
        Dim CodeTable As String
        Dim Index As Integer
        Dim Digit As Integer
        Dim I As Long, arr() As Byte
        ' The 80 symbols here define the digit values. Reordering or editing them changes every
        ' decoded price.
        CodeTable = "ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz0123456789!""%&'*+-./_,:;=<>?"
        Digit = Len(CodedValue)         'Количество цифр в закодированном значении
        arr = Encoding.ASCII.GetBytes(CodedValue) 'Массив кодов
        ExtractMRPTobacco = 0
        For I = 0 To UBound(arr)        'Проверка диапазона
            ' A character missing from the table gives Index -1, which subtracts from the total
            ' instead of raising an error.
            Index = InStr(1, CodeTable, ChrW(arr(I))) - 1
            ExtractMRPTobacco = ExtractMRPTobacco + 80 ^ (Digit - I - 1) * Index
        Next
        ExtractMRPTobacco = ExtractMRPTobacco / 100
    End Function

    ''' <summary>
    ''' Strips leading zeros so a 14-digit GTIN can be compared with a goods barcode column. For
    ''' example, "04601234567890" becomes "4601234567890". An all-zero string becomes "".
    ''' </summary>
    Public Function ExtractBarcode(ByVal GTIN As String) As String
        Dim Result As String
        Result = GTIN
        Do While Left(Result, 1) = "0"
            Result = Right(Result, Len(Result) - 1)
        Loop
        Return Result
    End Function

    ''' <summary>
    ''' Finds the goods row for a scanned code, fills a BarcodeItemDetails from it and attaches the
    ''' parsed label data. It returns Nothing when the user declines a sold or written-off code or
    ''' when no row matches. goodsView keeps the RowFilter set here.
    ''' </summary>
    Public Function GetItemByDataMatrix(ByRef goodsView As DataView, ByRef tExcise As ExciseStructure, ByVal Country As TCountry) As BarcodeItemDetails
        'Поиск кода по акцизной информации
        'В tExcise поля заполнены : GTIN, Serial, Excise, Status, ItemId
        Dim FindMRP As Double
        Dim filter As String
        Dim prefix As String
        Dim excise As String
        Dim barcodeDetails As New BarcodeItemDetails()
        ' The type is computed from tExcise.Excise before CheckExistingExcise runs, and it drives
        ' both the filter choice and the label-type Select below.
        Dim ExciseType As eGS1ValidationResult = CheckGS1Datamatrix(tExcise.Excise, Country)
        ' CheckExistingExcise may replace tExcise.ItemId and Status from EGAISExcise, and the
        ' updated ItemId is what the filter below uses.
        If CheckExistingExcise(tExcise) Then
            If tExcise.Status = eExciseStatus.Sold Then
                Dim dialogAdvertisment As MIMessageBox.DialogResult = MIMessageBox.Show(Dictionary.GetResource("strExciseAlreadySold"), Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
                ' Only an explicit No cancels. Yes, or any other dialog result, continues with the
                ' lookup.
                If dialogAdvertisment <> MIMessageBox.DialogResult.Yes Then
                    If dialogAdvertisment = MIMessageBox.DialogResult.No Then
                        Return Nothing
                    End If
                End If
            End If
            If tExcise.Status = eExciseStatus.WriteOFF Then
                Dim dialogAdvertisment As MIMessageBox.DialogResult = MIMessageBox.Show(Dictionary.GetResource("strExciseAlreadyWritten"), Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
                If dialogAdvertisment <> MIMessageBox.DialogResult.Yes Then
                    If dialogAdvertisment = MIMessageBox.DialogResult.No Then
                        Return Nothing
                    End If
                End If
            End If
        End If
        excise = tExcise.Excise
        ' A positive ItemId (given by the caller or found in EGAISExcise) takes priority.
        ' Otherwise the GTIN without leading zeros is matched against Barcode2 for FootWearQR_Code
        ' and against Barcode1 for every other type.
        If tExcise.ItemId > 0 Then
            filter = String.Format("ID = {0}", tExcise.ItemId)
        Else
            If ExciseType = eGS1ValidationResult.FootWearQR_Code Then
                filter = String.Format("Barcode2 = '{0}'", ExtractBarcode(tExcise.GTIN))
            Else
                filter = String.Format("Barcode1 = '{0}'", ExtractBarcode(tExcise.GTIN))
            End If
        End If
        goodsView.RowFilter = filter
        ' When the filter matches several rows, only row 0 is used below.
        If goodsView.Count = 0 Then Return Nothing
        With barcodeDetails
            ' Label types and MRP are set only for Belarus and Georgia. For other countries
            ' LabelType stays as the new BarcodeItemDetails left it, so the price override below
            ' only applies when that default is one of its two cases.
            If Country = TCountry.Belarus Or Country = TCountry.Georgia Then
                Select Case ExciseType
                    Case eGS1ValidationResult.TabacoPattern
                        ' For Belarus the price is decoded from characters 22 to 25 of the tobacco
                        ' code. For Georgia the MRP is 0.
                        FindMRP = CDbl(IIf(Country = TCountry.Belarus, ExtractMRPTobacco(ExtractFromDataMatrix(excise, 21, 4)), 0))
                        .LabeledItemData.LabelType = eLabeledItemsType.BY_Tobacco
                    Case eGS1ValidationResult.FootWearQR_Code
                        ' Characters 31 to 36 of the string divided by 1000. For example, "012345"
                        ' gives 12345 / 100 / 10 = 12.345. These offsets fit the GS-split layout
                        ' from BarcodePatch.
                        FindMRP = CDbl(ExtractFromDataMatrix(excise, 30, 6))
                        FindMRP = FindMRP / 100 / 10
                        .LabeledItemData.LabelType = eLabeledItemsType.BY_Tobacco
                    Case eGS1ValidationResult.FootWear_21_91_92_88
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWear_21_91_92_44
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWear_21_20_91_92_44
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWear_21_6_93
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWearWeight
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                        ' Weight digits at characters 37 to 42 are divided by 1000. For example,
                        ' "001250" becomes a quantity of 1.25.
                        .qtty = Val(ExtractFromDataMatrix(tExcise.Excise, 36, 6)) / 1000
                    Case eGS1ValidationResult.FootWear_13char
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.TabacoBy_7Char
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.Tobacco
                    Case eGS1ValidationResult.TabacoByWithWeight
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.Tobacco
                    Case eGS1ValidationResult.FootWearSerial
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.MilkPattern
                        FindMRP = 0
                        ' This branch checks the instance country, not the Country parameter.
                        If m_Country = TCountry.Georgia Then
                            .LabeledItemData.LabelType = eLabeledItemsType.BY_Tobacco
                            .qtty = 10
                        Else
                            .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                        End If
                    Case eGS1ValidationResult.FootWear_4char
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWear_5char
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWear_6char
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWear_7char
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWear_8char
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.FootWear_9char
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.FootWear
                    Case eGS1ValidationResult.CertificatePatern
                        FindMRP = 0
                        .LabeledItemData.LabelType = eLabeledItemsType.Certification
                    Case eGS1ValidationResult.PostOffice_Patern
                        .LabeledItemData.LabelType = eLabeledItemsType.PostOffice_Ukraine
                End Select
            End If
            ' Null database values become 0 or an empty string through IIf. IIf evaluates both
            ' branches, but only the non-null one is converted.
            .goodType = CInt(IIf(IsDBNull(goodsView(0)("Type")), 0, goodsView(0)("Type")))
            ' The prefix comes from the caller's tExcise.ItemType, not from the LabelType set
            ' above.
            prefix = GetPrefixByItemType(tExcise.ItemType, .goodType)
            .goodID = CInt(IIf(IsDBNull(goodsView(0)("ID")), 0, goodsView(0)("ID")))
            .code = CStr(IIf(IsDBNull(goodsView(0)("Code")), String.Empty, goodsView(0)("Code"))).Trim
            .primaryBarcode = CStr(IIf(IsDBNull(goodsView(0)("Barcode1")), String.Empty, goodsView(0)("Barcode1"))).Trim
            .primaryCatalog = CStr(IIf(IsDBNull(goodsView(0)("Catalog1")), String.Empty, goodsView(0)("Catalog1"))).Trim
            .goodName = CStr(IIf(IsDBNull(goodsView(0)("Name")), String.Empty, goodsView(0)("Name"))).Trim
            .goodPrintName = CStr(IIf(IsDBNull(goodsView(0)("Name2")), String.Empty, goodsView(0)("Name2"))).Trim
            .measure = CStr(IIf(IsDBNull(goodsView(0)("Measure1")), String.Empty, goodsView(0)("Measure1"))).Trim
            .priceIn = CDbl(IIf(IsDBNull(goodsView(0)("PriceIn")), 0, goodsView(0)("PriceIn")))
            .priceOut1 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut1")), 0, goodsView(0)("PriceOut1")))
            .priceOut2 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut2")), 0, goodsView(0)("PriceOut2")))
            .priceOut3 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut3")), 0, goodsView(0)("PriceOut3")))
            .priceOut4 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut4")), 0, goodsView(0)("PriceOut4")))
            .priceOut5 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut5")), 0, goodsView(0)("PriceOut5")))
            .priceOut6 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut6")), 0, goodsView(0)("PriceOut6")))
            .priceOut7 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut7")), 0, goodsView(0)("PriceOut7")))
            .priceOut8 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut8")), 0, goodsView(0)("PriceOut8")))
            .priceOut9 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut9")), 0, goodsView(0)("PriceOut9")))
            .priceOut10 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut10")), 0, goodsView(0)("PriceOut10")))
            .vatValue = CDbl(IIf(IsDBNull(goodsView(0)("VatValue")), 0, goodsView(0)("VatValue")))
            .IsFoundByBarcode2 = False
            .IsPriceBarcode = False


            Select Case .LabeledItemData.LabelType
                Case eLabeledItemsType.PostOffice_Ukraine
                    ' FindMRP is never assigned in the PostOffice_Patern case and stays 0. In that
                    ' case prices are replaced only when PriceOut2 is zero or negative.
                    If FindMRP >= .priceOut2 Then
                        .priceOut1 = FindMRP
                        .priceOut2 = FindMRP
                        .IsPriceBarcode = True
                    End If
                Case eLabeledItemsType.BY_Tobacco
                    ' A positive decoded MRP replaces PriceOut1 and PriceOut2 and marks the item
                    ' as price-carrying. Otherwise the stored prices stay.
                    If FindMRP > 0 Then
                        .priceOut1 = FindMRP
                        .priceOut2 = FindMRP
                        .IsPriceBarcode = True
                    End If
            End Select

            ' These fields are filled even when no label type was chosen, so the scanned code
            ' travels with the goods data.
            .LabeledItemData.BarcodeType = ExciseType
            .LabeledItemData.Excise = tExcise.Excise
            .LabeledItemData.MRP = FindMRP
            .LabeledItemData.GTIN = tExcise.GTIN
            .LabeledItemData.Prefix = prefix
            .LabeledItemData.Serial = tExcise.Serial
        End With
        Return barcodeDetails

    End Function

    ''' <summary>
    ''' Same status prompts as GetItemByDataMatrix, but the goods row is always found by ItemId. For
    ''' Belarus the code must classify as AlcoExcisePattern, otherwise Nothing is returned. No MRP,
    ''' goodType or prefix is set.
    ''' </summary>
    Public Function GetItemByAlcoExcise(ByRef goodsView As DataView, ByRef tExcise As ExciseStructure, ByVal Country As TCountry) As BarcodeItemDetails
        Dim barcodeDetails As New BarcodeItemDetails()
        Dim ExciseType As eGS1ValidationResult = CheckGS1Datamatrix(tExcise.Excise, Country)
        Dim filter As String
        If CheckExistingExcise(tExcise) Then
            If tExcise.Status = eExciseStatus.Sold Then
                Dim dialogAdvertisment As MIMessageBox.DialogResult = MIMessageBox.Show(Dictionary.GetResource("strExciseAlreadySold"), Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
                If dialogAdvertisment <> MIMessageBox.DialogResult.Yes Then
                    If dialogAdvertisment = MIMessageBox.DialogResult.No Then
                        Return Nothing
                    End If
                End If
            End If
            If tExcise.Status = eExciseStatus.WriteOFF Then
                Dim dialogAdvertisment As MIMessageBox.DialogResult = MIMessageBox.Show(Dictionary.GetResource("strExciseAlreadyWritten"), Dictionary.GetResource("strAttention"), MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Warning, MIMessageBox.MessageBoxDefaultButtonEx.Button2)
                If dialogAdvertisment <> MIMessageBox.DialogResult.Yes Then
                    If dialogAdvertisment = MIMessageBox.DialogResult.No Then
                        Return Nothing
                    End If
                End If
            End If
        End If
        ' If ItemId is still 0 after CheckExistingExcise, the filter is "ID = 0".
        filter = String.Format("ID = {0}", tExcise.ItemId)
        goodsView.RowFilter = filter
        If goodsView.Count > 0 Then
            With barcodeDetails
                ' For Belarus the LabelType is set to PostOffice_Ukraine. For other countries it
                ' stays unset.
                If Country = TCountry.Belarus Then
                    If ExciseType = eGS1ValidationResult.AlcoExcisePattern Then
                        .LabeledItemData.LabelType = eLabeledItemsType.PostOffice_Ukraine
                    Else
                        Return Nothing
                    End If
                End If
                ' Same null-safe copying of row 0 as in GetItemByDataMatrix.
                .goodID = CInt(IIf(IsDBNull(goodsView(0)("ID")), 0, goodsView(0)("ID")))
                .code = CStr(IIf(IsDBNull(goodsView(0)("Code")), String.Empty, goodsView(0)("Code"))).Trim
                .primaryBarcode = CStr(IIf(IsDBNull(goodsView(0)("Barcode1")), String.Empty, goodsView(0)("Barcode1"))).Trim
                .primaryCatalog = CStr(IIf(IsDBNull(goodsView(0)("Catalog1")), String.Empty, goodsView(0)("Catalog1"))).Trim
                .goodName = CStr(IIf(IsDBNull(goodsView(0)("Name")), String.Empty, goodsView(0)("Name"))).Trim
                .goodPrintName = CStr(IIf(IsDBNull(goodsView(0)("Name2")), String.Empty, goodsView(0)("Name2"))).Trim
                .measure = CStr(IIf(IsDBNull(goodsView(0)("Measure1")), String.Empty, goodsView(0)("Measure1"))).Trim
                .priceIn = CDbl(IIf(IsDBNull(goodsView(0)("PriceIn")), 0, goodsView(0)("PriceIn")))
                .priceOut1 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut1")), 0, goodsView(0)("PriceOut1")))
                .priceOut2 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut2")), 0, goodsView(0)("PriceOut2")))
                .priceOut3 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut3")), 0, goodsView(0)("PriceOut3")))
                .priceOut4 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut4")), 0, goodsView(0)("PriceOut4")))
                .priceOut5 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut5")), 0, goodsView(0)("PriceOut5")))
                .priceOut6 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut6")), 0, goodsView(0)("PriceOut6")))
                .priceOut7 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut7")), 0, goodsView(0)("PriceOut7")))
                .priceOut8 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut8")), 0, goodsView(0)("PriceOut8")))
                .priceOut9 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut9")), 0, goodsView(0)("PriceOut9")))
                .priceOut10 = CDbl(IIf(IsDBNull(goodsView(0)("PriceOut10")), 0, goodsView(0)("PriceOut10")))
                .vatValue = CDbl(IIf(IsDBNull(goodsView(0)("VatValue")), 0, goodsView(0)("VatValue")))
                .IsPriceBarcode = False
                .LabeledItemData.Excise = tExcise.Excise
            End With
        Else
            barcodeDetails = Nothing
        End If
        Return barcodeDetails
    End Function

    ''' <summary>
    ''' Returns True when a matching EGAISExcise row is found and copies its GoodID and Status into
    ''' tExcise. The lookup by GoodID runs first, then the lookup by code, and the second result
    ''' replaces the first whenever Excise is not empty.
    ''' </summary>
    Public Function CheckExistingExcise(ByRef tExcise As ExciseStructure) As Boolean
        Dim found As Boolean = False
        Dim SQL As String
        Dim tbExcise As DataTable
        ' Any row for this good counts as a match. Its Status is read from the first row returned.
        If tExcise.ItemId > 0 Then
            SQL = "SELECT GoodID, [Status], Excise FROM egaisexcise WHERE GoodID = ? "
            Try
                ' On any error in this query, Status becomes TableNotFound and found stays False.
                tbExcise = dbApplication.ExecuteDataset(SQL, CInt(tExcise.ItemId)).Tables(0).Copy()
                If tbExcise.Rows.Count > 0 Then
                    tExcise.ItemId = CLng(tbExcise.Rows(0)("GoodID"))
                    tExcise.Status = CType(CInt(tbExcise.Rows(0)("Status")), eExciseStatus)
                    found = True
                Else
                    found = False
                End If
            Catch ex As Exception
                tExcise.Status = eExciseStatus.TableNotFound
            End Try
        End If
        ' The lookup key depends on ItemType: GTIN+Serial for BY_Tobacco, "01"+GTIN+"21"+Serial
        ' for FootWear, and the whole code otherwise. It is matched as a prefix with LIKE 'key%'.
        If tExcise.Excise <> String.Empty Then
            SQL = "SELECT GoodID, [Status], Excise FROM egaisexcise WHERE "
            Select Case tExcise.ItemType
                Case eLabeledItemsType.BY_Tobacco
                    SQL = SQL & "Excise LIKE '" & QualifyExciseSQL(tExcise.GTIN & tExcise.Serial) & "%'"
                Case eLabeledItemsType.FootWear
                    SQL = SQL & "Excise LIKE '" & QualifyExciseSQL("01" & tExcise.GTIN & "21" & tExcise.Serial) & "%'"
                Case Else
                    ' QualifyExciseSQL doubles single quotes so the code can sit inside the SQL
                    ' literal.
                    SQL = SQL & "Excise LIKE '" & QualifyExciseSQL(tExcise.Excise) & "%'"
            End Select
            Try
                tbExcise = dbApplication.ExecuteDataset(SQL).Tables(0).Copy()
                If tbExcise.Rows.Count > 0 Then
                    tExcise.ItemId = CLng(tbExcise.Rows(0)("GoodID"))
                    tExcise.Status = CType(CInt(tbExcise.Rows(0)("Status")), eExciseStatus)
                    found = True
                Else
                    found = False
                End If
            Catch ex As Exception
                ' Only the "Invalid object name" error creates the table. Other errors are
                ' swallowed and leave found and Status as the first lookup left them.
                If ex.Message.ToString().Contains("Invalid object name") Then
                    ' SQL Server gets an IDENTITY key and column defaults. Any other database type
                    ' gets AUTOINCREMENT/TEXT syntax and no defaults.
                    Select Case dbApplication.DatabaseType
                        Case Database.DatabaseTypes.SQLServer
                            SQL = "CREATE TABLE [dbo].[EGAISExcise]( "
                            SQL &= "    [ID] [int] IDENTITY(1,1) NOT NULL, "
                            SQL &= "    [GoodID] [int] NOT NULL, "
                            SQL &= "    [ObjectID] [int] NOT NULL, "
                            SQL &= "    [FORMB] [varchar](50) NULL, "
                            SQL &= "    [FORMA] [varchar](50) NULL, "
                            SQL &= "    [Status] [int] NOT NULL, "
                            SQL &= "    [Excise] [varchar](150) NOT NULL, "
                            SQL &= " CONSTRAINT [PK_EGAISExcise] PRIMARY KEY CLUSTERED"
                            SQL &= "("
                            SQL &= "    [ID] Asc"
                            SQL &= ") WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"
                            SQL &= ") ON [PRIMARY]"
                            dbApplication.ExecuteNonQuery(SQL)
                            SQL = "ALTER TABLE [dbo].[EGAISExcise] ADD  DEFAULT ((1)) FOR [ObjectID]"
                            dbApplication.ExecuteNonQuery(SQL)
                            SQL = "ALTER TABLE [dbo].[EGAISExcise] ADD  DEFAULT ((0)) FOR [Status]"
                            dbApplication.ExecuteNonQuery(SQL)
                        Case Else
                            SQL = "CREATE TABLE [EGAISExcise] ("
                            SQL &= "[ID] AUTOINCREMENT CONSTRAINT ID PRIMARY KEY, "
                            SQL &= "[GoodID] INTEGER NOT NULL, "
                            SQL &= "[ObjectID] INTEGER NOT NULL, "
                            SQL &= "[FORMB] TEXT(50) NULL, "
                            SQL &= "[FORMA] TEXT(50) NULL, "
                            SQL &= "[Status] INTEGER NOT NULL, "
                            SQL &= "[Excise] TEXT(150) NOT NULL)"
                            dbApplication.ExecuteNonQuery(SQL)
                    End Select
                    ' After the table is created, the code is still reported as not found with
                    ' Status TableNotFound. SaveDatamatrixIntoEgaisExcisesTable skips its insert
                    ' in that case.
                    tExcise.Status = eExciseStatus.TableNotFound
                    found = False
                End If
            End Try
        End If
        Return found
    End Function

    ''' <summary>
    ''' Maps a label type to a four-character prefix. Tobacco is the only type that also depends on
    ''' GoodType: Alcohol gives "490E" and anything else gives "1520". Unlisted label types give
    ''' "444D".
    ''' </summary>
    Public Function GetPrefixByItemType(ByVal LabelType As eLabeledItemsType, ByVal GoodType As GoodType) As String
        Dim prefix As String = ""
        Select Case LabelType
            Case eLabeledItemsType.BY_Tobacco : prefix = "0005"
            Case eLabeledItemsType.Certification : prefix = "0002"
            Case eLabeledItemsType.Medicine : prefix = "0003"
            Case eLabeledItemsType.FootWear : prefix = "1520"
            Case eLabeledItemsType.Tobacco
                Select Case GoodType
                    Case Global.Telbebex.Common.CommonModule.GoodType.Alcohol : prefix = "490E"
                    Case Else : prefix = "1520"
                End Select
            Case Else : prefix = "444D"
        End Select
        Return prefix
    End Function

    ''' <summary>
    ''' Only single quotes are doubled. The result is meant for placement inside '...' literals.
    ''' </summary>
    Private Function QualifyExciseSQL(ByVal Excise As String) As String
        Excise = Replace(Excise, "'", "''")
        Return Excise
    End Function
    ''' <summary>
    ''' Records the code's status after a sale (Sold), a write-off (WriteOFF) or a restricted income
    ''' (NewExcise). Any other operation type returns at once.
    ''' </summary>
    Public Sub SaveDatamatrixIntoEgaisExcisesTable(ByVal goodID As Long, ByVal ObjectID As Long, ByRef Excise As ExciseStructure, ByVal optype As TOperType)
        'Запись строки Datamatrix
        If Not (optype = TOperType.SELL Or optype = TOperType.INCOMERESTRICTED Or optype = TOperType.SPISANA) Then Exit Sub
        Excise.ObjectID = ObjectID
        Dim SQL As String
        Dim Status As eExciseStatus
        Select Case optype
            Case TOperType.SELL : Status = eExciseStatus.Sold
            Case TOperType.SPISANA : Status = eExciseStatus.WriteOFF
            Case TOperType.INCOMERESTRICTED : Status = eExciseStatus.NewExcise
            Case Else : Status = eExciseStatus.Sold
        End Select
        ' An existing row gets its Status updated by an exact match on the code key. A new row is
        ' inserted only for sale or write-off, and only when the lookup did not just report a
        ' missing table.
        If CheckExistingExcise(Excise) Then
            'search for existing Excise and update Status
            SQL = "UPDATE egaisexcise SET Status = {0} WHERE Excise = '{1}'"
        Else
            SQL = ""
            If optype <> TOperType.INCOMERESTRICTED And
               Excise.Status <> eExciseStatus.TableNotFound Then
                SQL = "INSERT INTO egaisexcise (GoodID, ObjectID, Status, Excise) VALUES ({2}, {3}, {0}, '{1}')"
            End If
        End If
        ' Placeholders are filled with Replace, not String.Format, so braces inside the code text
        ' do not break the call.
        If SQL <> "" Then
            SQL = Replace(SQL, "{3}", ObjectID)
            SQL = Replace(SQL, "{2}", goodID)
            ' The key built here follows the same ItemType rule as CheckExistingExcise, so a saved
            ' row can be found again by that lookup.
            Select Case Excise.ItemType
                Case eLabeledItemsType.BY_Tobacco : SQL = Replace(SQL, "{1}", QualifyExciseSQL(Excise.GTIN & Excise.Serial))
                Case eLabeledItemsType.FootWear : SQL = Replace(SQL, "{1}", QualifyExciseSQL("01" & Excise.GTIN & "21" & Excise.Serial))
                Case Else : SQL = Replace(SQL, "{1}", QualifyExciseSQL(Excise.Excise))
            End Select
            SQL = Replace(SQL, "{0}", CInt(Status))
            dbApplication.ExecuteNonQuery(SQL)
        End If
    End Sub
    ''' <summary>
    ''' Shows the scan dialog and turns the code into a TLabeledItemType. The code is split with
    ''' BarcodePatch, reclassified, and its GTIN, serial, price and quantity are cut out by fixed
    ''' offsets. Unknown or rejected codes return an empty TLabeledItemType.
    ''' </summary>
    Public Function ShowDatamatrixForm(ByVal GoodType As GoodType) As TLabeledItemType
        Using form As New DatamatrixForm()
        If form.ShowDialog() = DialogResult.OK Then
            If form.Datamatrix.Length > 0 Then
                Dim labeledItem As TLabeledItemType = New TLabeledItemType()
                Dim datamatrix As String = form.Datamatrix
                With labeledItem
                    ' Excise holds the GS-split form, so every offset below counts the inserted GS
                    ' characters.
                    .Excise = BarcodePatch(datamatrix, m_Country)
                    .BarcodeType = CheckGS1Datamatrix(.Excise, m_Country)
                    Select Case .BarcodeType
                        Case eGS1ValidationResult.TabacoPattern
                            ' The tobacco layout needs no splitting, so BarcodePatch returns it
                            ' unchanged. Any change made by CheckTobacoDatamatrix (trimming or
                            ' blanking) means the code was rejected.
                            If .Excise <> CheckTobacoDatamatrix(.Excise) Then Return New TLabeledItemType
                            ' Characters 1 to 14 are the GTIN, 15 to 21 the serial and 22 to 25
                            ' the encoded price.
                            .GTIN = ExtractFromDataMatrix(.Excise, 0, GTINLenth)
                            .Serial = ExtractFromDataMatrix(.Excise, GTINLenth, SerialTobacoLength)
                            .MRP = CDbl(ExtractMRPTobacco(ExtractFromDataMatrix(.Excise, 21, MRPTobacoLength)))
                            .LabelType = eLabeledItemsType.BY_Tobacco
                        Case eGS1ValidationResult.FootWearQR_Code
                            ' The split layout keeps "01" at characters 1 and 2 and "21" at 17 and
                            ' 18, because the first GS comes after character 25. That lets the
                            ' footwear prefix check pass.
                            If .Excise <> CheckFootWearDatamatrix(.Excise) Then Return New TLabeledItemType
                            ' Offset 2 skips the leading "01". Offset 18 reads the 7-character
                            ' serial that follows "21".
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractFromDataMatrix(.Excise, 18, SerialTobacoLength)
                            ' In the split string, GS is character 26 and "8005" characters 27 to
                            ' 30, so offset 30 gives the 6 digits. For example, "012345" becomes
                            ' 12.345.
                            .MRP = CDbl(ExtractFromDataMatrix(.Excise, 30, BlockMRPTobacoLength))
                            .MRP = .MRP / 100 / 10
                            .Quantity = 10
                            .LabelType = eLabeledItemsType.BY_Tobacco
                        Case eGS1ValidationResult.FootWear_21_91_92_88
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            ' The serial length passed matches the serial width each layout
                            ' assumes in CheckGS1Datamatrix, for example 13 here and 20 for
                            ' FootWear_21_20_91_92_44.
                            .Serial = ExtractSerialFromGS1(.Excise, SerialFootWearLength)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWear_21_91_92_44
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, SerialFootWearLength)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWear_21_20_91_92_44
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 20)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWear_21_6_93
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 6)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWearWeight
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 6)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                            ' In the split weight layout, "3103" sits at characters 33 to 36, so
                            ' characters 37 to 42 hold the weight in thousandths.
                            .Quantity = Val(ExtractFromDataMatrix(.Excise, 36, 6)) / 1000
                        Case eGS1ValidationResult.FootWear_13char
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, SerialFootWearLength)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.TabacoBy_7Char
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, SerialTobacoLength)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.Tobacco
                        Case eGS1ValidationResult.TabacoByWithWeight
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, SerialTobacoLength)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.Tobacco
                        Case eGS1ValidationResult.FootWearSerial
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 6)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.MilkPattern
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 7)
                            .MRP = 0
                            ' For Georgia a MilkPattern code is relabelled as FootWearQR_Code with
                            ' a block quantity of 10.
                            If m_Country = TCountry.Georgia Then
                                .BarcodeType = eGS1ValidationResult.FootWearQR_Code
                                .LabelType = eLabeledItemsType.BY_Tobacco
                                .Quantity = 10
                            Else
                                .LabelType = eLabeledItemsType.FootWear
                            End If
                        Case eGS1ValidationResult.FootWear_4char
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            ' The FootWear_Nchar serial length is the position of "93" minus 19:
                            ' 27 gives 8, and so on up to 31, which gives 12.
                            .Serial = ExtractSerialFromGS1(.Excise, 8)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWear_5char
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 9)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWear_6char
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 10)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWear_7char
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 11)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWear_8char
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, 12)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.FootWear_9char
                            .GTIN = ExtractFromDataMatrix(.Excise, 2, GTINLenth)
                            .Serial = ExtractSerialFromGS1(.Excise, SerialFootWearLength)
                            .MRP = 0
                            .LabelType = eLabeledItemsType.FootWear
                        Case eGS1ValidationResult.CertificatePatern
                            .GTIN = ""
                            .Serial = .Excise
                            .MRP = 0
                            .LabelType = eLabeledItemsType.Certification
                        Case eGS1ValidationResult.PostOffice_Patern
                            .GTIN = .Excise
                            .Serial = .Excise
                            .LabelType = eLabeledItemsType.PostOffice_Ukraine
                        ' Types not listed, including notExists, return an empty item.
                        Case Else
                            Return New TLabeledItemType
                    End Select
                    ' GoodType.Standard means a Tobacco label always gets "1520" here.
                    .Prefix = GetPrefixByItemType(.LabelType, Global.Telbebex.Common.CommonModule.GoodType.Standard)
                    ' Layouts that set no quantity count as one unit.
                    If .Quantity = 0 Then .Quantity = 1
                End With
                Return labeledItem
            Else
                ' OK with an empty code reopens the dialog through recursion until a code is
                ' entered or the dialog is cancelled.
                Return ShowDatamatrixForm(GoodType)
            End If
        ElseIf m_Country = TCountry.Georgia Then
            Return New TLabeledItemType With {.LabelType = eLabeledItemsType.unknownType, .Quantity = 1}
        Else
            Return New TLabeledItemType()
        End If
        End Using
    End Function
End Class
End Namespace
