Imports System.IO
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Setup

''' <summary>
''' Databases made the way Settings' New base makes them, each with a settings file of its own.
''' </summary>
Friend Module TestDatabase

    Public Const ServerName As String = "127.0.0.1"

    Public Function Create(ByVal name As String, Optional ByVal country As TCountry = TCountry.Bulgaria) As Configuration
        CommonModule.SetMDIPercent = Sub(percent As Double)
                                     End Sub
        Threading.Thread.CurrentThread.CurrentUICulture = New Globalization.CultureInfo("en-US")
        Resources.Dictionary.Culture = Threading.Thread.CurrentThread.CurrentUICulture
        Using server As New Database(ServerName, "root", String.Empty, String.Empty, Database.DatabaseTypes.MySQL)
            server.ExecuteNonQuery("DROP DATABASE IF EXISTS `" & name & "`")
            Dim config As Configuration = NewConfiguration(name, True)
            config.Country = country
            config.CreateServerDatabase(server, TDBAccessType.MySQL, name, String.Empty)
            Return config
        End Using
    End Function

    ''' <summary>
    ''' A configuration reading the settings file of the named database; fresh deletes the file.
    ''' </summary>
    Public Function NewConfiguration(ByVal name As String, Optional ByVal fresh As Boolean = False) As Configuration
        Dim file As String = Path.Combine(Path.GetTempPath(), name & ".config")
        If fresh AndAlso IO.File.Exists(file) Then IO.File.Delete(file)
        Dim config As New Configuration(file)
        If fresh Then
            config.DatabaseType = TDBAccessType.MySQL
            config.ServerName = ServerName
            config.UserName = "root"
            config.DatabaseName = name
        End If
        Return config
    End Function

    Public Function Open(ByVal config As Configuration) As Database
        Return New Database(config.ServerName, config.UserName, config.UserPassword, config.DatabaseName, Database.DatabaseTypes.MySQL)
    End Function

    ''' <summary>
    ''' Answers the next message box with the given button, ticking its check box first when asked.
    ''' </summary>
    Public Sub AnswerMessageBox(ByVal answer As DialogResult, Optional ByVal tick As Boolean = False)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each frm As Form In Application.OpenForms
                                       Dim button As Button = frm.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.DialogResult = answer)
                                       If button Is Nothing OrElse Not frm.Visible Then Continue For
                                       timer.Stop()
                                       For Each check As CheckBox In frm.Controls.OfType(Of CheckBox)()
                                           check.Checked = tick
                                       Next
                                       button.PerformClick()
                                       Exit For
                                   Next
                               End Sub
        timer.Start()
    End Sub

    Public Function Find(Of T As Control)(ByVal frm As Form, ByVal name As String) As T
        Return CType(frm.Controls.Find(name, True)(0), T)
    End Function

    ''' <summary>
    ''' Runs stepAction on the shown form of type T on each timer tick until it answers True; a
    ''' modal dialog keeps the message loop, and so the timer, going.
    ''' </summary>
    Public Sub OnForm(Of T As Form)(ByVal stepAction As Func(Of T, Boolean))
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim frm As T = Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
                                   If frm Is Nothing Then Exit Sub
                                   timer.Stop()
                                   If Not stepAction(frm) Then timer.Start()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' A new database joined to the program as the start joins it.
    ''' </summary>
    Public Function StartProgram(ByVal name As String, ByVal country As TCountry, ByRef config As Configuration) As Database
        config = Create(name, country)
        Dim db As Database = Open(config)
        config.Load(db)
        Program.Config = config
        Program.DbApplication = db
        Program.DbReplication = db
        Serialization.IsSerializationEnabled = False
        SetMDITempStatusWithColor = Sub(message As String, color As Color)
                                    End Sub
        Return db
    End Function

    ''' <summary>
    ''' Makes current the grid's row whose bound field holds value.
    ''' </summary>
    Public Sub SelectRow(ByVal grid As DataGridView, ByVal field As String, ByVal value As Object)
        grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CType(r.DataBoundItem, DataRowView)(field).Equals(value)).Cells(0)
    End Sub

End Module
