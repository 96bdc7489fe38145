''' <summary>
''' Prints the rows of a grid as a table: the title, then the visible columns' headers and the
''' rows' formatted values, the column widths scaled to the page's width.
''' </summary>
Public Class MIPrintDataGridView
    Inherits PrintDocument

    Private ReadOnly m_Grid As DataGridView
    Private ReadOnly m_Manager As BindingManagerBase
    Private ReadOnly m_Title As String
    Private m_Row As Integer

    Public Sub New(ByVal grid As DataGridView, ByVal manager As BindingManagerBase, ByVal title As String)
        MyBase.New()
        m_Grid = grid
        m_Manager = manager
        m_Title = title
        DocumentName = title
    End Sub

    Protected Overrides Sub OnBeginPrint(ByVal e As PrintEventArgs)
        MyBase.OnBeginPrint(e)
        m_Row = 0
    End Sub

    Protected Overrides Sub OnPrintPage(ByVal e As PrintPageEventArgs)
        MyBase.OnPrintPage(e)

        Dim columns As New List(Of DataGridViewColumn)
        Dim totalWidth As Integer = 0
        For Each column As DataGridViewColumn In m_Grid.Columns
            If column.Visible Then
                columns.Add(column)
                totalWidth += column.Width
            End If
        Next
        columns.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))

        ' A printed page is laid out in points: Mono's printer places text in points whatever the
        ' page unit (its preview, in the page's unit).
        Dim toUnit As Single = 1.0F
        If Not PrintController.IsPreview Then
            e.Graphics.PageUnit = GraphicsUnit.Point
            toUnit = 0.72F
        End If
        Dim area As New RectangleF(e.MarginBounds.X * toUnit, e.MarginBounds.Y * toUnit, e.MarginBounds.Width * toUnit, e.MarginBounds.Height * toUnit)
        Dim scale As Single = If(totalWidth > 0, CSng(area.Width / totalWidth), 1.0F)
        Dim rowCount As Integer = Math.Min(m_Manager.Count, m_Grid.Rows.Count)

        Using font As New Font(m_Grid.Font.FontFamily, 9.0F), _
              headerFont As New Font(m_Grid.Font.FontFamily, 9.0F, FontStyle.Bold), _
              titleFont As New Font(m_Grid.Font.FontFamily, 12.0F, FontStyle.Bold), _
              format As New StringFormat(StringFormatFlags.NoWrap)

            format.Trimming = StringTrimming.EllipsisCharacter
            format.LineAlignment = StringAlignment.Center
            Dim rowHeight As Single = font.GetHeight(e.Graphics) + 4
            Dim y As Single = area.Top

            e.Graphics.DrawString(m_Title, titleFont, Brushes.Black, area.Left, y)
            y += titleFont.GetHeight(e.Graphics) + 8

            Dim x As Single = area.Left
            For Each column As DataGridViewColumn In columns
                Dim width As Single = column.Width * scale
                format.Alignment = GetAlignment(column)
                e.Graphics.DrawString(column.HeaderText, headerFont, Brushes.Black, New RectangleF(x, y, width, rowHeight), format)
                x += width
            Next
            y += rowHeight
            e.Graphics.DrawLine(Pens.Black, area.Left, y, area.Right, y)

            Do While m_Row < rowCount AndAlso y + rowHeight <= area.Bottom
                x = area.Left
                For Each column As DataGridViewColumn In columns
                    Dim width As Single = column.Width * scale
                    Dim value As Object = m_Grid.Rows(m_Row).Cells(column.Index).FormattedValue
                    format.Alignment = GetAlignment(column)
                    e.Graphics.DrawString(If(value Is Nothing, String.Empty, value.ToString()), font, Brushes.Black, New RectangleF(x, y, width, rowHeight), format)
                    x += width
                Next
                y += rowHeight
                m_Row += 1
            Loop
        End Using

        e.HasMorePages = m_Row < rowCount
    End Sub

    Private Shared Function GetAlignment(ByVal column As DataGridViewColumn) As StringAlignment
        Select Case column.InheritedStyle.Alignment
            Case DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight
                Return StringAlignment.Far
            Case DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter
                Return StringAlignment.Center
            Case Else
                Return StringAlignment.Near
        End Select
    End Function

End Class

''' <summary>
''' Mono's preview leaves its print button without an action and its Close button too low for its
''' label. The print button prints the document on its printer, as on Windows, and the form below
''' gets the focus back when the preview closes, as after an MIForm dialog.
''' </summary>
Public Class MIPrintPreviewDialog
    Inherits PrintPreviewDialog

    Protected Overrides Sub OnLoad(ByVal e As EventArgs)
        MyBase.OnLoad(e)
        For Each bar As ToolBar In Controls.OfType(Of ToolBar)()
            AddHandler bar.ButtonClick, AddressOf ToolBar_ButtonClick
            For Each closeButton As Button In bar.Controls.OfType(Of Button)()
                closeButton.Height = 22
            Next
        Next
    End Sub

    Protected Overrides Sub OnHandleDestroyed(ByVal e As EventArgs)
        MyBase.OnHandleDestroyed(e)
        MIForm.FocusFormBelow(Me)
    End Sub

    ''' <summary>
    ''' The first button prints, through a printer's controller: the preview leaves its own on the document.
    ''' </summary>
    Private Sub ToolBar_ButtonClick(ByVal sender As Object, ByVal e As ToolBarButtonClickEventArgs)
        If e.Button IsNot CType(sender, ToolBar).Buttons(0) Then Exit Sub
        Document.PrintController = New StandardPrintController()
        Document.Print()
    End Sub

End Class
