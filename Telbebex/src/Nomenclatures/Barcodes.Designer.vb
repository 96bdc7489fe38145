Namespace Nomenclatures
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Barcodes
    Inherits Telbebex.Controls.MIForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblBarcode1 As Controls.MILabel
    Friend WithEvents lblBarcode2 As Controls.MILabel
    Friend WithEvents cmbBarcode1 As Controls.MIComboBox
    Friend WithEvents cmbBarcode2 As Controls.MIComboBox
    Protected WithEvents btnOK As Controls.MIButton
    Protected WithEvents btnCancel As Controls.MIButton
    Friend WithEvents tbBarcode3 As Controls.MITextBox
    Friend WithEvents lblAdditionalBarcodes As Controls.MILabel
    Protected WithEvents btnBarcodeMethod1 As Controls.MIButton
    Protected WithEvents btnGenerateEAN8Barcode As Controls.MIButton
    Protected WithEvents btnBarcodeMethod2 As Controls.MIButton
    Protected WithEvents btnBarcodeMethod3 As Controls.MIButton
    Protected WithEvents btnBarcodeTemplates As Controls.MIButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.lblBarcode1 = New Controls.MILabel()
        Me.lblBarcode2 = New Controls.MILabel()
        Me.cmbBarcode1 = New Controls.MIComboBox()
        Me.cmbBarcode2 = New Controls.MIComboBox()
        Me.btnOK = New Controls.MIButton()
        Me.btnCancel = New Controls.MIButton()
        Me.tbBarcode3 = New Controls.MITextBox(Me.components)
        Me.lblAdditionalBarcodes = New Controls.MILabel()
        Me.btnBarcodeMethod1 = New Controls.MIButton()
        Me.btnGenerateEAN8Barcode = New Controls.MIButton()
        Me.btnBarcodeMethod2 = New Controls.MIButton()
        Me.btnBarcodeTemplates = New Controls.MIButton()
        Me.btnBarcodeMethod3 = New Controls.MIButton()
        Me.SuspendLayout()
        '
        'lblBarcode1
        '
        Me.lblBarcode1.AutoSize = True
        Me.lblBarcode1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBarcode1.Location = New System.Drawing.Point(8, 10)
        Me.lblBarcode1.Name = "lblBarcode1"
        Me.lblBarcode1.Size = New System.Drawing.Size(100, 16)
        Me.lblBarcode1.TabIndex = 0
        Me.lblBarcode1.Text = "Баркод 1"
        Me.lblBarcode1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBarcode2
        '
        Me.lblBarcode2.AutoSize = True
        Me.lblBarcode2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblBarcode2.Location = New System.Drawing.Point(8, 34)
        Me.lblBarcode2.Name = "lblBarcode2"
        Me.lblBarcode2.Size = New System.Drawing.Size(100, 16)
        Me.lblBarcode2.TabIndex = 1
        Me.lblBarcode2.Text = "Баркод 2"
        Me.lblBarcode2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbBarcode1
        '
        Me.cmbBarcode1.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBarcode1.ItemHeight = 13
        Me.cmbBarcode1.Location = New System.Drawing.Point(100, 8)
        Me.cmbBarcode1.Name = "cmbBarcode1"
        Me.cmbBarcode1.Size = New System.Drawing.Size(320, 21)
        Me.cmbBarcode1.TabIndex = 0
        '
        'cmbBarcode2
        '
        Me.cmbBarcode2.BackColor = System.Drawing.SystemColors.Window
        Me.cmbBarcode2.ItemHeight = 13
        Me.cmbBarcode2.Location = New System.Drawing.Point(100, 32)
        Me.cmbBarcode2.Name = "cmbBarcode2"
        Me.cmbBarcode2.Size = New System.Drawing.Size(320, 21)
        Me.cmbBarcode2.TabIndex = 1
        '
        'btnOK
        '
        Me.btnOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(426, 8)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "ОК"
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(426, 34)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 4
        Me.btnCancel.Text = "Отказ"
        '
        'tbBarcode3
        '
        Me.tbBarcode3.BrowseButton = False
        Me.tbBarcode3.EnableEmpty = False
        Me.tbBarcode3.IsOperational = False
        Me.tbBarcode3.Location = New System.Drawing.Point(100, 56)
        Me.tbBarcode3.MaxLength = 255
        Me.tbBarcode3.Multiline = True
        Me.tbBarcode3.Name = "tbBarcode3"
        Me.tbBarcode3.NumbersOnly = False
        Me.tbBarcode3.Size = New System.Drawing.Size(320, 152)
        Me.tbBarcode3.TabIndex = 2
        '
        'lblAdditionalBarcodes
        '
        Me.lblAdditionalBarcodes.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.lblAdditionalBarcodes.Location = New System.Drawing.Point(6, 60)
        Me.lblAdditionalBarcodes.Name = "lblAdditionalBarcodes"
        Me.lblAdditionalBarcodes.Size = New System.Drawing.Size(100, 32)
        Me.lblAdditionalBarcodes.TabIndex = 6
        Me.lblAdditionalBarcodes.Text = "Допълнителни баркодове"
        Me.lblAdditionalBarcodes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnBarcodeMethod1
        '
        Me.btnBarcodeMethod1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBarcodeMethod1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBarcodeMethod1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnBarcodeMethod1.IsComboButton = False
        Me.btnBarcodeMethod1.Location = New System.Drawing.Point(426, 62)
        Me.btnBarcodeMethod1.Name = "btnBarcodeMethod1"
        Me.btnBarcodeMethod1.Size = New System.Drawing.Size(75, 23)
        Me.btnBarcodeMethod1.TabIndex = 5
        Me.btnBarcodeMethod1.Text = "EAN 13"
        '
        'btnGenerateEAN8Barcode
        '
        Me.btnGenerateEAN8Barcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGenerateEAN8Barcode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnGenerateEAN8Barcode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnGenerateEAN8Barcode.IsComboButton = False
        Me.btnGenerateEAN8Barcode.Location = New System.Drawing.Point(426, 88)
        Me.btnGenerateEAN8Barcode.Name = "btnGenerateEAN8Barcode"
        Me.btnGenerateEAN8Barcode.Size = New System.Drawing.Size(75, 23)
        Me.btnGenerateEAN8Barcode.TabIndex = 6
        Me.btnGenerateEAN8Barcode.Text = "EAN 8"
        '
        'btnBarcodeMethod2
        '
        Me.btnBarcodeMethod2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBarcodeMethod2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBarcodeMethod2.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnBarcodeMethod2.IsComboButton = False
        Me.btnBarcodeMethod2.Location = New System.Drawing.Point(426, 114)
        Me.btnBarcodeMethod2.Name = "btnBarcodeMethod2"
        Me.btnBarcodeMethod2.Size = New System.Drawing.Size(75, 23)
        Me.btnBarcodeMethod2.TabIndex = 7
        Me.btnBarcodeMethod2.Text = "Тегловен"
        '
        'btnBarcodeTemplates
        '
        Me.btnBarcodeTemplates.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBarcodeTemplates.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBarcodeTemplates.IsComboButton = False
        Me.btnBarcodeTemplates.Location = New System.Drawing.Point(426, 166)
        Me.btnBarcodeTemplates.Name = "btnBarcodeTemplates"
        Me.btnBarcodeTemplates.Size = New System.Drawing.Size(75, 23)
        Me.btnBarcodeTemplates.TabIndex = 9
        Me.btnBarcodeTemplates.Text = "Шаблони"
        '
        'btnBarcodeMethod3
        '
        Me.btnBarcodeMethod3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnBarcodeMethod3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnBarcodeMethod3.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnBarcodeMethod3.IsComboButton = False
        Me.btnBarcodeMethod3.Location = New System.Drawing.Point(426, 140)
        Me.btnBarcodeMethod3.Name = "btnBarcodeMethod3"
        Me.btnBarcodeMethod3.Size = New System.Drawing.Size(75, 23)
        Me.btnBarcodeMethod3.TabIndex = 8
        Me.btnBarcodeMethod3.Text = "Ценови"
        '
        'Barcodes
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(504, 216)
        Me.Controls.Add(Me.btnBarcodeMethod3)
        Me.Controls.Add(Me.btnBarcodeMethod2)
        Me.Controls.Add(Me.btnBarcodeTemplates)
        Me.Controls.Add(Me.btnGenerateEAN8Barcode)
        Me.Controls.Add(Me.btnBarcodeMethod1)
        Me.Controls.Add(Me.tbBarcode3)
        Me.Controls.Add(Me.lblAdditionalBarcodes)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cmbBarcode1)
        Me.Controls.Add(Me.cmbBarcode2)
        Me.Controls.Add(Me.lblBarcode2)
        Me.Controls.Add(Me.lblBarcode1)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.Bulgarian_Bulgaria
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Barcodes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Баркодове"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
