Namespace Nomenclatures
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatamatrixForm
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
        Me.btnCancel = New Telbebex.Controls.MIButton()
        Me.btnOK = New Telbebex.Controls.MIButton()
        Me.tbDataMatrix = New Telbebex.Controls.MITextBox(Me.components)
        Me.lblDatamatrixDescription = New Telbebex.Controls.MILabel()
        Me.SuspendLayout()
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(297, 79)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "NOT TRANSLATED"
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(138, 79)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 12
        Me.btnOK.Text = "NOT TRANSLATED"
        '
        'tbDataMatrix
        '
        Me.tbDataMatrix.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.tbDataMatrix.Browse_Button = Nothing
        Me.tbDataMatrix.BrowseButton = False
        Me.tbDataMatrix.Cue = Nothing
        Me.tbDataMatrix.EnableEmpty = False
        Me.tbDataMatrix.IsOperational = False
        Me.tbDataMatrix.Location = New System.Drawing.Point(12, 30)
        Me.tbDataMatrix.MaxLength = 255
        Me.tbDataMatrix.Multiline = True
        Me.tbDataMatrix.Name = "tbDataMatrix"
        Me.tbDataMatrix.NumbersOnly = False
        Me.tbDataMatrix.Size = New System.Drawing.Size(487, 36)
        Me.tbDataMatrix.TabIndex = 0
        '
        'lblDatamatrixDescription
        '
        Me.lblDatamatrixDescription.Location = New System.Drawing.Point(14, 9)
        Me.lblDatamatrixDescription.Name = "lblDatamatrixDescription"
        Me.lblDatamatrixDescription.Size = New System.Drawing.Size(261, 13)
        Me.lblDatamatrixDescription.TabIndex = 25
        Me.lblDatamatrixDescription.Text = "Отсканируйте марку"
        Me.lblDatamatrixDescription.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DatamatrixForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(511, 112)
        Me.Controls.Add(Me.lblDatamatrixDescription)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.tbDataMatrix)
        Me.Controls.Add(Me.btnOK)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.None
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DatamatrixForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Datamatrix"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnCancel As Telbebex.Controls.MIButton
    Friend WithEvents btnOK As Telbebex.Controls.MIButton
    Friend WithEvents tbDataMatrix As Telbebex.Controls.MITextBox
    Friend WithEvents lblDatamatrixDescription As Telbebex.Controls.MILabel
End Class
End Namespace
