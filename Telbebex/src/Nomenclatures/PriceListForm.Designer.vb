Namespace Nomenclatures
Partial Class PriceListForm
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents Panel1 As Controls.MIPanel
    Friend WithEvents grpRetailPrice As Controls.MIGroupBox
    Friend WithEvents grpWholesalePrice As Controls.MIGroupBox
    Friend WithEvents GroupBox2 As Controls.MIGroupBox
    Friend WithEvents grpPriceIn As Controls.MIGroupBox
    Friend WithEvents GroupBox1 As Controls.MIGroupBox
    Friend WithEvents GroupBox6 As Controls.MIGroupBox
    Friend WithEvents tbBox2 As Controls.MITextBox
    Friend WithEvents tbBox3 As Controls.MITextBox
    Friend WithEvents tbUserPrice As Controls.MITextBox
    Friend WithEvents tbMarPrice As Controls.MITextBox
    Friend WithEvents pic2 As System.Windows.Forms.PictureBox
    Friend WithEvents pic6 As System.Windows.Forms.PictureBox
    Friend WithEvents pic5 As System.Windows.Forms.PictureBox
    Friend WithEvents pic3 As System.Windows.Forms.PictureBox
    Friend WithEvents pic4 As System.Windows.Forms.PictureBox
    Friend WithEvents btnCancel As Controls.MIButton
    Friend WithEvents btnOK As Controls.MIButton
    Friend WithEvents TelbebexToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents Pic12 As System.Windows.Forms.PictureBox
    Friend WithEvents tbDelPrice As Controls.MITextBox
    Friend WithEvents tbBox1 As Controls.MITextBox
    Friend WithEvents btnApply As Controls.MIButton
    Friend WithEvents cbPriceGroup As Controls.MIComboBox
    Friend WithEvents Pic11 As System.Windows.Forms.PictureBox
    Friend WithEvents pic1 As System.Windows.Forms.PictureBox
    Friend WithEvents PartnersErr As System.Windows.Forms.ErrorProvider

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PriceListForm))
        Me.Panel1 = New Telbebex.Controls.MIPanel
        Me.pic1 = New System.Windows.Forms.PictureBox
        Me.cbPriceGroup = New Telbebex.Controls.MIComboBox
        Me.Pic12 = New System.Windows.Forms.PictureBox
        Me.Pic11 = New System.Windows.Forms.PictureBox
        Me.pic4 = New System.Windows.Forms.PictureBox
        Me.pic3 = New System.Windows.Forms.PictureBox
        Me.pic5 = New System.Windows.Forms.PictureBox
        Me.pic6 = New System.Windows.Forms.PictureBox
        Me.pic2 = New System.Windows.Forms.PictureBox
        Me.GroupBox6 = New Telbebex.Controls.MIGroupBox
        Me.tbBox2 = New Telbebex.Controls.MITextBox(Me.components)
        Me.GroupBox1 = New Telbebex.Controls.MIGroupBox
        Me.tbBox3 = New Telbebex.Controls.MITextBox(Me.components)
        Me.grpRetailPrice = New Telbebex.Controls.MIGroupBox
        Me.tbUserPrice = New Telbebex.Controls.MITextBox(Me.components)
        Me.grpWholesalePrice = New Telbebex.Controls.MIGroupBox
        Me.tbMarPrice = New Telbebex.Controls.MITextBox(Me.components)
        Me.GroupBox2 = New Telbebex.Controls.MIGroupBox
        Me.tbBox1 = New Telbebex.Controls.MITextBox(Me.components)
        Me.grpPriceIn = New Telbebex.Controls.MIGroupBox
        Me.tbDelPrice = New Telbebex.Controls.MITextBox(Me.components)
        Me.btnCancel = New Telbebex.Controls.MIButton
        Me.btnOK = New Telbebex.Controls.MIButton
        Me.TelbebexToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.btnApply = New Telbebex.Controls.MIButton
        Me.PartnersErr = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pic11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pic2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.grpRetailPrice.SuspendLayout()
        Me.grpWholesalePrice.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.grpPriceIn.SuspendLayout()
        CType(Me.PartnersErr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.Control
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.pic1)
        Me.Panel1.Controls.Add(Me.cbPriceGroup)
        Me.Panel1.Controls.Add(Me.Pic12)
        Me.Panel1.Controls.Add(Me.Pic11)
        Me.Panel1.Controls.Add(Me.pic4)
        Me.Panel1.Controls.Add(Me.pic3)
        Me.Panel1.Controls.Add(Me.pic5)
        Me.Panel1.Controls.Add(Me.pic6)
        Me.Panel1.Controls.Add(Me.pic2)
        Me.Panel1.Controls.Add(Me.GroupBox6)
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.grpRetailPrice)
        Me.Panel1.Controls.Add(Me.grpWholesalePrice)
        Me.Panel1.Controls.Add(Me.GroupBox2)
        Me.Panel1.Controls.Add(Me.grpPriceIn)
        Me.Panel1.ForeColor = System.Drawing.Color.Black
        Me.Panel1.Location = New System.Drawing.Point(8, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Panel1.Size = New System.Drawing.Size(546, 216)
        Me.Panel1.TabIndex = 3
        '
        'pic1
        '
        Me.pic1.Image = CType(resources.GetObject("pic1.Image"), System.Drawing.Image)
        Me.pic1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pic1.Location = New System.Drawing.Point(148, 32)
        Me.pic1.Name = "pic1"
        Me.pic1.Size = New System.Drawing.Size(40, 32)
        Me.pic1.TabIndex = 14
        Me.pic1.TabStop = False
        '
        'cbPriceGroup
        '
        Me.cbPriceGroup.BackColor = System.Drawing.SystemColors.Window
        Me.cbPriceGroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbPriceGroup.ItemHeight = 13
        Me.cbPriceGroup.Location = New System.Drawing.Point(192, 99)
        Me.cbPriceGroup.Name = "cbPriceGroup"
        Me.cbPriceGroup.Size = New System.Drawing.Size(120, 21)
        Me.cbPriceGroup.TabIndex = 22
        '
        'Pic12
        '
        Me.Pic12.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Pic12.Location = New System.Drawing.Point(348, 160)
        Me.Pic12.Name = "Pic12"
        Me.Pic12.Size = New System.Drawing.Size(40, 32)
        Me.Pic12.TabIndex = 21
        Me.Pic12.TabStop = False
        '
        'Pic11
        '
        Me.Pic11.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Pic11.Location = New System.Drawing.Point(408, 96)
        Me.Pic11.Name = "Pic11"
        Me.Pic11.Size = New System.Drawing.Size(40, 32)
        Me.Pic11.TabIndex = 20
        Me.Pic11.TabStop = False
        '
        'pic4
        '
        Me.pic4.Image = CType(resources.GetObject("pic4.Image"), System.Drawing.Image)
        Me.pic4.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pic4.Location = New System.Drawing.Point(348, 160)
        Me.pic4.Name = "pic4"
        Me.pic4.Size = New System.Drawing.Size(40, 32)
        Me.pic4.TabIndex = 19
        Me.pic4.TabStop = False
        '
        'pic3
        '
        Me.pic3.Image = CType(resources.GetObject("pic3.Image"), System.Drawing.Image)
        Me.pic3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pic3.Location = New System.Drawing.Point(408, 96)
        Me.pic3.Name = "pic3"
        Me.pic3.Size = New System.Drawing.Size(40, 32)
        Me.pic3.TabIndex = 18
        Me.pic3.TabStop = False
        '
        'pic5
        '
        Me.pic5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.pic5.Image = CType(resources.GetObject("pic5.Image"), System.Drawing.Image)
        Me.pic5.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pic5.Location = New System.Drawing.Point(40, 96)
        Me.pic5.Name = "pic5"
        Me.pic5.Size = New System.Drawing.Size(34, 32)
        Me.pic5.TabIndex = 17
        Me.pic5.TabStop = False
        '
        'pic6
        '
        Me.pic6.Image = CType(resources.GetObject("pic6.Image"), System.Drawing.Image)
        Me.pic6.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pic6.Location = New System.Drawing.Point(148, 160)
        Me.pic6.Name = "pic6"
        Me.pic6.Size = New System.Drawing.Size(40, 32)
        Me.pic6.TabIndex = 16
        Me.pic6.TabStop = False
        '
        'pic2
        '
        Me.pic2.Image = CType(resources.GetObject("pic2.Image"), System.Drawing.Image)
        Me.pic2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.pic2.Location = New System.Drawing.Point(348, 32)
        Me.pic2.Name = "pic2"
        Me.pic2.Size = New System.Drawing.Size(40, 32)
        Me.pic2.TabIndex = 15
        Me.pic2.TabStop = False
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox6.Controls.Add(Me.tbBox2)
        Me.GroupBox6.Location = New System.Drawing.Point(398, 144)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(140, 58)
        Me.GroupBox6.TabIndex = 11
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "% оскъпяване"
        '
        'tbBox2
        '
        Me.tbBox2.BrowseButton = False
        Me.tbBox2.EnableEmpty = False
        Me.tbBox2.IsOperational = False
        Me.tbBox2.Location = New System.Drawing.Point(8, 24)
        Me.tbBox2.MaxLength = 10
        Me.tbBox2.Name = "tbBox2"
        Me.tbBox2.NumbersOnly = True
        Me.tbBox2.Size = New System.Drawing.Size(88, 20)
        Me.tbBox2.TabIndex = 3
        Me.tbBox2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbBox2.WordWrap = False
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox1.Controls.Add(Me.tbBox3)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 144)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(130, 58)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "% оскъпяване"
        '
        'tbBox3
        '
        Me.tbBox3.BrowseButton = False
        Me.tbBox3.EnableEmpty = False
        Me.tbBox3.IsOperational = False
        Me.tbBox3.Location = New System.Drawing.Point(8, 24)
        Me.tbBox3.MaxLength = 10
        Me.tbBox3.Name = "tbBox3"
        Me.tbBox3.NumbersOnly = True
        Me.tbBox3.Size = New System.Drawing.Size(80, 20)
        Me.tbBox3.TabIndex = 4
        Me.tbBox3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpRetailPrice
        '
        Me.grpRetailPrice.BackColor = System.Drawing.SystemColors.Control
        Me.grpRetailPrice.Controls.Add(Me.tbUserPrice)
        Me.grpRetailPrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpRetailPrice.Location = New System.Drawing.Point(200, 144)
        Me.grpRetailPrice.Name = "grpRetailPrice"
        Me.grpRetailPrice.Size = New System.Drawing.Size(140, 58)
        Me.grpRetailPrice.TabIndex = 12
        Me.grpRetailPrice.TabStop = False
        Me.grpRetailPrice.Text = "Цена на дребно"
        '
        'tbUserPrice
        '
        Me.tbUserPrice.BackColor = System.Drawing.Color.Beige
        Me.tbUserPrice.BrowseButton = False
        Me.tbUserPrice.CausesValidation = False
        Me.tbUserPrice.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbUserPrice.EnableEmpty = False
        Me.tbUserPrice.IsOperational = False
        Me.tbUserPrice.Location = New System.Drawing.Point(8, 24)
        Me.tbUserPrice.MaxLength = 10
        Me.tbUserPrice.Name = "tbUserPrice"
        Me.tbUserPrice.NumbersOnly = True
        Me.tbUserPrice.Size = New System.Drawing.Size(88, 21)
        Me.tbUserPrice.TabIndex = 11
        Me.tbUserPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbUserPrice.WordWrap = False
        '
        'grpWholesalePrice
        '
        Me.grpWholesalePrice.BackColor = System.Drawing.SystemColors.Control
        Me.grpWholesalePrice.Controls.Add(Me.tbMarPrice)
        Me.grpWholesalePrice.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpWholesalePrice.Location = New System.Drawing.Point(398, 16)
        Me.grpWholesalePrice.Name = "grpWholesalePrice"
        Me.grpWholesalePrice.Size = New System.Drawing.Size(140, 58)
        Me.grpWholesalePrice.TabIndex = 10
        Me.grpWholesalePrice.TabStop = False
        Me.grpWholesalePrice.Text = "Цена на едро"
        '
        'tbMarPrice
        '
        Me.tbMarPrice.BrowseButton = False
        Me.tbMarPrice.CausesValidation = False
        Me.tbMarPrice.EnableEmpty = False
        Me.tbMarPrice.IsOperational = False
        Me.tbMarPrice.Location = New System.Drawing.Point(8, 24)
        Me.tbMarPrice.MaxLength = 10
        Me.tbMarPrice.Name = "tbMarPrice"
        Me.tbMarPrice.NumbersOnly = True
        Me.tbMarPrice.Size = New System.Drawing.Size(80, 21)
        Me.tbMarPrice.TabIndex = 2
        Me.tbMarPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbMarPrice.WordWrap = False
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.tbBox1)
        Me.GroupBox2.Location = New System.Drawing.Point(200, 16)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(140, 58)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "% оскъпяване"
        '
        'tbBox1
        '
        Me.tbBox1.BrowseButton = False
        Me.tbBox1.EnableEmpty = False
        Me.tbBox1.IsOperational = False
        Me.tbBox1.Location = New System.Drawing.Point(8, 24)
        Me.tbBox1.MaxLength = 10
        Me.tbBox1.Name = "tbBox1"
        Me.tbBox1.NumbersOnly = True
        Me.tbBox1.Size = New System.Drawing.Size(80, 20)
        Me.tbBox1.TabIndex = 1
        Me.tbBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'grpPriceIn
        '
        Me.grpPriceIn.BackColor = System.Drawing.SystemColors.Control
        Me.grpPriceIn.Controls.Add(Me.tbDelPrice)
        Me.grpPriceIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold)
        Me.grpPriceIn.Location = New System.Drawing.Point(8, 16)
        Me.grpPriceIn.Name = "grpPriceIn"
        Me.grpPriceIn.Size = New System.Drawing.Size(130, 58)
        Me.grpPriceIn.TabIndex = 8
        Me.grpPriceIn.TabStop = False
        Me.grpPriceIn.Text = "Доставна цена"
        '
        'tbDelPrice
        '
        Me.tbDelPrice.BackColor = System.Drawing.Color.Beige
        Me.tbDelPrice.BrowseButton = False
        Me.tbDelPrice.CausesValidation = False
        Me.tbDelPrice.EnableEmpty = False
        Me.tbDelPrice.IsOperational = False
        Me.tbDelPrice.Location = New System.Drawing.Point(8, 24)
        Me.tbDelPrice.Name = "tbDelPrice"
        Me.tbDelPrice.NumbersOnly = True
        Me.tbDelPrice.ReadOnly = True
        Me.tbDelPrice.Size = New System.Drawing.Size(80, 21)
        Me.tbDelPrice.TabIndex = 0
        Me.tbDelPrice.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.tbDelPrice.WordWrap = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(560, 36)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Отказ"
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(560, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "ОК"
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnApply.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnApply.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnApply.IsComboButton = False
        Me.btnApply.Location = New System.Drawing.Point(560, 64)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 23)
        Me.btnApply.TabIndex = 6
        Me.btnApply.Text = "Приложи"
        '
        'PartnersErr
        '
        Me.PartnersErr.ContainerControl = Me
        '
        'PriceListForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(640, 239)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.Panel1)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.bg_BG
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "PriceListForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Ценова схема"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.Panel1.ResumeLayout(False)
        CType(Me.pic1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pic11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pic2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.grpRetailPrice.ResumeLayout(False)
        Me.grpRetailPrice.PerformLayout()
        Me.grpWholesalePrice.ResumeLayout(False)
        Me.grpWholesalePrice.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.grpPriceIn.ResumeLayout(False)
        Me.grpPriceIn.PerformLayout()
        CType(Me.PartnersErr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
