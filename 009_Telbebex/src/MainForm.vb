Imports Telbebex.Resources

''' <summary>
''' The main MDI window: the menu that opens each screen, and the status bar with the progress
''' that CommonModule's delegates write to.
''' </summary>
Public Class MainForm
    Inherits Form

    Friend mnuMain As New MenuStrip
    Friend stsMain As New StatusStrip
    Friend lblStatus As New ToolStripStatusLabel
    Friend lblTempStatus As New ToolStripStatusLabel
    Friend pbPercent As New ToolStripProgressBar

    Public Sub New()
        Name = "MainForm"
        Text = "Telbebex Warehouse Pro"
        IsMdiContainer = True
        Size = New Size(1024, 700)
        lblStatus.Name = "lblStatus"
        lblStatus.Spring = True
        lblStatus.TextAlign = ContentAlignment.MiddleLeft
        lblTempStatus.Name = "lblTempStatus"
        pbPercent.Name = "pbPercent"
        pbPercent.Visible = False
        stsMain.Items.AddRange(New ToolStripItem() {lblStatus, lblTempStatus, pbPercent})
        mnuMain.Name = "mnuMain"
        Controls.Add(stsMain)
        Controls.Add(mnuMain)
        MainMenuStrip = mnuMain
        Dictionary.ApplyResources(Me)
    End Sub

    ''' <summary>
    ''' The delegates are called from worker threads too; they run on the window's thread.
    ''' </summary>
    Private Sub OnWindowThread(ByVal action As Action)
        If InvokeRequired Then
            BeginInvoke(action)
        Else
            action()
        End If
    End Sub

    Public Sub SetStatus(ByVal message As String)
        OnWindowThread(Sub() lblStatus.Text = message)
    End Sub

    Public Sub SetTempStatus(ByVal message As String)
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
                           pbPercent.Visible = percent >= 0
                           pbPercent.Value = CInt(Math.Max(0, Math.Min(100, percent)))
                       End Sub)
    End Sub

End Class
