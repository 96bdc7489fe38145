Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Setup

''' <summary>
''' The program's start: the settings from App.config in the application data folder, the
''' dictionary's culture, the CommonModule delegates joined to the main window, the databases, then
''' the main window.
''' </summary>
Public Module Program

    Public MainWindow As MainForm
    Public Config As Configuration
    Public DbApplication As Database
    Public DbReplication As Database

    Public Sub Main()
        Application.EnableVisualStyles()
        Config = New Configuration()
        statusBarTag = Date.Today
        ApplyLanguage()

        MainWindow = New MainForm()
        SetMDIStatus = AddressOf MainWindow.SetStatus
        SetMDITempStatus = AddressOf MainWindow.SetTempStatus
        SetMDITempStatusWithColor = AddressOf MainWindow.SetTempStatusWithColor
        SetMDIPercent = AddressOf MainWindow.SetPercent
        GetMDIParent = Function() MainWindow
        GetLanguage = Function() CInt(Config.Language).ToString()
        ApplyConfiguration = AddressOf ApplyConfig
        ComPortOpen = AddressOf MainWindow.OpenComPort
        PrintCrystal = AddressOf MainWindow.PrintCrystalReport

        MainWindow.OpenDatabases()
        MainWindow.OpenComPort(Config.ScannerPort)
        Application.Run(MainWindow)
    End Sub

    ''' <summary>
    ''' Applies saved settings that take effect at once: the language of the texts.
    ''' </summary>
    Public Sub ApplyConfig()
        ApplyLanguage()
        Dictionary.ApplyResources(MainWindow)
    End Sub

    ''' <summary>
    ''' The texts follow the language of the settings; code that switches the dictionary's culture
    ''' for a while restores it from the thread's UI culture.
    ''' </summary>
    Private Sub ApplyLanguage()
        Threading.Thread.CurrentThread.CurrentUICulture = New CultureInfo(GetCultureName(Config.Language))
        Dictionary.Culture = Threading.Thread.CurrentThread.CurrentUICulture
    End Sub

End Module
