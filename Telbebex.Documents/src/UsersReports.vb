Imports System.IO
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup

Namespace Global.Telbebex.Reports.UsersReports

    ''' <summary>
    ''' A user's report definition (DataSet XML; .mur files are encrypted): the Report row gives
    ''' the caption and the SQL, the optional Column and Command tables the result's columns and
    ''' the commands offered on it.
    ''' </summary>
    Public Class MetaDocument

        ''' <summary>
        ''' The constructor fills this once; every property reads the Report, Column or Command
        ''' table from it afresh.
        ''' </summary>
        Private m_definition As New DataSet

        Public Sub New(ByVal filePath As String, ByVal config As Configuration)
            ' The lower-cased name is tested for a trailing mur with no dot, so names such as
            ' Report.MUR are decrypted before ReadXml parses them.
            If filePath.ToLower.EndsWith("mur") Then
                m_definition.ReadXml(New MemoryStream(Crypto.DecryptArray(File.ReadAllBytes(filePath))))
            Else
                m_definition.ReadXml(filePath)
            End If
        End Sub

        Public ReadOnly Property Caption() As String
            Get
                ' This throws unless there is a Report table with at least one row. The caption
                ' passes through GetResource, so ^Sales^ shows as Sales, while Sql is returned as
                ' stored.
                Return Documents.UserReport.GetResource(m_definition.Tables("Report").Rows(0)("Caption").ToString)
            End Get
        End Property

        Public ReadOnly Property Sql() As String
            Get
                Return m_definition.Tables("Report").Rows(0)("SQL").ToString
            End Get
        End Property

        Public ReadOnly Property Columns() As DataTable
            Get
                ' Tables returns Nothing when the definition has no Column table, and callers must
                ' allow for that.
                Return m_definition.Tables("Column")
            End Get
        End Property

        Public ReadOnly Property DinamicCommands() As DataTable
            Get
                Return m_definition.Tables("Command")
            End Get
        End Property

    End Class

    ''' <summary>
    ''' Shows the report's caption and columns before it runs; OK gives the SQL to execute.
    ''' </summary>
    Public Class UsersReportsFilterForm
        Inherits Form

        Private m_reportID As String
        Private m_metaDocument As MetaDocument
        Private m_commands As DataTable
        Private m_columns As DataTable
        ''' <summary>
        ''' This stays empty until OK is clicked or DirectReportExecution runs, so an empty value
        ''' means no SQL was taken.
        ''' </summary>
        Private m_executedSQL As String = String.Empty
        ''' <summary>
        ''' WithEvents lets the Handles clause below attach to whichever button LoadControls assigns
        ''' here.
        ''' </summary>
        Private WithEvents btnOK As Button

        Public Sub New(ByVal dbApp As Database, ByVal dbReports As Database, ByVal config As Configuration)
            StartPosition = FormStartPosition.CenterParent
        End Sub

        Public Property ReportID() As String
            Get
                Return m_reportID
            End Get
            Set(ByVal value As String)
                m_reportID = value
            End Set
        End Property

        ''' <summary>
        ''' This must be set before the form loads or DirectReportExecution runs, because both
        ''' dereference it.
        ''' </summary>
        Public Property MetaDocument() As MetaDocument
            Get
                Return m_metaDocument
            End Get
            Set(ByVal value As MetaDocument)
                m_metaDocument = value
            End Set
        End Property

        Public Property TaskPaneResultCommands() As DataTable
            Get
                Return m_commands
            End Get
            Set(ByVal value As DataTable)
                m_commands = value
            End Set
        End Property

        ''' <summary>
        ''' LoadControls lists the rows of this table, not those of MetaDocument.Columns.
        ''' </summary>
        Public Property DinamicColumns() As DataTable
            Get
                Return m_columns
            End Get
            Set(ByVal value As DataTable)
                m_columns = value
            End Set
        End Property

        Public ReadOnly Property ExecutedSQL() As String
            Get
                Return m_executedSQL
            End Get
        End Property

        Public Sub LoadControls()
            ' A built btnOK marks the form as set up, so an explicit call followed by the one from
            ' OnLoad doesn't add the controls twice.
            If btnOK IsNot Nothing Then Return
            Text = m_metaDocument.Caption
            Dim lstColumns As New ListBox With {.Dock = DockStyle.Fill}
            If m_columns IsNot Nothing Then
                For Each row As DataRow In m_columns.Rows
                    ' Only the first field of each column row is listed.
                    lstColumns.Items.Add(row(0))
                Next
            End If
            ' With DialogResult OK the button closes a modal form, but its Click handler runs
            ' first, so ExecutedSQL is already set when ShowDialog returns OK.
            btnOK = New Button With {.Text = Dictionary.GetResource("btnOK.Text"), .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
            Dim btnCancel As New Button With {.Text = Dictionary.GetResource("btnCancel.Text"), .DialogResult = DialogResult.Cancel, .Dock = DockStyle.Bottom}
            Controls.AddRange(New Control() {lstColumns, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Public Sub DirectReportExecution()
            ' This copies the SQL without showing the form, so a caller can skip the dialog; the
            ' text is taken as stored.
            m_executedSQL = m_metaDocument.Sql
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ' The controls are built before base OnLoad raises Load, so Load handlers can already
            ' see them.
            LoadControls()
            MyBase.OnLoad(e)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            DirectReportExecution()
        End Sub

    End Class

End Namespace
