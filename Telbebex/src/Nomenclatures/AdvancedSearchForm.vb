' Implements a search dialog over a DataTable: typing in the search box starts a 1.2-second timer,
' and each tick rebuilds a DataView row filter from the typed words and binds it to the grid. The
' chosen search mode decides both the filter expressions and which parts of each cell the custom
' painter draws in orange-red. The filter and the painter follow the same matching rules so that
' highlighted text agrees with the rows shown. Confirming with Enter, a double-click or OK reads
' the "ID" column of the current row into SelectedID and closes the form with DialogResult.OK.
' ResultColumns must be assigned before the form loads.
Imports Telbebex.Common
Imports Telbebex.Controls
Imports Telbebex.Resources
Imports System.ComponentModel
Imports System.Text
Imports System.Globalization
Imports System.Windows.Forms

Namespace Nomenclatures
Public Class AdvancedSearchForm
    Inherits MIForm

#Region " Variables "

    ''' <summary>
    ''' Source rows for every search; each timer tick wraps it in a new DataView, so the table
    ''' itself is never filtered or changed here.
    ''' </summary>
    Private dtNomenclature As DataTable
    ''' <summary>
    ''' Grid columns supplied by the caller; their names also decide which table columns take part
    ''' in the filter.
    ''' </summary>
    Private m_resultColumns() As DataGridViewColumn
    ''' <summary>
    ''' Set only when a row is confirmed, so it stays 0 if the dialog is cancelled.
    ''' </summary>
    Private m_selectedID As Integer
    ''' <summary>
    ''' Records whether the last mouse press hit a column header, so the double-click that follows a
    ''' header sort is not taken as a row choice.
    ''' </summary>
    Private isHeaderClicked As Boolean = False
    ''' <summary>
    ''' When True the grid fills its width instead of keeping the column widths.
    ''' </summary>
    Private fitColumns As Boolean
#End Region

#Region " Constructors "

    ''' <summary>
    ''' The table is held by reference and read on every tick; clmnsFit only takes effect once Load
    ''' runs.
    ''' </summary>
    Sub New(ByRef dtNomenc As DataTable, Optional ByVal clmnsFit As Boolean = False)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        dtNomenclature = dtNomenc
        fitColumns = clmnsFit

    End Sub

#End Region

#Region " Controls "

    ''' <summary>
    ''' Declared WithEvents so LocatorTimer_Tick can handle its Tick; it is created in Load, so the
    ''' handlers that use it depend on Load having run first.
    ''' </summary>
    Private WithEvents locatorTimer As Timer

#End Region

#Region " Form Events "

#Region " Locator Form Load "

    ''' <summary>
    ''' Prepares the grid and the search-mode list; the grid stays empty and OK stays disabled until
    ''' the first timer tick.
    ''' </summary>
    Private Sub AdvancedSearchForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        dgView.Type = MIDataGridView.DataGridViewType.Locator
        dgView.MultiSelect = False
        dgView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        If fitColumns Then dgView.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
        ' AddRange reads ResultColumns at this point, so the caller has to assign that property
        ' before showing the form.
        dgView.Columns.AddRange(m_resultColumns)
        btnOK.Enabled = False
        locatorTimer = New Timer
        ' Filtering waits 1200 ms after a change, so each keystroke does not rebuild the view on
        ' its own.
        locatorTimer.Interval = 1200
        ' Item order gives index 0 plain search, 1 first letters, 2 extended; other code compares
        ' the selected text with these resources rather than using the index.
        cbSearchType.Items.Add(Dictionary.GetResource("lbSearchText.Text"))
        cbSearchType.Items.Add(Dictionary.GetResource("strSearchByFirstLetters"))
        cbSearchType.Items.Add(Dictionary.GetResource("strExtendedSearch"))
        cbSearchType.SelectedIndex = 0

        CommonModule.SetHelpKeyword(Me, Dictionary.GetResource("strHelpLocator"))

        ' Runs after the three items exist so that any restored selection in cbSearchType can
        ' match one of them.
        Serialization.Restore("Locator.dat", Me, Me.cbSearchType)
    End Sub

#End Region

#Region " Locator Save Sizing "

    ''' <summary>
    ''' Stops the timer first so no filter tick fires on a closing form, then stores state under the
    ''' same file name that Load restores from.
    ''' </summary>
    Private Sub AdvancedSearchForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        locatorTimer.Stop()
        Serialization.Save("Locator.dat", Me, Me.cbSearchType)
    End Sub

#End Region

#End Region

#Region " AdvancedSearchForm Key Down "

    ''' <summary>
    ''' Enter confirms the current row through the same checks the OK button uses.
    ''' </summary>
    Private Sub AdvancedSearchForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyCode
            Case Keys.Enter
                OnbtnOKClick()
        End Select
    End Sub

#End Region

#Region " DataGridView Events "

    ''' <summary>
    ''' Paints each data cell as consecutive text pieces, with the parts that match search words in
    ''' orange-red; header cells (index -1) keep default painting.
    ''' </summary>
    Private Sub dgView_CellPainting(ByVal sender As Object, _
        ByVal e As System.Windows.Forms.DataGridViewCellPaintingEventArgs) _
            Handles dgView.CellPainting

        If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then
            Dim cellBackColorBrush As SolidBrush = Nothing

            Dim cellGridLinesColorBrush As _
                    New SolidBrush(dgView.GridColor)

            Dim cellGridLinesColorPen As New Pen(cellGridLinesColorBrush)

            Dim cellValueBackColorBrush As SolidBrush = Nothing

            Dim cellValueHighlightColorBrush As New SolidBrush(Color.OrangeRed)

            Try
                Dim cellValueText As String = _
                              CStr(e.FormattedValue).Trim()

                ' Maps match start index to the matched text as it appears in the cell; the keys
                ' come back in ascending order, which lets the segment loop walk the cell from
                ' left to right.
                Dim cellValueIndexList As New SortedList()

                Dim cellValueHighlightPositionList _
                        As New List(Of WordsHighlightPosition)

                For Each searchWord As String In tbSearch.Text.ToLowerInvariant() _
                            .Split(New Char() {" "c}, System.StringSplitOptions.RemoveEmptyEntries)

                    ' First-letters mode accepts a word at the start of the cell or right after a
                    ' space, a double quote or an apostrophe, matching the four LIKE patterns
                    ' built in LocatorTimer_Tick; the +1 moves past that leading character.
                    If cbSearchType.SelectedItem.ToString() = _
                           Dictionary.GetResource("strSearchByFirstLetters") Then
                        ' Only the first occurrence of each form is found, so a word that repeats
                        ' in the cell is highlighted once.
                        If cellValueText.ToLower().Contains(searchWord) AndAlso _
                          cellValueText.ToLower().IndexOf(searchWord) = 0 Then

                            Dim index As Integer = cellValueText.ToLower().IndexOf(searchWord)

                            ' When two words start at the same index, the first word keeps the
                            ' slot and its length.
                            If Not cellValueIndexList.ContainsKey(index) Then
                                cellValueIndexList.Add(index, cellValueText.Substring(index, searchWord.Length))
                            End If

                        ElseIf cellValueText.ToLower().Contains(" " & searchWord) Then

                            Dim index As Integer = cellValueText.ToLower().IndexOf(" " & searchWord) + 1

                            If Not cellValueIndexList.ContainsKey(index) Then
                                cellValueIndexList.Add(index, cellValueText.Substring(index, searchWord.Length))
                            End If

                        ElseIf cellValueText.ToLower().Contains(Chr(34) & searchWord) Then

                            Dim index As Integer = cellValueText.ToLower().IndexOf(Chr(34) & searchWord) + 1

                            If Not cellValueIndexList.ContainsKey(index) Then
                                cellValueIndexList.Add(index, cellValueText.Substring(index, searchWord.Length))
                            End If

                        ElseIf cellValueText.ToLower().Contains("'" & searchWord) Then

                            Dim index As Integer = cellValueText.ToLower().IndexOf("'" & searchWord) + 1

                            If Not cellValueIndexList.ContainsKey(index) Then
                                cellValueIndexList.Add(index, cellValueText.Substring(index, searchWord.Length))
                            End If
                        End If
                    Else
                        ' Plain and extended modes highlight the first occurrence anywhere in the
                        ' cell.
                        If cellValueText.ToLower().Contains(searchWord) Then

                            Dim index As Integer = cellValueText.ToLower().IndexOf(searchWord)

                            If Not cellValueIndexList.ContainsKey(index) Then
                                cellValueIndexList.Add(index, cellValueText.Substring(index, searchWord.Length))
                            End If
                        End If
                    End If
                Next

                ' Анализ

                Dim lastIndex As Integer = 0

                Dim cellValueWordHighlightPosition As WordsHighlightPosition

                For Each wordData As DictionaryEntry In cellValueIndexList

                    ' A match that starts inside text already taken by an earlier match is
                    ' skipped, so overlapping matches never paint twice.
                    If CType(wordData.Key, Integer) < lastIndex Then Continue For

                    ' A match starting exactly where the previous piece ended needs no plain gap
                    ' in front of it.
                    If CType(wordData.Key, Integer) = lastIndex Then

                        cellValueWordHighlightPosition = New WordsHighlightPosition()

                        cellValueWordHighlightPosition.StartIndex = CType(wordData.Key, Integer)

                        cellValueWordHighlightPosition.Letters = CType(wordData.Value, String)
                        cellValueWordHighlightPosition.MustHighlight = True

                        cellValueHighlightPositionList.Add(cellValueWordHighlightPosition)
                    Else

                        ' Otherwise a plain piece covers the gap first; for cell "Red apple" and
                        ' word "app": plain "Red " at 0, then highlighted "app" at 4.
                        cellValueWordHighlightPosition = New WordsHighlightPosition()

                        cellValueWordHighlightPosition.StartIndex = lastIndex

                        If CType(wordData.Key, Integer) > lastIndex Then
                            cellValueWordHighlightPosition.Letters = _
                     cellValueText.Substring(lastIndex, (CType(wordData.Key, Integer) - lastIndex))
                        Else
                            cellValueWordHighlightPosition.Letters = _
                     cellValueText.Substring(lastIndex)
                        End If

                        cellValueWordHighlightPosition.MustHighlight = False

                        cellValueHighlightPositionList.Add(cellValueWordHighlightPosition)

                        cellValueWordHighlightPosition = New WordsHighlightPosition()

                        cellValueWordHighlightPosition.StartIndex = CType(wordData.Key, Integer)

                        cellValueWordHighlightPosition.Letters = CType(wordData.Value, String)
                        cellValueWordHighlightPosition.MustHighlight = True

                        cellValueHighlightPositionList.Add(cellValueWordHighlightPosition)
                    End If

                    ' Continuing the example, lastIndex becomes 4 + 3 = 7.
                    lastIndex = CType(wordData.Key, Integer) + CType(wordData.Value, String).Length
                Next

                ' Text left after the last match becomes a trailing plain piece ("le" in the
                ' example); with no matches the whole cell is a single plain piece.
                If lastIndex < cellValueText.Length Then

                    cellValueWordHighlightPosition = New WordsHighlightPosition()

                    cellValueWordHighlightPosition.StartIndex = lastIndex

                    cellValueWordHighlightPosition.Letters = _
                        cellValueText.Substring(lastIndex)
                    cellValueWordHighlightPosition.MustHighlight = False

                    cellValueHighlightPositionList.Add(cellValueWordHighlightPosition)
                End If

                ' The list is empty only for an empty cell text, in which case the default
                ' painting is left in place.
                If cellValueHighlightPositionList.Count > 0 Then

                    ' Selected rows use the selection colours so the custom drawing matches normal
                    ' row highlighting.
                    If dgView.Rows(e.RowIndex).Selected Then

                        cellBackColorBrush = New SolidBrush(e.CellStyle.SelectionBackColor)
                        cellValueBackColorBrush = New SolidBrush(e.CellStyle.SelectionForeColor)
                    Else

                        cellBackColorBrush = New SolidBrush(e.CellStyle.BackColor)
                        cellValueBackColorBrush = New SolidBrush(e.CellStyle.ForeColor)
                    End If

                    ' Set dgView background

                    e.Graphics.FillRectangle(cellBackColorBrush, e.CellBounds)

                    ' Cell grid lines

                    e.Graphics.DrawLine(cellGridLinesColorPen, _
                                e.CellBounds.Left, e.CellBounds.Bottom - 1, _
                                e.CellBounds.Right - 1, e.CellBounds.Bottom - 1)

                    ' Only the bottom and right grid lines are drawn, because the next cells
                    ' supply the top and left edges.
                    e.Graphics.DrawLine(cellGridLinesColorPen, _
                                e.CellBounds.Right - 1, e.CellBounds.Top, _
                                e.CellBounds.Right - 1, e.CellBounds.Bottom)

                    ' Off-screen cell bitmaps

                    Dim cellBitmap As _
                              New Bitmap(e.CellBounds.Width, e.CellBounds.Height, e.Graphics)

                    Dim cellAllValueBitmap _
                          = New Bitmap(e.CellBounds.Width, e.CellBounds.Height, e.Graphics)

                    Dim cellGraphics As Graphics = Graphics.FromImage(cellBitmap)

                    Dim cellValueGraphics As Graphics = Graphics.FromImage(cellAllValueBitmap)

                    Dim cellRectangle As New Rectangle(0, 0, e.CellBounds.Width, e.CellBounds.Height)

                    cellGraphics.TextRenderingHint = _
                        Drawing.Text.TextRenderingHint.AntiAliasGridFit

                    cellValueGraphics.TextRenderingHint = _
                        Drawing.Text.TextRenderingHint.AntiAliasGridFit

                    Dim cellTextStringFormat As New StringFormat()

                    cellTextStringFormat.Alignment = StringAlignment.Near
                    cellTextStringFormat.LineAlignment = StringAlignment.Center
                    cellTextStringFormat.FormatFlags = cellTextStringFormat.FormatFlags Or StringFormatFlags.NoWrap

                    cellGraphics.DrawString(cellValueText, e.CellStyle.Font, cellValueBackColorBrush,
                                                cellRectangle, cellTextStringFormat)

                    cellValueGraphics.DrawString(cellValueText, e.CellStyle.Font, cellValueHighlightColorBrush,
                                                                 cellRectangle, cellTextStringFormat)

                    cellTextStringFormat.Dispose()
                    cellGraphics.Dispose()
                    cellValueGraphics.Dispose()
                    cellBitmap.Dispose()
                    cellAllValueBitmap.Dispose()

                    ' The alignment enum name is checked as text, so every TopRight, MiddleRight
                    ' or BottomRight value counts as right-aligned, and likewise for center.
                    Dim alignmentText As String = e.CellStyle.Alignment.ToString().ToLower()

                    Dim prevValue As String = String.Empty
                    Dim spaceKeeper As Single

                    ' Starting x is found from the full text width: right edge less 4 less the
                    ' width, centred by half the spare width, or left edge plus 2.
                    If alignmentText.Contains("right") Then
                        spaceKeeper = e.CellBounds.Right - 4 _
                                                           - GraphicsHelper.MeasureString(cellValueText, e.CellStyle.Font).Width
                    ElseIf alignmentText.Contains("center") Then
                        spaceKeeper = e.CellBounds.X + (e.CellBounds.Width _
                                                           - GraphicsHelper.MeasureString(cellValueText, e.CellStyle.Font).Width) / 2
                    Else
                        spaceKeeper = e.CellBounds.X + 2
                    End If

                    ' Pieces are drawn one after another at a running x position, all at the cell
                    ' top plus 2.
                    For Each cellValueWordHighlightPosition In cellValueHighlightPositionList

                        If cellValueWordHighlightPosition.MustHighlight Then

                            e.Graphics.DrawString(cellValueWordHighlightPosition.Letters,
                                                  e.CellStyle.Font, cellValueHighlightColorBrush, spaceKeeper, e.CellBounds.Y + 2, StringFormat.GenericDefault)
                        Else

                            e.Graphics.DrawString(cellValueWordHighlightPosition.Letters,
                                                  e.CellStyle.Font, cellValueBackColorBrush, spaceKeeper, e.CellBounds.Y + 2, StringFormat.GenericDefault)
                        End If

                        prevValue = prevValue & cellValueWordHighlightPosition.Letters

                        ' Once the joined pieces equal the whole text, the loop ends without
                        ' advancing x further.
                        If prevValue = cellValueText Then
                            Exit For
                        End If

                        ' The next piece starts at the measured width less 3 pixels; a piece
                        ' ending in a space gets the 3 pixels back, so the gap before the next
                        ' word stays.
                        spaceKeeper = spaceKeeper + CommonModule.MIMeasureString(e.Graphics, _
                                                                                 cellValueWordHighlightPosition.Letters, _
                                                                                 e.CellStyle.Font, False) - 3

                        If cellValueWordHighlightPosition.Letters(cellValueWordHighlightPosition.Letters.Length - 1) = " " Then
                            spaceKeeper = spaceKeeper + 3
                        End If

                    Next

                    e.Graphics.ResetClip()

                    ' Marking the event handled stops the grid from drawing its own text over
                    ' these pieces.
                    e.Handled = True
                End If
            Finally
                ' The pen, the grid-line brush and the highlight brush are created for every data
                ' cell, so they are released even when nothing is drawn or drawing throws.
                If Not (cellGridLinesColorPen Is Nothing) Then cellGridLinesColorPen.Dispose()
                If Not (cellGridLinesColorBrush Is Nothing) Then cellGridLinesColorBrush.Dispose()
                If Not (cellBackColorBrush Is Nothing) Then cellBackColorBrush.Dispose()
                If Not (cellValueBackColorBrush Is Nothing) Then cellValueBackColorBrush.Dispose()
                If Not (cellValueHighlightColorBrush Is Nothing) Then cellValueHighlightColorBrush.Dispose()

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs before DoubleClick, so isHeaderClicked is already up to date when DoubleClick checks
    ''' it.
    ''' </summary>
    Private Sub dgView_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles dgView.MouseDown
        Dim hit As System.Windows.Forms.DataGridView.HitTestInfo = dgView.HitTest(e.X, e.Y)
        Select Case hit.Type
            Case DataGridViewHitTestType.ColumnHeader
                isHeaderClicked = True
            Case Else
                isHeaderClicked = False
        End Select
    End Sub

    ''' <summary>
    ''' Confirms a row only when some row is visible and the click was not on a header.
    ''' </summary>
    Private Sub dgView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgView.DoubleClick
        If (dgView.Rows.GetRowCount(DataGridViewElementStates.Visible) > 0) AndAlso Not isHeaderClicked Then
            btnOK_Click(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' A single direction flag is shared by all columns: after an ascending sort on one column,
    ''' clicking another column sorts it descending.
    ''' </summary>
    Private SortOrderASC As Boolean = False
    Private Sub dgView_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgView.ColumnHeaderMouseClick
        If e.Button = MouseButtons.Left Then
            If Not SortOrderASC Then
                dgView.Sort(dgView.Columns.Item(e.ColumnIndex), System.ComponentModel.ListSortDirection.Ascending)
                SortOrderASC = True
            Else
                dgView.Sort(dgView.Columns.Item(e.ColumnIndex), System.ComponentModel.ListSortDirection.Descending)
                SortOrderASC = False
            End If
        End If
    End Sub
#End Region

#Region " Filter DataView "

    ''' <summary>
    ''' Builds the row filter as one parenthesised OR group per search word, with the groups joined
    ''' by AND, so every word must match in at least one searched column.
    ''' </summary>
    Private Sub LocatorTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) _
            Handles locatorTimer.Tick
        Dim dv As New DataView(dtNomenclature)
        Dim filter As New StringBuilder

        CommonModule.Busy(True)

        locatorTimer.Stop()
        ' An empty search shows no rows, because RowStateFilter None admits no row state.
        If tbSearch.Text.Trim() <> String.Empty Then

            ' Search words keep their case here; case handling is left to the DataView expression
            ' engine.
            For Each searchValue As String In tbSearch.Text.Split(New Char() {" "c}, System.StringSplitOptions.RemoveEmptyEntries)

                filter.Append("(")
                Dim parsedNumber As Double
                ' A word counts as a number only without "+" or "-"; this decides whether plain
                ' mode can compare Double columns for equality.
                Dim isNumber As Boolean = (MI_IsNumber(searchValue) OrElse Double.TryParse(searchValue, NumberStyles.AllowDecimalPoint, CultureInfo.InvariantCulture, parsedNumber)) AndAlso
                                           Not searchValue.Contains("+") AndAlso
                                           Not searchValue.Contains("-")

                For Each col As DataColumn In dtNomenclature.Columns
                    ' Only table columns whose name matches a grid column's Name are searched, so
                    ' hidden data is not matched.
                    If dgView.Columns.Contains(col.ColumnName) Then
                        ' Only String and Double columns add conditions; columns of any other type
                        ' are ignored.
                        Select Case col.DataType.Name
                            Case "String"
                                Select Case cbSearchType.SelectedItem.ToString()
                                    Case Dictionary.GetResource("strSearchByFirstLetters")
                                        ' QualifyRowFilter is applied to each literal before it
                                        ' goes into the quoted LIKE text; the doubled apostrophe
                                        ' in the last pattern stands for one literal apostrophe,
                                        ' so that clause finds the word after an apostrophe.
                                        filter.Append(col.ColumnName & " LIKE '" & QualifyRowFilter(searchValue) & "%' OR " _
                                                      & col.ColumnName & " LIKE '%" & QualifyRowFilter(" " & searchValue) & "%' OR " _
                                                      & col.ColumnName & " LIKE '%" & QualifyRowFilter(Chr(34) & searchValue) & "%' OR " _
                                                      & col.ColumnName & " LIKE '%''" & QualifyRowFilter(searchValue) & "%' OR ")
                                    Case Else
                                        filter.Append(col.ColumnName & " LIKE '%" & QualifyRowFilter(searchValue) & "%' OR ")
                                End Select

                            Case "Double"
                                Dim currentSearchType As String = cbSearchType.SelectedItem.ToString()

                                Select Case currentSearchType
                                    Case Dictionary.GetResource("strSearchByFirstLetters")
                                        filter.Append("CONVERT(" & col.ColumnName & ", System.String) LIKE '" & QualifyRowFilter(searchValue) & "%' OR " _
                                                      & "CONVERT(" & col.ColumnName & ", System.String) LIKE '%" & QualifyRowFilter(" " & searchValue) & "%' OR " _
                                                      & "CONVERT(" & col.ColumnName & ", System.String) LIKE '%" & QualifyRowFilter(Chr(34) & searchValue) & "%' OR " _
                                                      & "CONVERT(" & col.ColumnName & ", System.String) LIKE '%''" & QualifyRowFilter(searchValue) & "%' OR ")

                                    Case Dictionary.GetResource("strExtendedSearch")
                                        filter.Append("CONVERT(" & col.ColumnName & ", System.String) LIKE '%" & QualifyRowFilter(searchValue) & "%' OR ")

                                    Case Dictionary.GetResource("lbSearchText.Text")
                                        If isNumber Then
                                            ' Plain mode compares Double columns by value only; a
                                            ' non-numeric word adds no condition for them.
                                            filter.Append(col.ColumnName & " = " & searchValue & " OR ")
                                        End If
                                End Select
                                Exit Select
                        End Select
                    End If
                Next
                ' Cuts the trailing "OR " and leaves its space, so the group ends in ") AND ".
                filter.Remove(filter.Length - 3, 3)
                filter.Append(") AND ")
            Next
            ' Cuts the last "AND ", so for words "ab cd" the result has the form "(...) AND (...)
            ' ".
            filter.Remove(filter.Length - 4, 4)

            dv.RowFilter = filter.ToString()
        Else
            ' Gives no rows for an empty search, so OK is disabled below.
            dv.RowStateFilter = DataViewRowState.None
        End If

        dv.AllowNew = False
        ' A new DataView is bound on every tick, which resets the current row to the first match.
        dgView.DataSource = dv
        dgView.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
        CommonModule.Busy(False)
        ' OK is usable only while at least one row passes the filter.
        If dv.Count = 0 Then
            btnOK.Enabled = False
        Else
            btnOK.Enabled = True
        End If
    End Sub

#End Region

#Region " Search Changed "

    ''' <summary>
    ''' Text edits and mode changes both start the timer, so the filter is rebuilt once it fires.
    ''' </summary>
    Private Sub tbSearch_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSearch.TextChanged, cbSearchType.SelectedIndexChanged
        locatorTimer.Start()
    End Sub

#End Region

#Region " tbSearch KeyDown "
    'Moves the grid selection with the arrow keys
    Private Sub tbSearch_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbSearch.KeyDown

        ' Arrow keys in the search box move the current grid row while focus stays in the box; the
        ' bounds checks keep the move within the first and last row.
        If e.KeyCode = Keys.Up AndAlso dgView.RowCount > 0 AndAlso dgView.CurrentCell.RowIndex > 0 Then
            dgView.CurrentCell = dgView.Item(dgView.CurrentCell.ColumnIndex, dgView.CurrentCell.RowIndex - 1)
            e.Handled = True
        ElseIf e.KeyCode = Keys.Down AndAlso dgView.RowCount > 0 AndAlso dgView.CurrentCell.RowIndex < dgView.RowCount - 1 Then
            dgView.CurrentCell = dgView.Item(dgView.CurrentCell.ColumnIndex, dgView.CurrentCell.RowIndex + 1)
            e.Handled = True
        End If
    End Sub
#End Region

#Region " OK Button "

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        OnbtnOKClick()
    End Sub

    ''' <summary>
    ''' Shared by the OK button, Enter and double-click so that all three confirm under the same
    ''' conditions.
    ''' </summary>
    Private Sub OnbtnOKClick()
        If btnOK.Enabled AndAlso dgView.DataSource IsNot Nothing Then
            ' While the timer is running a new filter is still pending, so the current row may not
            ' belong to the latest search and is not accepted.
            If Not locatorTimer.Enabled Then
                ' Reads "ID" from the row the CurrencyManager treats as current; the bound view
                ' must contain an "ID" column whose value converts to Integer.
                m_selectedID = CInt(CType(CType(Me.BindingContext(dgView.DataSource), CurrencyManager).Current, DataRowView)("ID"))
                Me.DialogResult = Windows.Forms.DialogResult.OK
                Me.Close()
            End If
        End If
    End Sub

#End Region

#Region " Enter And Leave events "
    ''' <summary>
    ''' Pushes the search box onto the shared ControlOnFocus stack unless it is already on top,
    ''' compared by hash code, so repeated Enter events do not stack duplicates.
    ''' </summary>
    Private Sub tbSearch_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSearch.Enter
        If ControlOnFocus.Count > 0 Then
            If ControlOnFocus.Peek.GetHashCode <> sender.GetHashCode Then
                ControlOnFocus.Push(sender)
            End If
        Else
            ControlOnFocus.Push(sender)
        End If
    End Sub
    ''' <summary>
    ''' Pops whatever is on top when focus leaves; the Count check avoids popping an empty stack.
    ''' </summary>
    Private Sub tbSearch_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSearch.Leave
        If ControlOnFocus.Count > 0 Then
            ControlOnFocus.Pop()
        End If
    End Sub
#End Region

#Region " Properties "

    ''' <summary>
    ''' Must be assigned before the form loads; each column's Name should match a table column for
    ''' that column to be searched.
    ''' </summary>
    Public Property ResultColumns() As DataGridViewColumn()
        Get
            Return m_resultColumns
        End Get
        Set(ByVal value As DataGridViewColumn())
            m_resultColumns = value
        End Set
    End Property

    ''' <summary>
    ''' Valid only after the dialog closes with DialogResult.OK; otherwise it holds 0.
    ''' </summary>
    Public ReadOnly Property SelectedID() As Integer
        Get
            Return m_selectedID
        End Get
    End Property

#End Region

End Class
End Namespace
