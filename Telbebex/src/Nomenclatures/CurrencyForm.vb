' Shows the currency list in a grid and handles deleting, sorting, selecting and editing currency
' records on top of the shared nomenclature form behaviour. The constructor stores one Currency
' instance, and the grid, delete, sort and edit code all read it or reposition it rather than
' keeping row data of their own. The three sort radio buttons drive the DataView sort order, and
' SortByColumn and SetSorting route column choices through those same buttons. Layout is adjusted
' per language on load, and the width change is undone before the form state is saved. The flag
' icon is reloaded whenever the current grid cell changes.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports System.IO

Namespace Nomenclatures

    Public Class CurrencyForm
        Inherits NomenclaturesForm

#Region "Variables"

        'Represents instance of the currency
        Private m_currency As Currency
        'Represents form CurrencyEditForm
        Private m_CurrencyEditForm As CurrencyEditForm
#End Region

#Region "Properties"
        'Represents instance of the CurrencyEditForm
        Protected Overrides Property EditForm() As NomenclaturesEditForm
            Get
                Return m_CurrencyEditForm
            End Get
            Set(ByVal Value As NomenclaturesEditForm)
                m_CurrencyEditForm = CType(Value, CurrencyEditForm)
            End Set
        End Property
#End Region

#Region "Constructors"
        ''' <summary>
        '''   Initialize new instance of CurrencyForm
        ''' </summary>
        ''' <param name="CurrencyClass">Currency class.</param>
        ''' <param name="multiSelection">True if selected multiple rows, false - single row.</param>
        ''' <param name="inOperation">True if the form is opened in operation.</param>
        Public Sub New(ByVal CurrencyClass As Currency, ByVal multiSelection As Boolean, ByVal inOperation As Boolean)
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

            ' The same Currency object is given to the base class and kept locally, so record
            ' moves made here and in the base class act on one shared instance.
            NomenclatureClass = CurrencyClass
            m_currency = CurrencyClass

            dgView.MultiSelect = multiSelection
            InvokedFromOperation = inOperation

            ' The base form checks this menu name for permissions.
            MenuPermission = "mnuEditCurrencies"

        End Sub

        ''' <summary>
        '''   Initialize new instance of CurrencyForm
        ''' </summary>
        Public Sub New()
            MyBase.New()

            'This call is required by the Windows Form Designer.
            InitializeComponent()

        End Sub

#End Region

#Region "Methods"

        ''' <summary>
        '''   Deletes the currency.
        ''' </summary>
        Protected Overrides Sub btnDelete_Click(ByVal sender As Object, ByVal e As EventArgs)

            ' Pairs with the Busy(False) calls below; each exit path, including the early return
            ' when the user answers No, resets the busy state.
            Dim Query As String = String.Empty
            CommonModule.Busy(True)

            ' Takes the ID from the row bound to the current grid row and loads that record, so
            ' IsUsed and the base delete act on the highlighted currency.
            m_currency.NomenclatureID = CType(CType(dgView.CurrentRow.DataBoundItem, DataRowView)("ID"), Integer)
            m_currency.Find(m_currency.NomenclatureID)

            ' The record with ID 1 is never deleted here; only the service warning is shown.
            If m_currency.NomenclatureID = 1 Then
                MIMessageBox.Show(DeleteServiceAllert(), Dictionary.GetResource("strWarning"), _
                                  MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
            Else
                'Check if this currency is used in documents.
                If m_currency.IsUsed <> TDatabase.tdOK Then
                    ' The currency name from the grid is passed as the single parameter of the
                    ' warning text.
                    MIMessageBox.Show(CommonModule.GetResStringWithParams(IsUsedAllert(), _
                                      New String() {dgView.CurrentRow.Cells(m_currency.NameIndex).Value.ToString()}), _
                                      Dictionary.GetResource("strWarning"), _
                                      MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Warning)
                Else

                    If MIMessageBox.Show(CommonModule.GetResStringWithParams(DeleteQuestion(), _
                                                                             New String() {dgView.CurrentRow.Cells(m_currency.NameIndex).Value.ToString()}), _
                                  Dictionary.GetResource("strWarning"), _
                                  MIMessageBox.MIMessageBoxButtons.YesNo, _
                                  MIMessageBox.MIMessageBoxIcon.Question) = MIMessageBox.DialogResult.No Then

                        dgView.Focus()
                        CommonModule.Busy(False)
                        Exit Sub
                    End If

                    ' The base class performs the actual delete only after the record was found,
                    ' checked for use and confirmed.
                    MyBase.btnDelete_Click(sender, e)

                    ' check if all currencies are deleted.
                    If (dgView.RowCount <= 1) Then
                        ' When at most one row remains, the configuration is edited in setup mode
                        ' and saved only if it reports changes. If AdditionalColumns is 130, for
                        ' example, it becomes 2; a value below 128 is left unchanged.
                        m_currency.Config.SetupMode = True
                        If (CInt(m_currency.Config.AdditionalColumns) >= 128) Then
                            m_currency.Config.AdditionalColumns = CType(CInt(m_currency.Config.AdditionalColumns) - 128, Telbebex.Setup.Configuration.TAdditionalColumns)
                        End If

                        If (m_currency.Config.HasChanges) Then
                            m_currency.Config.SaveChanges(m_currency.DatabaseApplication)
                        End If
                        m_currency.Config.SetupMode = False
                    End If
                End If
            End If

            CommonModule.Busy(False)
        End Sub

        ''' <summary>
        ''' Creating nomenclature specific columns
        ''' </summary>
        Protected Overrides Sub CreateNomenclatureColumns()

            ' A text box column for the Currency.  
            Dim CurrencyColumn As New Telbebex.Controls.MIDataGridViewTextBoxColumn()
            ' Columns are added in the order Currency, ExchangeRate, Description, which is the
            ' index order SortByColumn expects.
            CurrencyColumn.HeaderText = Dictionary.GetResource("strCurrency")
            CurrencyColumn.DataPropertyName = "Currency"
            CurrencyColumn.MinimumWidth = 40
            CurrencyColumn.FillWeight = 10
            Me.dgView.Columns.Add(CurrencyColumn)

            ' A text box column for the ExchangeRate.  
            Dim ExchangeRateColumn As New Telbebex.Controls.MIDataGridViewTextBoxColumn()
            ExchangeRateColumn.HeaderText = Dictionary.GetResource("strColumnExchangeRate")
            ExchangeRateColumn.DataPropertyName = "ExchangeRate"
            ExchangeRateColumn.MinimumWidth = 40
            ExchangeRateColumn.FillWeight = 20
            ExchangeRateColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Five decimal places with at least one integer digit, so 0.5 displays as 0.50000.
            ExchangeRateColumn.DefaultCellStyle.Format = "#0.00000"
            Me.dgView.Columns.Add(ExchangeRateColumn)

            'A text box column for the Description.
            Dim DescriptionColumn As New Telbebex.Controls.MIDataGridViewTextBoxColumn()
            DescriptionColumn.HeaderText = Dictionary.GetResource("strDescription")
            DescriptionColumn.DataPropertyName = "Description"
            DescriptionColumn.MinimumWidth = 40
            DescriptionColumn.FillWeight = 30
            Me.dgView.Columns.Add(DescriptionColumn)

        End Sub

        ''' <summary>
        ''' The currency grid has no per-cell formatting beyond the column styles.
        ''' </summary>
        Protected Overrides Sub FormatCellValues(ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)

        End Sub

        ''' <summary>
        ''' Builds the column list offered in advanced search and stores it as a DataGridViewColumn
        ''' array in colsAdvancedSearch.
        ''' </summary>
        Protected Overrides Sub SetAdvancedSearchColumns()

            Dim ColsnAdvancedSearchList As Collections.ArrayList = New Collections.ArrayList
            Dim newCol As Telbebex.Controls.MIDataGridViewTextBoxColumn

            'Currency 
            newCol = New Telbebex.Controls.MIDataGridViewTextBoxColumn()
            newCol.Name = "Currency"
            newCol.DataPropertyName = "Currency"
            newCol.HeaderText = Dictionary.GetResource("strCurrency")
            newCol.Width = 60
            ColsnAdvancedSearchList.Add(newCol)


            'Description 
            newCol = New Telbebex.Controls.MIDataGridViewTextBoxColumn()
            newCol.Name = "Description"
            newCol.DataPropertyName = "Description"
            newCol.HeaderText = Dictionary.GetResource("strDescription")
            newCol.Width = 200
            ColsnAdvancedSearchList.Add(newCol)

            'ExchangeRate 
            newCol = New Telbebex.Controls.MIDataGridViewTextBoxColumn()
            newCol.Name = "ExchangeRate"
            newCol.DataPropertyName = "ExchangeRate"
            newCol.HeaderText = Dictionary.GetResource("strColumnExchangeRate")
            ' Four decimals here against five in the grid, so 1.234567 shows as 1.2346 in search
            ' and as 1.23457 in the list.
            newCol.DefaultCellStyle.Format = "#0.0000"
            newCol.Width = 200
            ColsnAdvancedSearchList.Add(newCol)


            colsAdvancedSearch = CType(ColsnAdvancedSearchList.ToArray(GetType(DataGridViewColumn)), DataGridViewColumn())

        End Sub

        ''' <summary>
        ''' Initialize editform
        ''' </summary>
        ''' <param name="edit">Edit mode</param>
        Protected Overrides Sub InitEditForm(ByVal edit As Boolean)
            ' Edit mode and the shared Currency and groups instances are passed through, so the
            ' edit form works on the same current record as this list.
            m_CurrencyEditForm = New CurrencyEditForm(m_currency, GroupsClass, edit)
        End Sub

        ''' <summary>
        '''  Gets the selected currencies
        ''' </summary>
        Protected Overrides Sub GetSelectedNomenclatures()
            ' Clearing first keeps repeated calls from adding entries twice. Rows are read from
            ' the last selected index back to the first, and each loads the shared Currency before
            ' its value is added.
            SelectedNomenclatures.Clear()
            For i As Integer = dgView.SelectedRows.Count - 1 To 0 Step -1
                m_currency.LoadNomenclature(dgView.SelectedRows(i).Cells(0).RowIndex)
                SelectedNomenclatures.Add(m_currency.an)
            Next
        End Sub

        ''' <summary>
        '''   Restore the current application state.
        ''' </summary>
        Protected Overrides Sub SerializationRestore()
            ' The file name and the object order must match SerializationSave exactly, since the
            ' same list is written and read back.
            Serialization.Restore("Currency.dat", New Object() {Me, chbFilter, rdbByCurrency, rdbByDescription, rdbByRate})
        End Sub

        ''' <summary>
        '''   Save the current application state.
        ''' </summary>
        Protected Overrides Sub SerializationSave()
            'Adjust the form size
            Select Case m_currency.Config.Language
                ' Takes back the 10 or 20 pixels that LocalizeControlsByLanguage added on load, so
                ' the saved width is the width before localization. Polski is absent because its
                ' layout changes no width.
                Case CommonModule.TLanguage.UkrainianUkraine
                    Width = Width - 10
                Case CommonModule.TLanguage.PortuguesePortugal
                    Width = Width - 20
                Case CommonModule.TLanguage.SerbianCyrillicSerbia
                    Width = Width - 10
                Case CommonModule.TLanguage.RomanianRomania
                    Width = Width - 10
            End Select

            Serialization.Save("Currency.dat", New Object() {Me, chbFilter, rdbByCurrency, rdbByDescription, rdbByRate})
        End Sub

        ''' <summary>
        ''' Currency nomenclature has no groups, so dragging records between groups does nothing
        ''' here.
        ''' </summary>
        Protected Overrides Sub ChangeGroupOnDragDrop(ByVal e As System.Windows.Forms.DragEventArgs, ByVal targetNode As System.Windows.Forms.TreeNode)
            'Currency nomenclature doesn't have groups.
        End Sub

        ''' <summary>
        '''   Sets help keyword.
        ''' </summary>
        Protected Overrides Sub InitHelp()
            CommonModule.SetHelpKeyword(Me, Dictionary.GetResource("strCurrenciesToolbar"))
        End Sub

        ''' <summary>
        ''' Set current sort column and direction by sortColumn and sortDescending
        ''' </summary>
        Protected Overrides Sub SetSorting()
            ' Turning the button off and then on forces CheckedChanged to fire even if it was
            ' already checked. The handler ignores the off event and runs the sort on the on
            ' event, so the current sort direction is toggled.
            Select Case m_currency.SortColumn.ToLowerInvariant()
                Case "currency"
                    rdbByCurrency.Checked = False
                    rdbByCurrency.Checked = True
                Case "description"
                    rdbByDescription.Checked = False
                    rdbByDescription.Checked = True
                Case "exchangerate"
                    rdbByRate.Checked = False
                    rdbByRate.Checked = True
            End Select
        End Sub

        ''' <summary>
        ''' Set current sort column and direction by columnIndex
        ''' </summary>
        ''' <param name="ColumnIndex">Column index</param>
        Protected Overrides Sub SortByColumn(ByVal ColumnIndex As Integer, Optional ByVal columnName As String = "")

            ' Index 0, 1 and 2 match the column order from CreateNomenclatureColumns; any other
            ' index leaves the sort unchanged.
            Select Case ColumnIndex
                Case 0 'Currency
                    m_currency.SortColumn = "Currency"
                    SetSorting()
                Case 1 'ExchangeRate
                    m_currency.SortColumn = "ExchangeRate"
                    SetSorting()
                Case 2 'Description
                    m_currency.SortColumn = "Description"
                    SetSorting()
            End Select
        End Sub

        ''' <summary>
        ''' The base form is told that no currency counts as a service nomenclature; the ID 1 check
        ''' in btnDelete_Click does the blocking instead.
        ''' </summary>
        Protected Overrides Function CheckForServiceNomenclature() As Boolean
            Return False
        End Function

        ''' <summary>
        '''   Gets the delete question.
        ''' </summary>
        Protected Overrides Function DeleteQuestion() As String
            Return (Dictionary.GetResource("strDeleteCurrencyQuestion"))
        End Function

        Protected Overrides Function HelpKeyword() As String
            Return (Dictionary.GetResource("strCurrenciesToolbar"))
        End Function

        Protected Overrides Function DeleteServiceAllert() As String
            Return (Dictionary.GetResource("strServiceErrorCurrency"))
        End Function

        Protected Overrides Function IsUsedAllert() As String
            Return (Dictionary.GetResource("strCurrencyIsUsed"))
        End Function

        Protected Overrides Function DropConfirmationQuestion() As String
            Return Dictionary.GetResource("strDropConfirmationCurrency")
        End Function

        ''' <summary>
        '''   Adjust the main controls of the form regarding to the current language.
        ''' </summary>
        Private Sub LocalizeControlsByLanguage()
            ' Both positions are computed from the width before it is widened. With a width of
            ' 600, buttons go to x 501 and other controls to x 494, and the form becomes 610 wide
            ' for the 10-pixel languages.
            Dim newButtonsPoint As Integer
            Dim newControlsPoint As Integer
            Select Case m_currency.Config.Language
                Case CommonModule.TLanguage.UkrainianUkraine, CommonModule.TLanguage.SerbianCyrillicSerbia, _
                     CommonModule.TLanguage.RomanianRomania
                    newButtonsPoint = Me.Width - 99
                    newControlsPoint = Me.Width - 106

                    Me.Width = Me.Width + 10
                    pnlContainer.Width -= 10

                    'Keep the defaults for the control sizes
                    btnOK.Width = 83
                    btnCancel.Width = 83
                    btnLocator.Width = 83
                    btnNew.Width = 83
                    btnEdit.Width = 83
                    btnDelete.Width = 83
                    btnPrint.Width = 83
                    grpSortOrder.Width = 98
                    rdbByCurrency.Width = 90
                    rdbByRate.Width = 90
                    rdbByDescription.Width = 90
                    lbSearch.Width = 98
                    chbFilter.Width = 98
                    chbGroups.Width = 98
                    chbShowAll.Width = 98
                    lbShortcuts.Width = pnlContainer.Width

                    ' Buttons are stacked at 28-pixel steps starting at y 6.
                    btnOK.Location = New Point(newButtonsPoint, 6)
                    btnCancel.Location = New Point(newButtonsPoint, 34)
                    btnLocator.Location = New Point(newButtonsPoint, 62)
                    btnNew.Location = New Point(newButtonsPoint, 90)
                    btnEdit.Location = New Point(newButtonsPoint, 118)
                    btnDelete.Location = New Point(newButtonsPoint, 146)
                    btnPrint.Location = New Point(newButtonsPoint, 174)
                    ' The sort group is placed 71 pixels above the search label, and that label's
                    ' Y is read before it is moved.
                    grpSortOrder.Location = New Point(newControlsPoint, lbSearchText.Location.Y - 71)
                    lbSearchText.Location = New Point(newControlsPoint, lbSearchText.Location.Y)
                    lbSearch.Location = New Point(newControlsPoint, lbSearch.Location.Y)
                    chbFilter.Location = New Point(newControlsPoint, chbFilter.Location.Y)
                    chbGroups.Location = New Point(newControlsPoint, chbGroups.Location.Y)
                    chbShowAll.Location = New Point(newControlsPoint, chbShowAll.Location.Y)
                Case CommonModule.TLanguage.PortuguesePortugal
                    newButtonsPoint = Me.Width - 99
                    newControlsPoint = Me.Width - 106

                    ' Portuguese gets a taller sort group and rate button, so the description
                    ' button moves down 10 pixels and the group sits 81 pixels above the search
                    ' label.
                    grpSortOrder.Height = 78
                    rdbByRate.Height = 28

                    Me.Width = Me.Width + 20
                    pnlContainer.Width -= 20

                    btnOK.Width = 95
                    btnCancel.Width = 95
                    btnLocator.Width = 95
                    btnNew.Width = 95
                    btnEdit.Width = 95
                    btnDelete.Width = 95
                    btnPrint.Width = 95
                    grpSortOrder.Width = 107
                    rdbByCurrency.Width = 105
                    rdbByRate.Width = 105
                    rdbByDescription.Width = 105
                    lbSearchText.Width = 107
                    lbSearch.Width = 107
                    chbFilter.Width = 107

                    btnOK.Location = New Point(newButtonsPoint, 6)
                    btnCancel.Location = New Point(newButtonsPoint, 34)
                    btnLocator.Location = New Point(newButtonsPoint, 62)
                    btnNew.Location = New Point(newButtonsPoint, 90)
                    btnEdit.Location = New Point(newButtonsPoint, 118)
                    btnDelete.Location = New Point(newButtonsPoint, 146)
                    btnPrint.Location = New Point(newButtonsPoint, 174)
                    ' The flag icon follows the print button, 18 pixels right of it and 31 pixels
                    ' below it.
                    CurrencyIcon.Location = New Point(btnPrint.Location.X + 18, btnPrint.Location.Y + 31)
                    grpSortOrder.Location = New Point(newControlsPoint, lbSearchText.Location.Y - 81)
                    rdbByDescription.Location = New Point(rdbByDescription.Location.X, rdbByDescription.Location.Y + 10)
                    lbSearchText.Location = New Point(newControlsPoint, lbSearchText.Location.Y)
                    lbSearch.Location = New Point(newControlsPoint, lbSearch.Location.Y)
                    chbFilter.Location = New Point(newControlsPoint, chbFilter.Location.Y)

                    Me.MinimumSize = New Size(584, 430)
                ' Polski changes only heights and vertical positions, so widths and saved sizes
                ' are unaffected.
                Case CommonModule.TLanguage.Polski
                    lbSearchText.Height = 26
                    grpSortOrder.Location = New Point(grpSortOrder.Location.X, lbSearch.Location.Y - 98)
                    lbSearchText.Location = New Point(lbSearchText.Location.X, lbSearch.Location.Y - 26)

                    Me.MinimumSize = New Size(584, 430)
            End Select
        End Sub

        ''' <summary>
        '''   Loads the form and sets the localized texts.
        ''' </summary>
        Private Sub CurrenciesForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
            ' Localization runs before the flag is loaded and the texts are set. Any exception is
            ' reported and loading continues, and the search label is cleared and the busy state
            ' reset after the Try in every case.
            CommonModule.Busy(True)

            Try
                LocalizeControlsByLanguage()

                LoadFlag()
                'Sets the New button
                btnNew.Text = Dictionary.GetResource("strNewF")
                lbShortcuts.Text = Dictionary.GetResource("strShortcutsF")


            Catch ex As Exception
                ErrorReport.ShowError(ex, "CurrenciesForm.CurrenciesForm_Load", "")
            End Try
            lbSearch.Text = String.Empty

            CommonModule.Busy(False)
        End Sub

        ''' <summary>
        '''   Sets the currency sorting.
        ''' </summary>
        Private Sub rdbByCurrency_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdbByCurrency.CheckedChanged
            ' AvoidSort lets other code change the radio buttons without triggering a re-sort.
            If AvoidSort Then
                Exit Sub
            End If

            GetSelectedNomenclatures()
            If Not dgView.CurrentRow Is Nothing AndAlso rdbByCurrency.Checked Then

                CommonModule.Busy(True)
                ' The ID of the current record is read before sorting; after the DataView is
                ' reordered, Find and CM.Position move the cursor back to that same record.
                Dim index As Integer = m_currency.GetID(dgView.CurrentRow.Index)

                m_currency.SortColumn = "Currency"
                ' Clicking the active sort again switches it to descending. Any other current
                ' sort, including the descending one, resets to ascending, and ID stays last so
                ' equal values keep a fixed order.
                If DirectCast(dgView.DataSource, DataView).Sort = "Currency, ExchangeRate, Description, ID" Then
                    DirectCast(dgView.DataSource, DataView).Sort = "Currency DESC, ExchangeRate, Description, ID"
                Else
                    DirectCast(dgView.DataSource, DataView).Sort = "Currency, ExchangeRate, Description, ID"
                End If

                m_currency.Find(index)
                CM.Position = m_currency.CMPosition

                CommonModule.Busy(False)
            End If
            'Focuses the rows
            dgView.Focus()
        End Sub

        ''' <summary>
        '''   Sets the exchange rate sorting.
        ''' </summary>
        Private Sub rdbByRate_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdbByRate.CheckedChanged
            If AvoidSort Then
                Exit Sub
            End If

            GetSelectedNomenclatures()

            If Not dgView.CurrentRow Is Nothing AndAlso rdbByRate.Checked Then
                CommonModule.Busy(True)
                Dim index As Integer = m_currency.GetID(dgView.CurrentRow.Index)

                m_currency.SortColumn = "ExchangeRate"
                ' Same toggle as the currency sort: ascending by rate becomes descending; anything
                ' else becomes ascending with Currency and Description as tie breakers.
                If DirectCast(dgView.DataSource, DataView).Sort = "ExchangeRate, Currency, Description, ID" Then
                    DirectCast(dgView.DataSource, DataView).Sort = "ExchangeRate DESC, Currency, Description, ID"
                Else
                    DirectCast(dgView.DataSource, DataView).Sort = "ExchangeRate, Currency, Description, ID"
                End If
                m_currency.Find(index)
                CM.Position = m_currency.CMPosition

                CommonModule.Busy(False)
            End If
            'Focuses the rows
            dgView.Focus()
        End Sub

        ''' <summary>
        '''   Sets the description sorting.
        ''' </summary>
        Private Sub rdbByDescription_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rdbByDescription.CheckedChanged
            If AvoidSort Then
                Exit Sub
            End If

            If Not dgView.CurrentRow Is Nothing AndAlso rdbByDescription.Checked Then
                CommonModule.Busy(True)
                Dim index As Integer = m_currency.GetID(dgView.CurrentRow.Index)

                m_currency.SortColumn = "Description"
                ' Same toggle pattern, sorting by Description first with Currency, ExchangeRate
                ' and ID as tie breakers.
                If DirectCast(dgView.DataSource, DataView).Sort = "Description, Currency, ExchangeRate, ID" Then
                    DirectCast(dgView.DataSource, DataView).Sort = "Description DESC, Currency, ExchangeRate, ID"
                Else
                    DirectCast(dgView.DataSource, DataView).Sort = "Description, Currency, ExchangeRate, ID"
                End If

                m_currency.Find(index)
                CM.Position = m_currency.CMPosition

                CommonModule.Busy(False)
            End If
        End Sub

        ''' <summary>
        ''' The flag is refreshed on each change of the current cell, which includes moving to
        ''' another row.
        ''' </summary>
        Private Sub dgView_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles dgView.CurrentCellChanged
            LoadFlag()
        End Sub

        Private Sub LoadFlag()
            Dim imageStream As Stream = Nothing
            Try

                If dgView.CurrentRow Is Nothing Then
                Else
                    ' The resource name is the lower-cased value of the first cell plus .gif, so a
                    ' row whose first cell holds EUR looks for eur.gif. GetManifestResourceStream
                    ' returns Nothing when no such resource exists, and the icon is then cleared.
                    imageStream = [GetType]().Assembly.GetManifestResourceStream(dgView.CurrentRow.Cells(0).Value.ToString().ToLowerInvariant() & ".gif")
                End If

                If Not imageStream Is Nothing Then
                    ' The image is copied into a new Bitmap so the source image and its stream can
                    ' be released; an image created by FromStream needs its stream to stay open
                    ' for as long as it is used.
                    Dim imgSource As System.Drawing.Image = System.Drawing.Image.FromStream(imageStream)
                    Dim imgResource As System.Drawing.Bitmap = New System.Drawing.Bitmap(imgSource)
                    imgSource.Dispose()
                    Me.CurrencyIcon.Image = imgResource
                    imageStream.Close()
                Else
                    Me.CurrencyIcon.Image = Nothing
                End If


            Catch ex As Exception
                ' Load errors are reported and the current icon is left as it was.
                ErrorReport.ShowError(ex, "CurrencyForm.dgView.OnCuurentCellChanged ", "")
            End Try

        End Sub

#End Region


    End Class
End Namespace
