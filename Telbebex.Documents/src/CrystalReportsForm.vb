Imports Telbebex.Resources
Imports CrystalDecisions.Windows.Forms

''' <summary>
''' Shows a Crystal document and prints it: to the default printer once, or, when opened with a
''' printer table (Path, Copies), to each of its printers with its copies.
''' </summary>
Public Class CrystalReportsForm
    Inherits Form

    Private m_document As CrystalReportsDocument
    Private m_printTable As DataTable
    Private WithEvents btnPrint As New Button
    Private viewer As New CrystalReportViewer

    Public Sub New(ByVal document As CrystalReportsDocument, ByVal caption As String)
        m_document = document
        Text = caption
        btnPrint.Text = Dictionary.GetResource("btnPrint.Text")
        btnPrint.Dock = DockStyle.Bottom
        viewer.Dock = DockStyle.Fill
        viewer.ReportSource = document.ReportDocument
        Controls.Add(viewer)
        Controls.Add(btnPrint)
        WindowState = FormWindowState.Maximized
    End Sub

    Public Sub New(ByVal document As CrystalReportsDocument, ByVal printTable As DataTable)
        Me.New(document, IO.Path.GetFileName(document.GetFullFilePath))
        m_printTable = printTable
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        If m_printTable Is Nothing Then
            m_document.PrintDocument(New Drawing.Printing.PrinterSettings().PrinterName, 1)
        Else
            For Each row As DataRow In m_printTable.Rows
                If CInt(row("Copies")) > 0 Then m_document.PrintDocument(CStr(row("Path")), CInt(row("Copies")))
            Next
        End If
        Close()
    End Sub

End Class
