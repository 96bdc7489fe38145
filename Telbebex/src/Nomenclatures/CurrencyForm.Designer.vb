Namespace Nomenclatures

    Partial Class CurrencyForm

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing Then
                If (Not (components) Is Nothing) Then
                    components.Dispose()
                End If
            End If

            If rdbByCurrency IsNot Nothing Then
                RemoveHandler rdbByCurrency.CheckedChanged, AddressOf rdbByCurrency_CheckedChanged
            End If
            If rdbByDescription IsNot Nothing Then
                RemoveHandler rdbByDescription.CheckedChanged, AddressOf rdbByDescription_CheckedChanged
            End If
            If rdbByRate IsNot Nothing Then
                RemoveHandler rdbByRate.CheckedChanged, AddressOf rdbByRate_CheckedChanged
            End If
            If dgView IsNot Nothing Then
                RemoveHandler dgView.CurrentCellChanged, AddressOf dgView_CurrentCellChanged
            End If
            RemoveHandler Me.Load, AddressOf CurrenciesForm_Load

            MyBase.Dispose(disposing)
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents grpSortOrder As Telbebex.Controls.MIGroupBox
        Friend WithEvents rdbByDescription As Telbebex.Controls.MIRadioButton
        Friend WithEvents rdbByRate As Telbebex.Controls.MIRadioButton
        Friend WithEvents CurrencyIcon As System.Windows.Forms.PictureBox
        Friend WithEvents rdbByCurrency As Telbebex.Controls.MIRadioButton

        ''' <summary>
        '''   Initialize form compoenents
        ''' </summary>
        <System.Diagnostics.DebuggerStepThrough()> _
        Private Sub InitializeComponent()
            Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Валути")
            Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CurrencyForm))
            Me.grpSortOrder = New Telbebex.Controls.MIGroupBox
            Me.rdbByCurrency = New Telbebex.Controls.MIRadioButton
            Me.rdbByDescription = New Telbebex.Controls.MIRadioButton
            Me.rdbByRate = New Telbebex.Controls.MIRadioButton
            Me.CurrencyIcon = New System.Windows.Forms.PictureBox
            Me.pnlContainer.SuspendLayout()
            Me.grpSortOrder.SuspendLayout()
            CType(Me.CurrencyIcon, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'chbShowAll
            '
            Me.chbShowAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer))
            Me.chbShowAll.Location = New System.Drawing.Point(484, 372)
            Me.chbShowAll.Text = "всички"
            Me.chbShowAll.UseVisualStyleBackColor = False
            Me.chbShowAll.Visible = False
            '
            'chbGroups
            '
            Me.chbGroups.BackColor = System.Drawing.SystemColors.Control
            Me.chbGroups.Location = New System.Drawing.Point(484, 372)
            Me.chbGroups.Size = New System.Drawing.Size(84, 16)
            Me.chbGroups.Text = "Експорт по групи"
            Me.chbGroups.UseVisualStyleBackColor = False
            Me.chbGroups.Visible = False
            '
            'lbSearchText
            '
            Me.lbSearchText.BackColor = System.Drawing.SystemColors.Control
            Me.lbSearchText.FlatStyle = System.Windows.Forms.FlatStyle.Standard
            Me.lbSearchText.Location = New System.Drawing.Point(484, 320)
            Me.lbSearchText.Text = "Бързо търсене"
            '
            'btnOK
            '
            Me.btnOK.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(223, Byte), Integer), CType(CType(227, Byte), Integer))
            Me.btnOK.Text = "OK"
            Me.btnOK.UseVisualStyleBackColor = False
            '
            'chbFilter
            '
            Me.chbFilter.BackColor = System.Drawing.SystemColors.Control
            Me.chbFilter.Location = New System.Drawing.Point(484, 356)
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
            Me.btnDelete.Text = "C"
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
            Me.lbShortcuts.Location = New System.Drawing.Point(8, 376)
            Me.lbShortcuts.Text = "Нов - F2 / Редакция - F3 / Изтриване - Del / Печат - F6"
            '
            'trvGroups
            '
            Me.trvGroups.LineColor = System.Drawing.Color.Black
            TreeNode1.Name = ""
            TreeNode1.Text = "Валути"
            Me.trvGroups.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
            Me.trvGroups.Size = New System.Drawing.Size(148, 368)
            Me.trvGroups.Visible = False
            '
            'spGroups
            '
            Me.spGroups.Size = New System.Drawing.Size(3, 368)
            Me.spGroups.Visible = False
            '
            'pnlContainer
            '
            Me.pnlContainer.Size = New System.Drawing.Size(472, 368)
            '
            'lbSearch
            '
            Me.lbSearch.BackColor = System.Drawing.SystemColors.Control
            Me.lbSearch.FlatStyle = System.Windows.Forms.FlatStyle.Standard
            Me.lbSearch.Location = New System.Drawing.Point(484, 336)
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
            Me.grpSortOrder.Controls.Add(Me.rdbByCurrency)
            Me.grpSortOrder.Controls.Add(Me.rdbByDescription)
            Me.grpSortOrder.Controls.Add(Me.rdbByRate)
            Me.grpSortOrder.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.grpSortOrder.Location = New System.Drawing.Point(486, 248)
            Me.grpSortOrder.Name = "grpSortOrder"
            Me.grpSortOrder.Size = New System.Drawing.Size(88, 68)
            Me.grpSortOrder.TabIndex = 8
            Me.grpSortOrder.TabStop = False
            Me.grpSortOrder.Text = "Сортиране"
            '
            'rdbByCurrency
            '
            Me.rdbByCurrency.Checked = True
            Me.rdbByCurrency.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.rdbByCurrency.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.rdbByCurrency.Location = New System.Drawing.Point(4, 15)
            Me.rdbByCurrency.Name = "rdbByCurrency"
            Me.rdbByCurrency.Size = New System.Drawing.Size(80, 16)
            Me.rdbByCurrency.TabIndex = 7
            Me.rdbByCurrency.TabStop = True
            Me.rdbByCurrency.Text = "Валута"
            '
            'rdbByDescription
            '
            Me.rdbByDescription.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.rdbByDescription.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.rdbByDescription.Location = New System.Drawing.Point(4, 48)
            Me.rdbByDescription.Name = "rdbByDescription"
            Me.rdbByDescription.Size = New System.Drawing.Size(80, 16)
            Me.rdbByDescription.TabIndex = 9
            Me.rdbByDescription.Text = "NOT TRANSLATED"
            '
            'rdbByRate
            '
            Me.rdbByRate.FlatStyle = System.Windows.Forms.FlatStyle.System
            Me.rdbByRate.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.rdbByRate.Location = New System.Drawing.Point(4, 32)
            Me.rdbByRate.Name = "rdbByRate"
            Me.rdbByRate.Size = New System.Drawing.Size(80, 16)
            Me.rdbByRate.TabIndex = 8
            Me.rdbByRate.Text = "Курс"
            '
            'CurrencyIcon
            '
            Me.CurrencyIcon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.CurrencyIcon.BackColor = System.Drawing.Color.Transparent
            Me.CurrencyIcon.ImeMode = System.Windows.Forms.ImeMode.NoControl
            Me.CurrencyIcon.Location = New System.Drawing.Point(504, 205)
            Me.CurrencyIcon.Name = "CurrencyIcon"
            Me.CurrencyIcon.Size = New System.Drawing.Size(50, 30)
            Me.CurrencyIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
            Me.CurrencyIcon.TabIndex = 39
            Me.CurrencyIcon.TabStop = False
            '
            'CurrencyForm
            '
            Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
            Me.ClientSize = New System.Drawing.Size(576, 393)
            Me.Controls.Add(Me.CurrencyIcon)
            Me.Controls.Add(Me.grpSortOrder)
            Me.Culture = Telbebex.Resources.MILocalizableForm.SupportedCultures.BG
            Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
            Me.MinimumSize = New System.Drawing.Size(584, 420)
            Me.Name = "CurrencyForm"
            Me.Text = "NOT TRANSLATED"
            Me.Controls.SetChildIndex(Me.chbShowAll, 0)
            Me.Controls.SetChildIndex(Me.btnLocator, 0)
            Me.Controls.SetChildIndex(Me.pnlContainer, 0)
            Me.Controls.SetChildIndex(Me.btnCancel, 0)
            Me.Controls.SetChildIndex(Me.btnNew, 0)
            Me.Controls.SetChildIndex(Me.btnEdit, 0)
            Me.Controls.SetChildIndex(Me.btnDelete, 0)
            Me.Controls.SetChildIndex(Me.btnPrint, 0)
            Me.Controls.SetChildIndex(Me.lbSearch, 0)
            Me.Controls.SetChildIndex(Me.chbFilter, 0)
            Me.Controls.SetChildIndex(Me.btnOK, 0)
            Me.Controls.SetChildIndex(Me.lbSearchText, 0)
            Me.Controls.SetChildIndex(Me.chbGroups, 0)
            Me.Controls.SetChildIndex(Me.grpSortOrder, 0)
            Me.Controls.SetChildIndex(Me.CurrencyIcon, 0)
            Me.Controls.SetChildIndex(Me.lbShortcuts, 0)
            Telbebex.Resources.Dictionary.ApplyResources(Me)
            Me.pnlContainer.ResumeLayout(False)
            Me.grpSortOrder.ResumeLayout(False)
            CType(Me.CurrencyIcon, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
