Namespace Nomenclatures
Partial Class VATGroupForm
    Inherits Telbebex.Nomenclatures.NomenclaturesForm

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If

        If rdbByCode IsNot Nothing Then
            RemoveHandler rdbByCode.CheckedChanged, AddressOf rdbByCode_CheckedChanged
        End If
        If rdbByName IsNot Nothing Then
            RemoveHandler rdbByName.CheckedChanged, AddressOf rdbByName_CheckedChanged
        End If
        If rdbByValue IsNot Nothing Then
            RemoveHandler rdbByValue.CheckedChanged, AddressOf rdbByValue_CheckedChanged
        End If
        RemoveHandler Load, AddressOf Me.VATGroupForm_Load
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <Global.System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("ДДС групи")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VATGroupForm))
        Me.grpSortOrder = New Telbebex.Controls.MIGroupBox
        Me.rdbByCode = New Telbebex.Controls.MIRadioButton
        Me.rdbByValue = New Telbebex.Controls.MIRadioButton
        Me.rdbByName = New Telbebex.Controls.MIRadioButton
        Me.pnlContainer.SuspendLayout()
        Me.grpSortOrder.SuspendLayout()
        Me.SuspendLayout()
        '
        'chbShowAll
        '
        Me.chbShowAll.Location = New System.Drawing.Point(484, 372)
        Me.chbShowAll.Text = "всички"
        Me.chbShowAll.UseVisualStyleBackColor = False
        Me.chbShowAll.Visible = False
        '
        'chbGroups
        '
        Me.chbGroups.BackColor = System.Drawing.SystemColors.Control
        Me.chbGroups.Location = New System.Drawing.Point(484, 365)
        Me.chbGroups.Size = New System.Drawing.Size(84, 16)
        Me.chbGroups.Text = "групи"
        Me.chbGroups.UseVisualStyleBackColor = False
        Me.chbGroups.Visible = False
        '
        'lbSearchText
        '
        Me.lbSearchText.BackColor = System.Drawing.SystemColors.Control
        Me.lbSearchText.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lbSearchText.Location = New System.Drawing.Point(484, 313)
        Me.lbSearchText.Text = "Бързо търсене"
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnOK.Text = "ОК"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'chbFilter
        '
        Me.chbFilter.BackColor = System.Drawing.SystemColors.Control
        Me.chbFilter.Location = New System.Drawing.Point(484, 349)
        Me.chbFilter.Size = New System.Drawing.Size(84, 16)
        Me.chbFilter.Text = "филтър"
        Me.chbFilter.UseVisualStyleBackColor = False
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnPrint.Text = "Печат"
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnDelete.Text = "Изтриване"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnEdit
        '
        Me.btnEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnEdit.Text = "Редакция"
        Me.btnEdit.UseVisualStyleBackColor = False
        '
        'btnNew
        '
        Me.btnNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnNew.Text = "Нов"
        Me.btnNew.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'lbShortcuts
        '
        Me.lbShortcuts.BackColor = System.Drawing.SystemColors.Control
        Me.lbShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lbShortcuts.Location = New System.Drawing.Point(8, 369)
        Me.lbShortcuts.Size = New System.Drawing.Size(432, 16)
        Me.lbShortcuts.Text = "Нов - F2 / Редакция - F3 / Изтриване - Del / Печат - F6"
        '
        'trvGroups
        '
        Me.trvGroups.LineColor = System.Drawing.Color.Black
        TreeNode1.Name = ""
        TreeNode1.Text = "ДДС групи"
        Me.trvGroups.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.trvGroups.Size = New System.Drawing.Size(148, 361)
        Me.trvGroups.Visible = False
        '
        'spGroups
        '
        Me.spGroups.Size = New System.Drawing.Size(3, 361)
        Me.spGroups.Visible = False
        '
        'pnlContainer
        '
        Me.pnlContainer.Size = New System.Drawing.Size(470, 361)
        '
        'lbSearch
        '
        Me.lbSearch.BackColor = System.Drawing.SystemColors.Control
        Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lbSearch.Location = New System.Drawing.Point(484, 329)
        '
        'btnLocator
        '
        Me.btnLocator.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnLocator.Text = "Локатор"
        Me.btnLocator.UseVisualStyleBackColor = False
        '
        'grpSortOrder
        '
        Me.grpSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSortOrder.Controls.Add(Me.rdbByCode)
        Me.grpSortOrder.Controls.Add(Me.rdbByValue)
        Me.grpSortOrder.Controls.Add(Me.rdbByName)
        Me.grpSortOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSortOrder.Location = New System.Drawing.Point(486, 241)
        Me.grpSortOrder.Name = "grpSortOrder"
        Me.grpSortOrder.Size = New System.Drawing.Size(88, 68)
        Me.grpSortOrder.TabIndex = 8
        Me.grpSortOrder.TabStop = False
        Me.grpSortOrder.Text = "Сортиране"
        '
        'rdbByCode
        '
        Me.rdbByCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByCode.Location = New System.Drawing.Point(4, 16)
        Me.rdbByCode.Name = "rdbByCode"
        Me.rdbByCode.Size = New System.Drawing.Size(80, 16)
        Me.rdbByCode.TabIndex = 7
        Me.rdbByCode.TabStop = True
        Me.rdbByCode.Text = "Код"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByCode, "Сортиране по код")
        '
        'rdbByValue
        '
        Me.rdbByValue.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByValue.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByValue.Location = New System.Drawing.Point(4, 48)
        Me.rdbByValue.Name = "rdbByValue"
        Me.rdbByValue.Size = New System.Drawing.Size(80, 16)
        Me.rdbByValue.TabIndex = 9
        Me.rdbByValue.Text = "Стойност"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByValue, "Сортиране по стойност (%)")
        '
        'rdbByName
        '
        Me.rdbByName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByName.Location = New System.Drawing.Point(4, 32)
        Me.rdbByName.Name = "rdbByName"
        Me.rdbByName.Size = New System.Drawing.Size(80, 16)
        Me.rdbByName.TabIndex = 8
        Me.rdbByName.Text = "Име"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByName, "Сортиране по име")
        '
        'VATGroupForm
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(576, 393)
        Me.Controls.Add(Me.grpSortOrder)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(544, 420)
        Me.Name = "VATGroupForm"
        Me.Controls.SetChildIndex(Me.chbShowAll, 0)
        Me.Controls.SetChildIndex(Me.btnLocator, 0)
        Me.Controls.SetChildIndex(Me.pnlContainer, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnNew, 0)
        Me.Controls.SetChildIndex(Me.btnEdit, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.lbSearch, 0)
        Me.Controls.SetChildIndex(Me.chbFilter, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.lbSearchText, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.lbShortcuts, 0)
        Me.Controls.SetChildIndex(Me.chbGroups, 0)
        Me.Controls.SetChildIndex(Me.grpSortOrder, 0)
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.pnlContainer.ResumeLayout(False)
        Me.grpSortOrder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSortOrder As Telbebex.Controls.MIGroupBox
    Friend WithEvents rdbByValue As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByName As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByCode As Telbebex.Controls.MIRadioButton

End Class
End Namespace
