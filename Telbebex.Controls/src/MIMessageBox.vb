''' <summary>
''' The program's message box: a small modal window with the text, an icon, the buttons and,
''' when a check box text is given, a check box ("don't ask me again") whose state is kept in
''' CheckBoxChecked after the box closes.
''' </summary>
Public Class MIMessageBox

    ''' <summary>
    ''' Any value other than OK gives a Yes and a No button, and YesNoCancel adds Cancel;
    ''' YesNoCheckBox lays out as YesNo, because the check box appears whenever a check box text is
    ''' passed, whatever the buttons.
    ''' </summary>
    Public Enum MIMessageBoxButtons
        OK
        YesNo
        YesNoCancel
        YesNoCheckBox
    End Enum

    ''' <summary>
    ''' GetIcon draws a system icon for Error, Question, Warning and Information; Hand and Stop
    ''' share Error's value and Exclamation shares Warning's, so they draw the same, while None and
    ''' Print leave the box without a picture.
    ''' </summary>
    Public Enum MIMessageBoxIcon
        None = 0
        [Error] = 16
        Hand = [Error]
        [Stop] = [Error]
        Question = 32
        Warning = 48
        Exclamation = Warning
        Information = 64
        Print = 128
    End Enum

    ''' <summary>
    ''' Used as an index into the box's buttons and clamped to the last one, so Button2 on an OK box
    ''' still selects OK.
    ''' </summary>
    Public Enum MessageBoxDefaultButtonEx
        Button1
        Button2
    End Enum

    ''' <summary>
    ''' Same values as System.Windows.Forms.DialogResult.
    ''' </summary>
    Public Enum DialogResult
        ''' <summary>
        ''' Show casts the Windows Forms result straight to this type, which works because the
        ''' numbers match; the buttons give OK, Yes, No or Cancel.
        ''' </summary>
        None = 0
        OK = 1
        Cancel = 2
        Retry = 4
        Yes = 6
        No = 7
    End Enum

    ''' <summary>
    ''' Shared by every box: each call to the full Show overwrites it, with False when no check box
    ''' was shown, so it must be read before the next box opens.
    ''' </summary>
    Private Shared m_CheckBoxChecked As Boolean

    Public Shared ReadOnly Property CheckBoxChecked() As Boolean
        Get
            Return m_CheckBoxChecked
        End Get
    End Property

    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons, ByVal icon As MIMessageBoxIcon) As DialogResult
        Return Show(text, caption, buttons, icon, MessageBoxDefaultButtonEx.Button1, String.Empty, False)
    End Function

    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons, ByVal icon As MIMessageBoxIcon, _
                                ByVal defaultButton As MessageBoxDefaultButtonEx) As DialogResult
        Return Show(text, caption, buttons, icon, defaultButton, String.Empty, False)
    End Function

    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons, ByVal icon As MIMessageBoxIcon, _
                                ByVal checkBoxText As String, ByVal checkBoxChecked As Boolean) As DialogResult
        Return Show(text, caption, buttons, icon, MessageBoxDefaultButtonEx.Button1, checkBoxText, checkBoxChecked)
    End Function

    ''' <summary>
    ''' Builds the form top to bottom: the icon at the top-left margin, the text to its right, then
    ''' the check box, then a right-aligned row of buttons; width and top grow to hold each part,
    ''' and the client size is set from them at the end.
    ''' </summary>
    Public Shared Function Show(ByVal text As String, ByVal caption As String, ByVal buttons As MIMessageBoxButtons, ByVal icon As MIMessageBoxIcon, _
                                ByVal defaultButton As MessageBoxDefaultButtonEx, ByVal checkBoxText As String, ByVal checkBoxChecked As Boolean) As DialogResult
        Const margin As Integer = 12
        Const buttonWidth As Integer = 80
        Const buttonHeight As Integer = 25

        Using box As New MIForm()
            box.Text = caption
            box.FormBorderStyle = FormBorderStyle.FixedDialog
            box.MinimizeBox = False
            box.MaximizeBox = False
            box.ShowInTaskbar = False
            box.KeyPreview = True

            Dim left As Integer = margin
            Dim top As Integer = margin
            Dim iconImage As Icon = GetIcon(icon)
            ' With a 32 by 32 icon the text starts at left = 12 + 32 + 12 = 56, and the lower edge
            ' so far is top = 12 + 32 = 44.
            If iconImage IsNot Nothing Then
                Dim picture As New PictureBox()
                picture.Image = iconImage.ToBitmap()
                picture.SizeMode = PictureBoxSizeMode.AutoSize
                picture.Location = New Point(margin, margin)
                box.Controls.Add(picture)
                left += picture.Width + margin
                top += picture.Height
            End If

            Dim message As New Label()
            message.Text = If(text, String.Empty)
            message.UseMnemonic = False
            ' Wraps the text at a proposed width of 400 pixels, growing in height for each wrapped
            ' line; the next line adds 4 pixels each way of room around the measured text.
            message.Size = TextRenderer.MeasureText(message.Text, box.Font, New Size(400, 0), TextFormatFlags.WordBreak)
            message.Size = New Size(message.Width + 4, message.Height + 4)
            message.Location = New Point(left, margin)
            box.Controls.Add(message)
            Dim width As Integer = message.Right + margin
            ' The next row starts below whichever is lower, the icon or the text, plus a margin.
            top = Math.Max(top, message.Bottom) + margin

            Dim check As CheckBox = Nothing
            If Not String.IsNullOrEmpty(checkBoxText) Then
                check = New CheckBox()
                check.Text = checkBoxText
                check.Checked = checkBoxChecked
                check.AutoSize = True
                check.Location = New Point(left, top)
                box.Controls.Add(check)
                width = Math.Max(width, check.Right + margin)
                top = check.Bottom + margin
            End If

            Dim results As New List(Of System.Windows.Forms.DialogResult)
            If buttons = MIMessageBoxButtons.OK Then
                results.Add(System.Windows.Forms.DialogResult.OK)
            Else
                results.Add(System.Windows.Forms.DialogResult.Yes)
                results.Add(System.Windows.Forms.DialogResult.No)
                If buttons = MIMessageBoxButtons.YesNoCancel Then
                    results.Add(System.Windows.Forms.DialogResult.Cancel)
                End If
            End If

            ' A row of n buttons spans n × 86 − 6 pixels; for three that is 252, so the box is at
            ' least 252 + 24 = 276 wide, and x starts at width − 12 − 252 so the row ends at the
            ' right margin.
            width = Math.Max(width, results.Count * (buttonWidth + 6) - 6 + 2 * margin)
            Dim x As Integer = width - margin - (results.Count * (buttonWidth + 6) - 6)
            Dim boxButtons As New List(Of Button)
            For Each result As System.Windows.Forms.DialogResult In results
                Dim button As New Button()
                button.Text = GetButtonText(result)
                button.DialogResult = result
                button.Size = New Size(buttonWidth, buttonHeight)
                button.Location = New Point(x, top)
                box.Controls.Add(button)
                boxButtons.Add(button)
                x += buttonWidth + 6
            Next

            box.AcceptButton = boxButtons(Math.Min(CInt(defaultButton), boxButtons.Count - 1))
            ' A Yes/No box gets no control box and no CancelButton, so Escape picks neither
            ' answer; OK and Yes/No/Cancel boxes map Escape to their last button.
            If boxButtons.Count = 2 Then
                box.ControlBox = False
            Else
                box.CancelButton = boxButtons(boxButtons.Count - 1)
            End If
            box.ActiveControl = CType(box.AcceptButton, Control)
            box.ClientSize = New Size(width, top + buttonHeight + margin)

            ' With no active form the box centres on the screen and ShowDialog gets no owner;
            ' MIForm then gives the focus back to the form below when the box closes.
            Dim owner As Form = Form.ActiveForm
            box.StartPosition = If(owner Is Nothing, FormStartPosition.CenterScreen, FormStartPosition.CenterParent)
            Dim answer As System.Windows.Forms.DialogResult = box.ShowDialog(owner)

            ' Read after the dialog returns but inside the Using block, while the check box still
            ' exists.
            m_CheckBoxChecked = check IsNot Nothing AndAlso check.Checked
            Return CType(answer, DialogResult)
        End Using
    End Function

    Private Shared Function GetIcon(ByVal icon As MIMessageBoxIcon) As Icon
        Select Case icon
            Case MIMessageBoxIcon.Error
                Return SystemIcons.Error
            Case MIMessageBoxIcon.Question
                Return SystemIcons.Question
            Case MIMessageBoxIcon.Warning
                Return SystemIcons.Warning
            Case MIMessageBoxIcon.Information
                Return SystemIcons.Information
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Captions come from the Dictionary resources, with the English text used when a resource is
    ''' empty; any result other than Yes, No or Cancel is captioned OK.
    ''' </summary>
    Private Shared Function GetButtonText(ByVal result As System.Windows.Forms.DialogResult) As String
        Dim resourceName As String
        Dim defaultText As String
        Select Case result
            Case System.Windows.Forms.DialogResult.Yes
                resourceName = "strYes"
                defaultText = "Yes"
            Case System.Windows.Forms.DialogResult.No
                resourceName = "strNo"
                defaultText = "No"
            Case System.Windows.Forms.DialogResult.Cancel
                resourceName = "strCancel"
                defaultText = "Cancel"
            Case Else
                resourceName = "strOK"
                defaultText = "OK"
        End Select
        Dim text As String = Dictionary.GetResource(resourceName)
        Return If(String.IsNullOrEmpty(text), defaultText, text)
    End Function

End Class
