Namespace Nomenclatures
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedSearchForm
    Inherits Controls.MIForm

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                m_resultColumns = Nothing
                cbSearchType = Nothing
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedSearchForm))
        Me.tbSearch = New Controls.MITextBox(Me.components)
        Me.dgView = New Controls.MIDataGridView
        Me.btnCancel = New Controls.MIButton
        Me.btnOK = New Controls.MIButton
        Me.cbSearchType = New Controls.MIComboBox
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tbSearch
        '
        Me.tbSearch.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbSearch.BrowseButton = False
        Me.tbSearch.EnableEmpty = False
        Me.tbSearch.IsOperational = False
        Me.tbSearch.Location = New System.Drawing.Point(8, 8)
        Me.tbSearch.Name = "tbSearch"
        Me.tbSearch.NumbersOnly = False
        Me.tbSearch.Size = New System.Drawing.Size(471, 20)
        Me.tbSearch.TabIndex = 0
        '
        'dgView
        '
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.dgView.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle3
        Me.dgView.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgView.GridColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.dgView.Location = New System.Drawing.Point(8, 32)
        Me.dgView.Name = "dgView"
        Me.dgView.Size = New System.Drawing.Size(632, 247)
        Me.dgView.TabIndex = 2
        Me.dgView.Type = Telbebex.Controls.MIDataGridView.DataGridViewType.ReadOnly
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnCancel.IsComboButton = False
        Me.btnCancel.Location = New System.Drawing.Point(324, 283)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 24)
        Me.btnCancel.TabIndex = 22
        Me.btnCancel.Text = "Отказ"
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnOK.IsComboButton = False
        Me.btnOK.Location = New System.Drawing.Point(244, 283)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 24)
        Me.btnOK.TabIndex = 21
        Me.btnOK.Text = "ОК"
        '
        'cbSearchType
        '
        Me.cbSearchType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbSearchType.BackColor = System.Drawing.SystemColors.Window
        Me.cbSearchType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbSearchType.ItemHeight = 13
        Me.cbSearchType.Location = New System.Drawing.Point(485, 7)
        Me.cbSearchType.Name = "cbSearchType"
        Me.cbSearchType.Size = New System.Drawing.Size(155, 21)
        Me.cbSearchType.TabIndex = 1
        '
        'AdvancedSearchForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(648, 309)
        Me.Controls.Add(Me.cbSearchType)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.dgView)
        Me.Controls.Add(Me.tbSearch)
        Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.bg
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(656, 336)
        Me.Name = "AdvancedSearchForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Локатор"
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        CType(Me.dgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#Region " Windows Form Designer generated code "

    Friend WithEvents cbSearchType As Controls.MIComboBox
    Friend WithEvents tbSearch As Controls.MITextBox
    Protected WithEvents btnCancel As Controls.MIButton
    Protected WithEvents btnOK As Controls.MIButton
    Friend WithEvents dgView As Controls.MIDataGridView

#End Region

End Class
End Namespace
