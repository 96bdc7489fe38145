Namespace Nomenclatures
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CatalogsForm
    Inherits Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.tbMetro = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbBilla = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbKaufland = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbKarfur = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbBaumaks = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbHit = New Telbebex.Controls.MITextBox(Me.components)
        Me.tbPiccadilly = New Telbebex.Controls.MITextBox(Me.components)
        Me.lbMetro = New Telbebex.Controls.MILabel()
        Me.lbBilla = New Telbebex.Controls.MILabel()
        Me.lbKaufland = New Telbebex.Controls.MILabel()
        Me.lbKarfur = New Telbebex.Controls.MILabel()
        Me.lbBaumaks = New Telbebex.Controls.MILabel()
        Me.lbHit = New Telbebex.Controls.MILabel()
        Me.lbPiccadilly = New Telbebex.Controls.MILabel()
        Me.lbPlus = New Telbebex.Controls.MILabel()
        Me.tbPlus = New Telbebex.Controls.MITextBox(Me.components)
        Me.lbMaxima = New Telbebex.Controls.MILabel()
        Me.tbMaxima = New Telbebex.Controls.MITextBox(Me.components)
        Me.lbMercator = New Telbebex.Controls.MILabel()
        Me.tbMercator = New Telbebex.Controls.MITextBox(Me.components)
        Me.lbBricolage = New Telbebex.Controls.MILabel()
        Me.tbBricolage = New Telbebex.Controls.MITextBox(Me.components)
        Me.lbPraktiker = New Telbebex.Controls.MILabel()
        Me.tbPraktiker = New Telbebex.Controls.MITextBox(Me.components)
        Me.MainLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.pnlLeftLabels = New Telbebex.Controls.MIPanel()
        Me.pnlLeftTextBoxFields = New Telbebex.Controls.MIPanel()
        Me.pnlRightLabels = New Telbebex.Controls.MIPanel()
        Me.pnlRightTextBoxFields = New Telbebex.Controls.MIPanel()
        Me.OKCancelLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.MainLayoutPanel.SuspendLayout()
        Me.pnlLeftLabels.SuspendLayout()
        Me.pnlLeftTextBoxFields.SuspendLayout()
        Me.pnlRightLabels.SuspendLayout()
        Me.pnlRightTextBoxFields.SuspendLayout()
        Me.OKCancelLayoutPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(174, 3)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "ОК"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(255, 3)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "Отказ"
        '
        'tbMetro
        '
        Me.tbMetro.BrowseButton = False
        Me.tbMetro.EnableEmpty = False
        Me.tbMetro.IsOperational = False
        Me.tbMetro.Location = New System.Drawing.Point(3, 12)
        Me.tbMetro.MaxLength = 15
        Me.tbMetro.Name = "tbMetro"
        Me.tbMetro.NumbersOnly = False
        Me.tbMetro.Size = New System.Drawing.Size(166, 20)
        Me.tbMetro.TabIndex = 0
        '
        'tbBilla
        '
        Me.tbBilla.BrowseButton = False
        Me.tbBilla.EnableEmpty = False
        Me.tbBilla.IsOperational = False
        Me.tbBilla.Location = New System.Drawing.Point(3, 37)
        Me.tbBilla.MaxLength = 15
        Me.tbBilla.Name = "tbBilla"
        Me.tbBilla.NumbersOnly = False
        Me.tbBilla.Size = New System.Drawing.Size(166, 20)
        Me.tbBilla.TabIndex = 1
        '
        'tbKaufland
        '
        Me.tbKaufland.BrowseButton = False
        Me.tbKaufland.EnableEmpty = False
        Me.tbKaufland.IsOperational = False
        Me.tbKaufland.Location = New System.Drawing.Point(3, 63)
        Me.tbKaufland.MaxLength = 15
        Me.tbKaufland.Name = "tbKaufland"
        Me.tbKaufland.NumbersOnly = False
        Me.tbKaufland.Size = New System.Drawing.Size(166, 20)
        Me.tbKaufland.TabIndex = 2
        '
        'tbKarfur
        '
        Me.tbKarfur.BrowseButton = False
        Me.tbKarfur.EnableEmpty = False
        Me.tbKarfur.IsOperational = False
        Me.tbKarfur.Location = New System.Drawing.Point(3, 89)
        Me.tbKarfur.MaxLength = 15
        Me.tbKarfur.Name = "tbKarfur"
        Me.tbKarfur.NumbersOnly = False
        Me.tbKarfur.Size = New System.Drawing.Size(166, 20)
        Me.tbKarfur.TabIndex = 3
        '
        'tbBaumaks
        '
        Me.tbBaumaks.BrowseButton = False
        Me.tbBaumaks.EnableEmpty = False
        Me.tbBaumaks.IsOperational = False
        Me.tbBaumaks.Location = New System.Drawing.Point(3, 115)
        Me.tbBaumaks.MaxLength = 15
        Me.tbBaumaks.Name = "tbBaumaks"
        Me.tbBaumaks.NumbersOnly = False
        Me.tbBaumaks.Size = New System.Drawing.Size(166, 20)
        Me.tbBaumaks.TabIndex = 4
        '
        'tbHit
        '
        Me.tbHit.BrowseButton = False
        Me.tbHit.EnableEmpty = False
        Me.tbHit.IsOperational = False
        Me.tbHit.Location = New System.Drawing.Point(3, 141)
        Me.tbHit.MaxLength = 15
        Me.tbHit.Name = "tbHit"
        Me.tbHit.NumbersOnly = False
        Me.tbHit.Size = New System.Drawing.Size(166, 20)
        Me.tbHit.TabIndex = 5
        '
        'tbPiccadilly
        '
        Me.tbPiccadilly.BrowseButton = False
        Me.tbPiccadilly.EnableEmpty = False
        Me.tbPiccadilly.IsOperational = False
        Me.tbPiccadilly.Location = New System.Drawing.Point(3, 12)
        Me.tbPiccadilly.MaxLength = 15
        Me.tbPiccadilly.Name = "tbPiccadilly"
        Me.tbPiccadilly.NumbersOnly = False
        Me.tbPiccadilly.Size = New System.Drawing.Size(166, 20)
        Me.tbPiccadilly.TabIndex = 6
        '
        'lbMetro
        '
        Me.lbMetro.AutoSize = True
        Me.lbMetro.Location = New System.Drawing.Point(3, 12)
        Me.lbMetro.Name = "lbMetro"
        Me.lbMetro.Size = New System.Drawing.Size(46, 13)
        Me.lbMetro.TabIndex = 9
        Me.lbMetro.Text = "METRO"
        Me.lbMetro.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbBilla
        '
        Me.lbBilla.AutoSize = True
        Me.lbBilla.Location = New System.Drawing.Point(3, 36)
        Me.lbBilla.Name = "lbBilla"
        Me.lbBilla.Size = New System.Drawing.Size(36, 13)
        Me.lbBilla.TabIndex = 10
        Me.lbBilla.Text = "BILLA"
        Me.lbBilla.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbKaufland
        '
        Me.lbKaufland.AutoSize = True
        Me.lbKaufland.Location = New System.Drawing.Point(3, 62)
        Me.lbKaufland.Name = "lbKaufland"
        Me.lbKaufland.Size = New System.Drawing.Size(49, 13)
        Me.lbKaufland.TabIndex = 11
        Me.lbKaufland.Text = "Kaufland"
        Me.lbKaufland.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbKarfur
        '
        Me.lbKarfur.AutoSize = True
        Me.lbKarfur.Location = New System.Drawing.Point(3, 88)
        Me.lbKarfur.Name = "lbKarfur"
        Me.lbKarfur.Size = New System.Drawing.Size(50, 13)
        Me.lbKarfur.TabIndex = 12
        Me.lbKarfur.Text = "Carrefour"
        Me.lbKarfur.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbBaumaks
        '
        Me.lbBaumaks.AutoSize = True
        Me.lbBaumaks.Location = New System.Drawing.Point(3, 114)
        Me.lbBaumaks.Name = "lbBaumaks"
        Me.lbBaumaks.Size = New System.Drawing.Size(45, 13)
        Me.lbBaumaks.TabIndex = 13
        Me.lbBaumaks.Text = "bauMax"
        Me.lbBaumaks.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbHit
        '
        Me.lbHit.AutoSize = True
        Me.lbHit.Location = New System.Drawing.Point(3, 140)
        Me.lbHit.Name = "lbHit"
        Me.lbHit.Size = New System.Drawing.Size(25, 13)
        Me.lbHit.TabIndex = 14
        Me.lbHit.Text = "HIT"
        Me.lbHit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbPiccadilly
        '
        Me.lbPiccadilly.AutoSize = True
        Me.lbPiccadilly.Location = New System.Drawing.Point(3, 12)
        Me.lbPiccadilly.Name = "lbPiccadilly"
        Me.lbPiccadilly.Size = New System.Drawing.Size(51, 13)
        Me.lbPiccadilly.TabIndex = 15
        Me.lbPiccadilly.Text = "Piccadilly"
        Me.lbPiccadilly.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lbPlus
        '
        Me.lbPlus.AutoSize = True
        Me.lbPlus.Location = New System.Drawing.Point(3, 36)
        Me.lbPlus.Name = "lbPlus"
        Me.lbPlus.Size = New System.Drawing.Size(27, 13)
        Me.lbPlus.TabIndex = 10
        Me.lbPlus.Text = "Plus"
        Me.lbPlus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbPlus
        '
        Me.tbPlus.BrowseButton = False
        Me.tbPlus.EnableEmpty = False
        Me.tbPlus.IsOperational = False
        Me.tbPlus.Location = New System.Drawing.Point(3, 37)
        Me.tbPlus.MaxLength = 15
        Me.tbPlus.Name = "tbPlus"
        Me.tbPlus.NumbersOnly = False
        Me.tbPlus.Size = New System.Drawing.Size(166, 20)
        Me.tbPlus.TabIndex = 7
        '
        'lbMaxima
        '
        Me.lbMaxima.AutoSize = True
        Me.lbMaxima.Location = New System.Drawing.Point(3, 62)
        Me.lbMaxima.Name = "lbMaxima"
        Me.lbMaxima.Size = New System.Drawing.Size(43, 13)
        Me.lbMaxima.TabIndex = 16
        Me.lbMaxima.Text = "Maxima"
        Me.lbMaxima.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbMaxima
        '
        Me.tbMaxima.BrowseButton = False
        Me.tbMaxima.EnableEmpty = False
        Me.tbMaxima.IsOperational = False
        Me.tbMaxima.Location = New System.Drawing.Point(3, 63)
        Me.tbMaxima.MaxLength = 15
        Me.tbMaxima.Name = "tbMaxima"
        Me.tbMaxima.NumbersOnly = False
        Me.tbMaxima.Size = New System.Drawing.Size(166, 20)
        Me.tbMaxima.TabIndex = 8
        '
        'lbMercator
        '
        Me.lbMercator.AutoSize = True
        Me.lbMercator.Location = New System.Drawing.Point(3, 88)
        Me.lbMercator.Name = "lbMercator"
        Me.lbMercator.Size = New System.Drawing.Size(49, 13)
        Me.lbMercator.TabIndex = 17
        Me.lbMercator.Text = "Mercator"
        Me.lbMercator.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbMercator
        '
        Me.tbMercator.BrowseButton = False
        Me.tbMercator.EnableEmpty = False
        Me.tbMercator.IsOperational = False
        Me.tbMercator.Location = New System.Drawing.Point(3, 89)
        Me.tbMercator.MaxLength = 15
        Me.tbMercator.Name = "tbMercator"
        Me.tbMercator.NumbersOnly = False
        Me.tbMercator.Size = New System.Drawing.Size(166, 20)
        Me.tbMercator.TabIndex = 9
        '
        'lbBricolage
        '
        Me.lbBricolage.AutoSize = True
        Me.lbBricolage.Location = New System.Drawing.Point(3, 114)
        Me.lbBricolage.Name = "lbBricolage"
        Me.lbBricolage.Size = New System.Drawing.Size(66, 13)
        Me.lbBricolage.TabIndex = 18
        Me.lbBricolage.Text = "Mr.Bricolage"
        Me.lbBricolage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbBricolage
        '
        Me.tbBricolage.BrowseButton = False
        Me.tbBricolage.EnableEmpty = False
        Me.tbBricolage.IsOperational = False
        Me.tbBricolage.Location = New System.Drawing.Point(3, 115)
        Me.tbBricolage.MaxLength = 15
        Me.tbBricolage.Name = "tbBricolage"
        Me.tbBricolage.NumbersOnly = False
        Me.tbBricolage.Size = New System.Drawing.Size(166, 20)
        Me.tbBricolage.TabIndex = 10
        '
        'lbPraktiker
        '
        Me.lbPraktiker.AutoSize = True
        Me.lbPraktiker.Location = New System.Drawing.Point(3, 140)
        Me.lbPraktiker.Name = "lbPraktiker"
        Me.lbPraktiker.Size = New System.Drawing.Size(49, 13)
        Me.lbPraktiker.TabIndex = 19
        Me.lbPraktiker.Text = "Praktiker"
        Me.lbPraktiker.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbPraktiker
        '
        Me.tbPraktiker.BrowseButton = False
        Me.tbPraktiker.EnableEmpty = False
        Me.tbPraktiker.IsOperational = False
        Me.tbPraktiker.Location = New System.Drawing.Point(3, 141)
        Me.tbPraktiker.MaxLength = 15
        Me.tbPraktiker.Name = "tbPraktiker"
        Me.tbPraktiker.NumbersOnly = False
        Me.tbPraktiker.Size = New System.Drawing.Size(166, 20)
        Me.tbPraktiker.TabIndex = 11
        '
        'MainLayoutPanel
        '
        Me.MainLayoutPanel.AutoSize = True
        Me.MainLayoutPanel.BackColor = System.Drawing.Color.Transparent
        Me.MainLayoutPanel.ColumnCount = 4
        Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.59569!))
        Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle())
        Me.MainLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.40431!))
        Me.MainLayoutPanel.Controls.Add(Me.pnlLeftLabels, 0, 0)
        Me.MainLayoutPanel.Controls.Add(Me.pnlLeftTextBoxFields, 1, 0)
        Me.MainLayoutPanel.Controls.Add(Me.pnlRightLabels, 2, 0)
        Me.MainLayoutPanel.Controls.Add(Me.pnlRightTextBoxFields, 3, 0)
        Me.MainLayoutPanel.Controls.Add(Me.OKCancelLayoutPanel, 0, 1)
        Me.MainLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainLayoutPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainLayoutPanel.Name = "MainLayoutPanel"
        Me.MainLayoutPanel.RowCount = 1
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.MainLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.MainLayoutPanel.Size = New System.Drawing.Size(511, 199)
        Me.MainLayoutPanel.TabIndex = 0
        '
        'pnlLeftLabels
        '
        Me.pnlLeftLabels.AutoSize = True
        Me.pnlLeftLabels.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeftLabels.Controls.Add(Me.lbMetro)
        Me.pnlLeftLabels.Controls.Add(Me.lbBilla)
        Me.pnlLeftLabels.Controls.Add(Me.lbKaufland)
        Me.pnlLeftLabels.Controls.Add(Me.lbKarfur)
        Me.pnlLeftLabels.Controls.Add(Me.lbBaumaks)
        Me.pnlLeftLabels.Controls.Add(Me.lbHit)
        Me.pnlLeftLabels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftLabels.Location = New System.Drawing.Point(3, 3)
        Me.pnlLeftLabels.Name = "pnlLeftLabels"
        Me.pnlLeftLabels.Size = New System.Drawing.Size(56, 158)
        Me.pnlLeftLabels.TabIndex = 0
        '
        'pnlLeftTextBoxFields
        '
        Me.pnlLeftTextBoxFields.AutoSize = True
        Me.pnlLeftTextBoxFields.BackColor = System.Drawing.SystemColors.Control
        Me.pnlLeftTextBoxFields.Controls.Add(Me.tbMetro)
        Me.pnlLeftTextBoxFields.Controls.Add(Me.tbBilla)
        Me.pnlLeftTextBoxFields.Controls.Add(Me.tbKaufland)
        Me.pnlLeftTextBoxFields.Controls.Add(Me.tbKarfur)
        Me.pnlLeftTextBoxFields.Controls.Add(Me.tbBaumaks)
        Me.pnlLeftTextBoxFields.Controls.Add(Me.tbHit)
        Me.pnlLeftTextBoxFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLeftTextBoxFields.Location = New System.Drawing.Point(65, 3)
        Me.pnlLeftTextBoxFields.Name = "pnlLeftTextBoxFields"
        Me.pnlLeftTextBoxFields.Size = New System.Drawing.Size(178, 158)
        Me.pnlLeftTextBoxFields.TabIndex = 0
        '
        'pnlRightLabels
        '
        Me.pnlRightLabels.AutoSize = True
        Me.pnlRightLabels.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRightLabels.Controls.Add(Me.lbPiccadilly)
        Me.pnlRightLabels.Controls.Add(Me.lbPlus)
        Me.pnlRightLabels.Controls.Add(Me.lbMaxima)
        Me.pnlRightLabels.Controls.Add(Me.lbMercator)
        Me.pnlRightLabels.Controls.Add(Me.lbBricolage)
        Me.pnlRightLabels.Controls.Add(Me.lbPraktiker)
        Me.pnlRightLabels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRightLabels.Location = New System.Drawing.Point(249, 3)
        Me.pnlRightLabels.Name = "pnlRightLabels"
        Me.pnlRightLabels.Size = New System.Drawing.Size(72, 158)
        Me.pnlRightLabels.TabIndex = 0
        '
        'pnlRightTextBoxFields
        '
        Me.pnlRightTextBoxFields.AutoSize = True
        Me.pnlRightTextBoxFields.BackColor = System.Drawing.SystemColors.Control
        Me.pnlRightTextBoxFields.Controls.Add(Me.tbPiccadilly)
        Me.pnlRightTextBoxFields.Controls.Add(Me.tbPlus)
        Me.pnlRightTextBoxFields.Controls.Add(Me.tbMaxima)
        Me.pnlRightTextBoxFields.Controls.Add(Me.tbMercator)
        Me.pnlRightTextBoxFields.Controls.Add(Me.tbBricolage)
        Me.pnlRightTextBoxFields.Controls.Add(Me.tbPraktiker)
        Me.pnlRightTextBoxFields.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlRightTextBoxFields.Location = New System.Drawing.Point(327, 3)
        Me.pnlRightTextBoxFields.Name = "pnlRightTextBoxFields"
        Me.pnlRightTextBoxFields.Size = New System.Drawing.Size(181, 158)
        Me.pnlRightTextBoxFields.TabIndex = 0
        '
        'OKCancelLayoutPanel
        '
        Me.OKCancelLayoutPanel.ColumnCount = 2
        Me.MainLayoutPanel.SetColumnSpan(Me.OKCancelLayoutPanel, 4)
        Me.OKCancelLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OKCancelLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OKCancelLayoutPanel.Controls.Add(Me.btnCancel, 1, 0)
        Me.OKCancelLayoutPanel.Controls.Add(Me.btnOK, 0, 0)
        Me.OKCancelLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OKCancelLayoutPanel.Location = New System.Drawing.Point(3, 167)
        Me.OKCancelLayoutPanel.Name = "OKCancelLayoutPanel"
        Me.OKCancelLayoutPanel.RowCount = 1
        Me.OKCancelLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.OKCancelLayoutPanel.Size = New System.Drawing.Size(505, 29)
        Me.OKCancelLayoutPanel.TabIndex = 15
        '
        'CatalogsForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(511, 199)
        Me.Controls.Add(Me.MainLayoutPanel)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.bg_BG
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CatalogsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Каталожни номера"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.MainLayoutPanel.ResumeLayout(False)
        Me.MainLayoutPanel.PerformLayout()
        Me.pnlLeftLabels.ResumeLayout(False)
        Me.pnlLeftLabels.PerformLayout()
        Me.pnlLeftTextBoxFields.ResumeLayout(False)
        Me.pnlLeftTextBoxFields.PerformLayout()
        Me.pnlRightLabels.ResumeLayout(False)
        Me.pnlRightLabels.PerformLayout()
        Me.pnlRightTextBoxFields.ResumeLayout(False)
        Me.pnlRightTextBoxFields.PerformLayout()
        Me.OKCancelLayoutPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents tbMetro As Controls.MITextBox
    Friend WithEvents tbBilla As Controls.MITextBox
    Friend WithEvents tbKaufland As Controls.MITextBox
    Friend WithEvents tbKarfur As Controls.MITextBox
    Friend WithEvents tbBaumaks As Controls.MITextBox
    Friend WithEvents tbHit As Controls.MITextBox
    Friend WithEvents tbPiccadilly As Controls.MITextBox
    Friend WithEvents lbMetro As Controls.MILabel
    Friend WithEvents lbBilla As Controls.MILabel
    Friend WithEvents lbKaufland As Controls.MILabel
    Friend WithEvents lbKarfur As Controls.MILabel
    Friend WithEvents lbBaumaks As Controls.MILabel
    Friend WithEvents lbHit As Controls.MILabel
    Friend WithEvents lbPiccadilly As Controls.MILabel
    Friend WithEvents lbPlus As Controls.MILabel
    Friend WithEvents tbPlus As Controls.MITextBox
    Friend WithEvents lbMaxima As Controls.MILabel
    Friend WithEvents tbMaxima As Controls.MITextBox
    Friend WithEvents lbMercator As Controls.MILabel
    Friend WithEvents tbMercator As Controls.MITextBox
    Friend WithEvents lbBricolage As Controls.MILabel
    Friend WithEvents tbBricolage As Controls.MITextBox
    Friend WithEvents lbPraktiker As Controls.MILabel
    Friend WithEvents tbPraktiker As Controls.MITextBox
    Friend WithEvents MainLayoutPanel As TableLayoutPanel
    Friend WithEvents pnlLeftLabels As Controls.MIPanel
    Friend WithEvents pnlRightLabels As Controls.MIPanel
    Friend WithEvents pnlLeftTextBoxFields As Controls.MIPanel
    Friend WithEvents pnlRightTextBoxFields As Controls.MIPanel
    Friend WithEvents OKCancelLayoutPanel As System.Windows.Forms.TableLayoutPanel
End Class
End Namespace
