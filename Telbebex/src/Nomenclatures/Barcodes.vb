' Runs a dialog for editing the three barcodes of one goods item. Two combo boxes hold the first
' and second barcode, and a multi-line text box holds the third, whose lines are stored joined by
' commas. The combo lists are filled with the saved value, then the next free EAN-13 and EAN-8
' codes built from the highest matching barcode in the goods table, then codes built from stored
' masks. Focus handlers record which barcode control was last focused, and the generator buttons
' act on that control. The EAN prefixes are shared fields: the constructor resets them, and the
' prefix step before an EAN generation may change them, so the shared GenerateBarcode sees the
' latest prefix.
Imports Telbebex.Common
Imports Telbebex.Controls.MIButton
Imports Telbebex.Resources.MILocalizableForm
Imports System.Text.RegularExpressions
Imports Telbebex.Common.CommonModule
Imports Telbebex.Resources

Namespace Nomenclatures
Public Class Barcodes
    Inherits Controls.MIForm

#Region " Members "

    ''' <summary>
    ''' Backing values for the Barcode properties. The caller must set all three to non-Nothing
    ''' strings before the form loads, because the Load handler calls Trim or Replace on each. The
    ''' third holds several codes joined by commas.
    ''' </summary>
    Private m_barcode1 As String
    Private m_barcode2 As String
    Private m_barcode3 As String

    ''' <summary>
    ''' Supplies the current Good, the database connection used for the max-barcode query and for
    ''' mask loading, and ValidateBarcodes.
    ''' </summary>
    Private itemsInstance As Goods
    ''' <summary>
    ''' Holds the barcode control that last got focus. After either GotFocus handler runs, at most
    ''' one of activeComboBox and activeTextBox is non-Nothing. Clicking a button changes neither,
    ''' so the buttons act on the control focused before them.
    ''' </summary>
    Private activeComboBox As Controls.MIComboBox
    Private activeTextBox As Controls.MITextBox
    ''' <summary>
    ''' Item code used as the five-digit suffix of template codes and as the input to mask
    ''' templates. For the masks, an empty code is replaced by "1".
    ''' </summary>
    Private itemCode As String

#End Region

#Region " Constants "

    Private Const EAN13Length As Integer = 13
    Private Const EAN8Length As Integer = 8
    ''' <summary>
    ''' Shared, so every Barcodes instance and the shared GenerateBarcode use the same prefix. A
    ''' changed value lasts until the next constructor resets it.
    ''' </summary>
    Private Shared EAN13Prefix As String = "20"
    Private Shared EAN8Prefix As String = "20"


#End Region

#Region " Constructor "

    ''' <summary>
    ''' Both prefixes start at "20". A command-line token such as barcodeprefix29 overrides them,
    ''' setting both to "29".
    ''' </summary>
    Public Sub New(ByVal itemsClass As Goods, ByVal code As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        itemsInstance = itemsClass
        itemCode = code

        ' Reset on every construction because an earlier dialog's prefix step may have changed the
        ' shared prefixes.
        EAN8Prefix = "20"
        EAN13Prefix = "20"

        Try
            ' The command line is lowercased, so the token matches in any case. The search starts
            ' at the first occurrence. If no occurrence from there on is followed by digits, the
            ' match is empty, IsNumeric fails and "20" stays. Any exception is swallowed and
            ' leaves the defaults.
            Dim commandLine = Command().ToLowerInvariant()
            If commandLine.Contains("barcodeprefix") Then
                Dim str = commandLine.Substring(commandLine.IndexOf("barcodeprefix"))
                str = Regex.Match(str, "(barcodeprefix[\d]+)", RegexOptions.IgnoreCase).Value.Replace("barcodeprefix", "")
                If IsNumeric(str) Then
                    EAN8Prefix = str
                    EAN13Prefix = str
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

#Region " Properties "

    Public Property Barcode1() As String
        Get
            Return m_barcode1
        End Get
        Set(ByVal Value As String)
            m_barcode1 = Value
        End Set
    End Property

    Public Property Barcode2() As String
        Get
            Return m_barcode2
        End Get
        Set(ByVal Value As String)
            m_barcode2 = Value
        End Set
    End Property

    Public Property Barcode3() As String
        Get
            Return m_barcode3
        End Get
        Set(ByVal Value As String)
            m_barcode3 = Value
        End Set
    End Property

#End Region


    Private Sub Barcodes_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        LocalizeControlsByLanguage()

        ' Add the saved first barcode before the sugested codes.
        If Not (m_barcode1.Trim = String.Empty) Then
            ' The saved value goes in at index 0, ahead of the generated suggestions, so selecting
            ' index 0 shows it. A blank saved value leaves only the suggestions, with nothing
            ' selected.
            cmbBarcode1.Items.Add(m_barcode1)
        End If
        ' Adds the EAN-13 suggestion, then the EAN-8 suggestion, then one entry per stored mask.
        ' The queries run again for each combo.
        FillBarcodeTemplates(cmbBarcode1)
        ' Display the first barcode as the first line in the combobox.
        If Not (m_barcode1.Trim = String.Empty) Then
            cmbBarcode1.SelectedIndex = 0
        End If

        ' Add the saved first barcode before the sugested codes.
        If Not (m_barcode2.Trim = String.Empty) Then
            cmbBarcode2.Items.Add(m_barcode2)
        End If
        FillBarcodeTemplates(cmbBarcode2)
        ' Display the first barcode as the first line in the combobox.
        If Not (m_barcode2.Trim = String.Empty) Then
            cmbBarcode2.SelectedIndex = 0
        End If

        SetHelpKeyword(Me, Dictionary.GetResource("strHelpManageBarcodes"))

        ' Sets the second combo's shown text to the saved value, even when that value is blank.
        cmbBarcode2.Text = m_barcode2
        ' The third barcode is stored comma-separated and shown one code per line; btnOK_Click
        ' turns the line breaks back into commas.
        tbBarcode3.Text = m_barcode3.Replace(",", vbCrLf)

    End Sub

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        ' The previous Good value is kept so it can be put back if validation rejects the new
        ' barcodes, in which case the dialog stays open.
        Dim lastGoodValue = itemsInstance.Good
        Dim newGoodValue = itemsInstance.Good
        With newGoodValue
            .BarCode1 = cmbBarcode1.Text.Trim()
            .BarCode2 = cmbBarcode2.Text.Trim()
            .BarCode3 = tbBarcode3.Text.Replace(vbCrLf, ",")
        End With
        ' Good holds the new barcodes while ValidateBarcodes runs.
        itemsInstance.Good = newGoodValue

        If Not itemsInstance.ValidateBarcodes(Nothing, cmbBarcode1, Nothing, cmbBarcode2, tbBarcode3, Nothing) Then
            itemsInstance.Good = lastGoodValue
            Exit Sub
        End If
        ' The fields behind the Barcode properties change only after validation succeeds. The
        ' first two keep their untrimmed text, unlike the trimmed values written to Good.
        m_barcode1 = cmbBarcode1.Text
        m_barcode2 = cmbBarcode2.Text
        m_barcode3 = tbBarcode3.Text.Replace(vbCrLf, ",")

        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each generator button works on whichever barcode control last had focus. For a combo box,
    ''' non-empty text must be numeric and at most four characters long, because it is read as a
    ''' prefix; otherwise the text is selected and nothing is generated. For the text box, the same
    ''' check applies to the last line, with a five-character limit. Method1 makes an EAN-13,
    ''' btnGenerateEAN8Barcode an EAN-8, Method2 a ww.www template code and Method3 a $$$.$$
    ''' template code.
    ''' </summary>
    Private Sub btnBarcodes_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBarcodeMethod1.Click, _
        btnGenerateEAN8Barcode.Click, btnBarcodeMethod2.Click, btnBarcodeMethod3.Click

        If activeComboBox IsNot Nothing Then
            Dim btnSender As Controls.MIButton = sender
            If Not (activeComboBox.Text = "") Then
                If activeComboBox.Text.Length > 4 OrElse Not IsNumeric(activeComboBox.Text) Then
                    activeComboBox.Focus()
                    activeComboBox.SelectionStart = 0
                    activeComboBox.SelectionLength = activeComboBox.Text.Length
                    Exit Sub
                End If
            End If

            If btnSender Is Me.btnBarcodeMethod1 Then
                GenerateEANBarcode(activeComboBox, False)
            ElseIf btnSender Is Me.btnGenerateEAN8Barcode Then
                GenerateEANBarcode(activeComboBox, True)
            ElseIf btnSender Is Me.btnBarcodeMethod2 Then
                activeComboBox.Text = GenereateNotEANBarcode(activeComboBox, True)
            ElseIf btnSender Is Me.btnBarcodeMethod3 Then
                activeComboBox.Text = GenereateNotEANBarcode(activeComboBox, False)
            End If
            activeComboBox.Focus()
        End If
        If activeTextBox IsNot Nothing Then
            Dim btnSender As Controls.MIButton
            ' Blank lines are collapsed so that the last line is the one being typed: runs of
            ' three line breaks, then runs of two, are replaced by one.
            activeTextBox.Text = activeTextBox.Text.Replace(vbCrLf & vbCrLf & vbCrLf, vbCrLf)
            activeTextBox.Text = activeTextBox.Text.Replace(vbCrLf & vbCrLf, vbCrLf)
            Dim strToCheckFromNumber() As String = Split(activeTextBox.Text, vbCrLf)

            ' An empty last line, such as the one left after a generated code ending in a line
            ' break, skips the check.
            If Not (strToCheckFromNumber(strToCheckFromNumber.Length - 1) = "") Then
                If strToCheckFromNumber(strToCheckFromNumber.Length - 1).Length > 5 OrElse Not (IsNumeric(strToCheckFromNumber(strToCheckFromNumber.Length - 1))) Then
                    activeTextBox.Focus()
                    activeTextBox.SelectionStart = activeTextBox.Text.Length - strToCheckFromNumber(strToCheckFromNumber.Length - 1).Length
                    activeTextBox.SelectionLength = strToCheckFromNumber(strToCheckFromNumber.Length - 1).Length
                    Exit Sub
                End If
            End If

            btnSender = sender

            If btnSender Is Me.btnBarcodeMethod1 Then
                GenerateEANBarcode(activeTextBox, False)
            ElseIf btnSender Is Me.btnGenerateEAN8Barcode Then
                GenerateEANBarcode(activeTextBox, True)
            Else
                ' tempString is the text without its last line, so the generated line replaces the
                ' typed prefix. For example, with lines "A" and "29" and item code 42, Method2
                ' leaves "A", then "2900042ww.wwwc", then a line break.
                Dim tempString As String = Strings.Left(activeTextBox.Text, activeTextBox.Text.Length - strToCheckFromNumber(strToCheckFromNumber.Length - 1).Length)
                If btnSender Is Me.btnBarcodeMethod2 Then
                    activeTextBox.Text = tempString & GenereateNotEANBarcode(activeTextBox, True)
                ElseIf btnSender Is Me.btnBarcodeMethod3 Then
                    activeTextBox.Text = tempString & GenereateNotEANBarcode(activeTextBox, False)
                End If
            End If

            activeTextBox.Focus()
            ' Moves the caret to the end, where the next prefix is typed.
            activeTextBox.SelectionStart = activeTextBox.Text.Length
            activeTextBox.SelectionLength = 0
        End If
    End Sub

    ''' <summary>
    ''' A chosen template applies only when a combo box is active; with the text box active it is
    ''' dropped. Each selection also adds the template to the combo list, with no duplicate check.
    ''' </summary>
    Private Sub btnBarcodeTemplates_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBarcodeTemplates.Click

        Using templatesForm As New BarcodeTemplateForm()
            templatesForm.CodeIdentifier = itemCode
            If templatesForm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If activeComboBox IsNot Nothing Then
                    activeComboBox.Text = templatesForm.Template
                    activeComboBox.Items.Add(templatesForm.Template)
                End If
            End If
        End Using
    End Sub

#Region " Control_Events "

    Private Sub tbBarcode_GotFocus(ByVal sender As Object, ByVal e As EventArgs) _
        Handles cmbBarcode1.GotFocus, _
         cmbBarcode2.GotFocus
        activeTextBox = Nothing
        activeComboBox = sender
    End Sub

    Private Sub tbBarcode3_GotFocus(ByVal sender As Object, ByVal e As EventArgs) _
        Handles tbBarcode3.GotFocus
        activeComboBox = Nothing
        activeTextBox = sender
    End Sub

    Private Sub cmbBarcode1_Enter(ByVal sender As Object, ByVal e As EventArgs) _
   Handles cmbBarcode1.Enter, cmbBarcode2.Enter, tbBarcode3.Enter
        ' A control is pushed on Enter unless it is already on top, compared by hash code. Leave
        ' pops whatever entry is on top.
        If (ControlOnFocus.Count > 0) Then
            If ControlOnFocus.Peek.GetHashCode <> sender.GetHashCode Then
                ControlOnFocus.Push(sender)
            End If
        Else
            ControlOnFocus.Push(sender)
        End If
    End Sub

    Private Sub cmbBarcode1_Leave(ByVal sender As Object, ByVal e As EventArgs) _
        Handles cmbBarcode1.Leave, cmbBarcode2.Leave, tbBarcode3.Leave
        If (ControlOnFocus.Count > 0) Then
            ControlOnFocus.Pop()
        End If
    End Sub

#End Region

#Region " Methods "

    Private Sub LocalizeControlsByLanguage()
        ' Only the two-letter language of the dictionary culture matters. For "ka", the seven
        ' buttons listed are widened to 85 and moved to 2 pixels left of OK's original X, and the
        ' form grows by 10. For "tk", only the additional-barcodes label is widened.
        Select Case Dictionary.Culture.TwoLetterISOLanguageName.ToLower
            Case "ka"
                Dim x As Integer
                x = btnOK.Location.X - 2
                Me.Width = Me.Width + 10
                btnOK.Width = 85
                btnCancel.Width = 85
                btnBarcodeMethod1.Width = 85
                btnGenerateEAN8Barcode.Width = 85
                btnBarcodeMethod2.Width = 85
                btnBarcodeMethod3.Width = 85
                btnBarcodeTemplates.Width = 85
                btnOK.Location = New Point(x, btnOK.Location.Y)
                btnCancel.Location = New Point(x, btnCancel.Location.Y)
                btnBarcodeMethod1.Location = New Point(x, btnBarcodeMethod1.Location.Y)
                btnGenerateEAN8Barcode.Location = New Point(x, btnGenerateEAN8Barcode.Location.Y)
                btnBarcodeMethod2.Location = New Point(x, btnBarcodeMethod2.Location.Y)
                btnBarcodeMethod3.Location = New Point(x, btnBarcodeMethod3.Location.Y)
                btnBarcodeTemplates.Location = New Point(x, btnBarcodeTemplates.Location.Y)
            Case "tk"
                lblAdditionalBarcodes.Width = 90
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' The Boolean passed to GetMaxBarcodeFromDatabase and GenerateBarcode means EAN-8 when True,
    ''' so the first suggestion is EAN-13 and the second EAN-8. For example, with prefix "20" and
    ''' highest stored EAN-13 "2000000000053", the first entry is "2000000000060".
    ''' </summary>
    Private Sub FillBarcodeTemplates(ByRef barcodeControl As Controls.MIComboBox)

        Dim showEAN13Condition As Boolean = False
        Dim maxBarcode As Long
        maxBarcode = GetMaxBarcodeFromDatabase(showEAN13Condition)
        barcodeControl.Items.Add(GenerateBarcode(maxBarcode, showEAN13Condition))

        showEAN13Condition = True
        maxBarcode = GetMaxBarcodeFromDatabase(showEAN13Condition)
        barcodeControl.Items.Add(GenerateBarcode(maxBarcode, showEAN13Condition))

        ' Masks are loaded through the goods' database connection, and each mask yields one entry
        ' built from the item code.
        Dim barcodeSearchHandler As New BarcodeSearchProvider(itemsInstance.DatabaseReplication)
        barcodeSearchHandler.LoadBarcodeMasks()

        Dim code = itemCode
        If code = String.Empty Then
            code = "1"
        End If

        For Each mask As String In barcodeSearchHandler.barcodeMasks
            barcodeControl.Items.Add(barcodeSearchHandler.GetBarcodeFromTemplate(mask, code))
        Next

    End Sub

    ''' <summary>
    ''' Takes a prefix typed into the control for the next EAN generation and removes it from the
    ''' text. Blank text leaves the shared prefix as it is.
    ''' </summary>
    Private Sub GenereateEANPrefix(ByVal barcodeControl As Control, ByVal isEAN8 As Boolean)
        Dim Prefix As String
        If Not String.IsNullOrEmpty(barcodeControl.Text.Trim) Then
            If Not barcodeControl.Text.Contains(vbCrLf) AndAlso barcodeControl.Text Is String.Empty Then
                Prefix = Strings.Left(barcodeControl.Text, 4)
                Prefix = Prefix.Replace(" ", "")
                barcodeControl.Text = ""
            Else
                ' Splits on line breaks and cuts the last line off the control, so a single-line
                ' combo ends up empty and the text box keeps its earlier codes. Up to four
                ' characters of that line, with spaces removed, become the prefix.
                Dim strToCheck() As String = Split(barcodeControl.Text, vbCrLf)
                barcodeControl.Text = Strings.Left(barcodeControl.Text, barcodeControl.Text.Length - strToCheck(strToCheck.Length - 1).Length)
                strToCheck(strToCheck.Length - 1) = strToCheck(strToCheck.Length - 1).Replace(" ", "")
                Prefix = Strings.Left(strToCheck(strToCheck.Length - 1), 4)
                ' A single-digit prefix gets a trailing zero, so "2" becomes "20". "05" is read as
                ' 5 and becomes "050".
                If IsNumeric(Prefix) AndAlso CInt(Prefix) < 10 Then
                    Prefix += "0"
                End If
                If Not Prefix Is String.Empty Then
                Else
                    Prefix = "20"
                End If
            End If
            ' The prefix is stored in the shared field and applies to later generations by any
            ' instance until a constructor resets it.
            If isEAN8 Then
                EAN8Prefix = Prefix
            Else
                EAN13Prefix = Prefix
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds a template line from a prefix, the item code as five digits and a fixed placeholder
    ''' pattern ending in c, followed by a line break. Blank control text gives prefix "28" for
    ''' weight codes and "27" otherwise. The control text is not changed here; the caller replaces
    ''' it.
    ''' </summary>
    Private Function GenereateNotEANBarcode(ByVal barcodeControl As Control, ByVal isWight As Boolean) As String
        Dim Prefix As String
        Dim Suffix As String
        Dim ResultStr As String
        If Not barcodeControl.Text.Trim Is String.Empty Then
            If Not barcodeControl.Text.Contains(vbCrLf) AndAlso barcodeControl.Text Is String.Empty Then
                Prefix = Strings.Left(barcodeControl.Text, 4)
                Prefix = Prefix.Replace(" ", "")
                barcodeControl.Text = ""
            Else
                Dim strToCheck() As String = Split(barcodeControl.Text, vbCrLf)
                strToCheck(strToCheck.Length - 1) = strToCheck(strToCheck.Length - 1).Replace(" ", "")
                Prefix = Strings.Left(strToCheck(strToCheck.Length - 1), 4)
                If IsNumeric(Prefix) AndAlso CInt(Prefix) < 10 Then
                    Prefix += "0"
                End If


                If Prefix Is String.Empty Then
                    If isWight Then
                        Prefix = "28"
                    Else
                        Prefix = "27"
                    End If
                End If
            End If
        Else
            If isWight Then
                Prefix = "28"
            Else
                Prefix = "27"
            End If
        End If

        ' When MINumericParse accepts the item code, the suffix is that code padded to five
        ' digits, so "42" gives "00042". A longer code keeps its first five digits, so "1234567"
        ' gives "12345". Otherwise the suffix is "00001".
        Suffix = "00001"
        Dim y As Double
        If MINumericParse(itemCode, y) Then
            Suffix = Format(CLng(itemCode), "00000")
        End If
        If Suffix.Length > 5 Then
            Suffix = Suffix.Substring(0, 5)
        End If

        ' For example, prefix "28" with item code 42 gives "2800042ww.wwwc" plus a line break.
        If isWight Then
            ResultStr = Prefix & Suffix & "ww.wwwc" & vbCrLf
        Else
            ResultStr = Prefix & Suffix & "$$$.$$c" & vbCrLf
        End If

        Return ResultStr
    End Function

    ''' <summary>
    ''' Once the prefix step has taken any typed prefix out of the text, an empty or fully selected
    ''' text is replaced by the next free code for the current prefix.
    ''' </summary>
    Private Sub GenerateEANBarcode(ByRef barcodeControl As Controls.MIComboBox, ByVal isEAN8 As Boolean)

        GenereateEANPrefix(barcodeControl, isEAN8)

        Dim barcode As Long
        If barcodeControl.Text.Trim = String.Empty OrElse barcodeControl.SelectionLength = barcodeControl.Text.Length Then
            barcode = GetMaxBarcodeFromDatabase(isEAN8)
            barcodeControl.Text = GenerateBarcode(barcode, isEAN8)
        Else
            Dim tmp As Double = 0
            Dim strNumber As String = barcodeControl.Text
            If MINumericParse(strNumber, tmp) Then
                ' A numeric text of 7 or 12 characters gets its check digit appended; other
                ' lengths are left as they are.
                Select Case barcodeControl.Text.Length
                    Case EAN8Length - 1
                        barcodeControl.Text &= ComputeEAN8Checksum(barcodeControl.Text)
                    Case EAN13Length - 1
                        barcodeControl.Text &= ComputeEAN13Checksum(barcodeControl.Text)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' The typed last line becomes the prefix and is removed, then a new code and a line break are
    ''' appended, so each click adds one line. The next free serial is counted only from Barcode1
    ''' and Barcode2 in the database, so unsaved codes already in the box are not included.
    ''' </summary>
    Public Sub GenerateEANBarcode(ByRef barcodeControl As Controls.MITextBox, ByVal isEAN8 As Boolean)
        GenereateEANPrefix(barcodeControl, isEAN8)

        Dim barcode As Long
        barcode = GetMaxBarcodeFromDatabase(isEAN8)
        barcodeControl.Text &= GenerateBarcode(barcode, isEAN8)
        barcodeControl.AppendText(vbCrLf)
    End Sub

    ''' <summary>
    ''' Returns the next serial for the current shared prefix and the given type, or 1 when no
    ''' matching numeric barcode exists.
    ''' </summary>
    Private Function GetMaxBarcodeFromDatabase(ByVal isEAN8 As Boolean) As Long
        Dim result As Long
        Dim resultObject As Object
        Dim selectBarcodes As String
        Dim length As Integer
        Dim prefix As String

        '---Get the maximum code for the type selected
        If isEAN8 Then
            length = EAN8Length
            prefix = EAN8Prefix
        Else
            length = EAN13Length
            prefix = EAN13Prefix
        End If

        'Generate a query to search and select the maximum barcode in the goods table
        selectBarcodes = String.Format("SELECT MAX(CASE IsNumeric(Barcode) WHEN 1 THEN CAST(Barcode AS float) ELSE 0 END) AS MaxBarcode FROM ( SELECT Barcode1 AS Barcode FROM goods UNION ALL " & _
                    " SELECT Barcode2 AS Barcode FROM goods) barcodegoods WHERE LEN(Barcode) = {0}", length) & _
                    " AND Barcode LIKE '" & prefix.Replace("'", "''") & "%'"

        'Find the maximal numeric barcode with this length in the database
        resultObject = itemsInstance.DatabaseReplication.ExecuteScalar(selectBarcodes)
        ' A barcode counts only if it has exactly the EAN length, starts with the prefix and is
        ' numeric as a whole; non-numeric ones count as 0. A NULL or 0 result therefore means
        ' there is nothing to continue from.
        If Not IsDBNull(resultObject) AndAlso CLng(resultObject) > 0 Then
            Dim maxBarcodeStr As String = resultObject
            ' The serial is the digits between the prefix and the check digit. For example,
            ' "2000000000053" with prefix "20" gives "0000000005", so the next serial is 6.
            result = CLng(maxBarcodeStr.Substring(prefix.Length, maxBarcodeStr.Length - prefix.Length - 1)) + 1

            result = GetSectionMaxBarcodeFromDatabase(isEAN8, result, length, prefix)

        Else
            'No barcode found, start from the beginning 1
            result = 1
        End If

        Return result

    End Function

    ''' <summary>
    ''' The serial is returned unchanged except at the limits below, which become 0. GenerateBarcode
    ''' then makes an all-zero serial, so EAN-8 with prefix "20" gives "20000004".
    ''' </summary>
    Private Function GetSectionMaxBarcodeFromDatabase(ByVal isEAN8 As Boolean, ByVal base As Long, ByVal Length As Integer, ByVal Prefix As String) As Long

        If isEAN8 Then
            ' These limits fit a two-digit prefix, which leaves 5 serial digits for EAN-8 and 10
            ' for EAN-13. One past the largest serial and the largest itself both become 0.
            If base = 100000 Then
                base = 0
            ElseIf base = 99999 Then
                base = 0
            End If

            Return base
        Else
            If base = 10000000000 Then
                base = 0
            ElseIf base = 9999999999 Then
                base = 0
            End If
            Return base
        End If

    End Function

    ''' <summary>
    ''' Builds a full EAN from the shared prefix, a serial and a check digit. The serial is
    ''' left-padded with zeros to fill the space between the prefix and the check digit.
    ''' </summary>
    Public Shared Function GenerateBarcode(ByVal goodID As Long, ByVal isEAN8 As Boolean) As String
        Dim result As String
        Dim codeLength As Integer
        Dim prefix As String

        'Get Prefix and code length according to the generation type
        If isEAN8 Then
            ' Min 00001 + 2Prefix + checksum
            codeLength = EAN8Length
            prefix = EAN8Prefix

        Else
            ' Min 00001 + 2Prefix + checksum
            codeLength = EAN13Length
            prefix = EAN13Prefix
        End If

        Dim strGoodId As String
        Dim maxSerialLength As Integer

        strGoodId = goodID.ToString
        ' With prefix "20", this leaves 10 serial digits for EAN-13 and 5 for EAN-8; a
        ' four-character prefix leaves 8 and 3.
        maxSerialLength = codeLength - prefix.Length - 1

        If strGoodId.Length < maxSerialLength Then
            Dim missingSymbols As Integer = maxSerialLength - goodID.ToString.Length
            result = prefix & StrDup(CInt(missingSymbols), "0") & strGoodId
        Else
            ' A serial as long as the space, or longer, keeps only its leading digits. For
            ' example, 123456 for EAN-8 with prefix "20" becomes "2012345" before the check digit.
            result = prefix & strGoodId.Substring(0, maxSerialLength)
        End If

        ' ComputeEAN13Checksum weights digits from the right end, so for a 7-digit base it gives
        ' the same digit as ComputeEAN8Checksum. For example, "200000000005" gives 3, so goodID 5
        ' becomes "2000000000053".
        result &= ComputeEAN13Checksum(result) 'Add the EAN control number

        Return result
    End Function

    ''' <summary>
    ''' Non-digit characters count as 0 through Val.
    ''' </summary>
    Public Shared Function ComputeEAN13Checksum(ByVal base As String) As String
        Dim baseDigits = base.ToCharArray
        Dim finalCount As Integer
        Dim digitCount As Integer
        Dim weghtCoef As Boolean = False
        ' Counted from the right, the digits are weighted by 3 and 1 in turn
        For i As Integer = baseDigits.GetLength(0) - 1 To 0 Step -1
            If weghtCoef Then
                digitCount = 1
            Else
                digitCount = 3
            End If

            finalCount += CInt(Val(baseDigits(i))) * digitCount
            weghtCoef = Not weghtCoef
        Next i
        ' A sum ending in 0 gives check digit 0 rather than 10. Otherwise the digit brings the sum
        ' up to the next multiple of 10, so a sum of 17 gives 3.
        Dim checksumDigit As Integer = finalCount Mod 10
        If checksumDigit = 0 Then checksumDigit = 10
        Return CStr(10 - checksumDigit)
    End Function

    ''' <summary>
    ''' Reads exactly the first seven characters, so the input needs at least seven digits.
    ''' Positions 0, 2, 4 and 6 are weighted 3 and positions 1, 3 and 5 are weighted 1. For example,
    ''' "2000001" sums to 9 and gives check digit 1.
    ''' </summary>
    Public Shared Function ComputeEAN8Checksum(ByVal base As String) As String
        Dim sum As Integer = 0
        Dim Digit As Integer
        For i As Integer = 0 To EAN8Length - 2 Step 2
            sum += Convert.ToInt32(base.Substring(i, 1))
        Next i
        sum = sum * 3
        For i As Integer = 1 To EAN8Length - 2 Step 2
            sum += Convert.ToInt32(base.Substring(i, 1))
        Next i
        Digit = sum Mod 10
        If Digit = 0 Then Digit = 10
        Return CStr(10 - Digit)
    End Function

#End Region 'Methods

End Class
End Namespace
