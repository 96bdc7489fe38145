Namespace Nomenclatures
Partial Class UsersEditForm
    Inherits Telbebex.Nomenclatures.NomenclaturesEditForm

    Friend WithEvents pbPWRobustnessLow As System.Windows.Forms.PictureBox
    Friend WithEvents pbPWRobustnessHigh As System.Windows.Forms.PictureBox
    Friend WithEvents pbPWRobustnessMiddle As System.Windows.Forms.PictureBox
    Friend WithEvents ReportingErr As System.Windows.Forms.ErrorProvider

    'Component overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UsersEditForm))
        Me.tbpBasic = New System.Windows.Forms.TabPage()
        Me.pbPWRobustnessHigh = New System.Windows.Forms.PictureBox()
        Me.pbPWRobustnessMiddle = New System.Windows.Forms.PictureBox()
        Me.pbPWRobustnessLow = New System.Windows.Forms.PictureBox()
        Me.lblPrintName = New Telbebex.Controls.MILabel()
        Me.tbPrintName = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblState = New Telbebex.Controls.MILabel()
        Me.cmbState = New Telbebex.Controls.MIComboBox()
        Me.lblCardNo = New Telbebex.Controls.MILabel()
        Me.tbCardNo = New Telbebex.Controls.MITextBox(Me.components)
        Me.chbAutoGenerate = New Telbebex.Controls.MICheckBox()
        Me.lblRegObject = New Telbebex.Controls.MILabel()
        Me.cbRegObject = New Telbebex.Controls.MIComboBox()
        Me.lblObject = New Telbebex.Controls.MILabel()
        Me.cbObject = New Telbebex.Controls.MIComboBox()
        Me.cbUserLevel = New Telbebex.Controls.MIComboBox()
        Me.lblUserLevel = New Telbebex.Controls.MILabel()
        Me.lblConfirmPassword = New Telbebex.Controls.MILabel()
        Me.tbConfirmPassword = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblPassword = New Telbebex.Controls.MILabel()
        Me.lblUserName = New Telbebex.Controls.MILabel()
        Me.lblCode = New Telbebex.Controls.MILabel()
        Me.tbPassword = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbName = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCode = New Telbebex.Controls.MITextBox(Me.components)
        Me.ReportingErr = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.tbpGroups.SuspendLayout()
        Me.tabNomenclatures.SuspendLayout()
        Me.tbpBasic.SuspendLayout()
        CType(Me.pbPWRobustnessHigh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbPWRobustnessMiddle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbPWRobustnessLow, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ReportingErr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnSave.Location = New System.Drawing.Point(176, 290)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "Запис"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnDeleteGroup
        '
        Me.btnDeleteGroup.Location = New System.Drawing.Point(406, 63)
        Me.btnDeleteGroup.Text = "Изтриване"
        '
        'btnEditGroup
        '
        Me.btnEditGroup.Location = New System.Drawing.Point(406, 35)
        Me.btnEditGroup.Text = "Редакция"
        '
        'btnNewGroup
        '
        Me.btnNewGroup.Location = New System.Drawing.Point(406, 7)
        Me.btnNewGroup.Text = "Нова"
        '
        'trvGroups
        '
        Me.trvGroups.LineColor = System.Drawing.Color.Black
        Me.trvGroups.Size = New System.Drawing.Size(392, 236)
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnCancel.Location = New System.Drawing.Point(254, 290)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'tbpGroups
        '
        Me.tbpGroups.Size = New System.Drawing.Size(484, 254)
        Me.tbpGroups.Text = "Групи"
        '
        'tabNomenclatures
        '
        Me.tabNomenclatures.Controls.Add(Me.tbpBasic)
        Me.tabNomenclatures.Size = New System.Drawing.Size(492, 280)
        Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpBasic, 0)
        Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpGroups, 0)
        '
        'tbpBasic
        '
        Me.tbpBasic.Controls.Add(Me.pbPWRobustnessHigh)
        Me.tbpBasic.Controls.Add(Me.pbPWRobustnessMiddle)
        Me.tbpBasic.Controls.Add(Me.pbPWRobustnessLow)
        Me.tbpBasic.Controls.Add(Me.lblPrintName)
        Me.tbpBasic.Controls.Add(Me.tbPrintName)
        Me.tbpBasic.Controls.Add(Me.lblState)
        Me.tbpBasic.Controls.Add(Me.cmbState)
        Me.tbpBasic.Controls.Add(Me.lblCardNo)
        Me.tbpBasic.Controls.Add(Me.tbCardNo)
        Me.tbpBasic.Controls.Add(Me.chbAutoGenerate)
        Me.tbpBasic.Controls.Add(Me.lblRegObject)
        Me.tbpBasic.Controls.Add(Me.cbRegObject)
        Me.tbpBasic.Controls.Add(Me.lblObject)
        Me.tbpBasic.Controls.Add(Me.cbObject)
        Me.tbpBasic.Controls.Add(Me.cbUserLevel)
        Me.tbpBasic.Controls.Add(Me.lblUserLevel)
        Me.tbpBasic.Controls.Add(Me.lblConfirmPassword)
        Me.tbpBasic.Controls.Add(Me.tbConfirmPassword)
        Me.tbpBasic.Controls.Add(Me.lblPassword)
        Me.tbpBasic.Controls.Add(Me.lblUserName)
        Me.tbpBasic.Controls.Add(Me.lblCode)
        Me.tbpBasic.Controls.Add(Me.tbPassword)
        Me.tbpBasic.Controls.Add(Me.tbName)
        Me.tbpBasic.Controls.Add(Me.tbCode)
        Me.tbpBasic.Location = New System.Drawing.Point(4, 22)
        Me.tbpBasic.Name = "tbpBasic"
        Me.tbpBasic.Size = New System.Drawing.Size(484, 254)
        Me.tbpBasic.TabIndex = 3
        Me.tbpBasic.Text = "Основна"
        '
        'pbPWRobustnessHigh
        '
        Me.pbPWRobustnessHigh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbPWRobustnessHigh.BackColor = System.Drawing.Color.Green
        Me.pbPWRobustnessHigh.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbPWRobustnessHigh.Location = New System.Drawing.Point(380, 102)
        Me.pbPWRobustnessHigh.Name = "pbPWRobustnessHigh"
        Me.pbPWRobustnessHigh.Size = New System.Drawing.Size(21, 6)
        Me.pbPWRobustnessHigh.TabIndex = 64
        Me.pbPWRobustnessHigh.TabStop = False
        Me.pbPWRobustnessHigh.Visible = False
        '
        'pbPWRobustnessMiddle
        '
        Me.pbPWRobustnessMiddle.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbPWRobustnessMiddle.BackColor = System.Drawing.Color.Yellow
        Me.pbPWRobustnessMiddle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbPWRobustnessMiddle.Location = New System.Drawing.Point(358, 102)
        Me.pbPWRobustnessMiddle.Name = "pbPWRobustnessMiddle"
        Me.pbPWRobustnessMiddle.Size = New System.Drawing.Size(21, 6)
        Me.pbPWRobustnessMiddle.TabIndex = 63
        Me.pbPWRobustnessMiddle.TabStop = False
        Me.pbPWRobustnessMiddle.Visible = False
        '
        'pbPWRobustnessLow
        '
        Me.pbPWRobustnessLow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.pbPWRobustnessLow.BackColor = System.Drawing.Color.Red
        Me.pbPWRobustnessLow.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pbPWRobustnessLow.Location = New System.Drawing.Point(336, 102)
        Me.pbPWRobustnessLow.Name = "pbPWRobustnessLow"
        Me.pbPWRobustnessLow.Size = New System.Drawing.Size(21, 6)
        Me.pbPWRobustnessLow.TabIndex = 62
        Me.pbPWRobustnessLow.TabStop = False
        Me.pbPWRobustnessLow.Visible = False
        '
        'lblPrintName
        '
        Me.lblPrintName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPrintName.Location = New System.Drawing.Point(6, 66)
        Me.lblPrintName.Name = "lblPrintName"
        Me.lblPrintName.Size = New System.Drawing.Size(140, 16)
        Me.lblPrintName.TabIndex = 58
        Me.lblPrintName.Text = "Име за печат"
        '
        'tbPrintName
        '
        Me.tbPrintName.Browse_Button = Nothing
        Me.tbPrintName.BrowseButton = False
        Me.tbPrintName.Cue = Nothing
        Me.tbPrintName.EnableEmpty = False
        Me.tbPrintName.IsOperational = False
        Me.tbPrintName.Location = New System.Drawing.Point(150, 64)
        Me.tbPrintName.MaxLength = 255
        Me.tbPrintName.Name = "tbPrintName"
        Me.tbPrintName.NumbersOnly = False
        Me.tbPrintName.Size = New System.Drawing.Size(325, 20)
        Me.tbPrintName.TabIndex = 2
        '
        'lblState
        '
        Me.lblState.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblState.Location = New System.Drawing.Point(6, 231)
        Me.lblState.Name = "lblState"
        Me.lblState.Size = New System.Drawing.Size(140, 16)
        Me.lblState.TabIndex = 56
        Me.lblState.Text = "Състояние"
        '
        'cmbState
        '
        Me.cmbState.BackColor = System.Drawing.SystemColors.Window
        Me.cmbState.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbState.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.cmbState.ItemHeight = 13
        Me.cmbState.Location = New System.Drawing.Point(150, 229)
        Me.cmbState.MaxLength = 255
        Me.cmbState.Name = "cmbState"
        Me.cmbState.Size = New System.Drawing.Size(325, 21)
        Me.cmbState.TabIndex = 9
        '
        'lblCardNo
        '
        Me.lblCardNo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCardNo.Location = New System.Drawing.Point(6, 207)
        Me.lblCardNo.Name = "lblCardNo"
        Me.lblCardNo.Size = New System.Drawing.Size(140, 16)
        Me.lblCardNo.TabIndex = 7
        Me.lblCardNo.Text = "Карта №"
        '
        'tbCardNo
        '
        Me.tbCardNo.Browse_Button = Nothing
        Me.tbCardNo.BrowseButton = False
        Me.tbCardNo.Cue = Nothing
        Me.tbCardNo.EnableEmpty = False
        Me.tbCardNo.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbCardNo.IsOperational = False
        Me.tbCardNo.Location = New System.Drawing.Point(150, 205)
        Me.tbCardNo.MaxLength = 255
        Me.tbCardNo.Name = "tbCardNo"
        Me.tbCardNo.NumbersOnly = False
        Me.tbCardNo.Size = New System.Drawing.Size(325, 20)
        Me.tbCardNo.TabIndex = 8
        '
        'chbAutoGenerate
        '
        Me.chbAutoGenerate.AutoSize = True
        Me.chbAutoGenerate.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.chbAutoGenerate.Location = New System.Drawing.Point(255, 19)
        Me.chbAutoGenerate.Name = "chbAutoGenerate"
        Me.chbAutoGenerate.Size = New System.Drawing.Size(154, 17)
        Me.chbAutoGenerate.TabIndex = 9
        Me.chbAutoGenerate.Text = "Автоматично генериране"
        Me.chbAutoGenerate.UseVisualStyleBackColor = True
        '
        'lblRegObject
        '
        Me.lblRegObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblRegObject.Location = New System.Drawing.Point(6, 178)
        Me.lblRegObject.Name = "lblRegObject"
        Me.lblRegObject.Size = New System.Drawing.Size(142, 32)
        Me.lblRegObject.TabIndex = 51
        Me.lblRegObject.Text = "Обект за регистрация"
        Me.lblRegObject.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbRegObject
        '
        Me.cbRegObject.BackColor = System.Drawing.SystemColors.Window
        Me.cbRegObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbRegObject.ItemHeight = 13
        Me.cbRegObject.Location = New System.Drawing.Point(150, 182)
        Me.cbRegObject.Name = "cbRegObject"
        Me.cbRegObject.Size = New System.Drawing.Size(180, 21)
        Me.cbRegObject.TabIndex = 7
        '
        'lblObject
        '
        Me.lblObject.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblObject.Location = New System.Drawing.Point(6, 160)
        Me.lblObject.Name = "lblObject"
        Me.lblObject.Size = New System.Drawing.Size(140, 16)
        Me.lblObject.TabIndex = 49
        Me.lblObject.Text = "Обект"
        '
        'cbObject
        '
        Me.cbObject.BackColor = System.Drawing.SystemColors.Window
        Me.cbObject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbObject.ItemHeight = 13
        Me.cbObject.Location = New System.Drawing.Point(150, 159)
        Me.cbObject.Name = "cbObject"
        Me.cbObject.Size = New System.Drawing.Size(180, 21)
        Me.cbObject.TabIndex = 6
        '
        'cbUserLevel
        '
        Me.cbUserLevel.BackColor = System.Drawing.SystemColors.Window
        Me.cbUserLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUserLevel.ItemHeight = 13
        Me.cbUserLevel.Location = New System.Drawing.Point(150, 136)
        Me.cbUserLevel.Name = "cbUserLevel"
        Me.cbUserLevel.Size = New System.Drawing.Size(180, 21)
        Me.cbUserLevel.TabIndex = 5
        '
        'lblUserLevel
        '
        Me.lblUserLevel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUserLevel.Location = New System.Drawing.Point(6, 137)
        Me.lblUserLevel.Name = "lblUserLevel"
        Me.lblUserLevel.Size = New System.Drawing.Size(140, 16)
        Me.lblUserLevel.TabIndex = 48
        Me.lblUserLevel.Text = "Ниво на достъп"
        '
        'lblConfirmPassword
        '
        Me.lblConfirmPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblConfirmPassword.Location = New System.Drawing.Point(6, 114)
        Me.lblConfirmPassword.Name = "lblConfirmPassword"
        Me.lblConfirmPassword.Size = New System.Drawing.Size(140, 16)
        Me.lblConfirmPassword.TabIndex = 47
        Me.lblConfirmPassword.Text = "Повтори парола"
        '
        'tbConfirmPassword
        '
        Me.tbConfirmPassword.Browse_Button = Nothing
        Me.tbConfirmPassword.BrowseButton = False
        Me.tbConfirmPassword.Cue = Nothing
        Me.tbConfirmPassword.EnableEmpty = False
        Me.tbConfirmPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbConfirmPassword.IsOperational = False
        Me.tbConfirmPassword.Location = New System.Drawing.Point(150, 112)
        Me.tbConfirmPassword.MaxLength = 255
        Me.tbConfirmPassword.Name = "tbConfirmPassword"
        Me.tbConfirmPassword.NumbersOnly = False
        Me.tbConfirmPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbConfirmPassword.Size = New System.Drawing.Size(180, 20)
        Me.tbConfirmPassword.TabIndex = 4
        '
        'lblPassword
        '
        Me.lblPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblPassword.Location = New System.Drawing.Point(6, 90)
        Me.lblPassword.Name = "lblPassword"
        Me.lblPassword.Size = New System.Drawing.Size(140, 16)
        Me.lblPassword.TabIndex = 46
        Me.lblPassword.Text = "Парола"
        '
        'lblUserName
        '
        Me.lblUserName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblUserName.Location = New System.Drawing.Point(6, 42)
        Me.lblUserName.Name = "lblUserName"
        Me.lblUserName.Size = New System.Drawing.Size(140, 16)
        Me.lblUserName.TabIndex = 45
        Me.lblUserName.Text = "Потребителско име"
        '
        'lblCode
        '
        Me.lblCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCode.Location = New System.Drawing.Point(6, 18)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(140, 16)
        Me.lblCode.TabIndex = 44
        Me.lblCode.Text = "Код"
        '
        'tbPassword
        '
        Me.tbPassword.Browse_Button = Nothing
        Me.tbPassword.BrowseButton = False
        Me.tbPassword.Cue = Nothing
        Me.tbPassword.EnableEmpty = False
        Me.tbPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.tbPassword.IsOperational = False
        Me.tbPassword.Location = New System.Drawing.Point(150, 88)
        Me.tbPassword.MaxLength = 255
        Me.tbPassword.Name = "tbPassword"
        Me.tbPassword.NumbersOnly = False
        Me.tbPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tbPassword.Size = New System.Drawing.Size(180, 20)
        Me.tbPassword.TabIndex = 3
        '
        'tbName
        '
        Me.tbName.Browse_Button = Nothing
        Me.tbName.BrowseButton = False
        Me.tbName.Cue = Nothing
        Me.tbName.EnableEmpty = False
        Me.tbName.IsOperational = False
        Me.tbName.Location = New System.Drawing.Point(150, 40)
        Me.tbName.MaxLength = 255
        Me.tbName.Name = "tbName"
        Me.tbName.NumbersOnly = False
        Me.tbName.Size = New System.Drawing.Size(325, 20)
        Me.tbName.TabIndex = 1
        '
        'tbCode
        '
        Me.tbCode.Browse_Button = Nothing
        Me.tbCode.BrowseButton = False
        Me.tbCode.Cue = Nothing
        Me.tbCode.EnableEmpty = False
        Me.tbCode.IsOperational = False
        Me.tbCode.Location = New System.Drawing.Point(150, 16)
        Me.tbCode.MaxLength = 18
        Me.tbCode.Name = "tbCode"
        Me.tbCode.NumbersOnly = False
        Me.tbCode.Size = New System.Drawing.Size(99, 20)
        Me.tbCode.TabIndex = 0
        Me.tbCode.Tag = ""
        '
        'ReportingErr
        '
        Me.ReportingErr.ContainerControl = Me
        Me.ReportingErr.Icon = CType(resources.GetObject("ReportingErr.Icon"), System.Drawing.Icon)
        '
        'UsersEditForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(504, 322)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.bg_BG
        Me.Name = "UsersEditForm"
        Me.Text = "Редакция на валута"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.tbpGroups.ResumeLayout(False)
        Me.tabNomenclatures.ResumeLayout(False)
        Me.tbpBasic.ResumeLayout(False)
        Me.tbpBasic.PerformLayout()
        CType(Me.pbPWRobustnessHigh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbPWRobustnessMiddle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbPWRobustnessLow, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ReportingErr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tbpBasic As System.Windows.Forms.TabPage
    Friend WithEvents lblConfirmPassword As Telbebex.Controls.MILabel
    Friend WithEvents tbConfirmPassword As Telbebex.Controls.MITextBox
    Friend WithEvents lblPassword As Telbebex.Controls.MILabel
    Friend WithEvents lblUserName As Telbebex.Controls.MILabel
    Friend WithEvents lblCode As Telbebex.Controls.MILabel
    Friend WithEvents tbPassword As Telbebex.Controls.MITextBox
    Friend WithEvents tbName As Telbebex.Controls.MITextBox
    Friend WithEvents tbCode As Telbebex.Controls.MITextBox
    Friend WithEvents lblUserLevel As Telbebex.Controls.MILabel
    Friend WithEvents cbUserLevel As Telbebex.Controls.MIComboBox
    Friend WithEvents cbObject As Telbebex.Controls.MIComboBox
    Friend WithEvents lblObject As Telbebex.Controls.MILabel
    Friend WithEvents cbRegObject As Telbebex.Controls.MIComboBox
    Friend WithEvents lblRegObject As Telbebex.Controls.MILabel
    Friend WithEvents chbAutoGenerate As Telbebex.Controls.MICheckBox
    Friend WithEvents lblCardNo As Telbebex.Controls.MILabel
    Friend WithEvents tbCardNo As Telbebex.Controls.MITextBox
    Friend WithEvents lblState As Telbebex.Controls.MILabel
    Friend WithEvents cmbState As Telbebex.Controls.MIComboBox
    Friend WithEvents lblPrintName As Telbebex.Controls.MILabel
    Friend WithEvents tbPrintName As Telbebex.Controls.MITextBox
End Class
End Namespace
