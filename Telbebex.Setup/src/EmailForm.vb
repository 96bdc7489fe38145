' Edits a copy of the email and SMTP settings held by a Configuration, and writes that copy back
' only when OK is pressed. The constructor clones the settings and exposes them through a
' BindingSource. Load then binds the controls, and every edit reruns one check that decides
' whether OK is enabled. A valid address whose host matches an entry in Hosts fills in the server,
' port and SSL values from that entry. Form properties are written to a state file on closing and
' read back on load, except the size, which is kept.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports Telbebex.Setup.SMTPHosts
Public Class EmailForm

    Public Sub New(ByVal config As Configuration)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        m_Config = config
        ' Edits go to a clone, so Cancel discards them, and m_Config still holds the original that
        ' the <> comparisons test for changes.
        m_EmailSetup = DirectCast(m_Config.EmailSetup.Clone, EmailSettings)
        m_BindingSource.DataSource = m_EmailSetup

        AddHandler m_BindingSource.ListChanged, AddressOf Me.emailBindingSource_ListChanged

    End Sub

    Public Event ListChanged As System.ComponentModel.ListChangedEventHandler
    Private m_FormStateFileName As String = "EmailForm_XML.dat"
    Private m_StatePersistency As New Common.ElementStatePersistency
    Private m_Config As Configuration
    Private m_EmailSetup As EmailSettings
    Private m_BindingSource As New BindingSource
    Private m_IsEmailValid As Boolean

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnОК_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Assigns the edited clone itself, so after OK the configuration and this form share one
        ' settings object.
        m_Config.EmailSetup = m_EmailSetup
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub SMTPForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Runs on every close, whether by OK, Cancel or the window frame.
        SaveFormState()
    End Sub

    Private Sub SMTPForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        LoadFormState()

        tbEmail.DataBindings.Add("Text", m_BindingSource, "Email", False, DataSourceUpdateMode.OnPropertyChanged, [String].Empty)
        tbEmailPassword.DataBindings.Add("Text", m_BindingSource, "Password", False, DataSourceUpdateMode.OnPropertyChanged, [String].Empty)
        tbSMTPServerHost.DataBindings.Add("Text", m_BindingSource, "SMTPServerHost", False, DataSourceUpdateMode.OnPropertyChanged, [String].Empty)
        ' Formatting is on only for the port, so the text is converted to and from the port
        ' property's type.
        tbSMTPServerPort.DataBindings.Add("Text", m_BindingSource, "SMTPServerPort", True, DataSourceUpdateMode.OnPropertyChanged, [String].Empty)
        chbSSL.DataBindings.Add("Checked", m_BindingSource, "SSL", False, DataSourceUpdateMode.OnPropertyChanged, True)
        ' The remaining fields are enabled only while IsEmailValid is true, so they stay locked
        ' until a valid address is typed.
        tbEmailPassword.DataBindings.Add("Enabled", m_BindingSource, "IsEmailValid", False, DataSourceUpdateMode.OnPropertyChanged, True)
        tbSMTPServerHost.DataBindings.Add("Enabled", m_BindingSource, "IsEmailValid", False, DataSourceUpdateMode.OnPropertyChanged, True)
        tbSMTPServerPort.DataBindings.Add("Enabled", m_BindingSource, "IsEmailValid", False, DataSourceUpdateMode.OnPropertyChanged, True)
        chbSSL.DataBindings.Add("Enabled", m_BindingSource, "IsEmailValid", False, DataSourceUpdateMode.OnPropertyChanged, True)
        ' Mono's BindingSource raises no ListChanged when a control writes a property of the bound
        ' object, so the OK state is checked again after each of these writes.
        For Each ctrl As Control In New Control() {tbEmailPassword, tbSMTPServerHost, tbSMTPServerPort}
            AddHandler ctrl.TextChanged, Sub() emailBindingSource_ListChanged(ctrl, Nothing)
        Next
        AddHandler chbSSL.CheckedChanged, Sub() emailBindingSource_ListChanged(chbSSL, Nothing)

        EmailErrorProvider.SetIconAlignment(tbEmail, ErrorIconAlignment.MiddleRight)
        EmailErrorProvider.SetIconPadding(tbEmail, 2)
        m_IsEmailValid = m_EmailSetup.IsEmailValid
        ' The error text is shown only for a non-blank invalid address, so an empty address opens
        ' without an error.
        EmailErrorProvider.SetError(tbEmail, If(Not m_IsEmailValid AndAlso m_EmailSetup.Email IsNot Nothing AndAlso Not _
                                                CommonModule.IsNullOrWhiteSpace(m_EmailSetup.Email), _
                                                Dictionary.GetResource("strInvalidEmail"), [String].Empty))
        ' OK is enabled when a valid address differs from the stored settings, or when the address
        ' is blank. For example, reopening with unchanged settings leaves OK disabled.
        btnOK.Enabled = If((m_IsEmailValid AndAlso m_EmailSetup <> m_Config.EmailSetup) OrElse CommonModule.IsNullOrWhiteSpace(tbEmail.Text), _
                           True, False)
        tbEmail.SelectAll()
    End Sub

    Private Sub SMTPForm_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Common.Busy(False)
    End Sub

    ''' <remarks>Проверява дали в в КЛ са въведнни "." аили "-" и не позволява въвеждането им</remarks>
    Private Sub tbSMTPServerPort_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbSMTPServerPort.KeyPress
        ' Setting Handled drops the key, but the range check below still runs afterwards.
        If e.KeyChar = "."c OrElse e.KeyChar = "-"c Then
            e.Handled = True
        End If
        Dim value As Integer

        If Int32.TryParse(CType(sender, MITextBox).Text + e.KeyChar, value) Then
            ' Text "6553" plus '6' parses to 65536 and is rejected. Text "0" plus '0' is also
            ' rejected. Keys such as backspace fail to parse and pass through.
            If (value > 65535) OrElse (CType(sender, MITextBox).Text = "0" AndAlso e.KeyChar = "0"c) Then
                e.Handled = True
            End If
        End If
    End Sub

    Private Sub tbEmail_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbEmail.TextChanged
        ' The caret position is saved because ResetBindings rewrites the box's text, which would
        ' move the caret.
        Dim idx As Integer = tbEmail.SelectionStart
        m_EmailSetup.Email = tbEmail.Text.Trim
        If m_EmailSetup.IsEmailValid Then
            m_IsEmailValid = True
            EmailErrorProvider.SetError(tbEmail, "")
            ' Auto-fill happens only when the settings differ from the stored ones, so reopening
            ' with the saved address keeps custom server values.
            Dim smtpSettings As SMTPHost = Hosts.Find(Function(h) h.Name = m_EmailSetup.ValidatedEmail.Host)
            If smtpSettings IsNot Nothing AndAlso m_EmailSetup <> m_Config.EmailSetup Then
                m_EmailSetup.SMTPServerHost = smtpSettings.Smtp.Host
                m_EmailSetup.SMTPServerPort = smtpSettings.Smtp.Port
                m_EmailSetup.SSL = smtpSettings.Smtp.EnableSsl
            End If
        Else
            m_IsEmailValid = False
            ' A blank address gets a single-space error, which is non-empty, so the provider still
            ' flags it, but without message text.
            EmailErrorProvider.SetError(tbEmail, If(CommonModule.IsNullOrWhiteSpace(m_EmailSetup.Email), _
                                                    " ", _
                                                    Dictionary.GetResource("strInvalidEmail")))
        End If
        ' Pushes the filled-in server values and the new IsEmailValid into the bound controls.
        m_BindingSource.ResetBindings(False)
        tbEmail.SelectionStart = idx
    End Sub

    Private Sub emailBindingSource_ListChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ListChangedEventArgs)
        ' Shared by ListChanged and the control change handlers, so the sender and event arguments
        ' are not used.
        btnOK.Enabled = If((m_IsEmailValid AndAlso m_EmailSetup <> m_Config.EmailSetup) OrElse CommonModule.IsNullOrWhiteSpace(tbEmail.Text), _
                           True, False)
    End Sub

#Region "Form State Persistency"

    ''' <summary>
    ''' Save current form state to state persistency stream
    ''' </summary>
    Private Sub SaveFormState()
        ' Failures are swallowed, so a failed save never blocks closing.
        Try
            With m_StatePersistency
                .WriteTypeProperties("EmailForm", Me)
                .Save(m_FormStateFileName)
            End With
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Load current form state from state persistency stream
    ''' </summary>
    Private Sub LoadFormState()
        Try
            ' The size is captured before the state is read and reapplied afterwards, so stored
            ' properties cannot resize the dialog.
            Dim formSize As Size = Me.Size
            m_StatePersistency.Load(m_FormStateFileName)
            m_StatePersistency.ReadTypeProperties("EmailForm", Me)
            Me.Size = formSize
        Catch ex As Exception
        End Try
    End Sub

#End Region
End Class
