Imports CrystalDecisions.Windows.Forms
Imports Telbebex.Resources

Namespace Nomenclatures
''' <summary>
''' The preview of a list that PrintListManager has loaded; Print sends it to the printer.
''' </summary>
Public Class PrintListForm
    Inherits Form

    ''' <summary>
    ''' Shows the manager's Document in a Crystal Reports viewer filling a maximized window, with a
    ''' Print button docked beneath it. Clicking Print has the manager print the document and then
    ''' closes the form.
    ''' </summary>
    Private m_Manager As PrintListManager
    Private WithEvents btnPrint As New Button With {.Name = "btnPrint"}
    Private viewer As New CrystalReportViewer With {.Name = "crvList"}

    Public Sub New(ByVal manager As PrintListManager)
        m_Manager = manager
        Text = manager.DocumentTitle
        btnPrint.Text = Dictionary.GetResource("btnPrint.Text")
        btnPrint.Dock = DockStyle.Bottom
        viewer.Dock = DockStyle.Fill
        viewer.ReportSource = manager.Document
        ' Adding the Fill viewer before the bottom-docked button keeps it at the front of the
        ' z-order, so the button is laid out first and the viewer fills the space left above it.
        Controls.Add(viewer)
        Controls.Add(btnPrint)
        WindowState = FormWindowState.Maximized
    End Sub

    Private Sub btnPrint_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnPrint.Click
        m_Manager.PrintDocument()
        Close()
    End Sub

End Class
End Namespace
