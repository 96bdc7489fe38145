Namespace Nomenclatures
Partial Class UsersForm
    Inherits Telbebex.Nomenclatures.NomenclaturesForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not m_UsersEditForm Is Nothing Then
                m_UsersEditForm.Dispose()
                m_UsersEditForm = Nothing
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
        Dim Node1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Потребители")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UsersForm))
        Me.grpSortOrder = New Telbebex.Controls.MIGroupBox()
        Me.rdbByUserLevel = New Telbebex.Controls.MIRadioButton()
        Me.rdbByCode = New Telbebex.Controls.MIRadioButton()
        Me.rdbByName = New Telbebex.Controls.MIRadioButton()
        Me.pnlContainer.SuspendLayout()
        Me.grpSortOrder.SuspendLayout()
        Me.SuspendLayout()
        '
        'chbShowAll
        '
        Me.chbShowAll.Location = New System.Drawing.Point(488, 352)
        Me.chbShowAll.Text = "всички"
        Me.chbShowAll.UseVisualStyleBackColor = False
        '
        'chbGroups
        '
        Me.chbGroups.BackColor = System.Drawing.SystemColors.Control
        Me.chbGroups.Location = New System.Drawing.Point(488, 336)
        Me.chbGroups.Text = "групи"
        Me.chbGroups.UseVisualStyleBackColor = False
        '
        'lbSearchText
        '
        Me.lbSearchText.BackColor = System.Drawing.SystemColors.Control
        Me.lbSearchText.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lbSearchText.Location = New System.Drawing.Point(488, 284)
        Me.lbSearchText.Text = "Бързо търсене"
        '
        'btnOK
        '
        Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.btnOK.Text = "ОК"
        Me.btnOK.UseVisualStyleBackColor = False
        '
        'chbFilter
        '
        Me.chbFilter.BackColor = System.Drawing.SystemColors.Control
        Me.chbFilter.Location = New System.Drawing.Point(488, 320)
        Me.chbFilter.Size = New System.Drawing.Size(80, 16)
        Me.chbFilter.Text = "филтър"
        Me.chbFilter.UseVisualStyleBackColor = False
        '
        'btnPrint
        '
        Me.btnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.btnPrint.Text = "Печат"
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.btnDelete.Text = "Изтриване"
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnEdit
        '
        Me.btnEdit.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.btnEdit.Text = "Редакция"
        Me.btnEdit.UseVisualStyleBackColor = False
        '
        'btnNew
        '
        Me.btnNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.btnNew.Text = "Нов"
        Me.btnNew.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.btnCancel.Text = "Отказ"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'lbShortcuts
        '
        Me.lbShortcuts.BackColor = System.Drawing.SystemColors.Control
        Me.lbShortcuts.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lbShortcuts.Location = New System.Drawing.Point(8, 356)
        Me.lbShortcuts.Size = New System.Drawing.Size(476, 16)
        Me.lbShortcuts.Text = "Нов - F2 / Редакция - F3 / Изтриване - Del / Печат - F6"
        '
        'trvGroups
        '
        Me.trvGroups.LineColor = System.Drawing.Color.Black
        Node1.Name = ""
        Node1.Text = "Потребители"
        Me.trvGroups.Nodes.AddRange(New System.Windows.Forms.TreeNode() {Node1})
        Me.trvGroups.Size = New System.Drawing.Size(148, 348)
        '
        'spGroups
        '
        Me.spGroups.Size = New System.Drawing.Size(3, 348)
        '
        'pnlContainer
        '
        Me.pnlContainer.Size = New System.Drawing.Size(472, 348)
        '
        'lbSearch
        '
        Me.lbSearch.BackColor = System.Drawing.SystemColors.Control
        Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.Standard
        Me.lbSearch.Location = New System.Drawing.Point(488, 300)
        '
        'btnLocator
        '
        Me.btnLocator.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
        Me.btnLocator.Text = "Локатор"
        Me.btnLocator.UseVisualStyleBackColor = False
        '
        'grpSortOrder
        '
        Me.grpSortOrder.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpSortOrder.Controls.Add(Me.rdbByUserLevel)
        Me.grpSortOrder.Controls.Add(Me.rdbByCode)
        Me.grpSortOrder.Controls.Add(Me.rdbByName)
        Me.grpSortOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.grpSortOrder.Location = New System.Drawing.Point(484, 212)
        Me.grpSortOrder.Name = "grpSortOrder"
        Me.grpSortOrder.Size = New System.Drawing.Size(88, 68)
        Me.grpSortOrder.TabIndex = 8
        Me.grpSortOrder.TabStop = False
        Me.grpSortOrder.Text = "Сортиране"
        '
        'rdbByUserLevel
        '
        Me.rdbByUserLevel.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByUserLevel.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByUserLevel.Location = New System.Drawing.Point(4, 49)
        Me.rdbByUserLevel.Name = "rdbByUserLevel"
        Me.rdbByUserLevel.Size = New System.Drawing.Size(80, 16)
        Me.rdbByUserLevel.TabIndex = 9
        Me.rdbByUserLevel.Text = "Ниво"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByUserLevel, "Сортиране по ниво на достъп")
        '
        'rdbByCode
        '
        Me.rdbByCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByCode.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByCode.Location = New System.Drawing.Point(4, 33)
        Me.rdbByCode.Name = "rdbByCode"
        Me.rdbByCode.Size = New System.Drawing.Size(80, 16)
        Me.rdbByCode.TabIndex = 8
        Me.rdbByCode.Text = "Код"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByCode, "Сортиране по код на потребител")
        '
        'rdbByName
        '
        Me.rdbByName.Checked = True
        Me.rdbByName.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.rdbByName.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.rdbByName.Location = New System.Drawing.Point(4, 17)
        Me.rdbByName.Name = "rdbByName"
        Me.rdbByName.Size = New System.Drawing.Size(80, 16)
        Me.rdbByName.TabIndex = 7
        Me.rdbByName.TabStop = True
        Me.rdbByName.Text = "Име"
        Me.TelbebexToolTip.SetToolTip(Me.rdbByName, "Сортиране по име на потребител")
        '
        'UsersForm
        '
        Me.ClientSize = New System.Drawing.Size(576, 373)
        Me.Controls.Add(Me.grpSortOrder)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "UsersForm"
        Me.Controls.SetChildIndex(Me.chbShowAll, 0)
        Me.Controls.SetChildIndex(Me.btnLocator, 0)
        Me.Controls.SetChildIndex(Me.pnlContainer, 0)
        Me.Controls.SetChildIndex(Me.lbSearch, 0)
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.btnNew, 0)
        Me.Controls.SetChildIndex(Me.btnEdit, 0)
        Me.Controls.SetChildIndex(Me.btnDelete, 0)
        Me.Controls.SetChildIndex(Me.btnPrint, 0)
        Me.Controls.SetChildIndex(Me.chbFilter, 0)
        Me.Controls.SetChildIndex(Me.btnOK, 0)
        Me.Controls.SetChildIndex(Me.lbSearchText, 0)
        Me.Controls.SetChildIndex(Me.lbShortcuts, 0)
        Me.Controls.SetChildIndex(Me.chbGroups, 0)
        Me.Controls.SetChildIndex(Me.grpSortOrder, 0)
        Telbebex.Resources.Dictionary.ApplyResources(Me)
        Me.pnlContainer.ResumeLayout(False)
        Me.grpSortOrder.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents grpSortOrder As Telbebex.Controls.MIGroupBox
    Friend WithEvents rdbByUserLevel As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByCode As Telbebex.Controls.MIRadioButton
    Friend WithEvents rdbByName As Telbebex.Controls.MIRadioButton

End Class
End Namespace
