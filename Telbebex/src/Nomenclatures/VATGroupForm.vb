Imports Telbebex.Common
Imports Telbebex.Common.Serialization
Imports Telbebex.Common.CommonModule
Imports Telbebex.Controls
Imports Telbebex.Resources

Namespace Nomenclatures
Public Class VATGroupForm
    Inherits Telbebex.Nomenclatures.NomenclaturesForm

    Dim m_VatGroup As VATGroup
    Dim m_VatGroupEditForm As VATGroupEditForm

    ''' <summary> Edit form for the vat group </summary>
    Protected Overrides Property EditForm() As NomenclaturesEditForm
        Get
            Return Me.m_VatGroupEditForm
        End Get
        Set(ByVal value As NomenclaturesEditForm)
            Me.m_VatGroupEditForm = DirectCast(value, VATGroupEditForm)
        End Set
    End Property

    ''' <summary> 
    ''' Initializes a new instance of the  class  
    ''' in a selection or operation depending on the parameters.
    ''' </summary>
    ''' <param name="VATGroupClass"> class VATGroup </param>
    ''' <param name="multiSelection"> Shows whether it is multiselection  </param>
    ''' <param name="inOperation"> Shows whether the form is called from operation </param>
    Public Sub New(ByVal VATGroupClass As VATGroup, _
        ByVal multiSelection As Boolean, ByVal inOperation As Boolean)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyBase.NomenclatureClass = VATGroupClass
        Me.m_VatGroup = VATGroupClass
        Me.dgView.MultiSelect = multiSelection
        Me.InvokedFromOperation = inOperation

        Me.MenuPermission = "mnuEditVATGroups"

    End Sub

    ''' <summary>
    ''' Initializes a new instance of the  class  
    ''' in its own window.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary> Deletes the selected VAT group after confirmation </summary>
    Protected Overrides Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim strTemp As String

        strTemp = String.Empty

        Busy(True)

        ' This needs a current row whose bound item is a DataRowView with an "ID" column.
        m_VatGroup.NomenclatureID = CInt(DirectCast(dgView.CurrentRow.DataBoundItem, DataRowView)("ID"))
        m_VatGroup.Find(m_VatGroup.NomenclatureID)

        ' ID 1 is the system group. It is refused here before the usage check and the
        ' confirmation, because CheckForServiceNomenclature always returns False for this form.
        If m_VatGroup.NomenclatureID = 1 Then
            MIMessageBox.Show(DeleteServiceAllert, _
                            Dictionary.GetResource("strWarning"), MIMessageBox.MIMessageBoxButtons.OK, _
                            MIMessageBox.MIMessageBoxIcon.Exclamation)
            Busy(False)
            Return
        End If

        ' Any result other than tdOK counts as "in use" and blocks the deletion.
        If m_VatGroup.IsUsed() <> TDatabase.tdOK Then
            MIMessageBox.Show(GetResStringWithParams( _
                    IsUsedAllert, _
                    New String() {Me.dgView.CurrentRow.Cells( _
                        m_VatGroup.NameIndex).Value.ToString()}) _
                    , Dictionary.GetResource("strWarning"), _
                    MIMessageBox.MIMessageBoxButtons.OK, MIMessageBox.MIMessageBoxIcon.Exclamation)
            Busy(False)
            Exit Sub
        Else

            If MIMessageBox.Show(GetResStringWithParams( _
                        DeleteQuestion(), _
                        New String() {Me.dgView.CurrentRow.Cells( _
                            m_VatGroup.NameIndex).Value.ToString()}) _
                        , Dictionary.GetResource("strWarning"), _
                        MIMessageBox.MIMessageBoxButtons.YesNo, MIMessageBox.MIMessageBoxIcon.Question) _
                        = MIMessageBox.DialogResult.No Then

                Me.dgView.Focus()
                Busy(False)
                Exit Sub
            End If
        End If

        ' The base class deletes the group only after it is confirmed unused and the user answers
        ' Yes.
        MyBase.btnDelete_Click(sender, e)

    End Sub

    ''' <summary> Creates appropriate columns </summary>
    Protected Overrides Sub CreateNomenclatureColumns()
        Dim NewColumn As New MIDataGridViewTextBoxColumn
        NewColumn.HeaderText = Dictionary.GetResource("strCode")
        NewColumn.DataPropertyName = "Code"
        NewColumn.MinimumWidth = 40
        ' The fill weights 10, 30 and 20 give Code, Name and Value a 1:3:2 share of the width when
        ' the grid fills its width.
        NewColumn.FillWeight = 10
        Me.dgView.Columns.Add(NewColumn)

        NewColumn = New MIDataGridViewTextBoxColumn
        NewColumn.HeaderText = Dictionary.GetResource("strSortName")
        NewColumn.DataPropertyName = "Name"
        NewColumn.MinimumWidth = 40
        NewColumn.FillWeight = 30
        Me.dgView.Columns.Add(NewColumn)

        NewColumn = New MIDataGridViewTextBoxColumn
        NewColumn.HeaderText = Dictionary.GetResource("strColumnValue")
        NewColumn.DataPropertyName = "VATValue"
        NewColumn.MinimumWidth = 40
        NewColumn.FillWeight = 20
        NewColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' For example, 20 is shown as "20.00" and 0.5 as "0.50".
        NewColumn.DefaultCellStyle.Format = "#0.00"
        Me.dgView.Columns.Add(NewColumn)

    End Sub

    ''' <summary> Sets the columns for advanced search </summary>
    Protected Overrides Sub SetAdvancedSearchColumns()
        Dim arrAdapter As New ArrayList()
        Dim colTmp As MIDataGridViewTextBoxColumn

        colTmp = New MIDataGridViewTextBoxColumn
        colTmp.Name = "Code"
        colTmp.DataPropertyName = "Code"
        colTmp.HeaderText = Dictionary.GetResource("strCode")
        colTmp.Width = 60
        arrAdapter.Add(colTmp)

        colTmp = New MIDataGridViewTextBoxColumn
        colTmp.Name = "Name"
        colTmp.DataPropertyName = "Name"
        colTmp.HeaderText = Dictionary.GetResource("strSortName")
        colTmp.Width = 200
        arrAdapter.Add(colTmp)

        colTmp = New MIDataGridViewTextBoxColumn
        colTmp.Name = "VATValue"
        colTmp.DataPropertyName = "VATValue"
        colTmp.HeaderText = Dictionary.GetResource("strColumnValue")
        colTmp.DefaultCellStyle.Format = "#0.00"
        colTmp.Width = 200
        arrAdapter.Add(colTmp)

        colsAdvancedSearch = DirectCast(arrAdapter.ToArray(GetType(DataGridViewColumn)), _
                                        DataGridViewColumn())
    End Sub

    ''' <summary> Initializes edit form </summary>
    Protected Overrides Sub InitEditForm(ByVal edit As Boolean)
        Me.m_VatGroupEditForm = New VATGroupEditForm _
            (Me.m_VatGroup, Me.GroupsClass, edit)

    End Sub

    ''' <summary> Gets selected nomenclatures </summary>
    Protected Overrides Sub GetSelectedNomenclatures()
        'clear the selected VAT groups
        Me.m_VatGroup.SelectedVATGroups.Clear()
        Dim RowIdx As Integer

        ' The selected rows are read from the last index down to the first. Each row is loaded
        ' into m_VatGroup before its record is added to the list.
        For RowIdx = dgView.SelectedRows.Count - 1 To 0 Step -1
            m_VatGroup.LoadNomenclature(CInt( _
                    dgView.SelectedRows(RowIdx).Cells(0).RowIndex))

            Me.m_VatGroup.SelectedVATGroups.Add(m_VatGroup.ar)

        Next

    End Sub

    ''' <summary> Restores position and size of  the selected form </summary>
    Protected Overrides Sub SerializationRestore()
        ' The file name and the list of controls must match SerializationSave so that the saved
        ' values are read back into the same controls.
        Serialization.Restore("VATGroup.dat", Me, _
                                chbFilter, _
                                rdbByCode, _
                                rdbByName, _
                                rdbByValue)


    End Sub

    ''' <summary> Saves position and size of form </summary>
    Protected Overrides Sub SerializationSave()
        Dim language As TLanguage = Me.m_VatGroup.Config.Language
        ' LocalizeControlsByLanguage widens the form by 10 in English on every load. Taking the 10
        ' off before saving keeps the stored width from growing by 10 each time the form is opened
        ' and closed.
        If language = TLanguage.tlEnglish Then
            Me.Width = Me.Width - 10
        End If
        Serialization.Save("VATGroup.dat", Me, _
                                chbFilter, _
                                rdbByCode, _
                                rdbByName, _
                                rdbByValue)


    End Sub

    ''' <summary> Initializes helping file for the form </summary>
    Protected Overrides Sub InitHelp()
        SetHelpKeyword(Me, Dictionary.GetResource("strHelpKeywordVatGroup"))
    End Sub

    ''' <summary> Sorts nomenclature by given column </summary>
    Protected Overrides Sub SetSorting()
        ' The lower-case comparison lets "Code", "Name" and "Value", as set in SortByColumn and
        ' the handlers, match these cases. Checking a button raises its CheckedChanged handler,
        ' and that handler applies the sort.
        Select Case Me.m_VatGroup.SortColumn.ToLowerInvariant
            Case "code"
                rdbByCode.Checked = True

            Case "name"
                rdbByName.Checked = True

            Case "value"
                rdbByValue.Checked = True

        End Select
    End Sub

    ''' <summary> Sorts the nomenclature by choice column </summary>
    ''' <param name="columnIndex"> Index of column </param>
    ''' <param name="columnName"> Optional parameter for column name </param>
    Protected Overrides Sub SortByColumn(ByVal ColumnIndex As Integer, _
            Optional ByVal columnName As String = "")

        ' The indexes follow the column order in CreateNomenclatureColumns: 0 is Code, 1 is Name
        ' and 2 is VATValue. Any other index leaves the sort unchanged.
        Select Case ColumnIndex
            Case 0
                'Sort by the Code column
                Me.m_VatGroup.SortColumn = "Code"
                Me.SetSorting()

            Case 1
                'Sort by the Name column
                Me.m_VatGroup.SortColumn = "Name"
                Me.SetSorting()

            Case 2
                'Sort by the Value column
                Me.m_VatGroup.SortColumn = "Value"
                Me.SetSorting()

        End Select

    End Sub

    ''' <summary> Checks for the acting consern of the nomenclature </summary>
    ''' <returns>Return true if the nomenclatures is consernce action, false - no</returns>
    Protected Overrides Function CheckForServiceNomenclature() As Boolean
        ' Deletion of the system group is handled by the ID check in btnDelete_Click.
        Return False
    End Function

    ''' <summary> Changes the rows on the DragDrop event </summary>
    Protected Overrides Sub ChangeGroupOnDragDrop(ByVal e As DragEventArgs, _
            ByVal targetNode As TreeNode)
    End Sub

#Region "Error Messages"
    ''' <summary> Returns resource for a question before deletion </summary>
    Protected Overrides Function DeleteQuestion() As String
        Return Dictionary.GetResource("strDeleteVatGroupsQuestion")

    End Function

    ''' <summary> Returns help keyword </summary>
    Protected Overrides Function HelpKeyword() As String
        Return Dictionary.GetResource("strHelpKeywordVatGroup")
    End Function

    ''' <summary> Returns the message for deletion service nomenclature </summary>
    Protected Overrides Function DeleteServiceAllert() As String
        Return Dictionary.GetResource("strServiceErrorVatGroup")

    End Function

    ''' <summary> Returns the message that nomenclature is used </summary>
    Protected Overrides Function IsUsedAllert() As String

        Return Dictionary.GetResource("strVatGroupIsUsed")


    End Function

    ''' <summary> Returns the message for confirmation deletion </summary>
    Protected Overrides Function DropConfirmationQuestion() As String

        Return Dictionary.GetResource("strDropConfirmationVatGroup")

    End Function
#End Region


    ''' <summary> Formats the rows </summary>
    Protected Overrides Sub FormatCellValues(ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs)

    End Sub

    Private Sub VATGroupForm_Load(ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) Handles Me.Load

        ' Localize form's controls by current language.
        LocalizeControlsByLanguage()

        btnNew.Text = Dictionary.GetResource("strNewF")

        lbShortcuts.Text = Dictionary.GetResource("strShortcutsF")
        lbSearch.Text = String.Empty

    End Sub

    ''' <summary> Localizes the control </summary>
    Private Sub LocalizeControlsByLanguage()
        'Size of the buttons in lower panels.
        Dim intMaxWidth As Integer
        Dim intMaxLeft As Integer
        Dim language As TLanguage = Me.m_VatGroup.Config.Language

        Select Case language

            Case TLanguage.tlEnglish

                '======================= VATGroupForm =======================

                intMaxLeft = Me.Width - 98
                intMaxWidth = Me.Width - 104

                Me.Width = Me.Width + 10

                Me.btnOK.Width = 85
                Me.btnCancel.Width = 85
                Me.btnLocator.Width = 85
                Me.btnNew.Width = 85
                Me.btnEdit.Width = 85
                Me.btnDelete.Width = 85
                Me.btnPrint.Width = 85

                Me.grpSortOrder.Width = 97
                Me.lbSearchText.Width = 97
                Me.lbSearch.Width = 97
                Me.chbFilter.Width = 97

                Me.btnOK.Location = New Point(intMaxLeft, 6)
                Me.btnCancel.Location = New Point(intMaxLeft, 34)
                Me.btnLocator.Location = New Point(intMaxLeft, 62)
                Me.btnNew.Location = New Point(intMaxLeft, 90)
                Me.btnEdit.Location = New Point(intMaxLeft, 118)
                Me.btnDelete.Location = New Point(intMaxLeft, 146)
                Me.btnPrint.Location = New Point(intMaxLeft, 174)

                ' The Y is read from lbSearchText before it is moved, which is safe because its Y
                ' does not change. The group is 68 high, so a 71 offset leaves a 3 px gap above
                ' the search caption.
                Me.grpSortOrder.Location = New Point(intMaxWidth, Me.lbSearchText.Location.Y - 71)
                Me.lbSearchText.Location = New Point(intMaxWidth, lbSearchText.Location.Y)
                Me.lbSearch.Location = New Point(intMaxWidth, lbSearch.Location.Y)
                Me.chbFilter.Location = New Point(intMaxWidth, Me.chbFilter.Location.Y)

            Case TLanguage.tlGreek

                '======================= VATGroupForm =======================

                intMaxWidth = Me.Width - 104

                Me.btnOK.Width = 83
                Me.btnCancel.Width = 83
                Me.btnLocator.Width = 83
                Me.btnNew.Width = 83
                Me.btnEdit.Width = 83
                Me.btnDelete.Width = 83
                Me.btnPrint.Width = 83

                Me.btnOK.Location = New Point(intMaxWidth, 6)
                Me.btnCancel.Location = New Point(intMaxWidth, 34)
                Me.btnLocator.Location = New Point(intMaxWidth, 62)
                Me.btnNew.Location = New Point(intMaxWidth, 90)
                Me.btnEdit.Location = New Point(intMaxWidth, 118)
                Me.btnDelete.Location = New Point(intMaxWidth, 146)
                Me.btnPrint.Location = New Point(intMaxWidth, 174)

                ' This is wider than the designer minimum of 544, so the 83 px buttons still fit
                ' when the form is shrunk.
                Me.MinimumSize = New Size(569, 420)

            ' The Bulgarian and Russian layouts keep the designer positions and sizes.
            Case TLanguage.tlBulgarian

            Case TLanguage.tlRussian

            Case TLanguage.tlRomanian

                Me.lbSearchText.Height = 26
                ' The caption is now 26 high and sits directly above lbSearch. The sort group
                ' starts 98 above lbSearch, which is 72 above the caption; with its 68 height that
                ' leaves a 4 px gap.
                Me.grpSortOrder.Location = New Point(Me.grpSortOrder.Location.X, Me.lbSearch.Location.Y - 98)
                Me.lbSearchText.Location = New Point(Me.lbSearchText.Location.X, Me.lbSearch.Location.Y - 26)

        End Select
    End Sub

    ''' <summary> Represent changes of the order by code </summary>
    Private Sub rdbByCode_CheckedChanged(ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) _
                    Handles rdbByCode.CheckedChanged

        Dim ID As Integer

        ' AvoidSort and the data source check let the button state change without re-sorting. This
        ' covers changes made before the grid is bound or while sorting is suppressed.
        If Not AvoidSort AndAlso Not IsNothing(dgView.DataSource) _
            AndAlso rdbByCode.Checked Then

            Busy(True)

            ' The current record's ID is captured before the DataView is re-sorted. After the
            ' sort, Find and CM.Position put the selection back on the same group rather than on
            ' the same row index.
            ID = m_VatGroup.GetID(dgView.CurrentRow.Index)

            m_VatGroup.SortColumn = "Code"

            ' IsVeryUsed always sorts first, and ID comes last, so rows with equal keys still get
            ' a fixed order. The other two handlers keep the same frame and only change the main
            ' key.
            DirectCast(dgView.DataSource, DataView).Sort = _
               "IsVeryUsed, CodeSort, Code, Name, VATValue, ID"

            m_VatGroup.Find(ID)

            CM.Position = m_VatGroup.CMPosition

            Busy(False)

        End If

    End Sub

    ''' <summary> Represents changes of the order by name </summary>
    Private Sub rdbByName_CheckedChanged(ByVal sender As System.Object, _
                    ByVal e As System.EventArgs) _
                    Handles rdbByName.CheckedChanged

        Dim ID As Integer

        If Not AvoidSort AndAlso _
            Not IsNothing(dgView.DataSource) AndAlso rdbByName.Checked Then

            Busy(True)

            ID = m_VatGroup.GetID(dgView.CurrentRow.Index)

            m_VatGroup.SortColumn = "Name"

            DirectCast(dgView.DataSource, DataView).Sort = _
                "IsVeryUsed, Name, CodeSort, Code, VATValue, ID"

            m_VatGroup.Find(ID)

            CM.Position = m_VatGroup.CMPosition

            Busy(False)

        End If

    End Sub

    Private Sub rdbByValue_CheckedChanged(ByVal sender As System.Object, _
                ByVal e As System.EventArgs) _
                Handles rdbByValue.CheckedChanged

        Dim ID As Integer

        If Not AvoidSort _
            AndAlso Not IsNothing(dgView.DataSource) AndAlso rdbByValue.Checked Then

            Busy(True)

            ID = m_VatGroup.GetID(dgView.CurrentRow.Index)

            m_VatGroup.SortColumn = "Value"

            DirectCast(dgView.DataSource, DataView).Sort = _
                "IsVeryUsed, VATValue, CodeSort, Code, Name, ID"

            m_VatGroup.Find(ID)

            CM.Position = m_VatGroup.CMPosition

            Busy(False)

        End If

    End Sub

End Class
End Namespace
