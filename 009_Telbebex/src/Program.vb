Imports System.Globalization
Imports Telbebex.Common
Imports Telbebex.Resources

''' <summary>
''' The program's start: the dictionary's culture, the CommonModule delegates joined to the main
''' window, then the main window.
''' </summary>
Public Module Program

    Public MainWindow As MainForm

    Public Sub Main()
        Application.EnableVisualStyles()
        Dictionary.Culture = New CultureInfo("en-US")

        MainWindow = New MainForm()
        SetMDIStatus = AddressOf MainWindow.SetStatus
        SetMDITempStatus = AddressOf MainWindow.SetTempStatus
        SetMDITempStatusWithColor = AddressOf MainWindow.SetTempStatusWithColor
        SetMDIPercent = AddressOf MainWindow.SetPercent
        GetMDIParent = Function() MainWindow
        GetLanguage = Function() CInt(TLanguage.English).ToString()

        Application.Run(MainWindow)
    End Sub

End Module
