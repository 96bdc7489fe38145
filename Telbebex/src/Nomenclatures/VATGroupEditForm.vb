' Edit form for one VAT group record, filling in hooks of NomenclaturesEditForm. On load it
' adjusts button layout for the language and, for a new record, prefills the value from the
' configured VAT percent. ValidateFields checks the name and numeric value, then writes trimmed
' input into m_VATGroup.ar. ValidateData reads those ar values to query the table for duplicates,
' so it depends on ar being filled from the fields first. A duplicate name blocks saving, while a
' duplicate code only asks the user.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Nomenclatures
    Public Class VATGroupEditForm
        Inherits NomenclaturesEditForm

        ''' <summary>
        ''' The record being edited. FillEditFields reads its ar fields and ValidateFields writes
        ''' them. It also supplies the config, table name and database objects used for the
        ''' duplicate queries.
        ''' </summary>
        Private m_VATGroup As VATGroup

#Region "name initialization code"

        Private Sub CurrenciesEditForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
            LocalizeControlsByLanguage()

            ' Only new records get the default percent; edited records are filled by
            ' FillEditFields.
            If Me.Action = ActionType.[New] Then
                Me.tbValue.Text = Format(Me.m_VATGroup.Config.VATPercent.ToString(), "0.00")
            End If
        End Sub

        Private Sub LocalizeControlsByLanguage()
            ' Only Romanian changes the layout; other languages keep the designer sizes and
            ' positions.
            Select Case Config.Language
                Case CommonModule.TLanguage.RO
                    Me.btnSave.Width = 85
                    Me.btnCancel.Width = 85
                    ' Moves Save 10 pixels left so the widened buttons fit.
                    Me.btnSave.Location = New Drawing.Point(Me.btnSave.Location.X - 10, Me.btnSave.Location.Y)
                    Me.btnCancel.Location = New Drawing.Point(Me.btnCancel.Location.X, Me.btnCancel.Location.Y)
            End Select
        End Sub

        Private Sub tbValue_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles tbValue.TextChanged
            ' Values of 100 or more are clamped to 99.99. Reassigning Text raises this event
            ' again, but 99.99 passes the check, so it does not loop. The blank check keeps CDbl
            ' off empty input, and the IsNumeric check keeps it off text that is not a number.
            If Me.tbValue.Text.Trim() <> "" AndAlso IsNumeric(Me.tbValue.Text) AndAlso CDbl(Me.tbValue.Text) >= 100 Then
                Me.tbValue.Text = "99.99"
                ' Selecting the clamped text lets the next keystroke replace it.
                Me.tbValue.SelectionStart = 0
                Me.tbValue.SelectionLength = Me.tbValue.Text.Length
            End If
        End Sub
#End Region

#Region "ValidateControls"

        <System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods")> _
        Protected Overrides Function ValidateFields() As Boolean
            If Me.tbName.Text = String.Empty Then
                MIMessageBox.Show(Dictionary.GetResource("strEnterNameVatGroup"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Me.tabNomenclatures.SelectedIndex = 0
                Me.tbName.Focus()
                Return False

            ElseIf Not IsNumeric(RTrim(Me.tbValue.Text)) Then
                ' No message is shown for a non-numeric value; the focus and selection on the
                ' value box point to the error.
                Me.tabNomenclatures.SelectedIndex = 0
                Me.tbValue.SelectAll()
                Me.tbValue.Focus()
                Return False

            Else
                ' Copies the trimmed input into ar. The name and a numeric value are required here.
                Me.m_VATGroup.ar.Code = RTrim(Me.tbCode.Text)
                Me.m_VATGroup.ar.Name = RTrim(Me.tbName.Text)
                Me.m_VATGroup.ar.VATValue = CDbl(RTrim(Me.tbValue.Text))
                Return True
            End If
        End Function

        Protected Overrides Function ValidateData() As Boolean
            Dim errorWhere As String

            ' On edit, the record's own ID is excluded so it does not clash with itself; editing
            ' ID 5 appends " AND ID <> 5".
            If Me.Action = ActionType.[Edit] Then
                errorWhere = " AND ID <> " & CStr(m_VATGroup.NomenclatureID)
            Else
                errorWhere = String.Empty
            End If

            ' Single quotes are doubled so the name stays inside the SQL literal, e.g. A'B becomes
            ' 'A''B'. A non-empty result means another row already has this name.
            If CStr(m_VATGroup.DatabaseApplication.ExecuteScalar("SELECT Name FROM " & m_VATGroup.TableName & " WHERE Name = '" & Replace(Me.m_VATGroup.ar.Name, "'", "''") & "'" & errorWhere)) <> "" Then
                MIMessageBox.Show(Dictionary.GetResource("strErrNameVatGroup"), _
                Dictionary.GetResource("strWarning"), _
                MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
                Me.tabNomenclatures.SelectedIndex = 0
                Me.tbName.SelectAll()
                Me.tbName.Focus()
                Return False
            End If

            ' Code is optional; a blank code skips the duplicate check.
            If Me.m_VATGroup.ar.Code.Trim() <> "" Then
                If CStr(m_VATGroup.DatabaseReplication.ExecuteScalar("SELECT Code FROM " & m_VATGroup.TableName & " WHERE Code = '" & Replace(Me.m_VATGroup.ar.Code, "'", "''") & "'" & errorWhere)) <> "" Then
                    ' A duplicate code is only a warning: Yes continues to save, No returns to the
                    ' code field.
                    If MIMessageBox.Show(Dictionary.GetResource("strErrCodeVatGroup"), _
                        Dictionary.GetResource("strWarning"), _
                        MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Error) = MIMessageBox.DialogResult.No Then

                        Me.tabNomenclatures.SelectedIndex = 0
                        Me.tbCode.SelectAll()
                        Me.tbCode.Focus()

                        Return False
                    End If
                End If
            End If

            Return True
        End Function


        ''' <summary>
        ''' Resource text for the error shown when adding a VAT group fails.
        ''' </summary>
        Protected Overrides Function AddErrorMessage() As String
            Return Dictionary.GetResource("strAddErrorVatGroup")
        End Function

        Protected Overrides Sub SerializationRestore()
            ' Resets to the first tab after restoring, so any restored tab selection is
            ' overridden.
            Serialization.Restore("VATGroupEditForm.dat", Me)
            Me.tabNomenclatures.SelectedIndex = 0
        End Sub

        Protected Overrides Sub SerializationSave()
            Serialization.Save("VATGroupEditForm.dat", Me)
        End Sub

        Protected Overrides Sub FillEditFields()
            Me.tbCode.Text = m_VATGroup.ar.Code.Trim()
            Me.tbName.Text = m_VATGroup.ar.Name.Trim()
            ' Shows two decimals, e.g. a value of 19 displays as "19.00".
            Me.tbValue.Text = Format(m_VATGroup.ar.VATValue, "0.00")
        End Sub

        Protected Overrides Sub InitHelp()
            If Me.Action = ActionType.[New] Then
                SetHelpKeyword(Me, Dictionary.GetResource("strHelpNewVatGroup"))
            Else
                SetHelpKeyword(Me, Dictionary.GetResource("strHelpEditVatGroup"))
            End If
        End Sub

        Protected Overrides Sub InitFormControls()
            ' Only new records get a title here; edit mode keeps the existing caption.
            If Me.Action = ActionType.[New] Then
                Me.Text = Dictionary.GetResource("strHelpNewVatGroup")
            End If
        End Sub
#End Region

    End Class
End Namespace
