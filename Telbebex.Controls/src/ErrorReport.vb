Public Class ErrorReport

    ''' <summary>
    ''' Writes the error to the log and shows it; a given message is shown above the exception's.
    ''' </summary>
    Public Shared Sub ShowError(ByVal ex As Exception, ByVal where As String, Optional ByVal message As String = "")
        CommonModule.WriteError(ex, where)

        Dim text As String = ex.Message
        If Not String.IsNullOrEmpty(message) Then
            text = message & vbNewLine & ex.Message
        End If
        Dim caption As String = Dictionary.GetResource("strErrorCaption")
        If String.IsNullOrEmpty(caption) Then
            caption = "Error"
        End If
        MIMessageBox.Show(text, caption, MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Error)
    End Sub

End Class
