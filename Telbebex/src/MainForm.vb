Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup

''' <summary>
''' The main MDI window: the menu that opens each screen, and the status bar with the progress
''' that CommonModule's delegates write to.
''' </summary>
Public Class MainForm
    Inherits Form

    Friend mnuMain As New MainMenu
    ''' <summary>
    ''' Only the four edit screens and Setup hang off these items. Each is WithEvents so that its
    ''' Handles clause below receives Click.
    ''' </summary>
    Friend WithEvents mnuEdit As New MenuItem With {.Name = "mnuEdit"}
    Friend WithEvents mnuEditGoods As New MenuItem With {.Name = "mnuEditGoods"}
    Friend WithEvents mnuEditUsers As New MenuItem With {.Name = "mnuEditUsers"}
    Friend WithEvents mnuEditCurrencies As New MenuItem With {.Name = "mnuEditCurrencies"}
    Friend WithEvents mnuEditVATGroups As New MenuItem With {.Name = "mnuEditVATGroups"}
    Friend WithEvents mnuTools As New MenuItem With {.Name = "mnuTools"}
    Friend WithEvents mnuToolsSetup As New MenuItem With {.Name = "mnuToolsSetup"}
    Friend stsMain As New StatusStrip
    Friend lblStatus As New ToolStripStatusLabel
    Friend lblTempStatus As New ToolStripStatusLabel
    Friend pbPercent As New ToolStripProgressBar
    ''' <summary>
    ''' Holds the text SetStatus shows after the Setup dialog closes. It is emptied when opening
    ''' fails, so the left label stays blank until a database opens.
    ''' </summary>
    Private m_databaseStatus As String = String.Empty
    ''' <summary>
    ''' Nothing until OpenComPort opens a port, and Nothing again when the named port isn't present.
    ''' </summary>
    Private m_scanner As IO.Ports.SerialPort

    Public Sub New()
        Name = "MainForm"
        Text = "Telbebex Warehouse Pro"
        IsMdiContainer = True
        Size = New Size(1024, 700)
        lblStatus.Name = "lblStatus"
        ' Spring makes this label take all the width left over, which pushes the temporary status
        ' and the progress bar to the right edge.
        lblStatus.Spring = True
        lblStatus.TextAlign = ContentAlignment.MiddleLeft
        lblTempStatus.Name = "lblTempStatus"
        pbPercent.Name = "pbPercent"
        pbPercent.Visible = False
        ' The order here is the left-to-right order on the status strip.
        stsMain.Items.AddRange(New ToolStripItem() {lblStatus, lblTempStatus, pbPercent})
        mnuEdit.MenuItems.AddRange(New MenuItem() {mnuEditGoods, mnuEditUsers, mnuEditCurrencies, mnuEditVATGroups})
        mnuTools.MenuItems.Add(mnuToolsSetup)
        mnuMain.MenuItems.AddRange(New MenuItem() {mnuEdit, mnuTools})
        Menu = mnuMain
        Controls.Add(stsMain)
        ' Runs last, once every menu item and status item has been built and placed on the form.
        Dictionary.ApplyResources(Me)
    End Sub

    ''' <summary>
    ''' Opens the application and replication databases the settings name and loads the settings
    ''' stored in them. When they can't be reached the status bar says so and the window stays
    ''' open, so that Settings can point at another database or make a new one.
    ''' </summary>
    Friend Sub OpenDatabases()
        ' This is the shared configuration object, so the Load below changes the settings every
        ' other caller of Program.Config sees.
        Dim cfg As Configuration = Program.Config
        Try
            If cfg.DatabaseType = TDBAccessType.Access Then
                DbApplication = New Database(cfg.DatabasePath)
                ' A file database has one connection, so both fields point at the same object.
                DbReplication = DbApplication
            Else
                ' Any type that is not MySQL is opened as MSSQL.
                Dim kind As Database.DatabaseTypes = If(cfg.DatabaseType = TDBAccessType.MySQL, Database.DatabaseTypes.MySQL, Database.DatabaseTypes.MSSQL)
                DbApplication = New Database(cfg.ServerName, cfg.UserName, cfg.UserPassword, cfg.DatabaseName, kind)
                ' An empty replication server name falls back to the main server; every other
                ' parameter is shared.
                DbReplication = New Database(If(cfg.ReplicationServerName = String.Empty, cfg.ServerName, cfg.ReplicationServerName), _
                                             cfg.UserName, cfg.UserPassword, cfg.DatabaseName, kind)
            End If
            ' The count itself is discarded. These queries only prove that each connection works
            ' and has a users table, and any exception goes straight to the Catch.
            DbApplication.ExecuteScalar("SELECT COUNT(*) FROM users")
            DbReplication.ExecuteScalar("SELECT COUNT(*) FROM users")
            ' Settings are loaded only after both databases answered.
            cfg.Load(DbApplication)
            ' For a file database the message shows the path, otherwise the database name.
            m_databaseStatus = String.Format(Dictionary.GetResource("strDatabaseOpened"), If(cfg.DatabaseType = TDBAccessType.Access, cfg.DatabasePath, cfg.DatabaseName))
            SetStatus(m_databaseStatus)
            SetTempStatus(String.Empty)
        Catch ex As Exception
            m_databaseStatus = String.Empty
            SetStatus(m_databaseStatus)
            SetTempStatusWithColor(String.Format(Dictionary.GetResource("strDatabaseNotOpened"), ex.Message), Color.Red)
        End Try
    End Sub

    Private Sub mnuEditGoods_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditGoods.Click
        Try
            ' Both Using blocks dispose on the way out, the form first and then the goods list,
            ' even when Load or the dialog throws.
            Using goods As New Nomenclatures.Goods(DbApplication, DbReplication, Program.Config)
                goods.Load()
                Using frm As New Nomenclatures.GoodsForm(goods, True, False)
                    frm.ShowDialog(Me)
                End Using
            End Using
        Catch ex As Exception
            ErrorReport.ShowError(ex, "MainForm.mnuEditGoods_Click")
        End Try
    End Sub

    Private Sub mnuEditUsers_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditUsers.Click
        Dim users As New Nomenclatures.Users(DbApplication, DbReplication, Program.Config)
        ' The lambda builds the form only after Load has succeeded inside ShowNomenclature.
        ShowNomenclature(users, Function() New Nomenclatures.UsersForm(users, True, False), "mnuEditUsers")
    End Sub

    Private Sub mnuEditCurrencies_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditCurrencies.Click
        Dim currencies As New Nomenclatures.Currency(DbApplication, DbReplication, Program.Config)
        ShowNomenclature(currencies, Function() New Nomenclatures.CurrencyForm(currencies, True, False), "mnuEditCurrencies")
    End Sub

    Private Sub mnuEditVATGroups_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuEditVATGroups.Click
        Dim vatGroups As New Nomenclatures.VATGroup(DbApplication, DbReplication, Program.Config)
        ShowNomenclature(vatGroups, Function() New Nomenclatures.VATGroupForm(vatGroups, True, False), "mnuEditVATGroups")
    End Sub

    ''' <summary>
    ''' Loads the nomenclature and shows its list screen, made by newForm, as a dialog.
    ''' </summary>
    Private Sub ShowNomenclature(ByVal nomenclature As Nomenclatures.Nomenclature, ByVal newForm As Func(Of Form), ByVal menuName As String)
        Try
            ' The nomenclature passed in is disposed here, so a caller must not use it after this
            ' call.
            Using nomenclature
                nomenclature.Load()
                Using frm As Form = newForm()
                    frm.ShowDialog(Me)
                End Using
            End Using
        Catch ex As Exception
            ' For example, "mnuEditUsers" becomes "MainForm.mnuEditUsers_Click", the same shape of
            ' label the goods handler uses.
            ErrorReport.ShowError(ex, "MainForm." & menuName & "_Click")
        End Try
    End Sub

    Private Sub mnuToolsSetup_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mnuToolsSetup.Click
        ' If the query fails, the empty Catch leaves the level at Owner, so Setup can still open
        ' when no database is reachable.
        Dim level As Integer = UserLevel.Owner
        Try
            level = CInt(DbApplication.ExecuteScalar("SELECT UserLevel FROM users WHERE ID = ?", Program.Config.ActiveUserID))
        Catch ex As Exception
        End Try
        ' The second argument depends only on whether the level is at least Admin; the level
        ' itself is passed as well.
        Using frm As New SetupForm(Program.Config, DbApplication, DbReplication, If(level >= UserLevel.Admin, "0005", "0001"), level)
            frm.ShowDialog(Me)
            ' Restores the database message in the left label once the dialog has closed.
            SetStatus(m_databaseStatus)
            ' A changed database reopens everything, and that also reloads the settings. Saved
            ' settings are only applied, and any other result changes nothing.
            If frm.FormResult = SaveDialogResult.DatabaseChanged Then
                OpenDatabases()
            ElseIf frm.FormResult = SaveDialogResult.Saved Then
                Program.ApplyConfig()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Opens the barcode scanner's serial port; what it reads is typed into the focused control,
    ''' as a keyboard scanner's would be.
    ''' </summary>
    Public Sub OpenComPort(ByVal name As String)
        ' Closes the previous port first, so at most one scanner port stays open at a time.
        If m_scanner IsNot Nothing Then m_scanner.Close()
        m_scanner = Nothing
        ' An unknown name returns quietly with no scanner open and no message.
        If Not IO.Ports.SerialPort.GetPortNames().Contains(name) Then Exit Sub
        Try
            m_scanner = New IO.Ports.SerialPort(name)
            ' DataReceived is raised on a worker thread. That is why the typing is handed to the
            ' window's thread.
            AddHandler m_scanner.DataReceived, Sub(sender As Object, e As IO.Ports.SerialDataReceivedEventArgs)
                                                   ' ReadExisting returns whatever is buffered so far,
                                                   ' so one scan may arrive in several pieces, and each
                                                   ' piece is typed as it comes.
                                                   Dim data As String = CType(sender, IO.Ports.SerialPort).ReadExisting()
                                                   OnWindowThread(Sub() SendKeys.Send(data))
                                               End Sub
            m_scanner.Open()
        Catch ex As Exception
            ' A port that can't be opened is reported in red in the temporary status.
            SetTempStatusWithColor(ex.Message, Color.Red)
        End Try
    End Sub

    ''' <summary>
    ''' The delegates are called from worker threads too; they run on the window's thread.
    ''' </summary>
    Private Sub OnWindowThread(ByVal action As Action)
        If InvokeRequired Then
            ' BeginInvoke queues the action and returns at once, so a worker thread never waits
            ' for the window. Calls already on the window's thread run immediately.
            BeginInvoke(action)
        Else
            action()
        End If
    End Sub

    Public Sub SetStatus(ByVal message As String)
        OnWindowThread(Sub() lblStatus.Text = message)
    End Sub

    Public Sub SetTempStatus(ByVal message As String)
        ' Uses the normal text colour, which replaces any red left by an earlier error.
        SetTempStatusWithColor(message, SystemColors.ControlText)
    End Sub

    Public Sub SetTempStatusWithColor(ByVal message As String, ByVal color As Color)
        OnWindowThread(Sub()
                           lblTempStatus.ForeColor = color
                           lblTempStatus.Text = message
                       End Sub)
    End Sub

    ''' <summary>
    ''' 0 to 100 shows the progress; a negative value hides it.
    ''' </summary>
    Public Sub SetPercent(ByVal percent As Double)
        OnWindowThread(Sub()
                           ' The bar is hidden only for negative values; zero still shows an empty
                           ' bar.
                           pbPercent.Visible = percent >= 0
                           ' The value is clamped to 0 to 100 and rounded: -1 hides the bar and
                           ' sets it to 0, 150 shows 100, and 42.6 shows 43.
                           pbPercent.Value = CInt(Math.Max(0, Math.Min(100, percent)))
                       End Sub)
    End Sub

    ''' <summary>
    ''' Prints a report file with the data given (CommonModule.PrintCrystal): in preview when the
    ''' settings ask for print preview, else straight to the printer.
    ''' </summary>
    Public Sub PrintCrystalReport(ByVal filePath As String, ByVal ds As DataSet)
        Dim report As New CrystalDecisions.CrystalReports.Engine.ReportClass
        ' The file is loaded before the manager binds the data set to the report.
        report.Load(filePath)
        Dim manager As New Nomenclatures.PrintListManager(Program.Config)
        manager.LoadDocument(report, ds)
        If Program.Config.PrintPreview Then
            ' The preview is titled by the file name only, so "Reports\Invoice.rpt" shows as
            ' "Invoice.rpt".
            manager.PreviewDocument(IO.Path.GetFileName(filePath))
        Else
            manager.PrintDocument()
        End If
    End Sub

End Class
