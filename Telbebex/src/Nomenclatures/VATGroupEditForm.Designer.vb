Namespace Nomenclatures
Partial Class VATGroupEditForm
    Inherits Telbebex.Nomenclatures.NomenclaturesEditForm

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Форма  overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tbpBasic As System.Windows.Forms.TabPage
    Friend WithEvents lblValue As Telbebex.Controls.MILabel
    Friend WithEvents lblName As Telbebex.Controls.MILabel
    Friend WithEvents lblCode As Telbebex.Controls.MILabel
    Friend WithEvents tbValue As Telbebex.Controls.MITextBox
    Friend WithEvents tbName As Telbebex.Controls.MITextBox
    Friend WithEvents tbCode As Telbebex.Controls.MITextBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tbpBasic = New System.Windows.Forms.TabPage()
        Me.lblValue = New Telbebex.Controls.MILabel()
        Me.lblName = New Telbebex.Controls.MILabel()
        Me.lblCode = New Telbebex.Controls.MILabel()
        Me.tbValue = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbName = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbCode = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbpGroups.SuspendLayout()
        Me.tabNomenclatures.SuspendLayout()
        Me.tbpBasic.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Text = "ОК"
        Me.TelbebexToolTip.SetToolTip(Me.btnSave, "Записва данните и затваря прозореца")
        '
        'btnDeleteGroup
        '
        Me.btnDeleteGroup.Text = "Изтриване"
        '
        'btnEditGroup
        '
        Me.btnEditGroup.Text = "Редакция"
        '
        'btnNewGroup
        '
        Me.btnNewGroup.Text = "Нова"
        '
        'trvGroups
        '
        Me.trvGroups.LineColor = System.Drawing.Color.Black
        '
        'btnCancel
        '
        Me.btnCancel.Text = "Отказ"
        Me.TelbebexToolTip.SetToolTip(Me.btnCancel, "Затваря прозореца без запис на данните")
        '
        'tbpGroups
        '
        Me.tbpGroups.Text = "Групи"
        '
        'tabNomenclatures
        '
        Me.tabNomenclatures.Controls.Add(Me.tbpBasic)
        Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpBasic, 0)
        Me.tabNomenclatures.Controls.SetChildIndex(Me.tbpGroups, 0)
        '
        'tbpBasic
        '
        Me.tbpBasic.Controls.Add(Me.lblValue)
        Me.tbpBasic.Controls.Add(Me.lblName)
        Me.tbpBasic.Controls.Add(Me.lblCode)
        Me.tbpBasic.Controls.Add(Me.tbValue)
        Me.tbpBasic.Controls.Add(Me.tbName)
        Me.tbpBasic.Controls.Add(Me.tbCode)
        Me.tbpBasic.Location = New System.Drawing.Point(4, 22)
        Me.tbpBasic.Name = "tbpBasic"
        Me.tbpBasic.Size = New System.Drawing.Size(418, 199)
        Me.tbpBasic.TabIndex = 3
        Me.tbpBasic.Text = "Основна информация"
        '
        'lblValue
        '
        Me.lblValue.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblValue.Location = New System.Drawing.Point(27, 115)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(86, 16)
        Me.lblValue.TabIndex = 11
        Me.lblValue.Text = "Стойност (%)"
        '
        'lblName
        '
        Me.lblName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblName.Location = New System.Drawing.Point(27, 91)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(86, 16)
        Me.lblName.TabIndex = 10
        Me.lblName.Text = "Име"
        '
        'lblCode
        '
        Me.lblCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblCode.Location = New System.Drawing.Point(27, 67)
        Me.lblCode.Name = "lblCode"
        Me.lblCode.Size = New System.Drawing.Size(86, 16)
        Me.lblCode.TabIndex = 9
        Me.lblCode.Text = "Код"
        '
        'tbValue
        '
        Me.tbValue.BrowseButton = False
        Me.tbValue.EnableEmpty = False
        Me.tbValue.IsOperational = False
        Me.tbValue.Location = New System.Drawing.Point(119, 111)
        Me.tbValue.MaxLength = 5
        Me.tbValue.Name = "tbValue"
        Me.tbValue.NumbersOnly = True
        Me.tbValue.Size = New System.Drawing.Size(66, 20)
        Me.tbValue.TabIndex = 8
        Me.tbValue.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'tbName
        '
        Me.tbName.BrowseButton = False
        Me.tbName.EnableEmpty = False
        Me.tbName.IsOperational = False
        Me.tbName.Location = New System.Drawing.Point(119, 87)
        Me.tbName.MaxLength = 255
        Me.tbName.Name = "tbName"
        Me.tbName.NumbersOnly = False
        Me.tbName.Size = New System.Drawing.Size(267, 20)
        Me.tbName.TabIndex = 7
        '
        'tbCode
        '
        Me.tbCode.BrowseButton = False
        Me.tbCode.EnableEmpty = False
        Me.tbCode.IsOperational = False
        Me.tbCode.Location = New System.Drawing.Point(119, 63)
        Me.tbCode.MaxLength = 10
        Me.tbCode.Name = "tbCode"
        Me.tbCode.NumbersOnly = False
        Me.tbCode.Size = New System.Drawing.Size(100, 20)
        Me.tbCode.TabIndex = 6
        '
        'VATGroupEditForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(442, 290)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.bg_BG
        Me.Name = "VATGroupEditForm"
        Me.Text = "Редакция на валута"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.tbpGroups.ResumeLayout(False)
        Me.tabNomenclatures.ResumeLayout(False)
        Me.tbpBasic.ResumeLayout(False)
        Me.tbpBasic.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
