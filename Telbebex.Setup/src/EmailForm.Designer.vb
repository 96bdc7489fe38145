Partial Class EmailForm
    Inherits Telbebex.Controls.MIForm

    'Overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(EmailForm))
        Me.lblEmail = New Telbebex.Controls.MILabel
        Me.lblEmailPassword = New Telbebex.Controls.MILabel
        Me.lblSMTPServer = New Telbebex.Controls.MILabel
        Me.tbEmailPassword = New Telbebex.Controls.MITextBox(components)
        Me.tbSMTPServerHost = New Telbebex.Controls.MITextBox(components)
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.tbSMTPServerPort = New Telbebex.Controls.MITextBox(components)
        Me.lblSMTPPort = New Telbebex.Controls.MILabel
        Me.btnOK = New Telbebex.Controls.MIButton
        Me.EmailErrorProvider = New System.Windows.Forms.ErrorProvider(components)
        Me.tbEmail = New Telbebex.Controls.MITextBox(components)
        Me.chbSSL = New Telbebex.Controls.MICheckBox
        CType(Me.EmailErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblEmail
        '
        Me.lblEmail.AutoSize = True
        Me.lblEmail.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEmail.Location = New System.Drawing.Point(15, 10)
        Me.lblEmail.Name = "lblEmail"
        Me.lblEmail.Size = New System.Drawing.Size(68, 13)
        Me.lblEmail.TabIndex = 0
        Me.lblEmail.Text = "E-mail адрес"
        Me.lblEmail.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblEmailPassword
        '
        Me.lblEmailPassword.AutoSize = True
        Me.lblEmailPassword.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblEmailPassword.Location = New System.Drawing.Point(15, 60)
        Me.lblEmailPassword.Name = "lblEmailPassword"
        Me.lblEmailPassword.Size = New System.Drawing.Size(45, 13)
        Me.lblEmailPassword.TabIndex = 3
        Me.lblEmailPassword.Text = "Парола"
        '
        'lblSMTPServer
        '
        Me.lblSMTPServer.AutoSize = True
        Me.lblSMTPServer.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSMTPServer.Location = New System.Drawing.Point(15, 110)
        Me.lblSMTPServer.Name = "lblSMTPServer"
        Me.lblSMTPServer.Size = New System.Drawing.Size(78, 13)
        Me.lblSMTPServer.TabIndex = 4
        Me.lblSMTPServer.Text = "SMTP сървър"
        '
        'tbEmailPassword
        '
        Me.tbEmailPassword.BrowseButton = False
        Me.tbEmailPassword.EnableEmpty = False
        Me.tbEmailPassword.IsOperational = False
        Me.tbEmailPassword.Location = New System.Drawing.Point(15, 80)
        Me.tbEmailPassword.Margin = New System.Windows.Forms.Padding(0)
        Me.tbEmailPassword.MaxLength = 256
        Me.tbEmailPassword.Name = "tbEmailPassword"
        Me.tbEmailPassword.NumbersOnly = False
        Me.tbEmailPassword.Size = New System.Drawing.Size(290, 20)
        Me.tbEmailPassword.TabIndex = 2
        Me.tbEmailPassword.UseSystemPasswordChar = True
        '
        'tbSMTPServerHost
        '
        Me.tbSMTPServerHost.BrowseButton = False
        Me.tbSMTPServerHost.EnableEmpty = False
        Me.tbSMTPServerHost.IsOperational = False
        Me.tbSMTPServerHost.Location = New System.Drawing.Point(15, 130)
        Me.tbSMTPServerHost.Margin = New System.Windows.Forms.Padding(0)
        Me.tbSMTPServerHost.MaxLength = 253
        Me.tbSMTPServerHost.Name = "tbSMTPServerHost"
        Me.tbSMTPServerHost.NumbersOnly = False
        Me.tbSMTPServerHost.Size = New System.Drawing.Size(290, 20)
        Me.tbSMTPServerHost.TabIndex = 3
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(170, 215)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 23)
        Me.btnCancel.TabIndex = 7
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'tbSMTPServerPort
        '
        Me.tbSMTPServerPort.BrowseButton = False
        Me.tbSMTPServerPort.EnableEmpty = False
        Me.tbSMTPServerPort.IsOperational = False
        Me.tbSMTPServerPort.Location = New System.Drawing.Point(15, 180)
        Me.tbSMTPServerPort.Margin = New System.Windows.Forms.Padding(0)
        Me.tbSMTPServerPort.MaxLength = 5
        Me.tbSMTPServerPort.Name = "tbSMTPServerPort"
        Me.tbSMTPServerPort.NumbersOnly = True
        Me.tbSMTPServerPort.Size = New System.Drawing.Size(241, 20)
        Me.tbSMTPServerPort.TabIndex = 4
        '
        'lblSMTPPort
        '
        Me.lblSMTPPort.AutoSize = True
        Me.lblSMTPPort.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblSMTPPort.Location = New System.Drawing.Point(15, 160)
        Me.lblSMTPPort.Name = "lblSMTPPort"
        Me.lblSMTPPort.Size = New System.Drawing.Size(63, 13)
        Me.lblSMTPPort.TabIndex = 14
        Me.lblSMTPPort.Text = "SMTP порт"
        '
        'btnOK
        '
        Me.btnOK.CausesValidation = False
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(60, 215)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(100, 23)
        Me.btnOK.TabIndex = 6
        Me.btnOK.Text = "ОК"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'EmailErrorProvider
        '
        Me.EmailErrorProvider.ContainerControl = Me
        Me.EmailErrorProvider.Icon = CType(resources.GetObject("EmailErrorProvider.Icon"), System.Drawing.Icon)
        '
        'tbEmail
        '
        Me.tbEmail.BrowseButton = False
        Me.tbEmail.EnableEmpty = False
        Me.tbEmail.IsOperational = False
        Me.tbEmail.Location = New System.Drawing.Point(15, 30)
        Me.tbEmail.Margin = New System.Windows.Forms.Padding(0)
        Me.tbEmail.MaxLength = 253
        Me.tbEmail.Name = "tbEmail"
        Me.tbEmail.NumbersOnly = False
        Me.tbEmail.Size = New System.Drawing.Size(290, 20)
        Me.tbEmail.TabIndex = 1
        '
        'chbSSL
        '
        Me.chbSSL.AutoSize = True
        Me.chbSSL.Checked = True
        Me.chbSSL.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chbSSL.Location = New System.Drawing.Point(264, 183)
        Me.chbSSL.Name = "chbSSL"
        Me.chbSSL.Size = New System.Drawing.Size(46, 17)
        Me.chbSSL.TabIndex = 5
        Me.chbSSL.Text = "SSL"
        Me.chbSSL.UseVisualStyleBackColor = True
        '
        'EmailForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(324, 251)
        Me.Controls.Add(Me.chbSSL)
        Me.Controls.Add(Me.tbEmail)
        Me.Controls.Add(Me.tbSMTPServerPort)
        Me.Controls.Add(Me.lblSMTPPort)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.tbSMTPServerHost)
        Me.Controls.Add(Me.tbEmailPassword)
        Me.Controls.Add(Me.lblSMTPServer)
        Me.Controls.Add(Me.lblEmailPassword)
        Me.Controls.Add(Me.lblEmail)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EmailForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Настройки на E-mail"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.EmailErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents lblSMTPServer As Telbebex.Controls.MILabel
    Friend WithEvents lblEmailPassword As Telbebex.Controls.MILabel
    Friend WithEvents lblEmail As Telbebex.Controls.MILabel
    Friend WithEvents tbEmailPassword As Telbebex.Controls.MITextBox
    Friend WithEvents tbSMTPServerHost As Telbebex.Controls.MITextBox
    Friend WithEvents tbSMTPServerPort As Telbebex.Controls.MITextBox
    Friend WithEvents lblSMTPPort As Telbebex.Controls.MILabel
    Friend WithEvents EmailErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents tbEmail As Telbebex.Controls.MITextBox
    Friend WithEvents chbSSL As Telbebex.Controls.MICheckBox
End Class
