Imports Telbebex.Resources

''' <summary>
''' Lets the user untick documents of an entry before printing. Ticked documents set to the user's
''' choice are printed; unticked ones are taken out of DocumentsTable, and Cancel leaves it empty.
''' </summary>
Public Class ChooseDocumentForm
    Inherits Form

    ''' <summary>
    ''' The caller's table itself: rows are removed from it and actions changed in it when the form
    ''' closes.
    ''' </summary>
    Private m_documentsTable As DataTable
    Private m_entryID As Integer
    Private lstDocuments As New CheckedListBox
    Private btnOK As New Button
    Private btnCancel As New Button

    Public Sub New()
        Text = Dictionary.GetResource("strUsersChoise")
        StartPosition = FormStartPosition.CenterParent
        lstDocuments.Dock = DockStyle.Fill
        lstDocuments.CheckOnClick = True
        btnOK.Text = Dictionary.GetResource("btnOK.Text")
        btnOK.DialogResult = DialogResult.OK
        btnOK.Dock = DockStyle.Bottom
        btnCancel.Text = Dictionary.GetResource("btnCancel.Text")
        btnCancel.DialogResult = DialogResult.Cancel
        btnCancel.Dock = DockStyle.Bottom
        Controls.AddRange(New Control() {lstDocuments, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
    End Sub

    Public Property DocumentsTable() As DataTable
        Get
            Return m_documentsTable
        End Get
        Set(ByVal value As DataTable)
            m_documentsTable = value
            lstDocuments.Items.Clear()
            ' Item i stands for row i, and every item starts ticked. OnFormClosed relies on that
            ' order, so rows must not be added or removed while the form is open.
            For Each row As DataRow In value.Rows
                lstDocuments.Items.Add(IO.Path.GetFileName(CStr(row("FilePath"))) & " (" & _
                    PrintCenter.GetDocumentType(CType(CInt(row("Type")), PrintCenter.TExternalElementType)) & ")", _
                    True)
            Next
        End Set
    End Property

    Public Property EntryID() As Integer
        Get
            Return m_entryID
        End Get
        Set(ByVal value As Integer)
            m_entryID = value
        End Set
    End Property

    Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
        ' Runs backwards so that RemoveAt doesn't shift rows not yet visited. Any close but OK,
        ' the close box included, removes every row. On OK, unticked rows go, ticked rows set to
        ' Choose become Print, and other actions are kept. DocumentsTable must have been set
        ' before the form closes.
        For i As Integer = m_documentsTable.Rows.Count - 1 To 0 Step -1
            If DialogResult <> DialogResult.OK OrElse Not lstDocuments.GetItemChecked(i) Then
                m_documentsTable.Rows.RemoveAt(i)
            ElseIf CInt(m_documentsTable.Rows(i)("Action")) = PrintCenter.TDocumentAction.Choose Then
                m_documentsTable.Rows(i)("Action") = PrintCenter.TDocumentAction.Print
            End If
        Next
        MyBase.OnFormClosed(e)
    End Sub

End Class
