' Part of the goods edit form that controls access to the price fields, reads VAT rates and fills
' the name and code from a good received from the club service. It also computes free-code hints
' for the code box, sets up name autocomplete, prints a one-item barcode label and opens the
' barcode and catalog generator dialogs. Most members work through m_Good, which holds the edited
' good, its configuration, its databases and its nomenclature data set. The code hints are cached
' in minFreeCode, minGroupFreeCode, maxGroupFreeCode and maxFreeCode, with selectedGroupID
' recording the group they were computed for. The generator handlers write the current text box
' values into m_Good.Good before validating and opening a dialog.
Imports System.IO
Imports Telbebex.Common
Imports Telbebex.Common.ClubTelbebexClient
Imports Telbebex.Common.Models
Imports Telbebex.Controls
Imports Telbebex.Data
Imports Telbebex.Resources
Imports Telbebex.Security
Imports Telbebex.Setup

Namespace Nomenclatures
Partial Public Class GoodsEditForm
    Inherits NomenclaturesEditForm

#Region " Class Members Declaration "

#End Region ' Class Members Declaration

#Region " Helper Functions "

    ''' <summary>
    ''' Set editing permissions to form's controls
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SetPermissions()

        ' The permission key is the menu name joined with the prices tab page's name. Only
        ' FullAccess counts as access, so any lower setting falls into the locked branch below.
        Dim pricesFullAccess As Boolean = _
        UserSecurity.Security.GetControlSetting("mnuEditGoods" + tbpPrices.Name) = Common.PermisionType.FullAccess

        ' Prices are locked when the tab lacks full access, or when an object is active (ID above
        ' 0) and the user's level is below 3. Example: full access, object 7 and level 2 take this
        ' branch, and only that object's price group is reopened.
        If Not pricesFullAccess OrElse _
        (Config.GetObjectID(Nothing, False) > 0 AndAlso _
         m_Good.Config.GetActiveUserLevelAsUserLevel(m_Good.DatabaseApplication, Config.ActiveUserID) < 3) Then

            ' All ten boxes are disabled first, so the Select below can re-enable at most one of
            ' them.
            tbPriceOut1.Enabled = False
            tbPriceOut2.Enabled = False
            tbPriceOut3.Enabled = False
            tbPriceOut4.Enabled = False
            tbPriceOut5.Enabled = False
            tbPriceOut6.Enabled = False
            tbPriceOut7.Enabled = False
            tbPriceOut8.Enabled = False
            tbPriceOut9.Enabled = False
            tbPriceOut10.Enabled = False

            ' Re-enabling needs both full access and an active object. Without full access all ten
            ' stay disabled. A price group that matches none of the cases also leaves all ten
            ' disabled.
            If pricesFullAccess AndAlso Config.GetObjectID(Nothing, False) > 0 Then

                ' the user may modify only the price group locked for the active object
                Select Case m_Good.Config.GetLockedObjectPriceGroup(m_Good.DatabaseApplication, Config.GetObjectID(Nothing, False))

                    Case CommonModule.GoodPriceGroup.PriceOut1
                        tbPriceOut1.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut2
                        tbPriceOut2.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut3
                        tbPriceOut3.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut4
                        tbPriceOut4.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut5
                        tbPriceOut5.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut6
                        tbPriceOut6.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut7
                        tbPriceOut7.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut8
                        tbPriceOut8.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut9
                        tbPriceOut9.Enabled = True

                    Case CommonModule.GoodPriceGroup.PriceOut10
                        tbPriceOut10.Enabled = True

                End Select
            End If

        Else

            'SETUP - no object locked, or the user level gives access to all prices

            Dim enablePrices As Boolean = (m_Good.Config.GetActiveUserLevelAsUserLevel(m_Good.DatabaseApplication, _
                        Config.ActiveUserID) > 1)

            ' Reached with full access when there is no active object or the level is 3 or more.
            ' All ten boxes share one state, enabled only above level 1, so a level 1 user gets no
            ' price fields even when no object is active.
            tbPriceOut1.Enabled = enablePrices
            tbPriceOut2.Enabled = enablePrices
            tbPriceOut3.Enabled = enablePrices
            tbPriceOut4.Enabled = enablePrices
            tbPriceOut5.Enabled = enablePrices
            tbPriceOut6.Enabled = enablePrices
            tbPriceOut7.Enabled = enablePrices
            tbPriceOut8.Enabled = enablePrices
            tbPriceOut9.Enabled = enablePrices
            tbPriceOut10.Enabled = enablePrices

        End If

        ' The print button depends only on its own control permission, independently of the price
        ' rules above.
        btnPrintBarcodes.Enabled = _
        UserSecurity.Security.GetControlSetting("mnuEditGoods" + btnPrintBarcodes.Name) = Common.PermisionType.FullAccess

    End Sub

    ''' <summary>
    ''' Get VAT group value by VAT group ID
    ''' </summary>
    ''' <param name="vatGroupID">VAT group ID.</param>
    ''' <returns>The VAT value of the group as a fraction</returns>
    ''' <remarks></remarks>
    Private Function GetVATValue(ByVal vatGroupID As Integer) As Double

        Dim dr As IDataReader = Nothing
        ' The division by 100 happens in SQL, so a stored rate of 20 comes back as 0.2.
        Dim sqlString As String = "SELECT VATValue / 100 AS VATValue FROM vatgroups WHERE ID = ?"
        Dim value As Double

        Try
            dr = m_Good.DatabaseReplication.ExecuteReader(sqlString, vatGroupID)

            ' An unknown group ID returns no row and yields 0, the same as a group with a zero
            ' rate.
            If dr.Read Then
                value = CType(dr("VATValue"), Double)
            Else
                value = 0
            End If

        Catch ex As DatabaseConnectionException
            ' The three database exception types go back to the caller without a message here. Any
            ' other error is shown to the user and the function returns 0.
            Throw ex
        Catch ex As DatabaseNoSpaceException
            Throw ex
        Catch ex As DatabaseCorruptedException
            Throw ex
        Catch ex As Exception
            ErrorReport.ShowError(ex, m_Good.ExceptionName & "EditForm.GetVATValue", "")
            value = 0
        Finally
            ' The reader is closed and disposed on every exit path, including the rethrows.
            If dr IsNot Nothing Then
                dr.Close()
                dr.Dispose()
            End If
        End Try

        Return value

    End Function

#End Region 'Helper Functions

#Region " Event Procedures "

    ''' <summary>
    ''' Fills the name and the code from the received item
    ''' </summary>
    ''' <param name="sender">OnGetSingleItemCompleted event object</param>
    ''' <param name="e">OnGetSingleItemCompleted event arguments</param>
    ''' <remarks></remarks>
    Private Sub OnGetSingleItemCompleted(ByVal sender As Object, ByVal e As ClubRequestCompletedEventArgs)

        ' Only Get_One completions are handled; other request types raised on this event are
        ' ignored.
        If e.RequestType = TEndPoints.Get_One Then

            If e.Exception Is Nothing Then

                ' A Nothing result or a non-OK status leaves the fields untouched and shows
                ' nothing. Only an exception carried in the event arguments is reported.
                If e.RequestResult IsNot Nothing AndAlso e.RequestResult.StatusCode = Net.HttpStatusCode.OK Then

                    ' The response content is parsed as XML into a SingleGoodModel.
                    Dim good As SingleGoodModel = CommonModule.XMLDeserialize(Of SingleGoodModel)(e.RequestResult.Content.ToString())

                    ' The editable name gets the ClearName result, while the print name keeps the
                    ' received text unchanged.
                    tbName.Text = CommonModule.ClearName(good.Name)

                    ' Puts the caret at the end with nothing selected, so further typing appends
                    ' to the name.
                    tbName.Select(tbName.Text.Length, 0)

                    tbPrintName.Text = good.Name

                    ' With the auto-generate checkbox shown, the code becomes one above GetMaxCode
                    ' (max 120 gives 121). Otherwise the good's stored code is restored.
                    If chbAutoGenerate.Visible Then

                        Dim newCode As Long = m_Good.GetMaxCode() + 1
                        tbCode.Text = CStr(newCode)

                    Else
                        tbCode.Text = m_Good.Good.Code
                    End If

                End If

            Else
                ErrorReport.ShowError(e.Exception, "GoodsEditForm.OnGetSingleItemCompleted", "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Computes three hints for tbCode and shows them in its tooltip and cue: the global maximum
    ''' plus one, the first free code from the selected group's first code, and the first gap in the
    ''' whole list. minFreeCode and maxFreeCode are computed only while still empty. The two group
    ''' hints are recomputed only when the selected group differs from selectedGroupID. Nothing
    ''' happens unless the Assistant setting is on, and any error goes to WriteError.
    ''' </summary>
    Private Sub SetCodeToolTip()

        Try
            If Not Config.Assistant Then
                Exit Sub
            End If

            'get the code information and make a data table copy so that it will not sort the good list
            Dim codeSortColumn As String = "CodeSort"
            ' Every filter and sort below acts on a view over this copy, never on m_Good's table.
            Dim tempTable As DataTable = m_Good.NomenclatureDataSet.Tables(0).Copy()

            ' With CodeSort off, codes are ordered numerically through an added Long column. Text
            ' that fails to parse becomes 0 and DBNull stays null, so those rows drop out of the
            ' ">0" filters below.
            If Not Config.CodeSort Then
                ' code sort is numeric

                codeSortColumn = "CodeSortNumeric"
                If Not tempTable.Columns.Contains("CodeSortNumeric") Then
                    tempTable.Columns.Add("CodeSortNumeric", GetType(Long))
                End If

                For Each row As DataRow In tempTable.Rows
                    If Not IsDBNull(row("CodeSort")) Then
                        Dim cSortNum As Long
                        row("CodeSortNumeric") = If(Long.TryParse(row("CodeSort").ToString, cSortNum), cSortNum, 0L)
                    End If
                Next

            End If

            ' Get the old data table sort column to restore it when exiting the procedure
            Dim oldSortColumn As String = m_Good.SortColumn
            ' m_Good.SortColumn is switched to "Code" during the computation and set back just
            ' before the Try block ends.
            m_Good.SortColumn = "Code"

            ' set the data view sort column to code number or to numeric sort column
            Dim dv As New DataView(tempTable) With {.Sort = codeSortColumn}

            ' The global minimum is searched over the whole table, sorted ascending, with no
            ' filter.
            If Not minFreeCode.HasValue Then
                minFreeCode = MinimumFreeCode(dv, codeSortColumn)
            End If

            ' code information is refreshed only if the selected groupid is different  last refresh
            Dim parentGroupID As Int32 = If(m_Good.ShowGroups, m_Groups.GetGroupID(trvGroups), -1)
            ' parentGroupID is -1 when groups are hidden, so the filter then matches only rows
            ' whose GroupID is -1.
            dv.RowFilter = "GroupID=" & parentGroupID & " AND " & codeSortColumn & ">0"

            If Not minGroupFreeCode.HasValue OrElse selectedGroupID <> parentGroupID Then
                ' group min free code
                ' After a selected group change
                ' must find the first code that is correctly filtered by group
                ' use of maximum or minimum of that group and less then parent min code as base for calculation
                Dim minGroupCode As Long = FirstCode(dv, codeSortColumn)
                ' FirstCode returns the group's lowest code, or 0 for an empty group, and the
                ' filter then widens to every code at or above it in any group. Example: group
                ' codes 10 and 11 plus other codes 12 and 14 give a filter of >=10, and the search
                ' returns 13.
                dv.RowFilter = codeSortColumn & ">=" & minGroupCode

                minGroupFreeCode = Nothing
                minGroupFreeCode = MinimumFreeCode(dv, codeSortColumn, minGroupCode)
            End If

            ' maximum codes - current group
            dv.RowFilter = "GroupID=" & parentGroupID & " AND " & codeSortColumn & ">0"
            ' The descending sort makes FirstCode return the group's highest code.
            dv.Sort = codeSortColumn & " DESC"
            If Not maxGroupFreeCode.HasValue OrElse selectedGroupID <> parentGroupID Then
                ' After a selected group change
                ' must find the first code that is correctly filtered by group
                ' use of maximum or minimum of that group and less then parent max code as base for calculation
                Dim maxGroupCode As Long = FirstCode(dv, codeSortColumn)
                dv.RowFilter = codeSortColumn & ">=" & maxGroupCode

                Dim maxValue As Long
                ' Compute takes the MAX over the table rows passing the widened filter, plus one.
                ' Example: group maximum 11 with other codes 12 and 14 gives 15. An empty result
                ' comes back as DBNull, parsing fails and the hint becomes 1.
                maxGroupFreeCode = If(Long.TryParse(dv.Table.Compute("MAX([" + codeSortColumn & "])", dv.RowFilter).ToString, maxValue), maxValue, 0L) + 1
            End If

            ' The global maximum plus one, with the same fallback, so an empty table gives 1. The
            ' Sort set here has no effect on Compute.
            If Not maxFreeCode.HasValue Then
                ' maximum code - global maximum
                dv.RowFilter = String.Empty
                dv.Sort = codeSortColumn & " DESC"

                Dim maxValue As Long
                maxFreeCode = If(Long.TryParse(dv.Table.Compute("MAX([" + codeSortColumn & "])", String.Empty).ToString, maxValue), maxValue, 0L) + 1
            End If

            ' No gap means the codes are contiguous, so each minimum hint falls back to the
            ' matching maximum hint.
            If Not minFreeCode.HasValue Then minFreeCode = maxFreeCode
            If Not minGroupFreeCode.HasValue Then minGroupFreeCode = maxGroupFreeCode

            ' Recorded so the next call reuses the group hints unless the selected group changes.
            selectedGroupID = parentGroupID

            ' set the code toolTip
            TelbebexToolTip.SetToolTip(tbCode, _
                                            maxFreeCode & " - " & Dictionary.GetResource("strMaxCode") _
                                            & vbNewLine & minGroupFreeCode & " - " & Dictionary.GetResource("strMinGroupCode") _
                                            & vbNewLine & minFreeCode & " - " & Dictionary.GetResource("strMinCode"))

            Dim cue As Object()

            ' When the OS major version is below 6 the markers are spaces; otherwise they are the
            ' glyph characters below. The format pairs each marker with its value in the order
            ' maximum, group minimum, minimum.
            If System.Environment.OSVersion.Version.Major < 6 Then
                'this code runs on other OS than win7/win8/win8.1
                cue = {Chr(32), Chr(32), Chr(32), maxFreeCode, minGroupFreeCode, minFreeCode}
            Else
                cue = {ChrW(9653), ChrW(9657), ChrW(9663), maxFreeCode, minGroupFreeCode, minFreeCode}
            End If

            ' Off the UI thread, the formatted cue is marshalled through BeginInvoke. On the UI
            ' thread the cue is set to the maximum free code alone.
            If tbCode.InvokeRequired Then
                tbCode.BeginInvoke(New SetCodeDelegate(AddressOf SetCode), _
                                  String.Format("{0}{3} {1}{4} {2}{5}", cue))
            Else
                SetCode(maxFreeCode.ToString)
            End If

            ' restore the data set sort column
            m_Good.SortColumn = oldSortColumn

        Catch ex As Exception
            WriteError(ex, "GoodsEditForm.SetCodeToolTip")
        End Try

    End Sub

    ''' <summary>
    ''' Its signature matches SetCodeDelegate, so SetCodeToolTip can pass it to BeginInvoke.
    ''' </summary>
    Private Sub SetCode(ByVal cue As String)
        tbCode.Cue = cue
    End Sub

    'private function to retgurn the first code corresponding the the current view
    Private Function FirstCode(ByRef dv As DataView, ByVal codeSortColumn As String) As Long

        ' Returns the code of the first row in the view's current sort and filter. An empty view
        ' leaves the loop, and the function returns 0, Long's default.
        For Each drv As DataRowView In dv
            Return CLng(drv(codeSortColumn))
        Next

    End Function

    ''' <summary>
    ''' Walks the view in its ascending order with lastCode starting at 0 and returns the first
    ''' value skipped between consecutive codes. Example with the default minimum: codes 1, 2, 4
    ''' give 3, and codes 3, 4 give 1. It returns Nothing when there is no gap, and the caller then
    ''' substitutes the maximum hint.
    ''' </summary>
    Private Function MinimumFreeCode(ByRef dv As DataView, ByVal codeSortColumn As String, Optional ByVal minimumGroupCode As Long = 0) As Long?

        Dim lastCode As Long

        ' get the max and min code corresponding to the current root
        For Each drv As DataRowView In dv

            Dim code As Long = CLng(drv(codeSortColumn))

            ' Codes at or below minimumGroupCode only advance lastCode, so the gap search starts
            ' from the group's first code.
            If code > minimumGroupCode AndAlso code > lastCode + 1 Then
                Return lastCode + 1
            Else
                lastCode = code
            End If

        Next

        Return Nothing

    End Function


    ''' <summary>
    ''' Initializes name autocomplete
    ''' </summary>
    Private Sub InitAutoComplete()

        ' SuggestAppend both shows the drop-down list and completes the text inline from m_Good's
        ' name list.
        tbName.AutoCompleteSource = AutoCompleteSource.CustomSource
        tbName.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        tbName.AutoCompleteCustomSource = m_Good.AutoCompleteSource

    End Sub

    ''' <summary>
    ''' Prints barcode label.
    ''' It is very simple method only for one item printing
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub PrintBarcode()

        Try
            ' The checkbox is looked up by name on the basic tab. If it is absent or unchecked,
            ' nothing is printed.
            Dim chbQuickPrint As Control = tbpBasic.Controls.Item("chbQuickPrint")

            If chbQuickPrint IsNot Nothing Then

                If CType(chbQuickPrint, CheckBox).Checked Then

                    'create dummy dataset to be used as binsing source
                    Dim dsData As DataSet = New DataSet("GoodsDataSet")
                    ' This one-table data set is the data source handed to PrintCrystal, with
                    ' columns named and typed for the label report.
                    dsData.Tables.Add(New DataTable("GoodsTable"))

                    dsData.Tables(0).Columns.Add("Code", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Barcode1", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Barcode2", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Barcode3", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Catalog1", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Catalog2", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Catalog3", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Name", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Name2", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Measure1", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Measure2", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Ratio", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceIn", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut1", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut2", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut3", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut4", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut5", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut6", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut7", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut8", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut9", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("PriceOut10", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("MinQtty", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("NormalQtty", Type.GetType("System.Double"))
                    dsData.Tables(0).Columns.Add("Description", Type.GetType("System.String"))
                    dsData.Tables(0).Columns.Add("Type", Type.GetType("System.Int64"))
                    dsData.Tables(0).Columns.Add("IsRecipe", Type.GetType("System.Int64"))
                    dsData.Tables(0).Columns.Add("TaxGroup", Type.GetType("System.Int64"))
                    dsData.Tables(0).Columns.Add("IsVeryUsed", Type.GetType("System.Int64"))
                    dsData.Tables(0).Columns.Add("GroupID", Type.GetType("System.Int64"))
                    dsData.Tables(0).Columns.Add("Deleted", Type.GetType("System.Int64"))
                    dsData.Tables(0).Columns.Add("GroupName", Type.GetType("System.String"))

                    ' The single row is filled from m_Good.Good.
                    Dim row As DataRow = dsData.Tables(0).NewRow

                    row("Code") = m_Good.Good.Code
                    row("Barcode1") = m_Good.Good.BarCode1
                    row("Barcode2") = m_Good.Good.BarCode2
                    row("Barcode3") = m_Good.Good.BarCode3
                    row("Catalog1") = m_Good.Good.Catalog1
                    row("Catalog2") = m_Good.Good.Catalog2
                    row("Catalog3") = m_Good.Good.Catalog3
                    row("Name") = m_Good.Good.Name
                    row("Name2") = m_Good.Good.DisplayName
                    row("Measure1") = m_Good.Good.Measure1
                    row("Measure2") = m_Good.Good.Measure2
                    row("Ratio") = m_Good.Good.Ratio
                    row("PriceIn") = m_Good.Good.PriceIn
                    row("PriceOut1") = m_Good.Good.PriceOut1
                    row("PriceOut2") = m_Good.Good.PriceOut2
                    row("PriceOut3") = m_Good.Good.PriceOut3
                    row("PriceOut4") = m_Good.Good.PriceOut4
                    row("PriceOut5") = m_Good.Good.PriceOut5
                    row("PriceOut6") = m_Good.Good.PriceOut6
                    row("PriceOut7") = m_Good.Good.PriceOut7
                    row("PriceOut8") = m_Good.Good.PriceOut8
                    row("PriceOut9") = m_Good.Good.PriceOut9
                    row("PriceOut10") = m_Good.Good.PriceOut10
                    row("MinQtty") = m_Good.Good.MinQtty
                    row("NormalQtty") = m_Good.Good.NominalQtty
                    row("Description") = m_Good.Good.Description
                    ' Boolean flags go through VB's CType to Int32, where True becomes -1 and
                    ' False becomes 0.
                    row("Type") = CType(m_Good.Good.Type, Int64)
                    row("IsRecipe") = CType(m_Good.Good.IsRecipe, Int32)
                    row("TaxGroup") = m_Good.Good.VATGroupID
                    row("IsVeryUsed") = CType(m_Good.Good.IsVeryUsed, Int32)
                    row("GroupID") = m_Good.Good.GroupID
                    row("Deleted") = CType(m_Good.Good.Discontinued, Int32)

                    ' For GroupID -1 the label uses the culture-specific table name, capitalised
                    ' and prefixed with a space. Otherwise the name is looked up in the groups
                    ' table, and no match leaves GroupName as DBNull.
                    If m_Good.GroupID = -1 Then
                        Dim groupName As String = m_Groups.RelativeTableNameByCulture()
                        'add a space to adjust alignment (according to report)
                        groupName = " " & groupName.Substring(0, 1).ToUpperInvariant() & groupName.Substring(1, groupName.Length - 1)
                        row("GroupName") = groupName
                    Else
                        Dim dr As DataRow() = m_Groups.ei.Tables(0).Select("ID = " & m_Good.GroupID)
                        If dr.Length > 0 Then
                            row("GroupName") = dr(0)("Name")
                        End If
                    End If

                    dsData.Tables(0).Rows.Add(row)

                    ' The report is read from the Documents folder under the application path.
                    Dim rptFile As String = Path.Combine(Path.Combine(m_Good.Config.ApplicationPath, "Documents"), _
                                                         "GoodsPriceLabel.rpt.dat")

                    PrintCrystal(rptFile, dsData)

                End If
            End If

        Catch ex As Exception
            ' Errors anywhere in building or printing the label are logged through WriteError and
            ' not propagated.
            WriteError(ex, "GoodsEditForm.PrintBarcode")
        End Try

    End Sub

    ''' <summary>
    ''' Shows barcode generation form
    ''' </summary>
    ''' <param name="sender">btnGenerateBarcode event sender</param>
    ''' <param name="e">btnGenerateBarcode event arguments</param>
    Private Sub btnGenerateBarcode_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerateBarcode.Click

        ' The trimmed barcodes are written into m_Good.Good before validation, so ValidateBarcodes
        ' and the Barcodes dialog work with the current text. The good is read, changed and
        ' assigned back as a whole.
        Dim g As TGood = m_Good.Good
        g.BarCode1 = tbBarcode1.Text.Trim
        g.BarCode2 = tbBarcode2.Text.Trim
        g.BarCode3 = tbBarcode3.Text.Trim
        m_Good.Good = g

        If m_Good.ValidateBarcodes(tbBarcode1, Nothing, tbBarcode2, Nothing, tbBarcode3, tabNomenclatures) Then

            Dim barcodesform As New Barcodes(m_Good, tbCode.Text) With {.Barcode1 = tbBarcode1.Text, _
                                                                        .Barcode2 = tbBarcode2.Text, _
                                                                        .Barcode3 = tbBarcode3.Text}

            ' Only OK copies the three barcodes back; any other result leaves the text boxes
            ' unchanged.
            If barcodesform.ShowDialog() = Windows.Forms.DialogResult.OK Then

                tbBarcode1.Text = barcodesform.Barcode1
                tbBarcode2.Text = barcodesform.Barcode2
                tbBarcode3.Text = barcodesform.Barcode3

                ' If the first returned barcode contains "www", the first measure is set to the kg
                ' resource string.
                If tbBarcode1.Text.Contains("www") Then
                    cbMeasure1.Text = Dictionary.GetResource("strMeasureKg")
                End If
            End If

            ' The dialog is disposed whatever result it returned.
            barcodesform.Dispose()

        End If

    End Sub

    ''' <summary>
    ''' Shows catalog generation form
    ''' </summary>
    ''' <param name="sender">btnGenerateCatalog event sender</param>
    ''' <param name="e">btnGenerateCatalog event arguments</param>
    Private Sub btnGenerateCatalog_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnGenerateCatalog.Click

        ' Same push-before-validate step as for barcodes, except that Catalog3 is stored without
        ' trimming.
        Dim g As TGood = m_Good.Good
        g.Catalog1 = tbCatalog1.Text.Trim
        g.Catalog2 = tbCatalog2.Text.Trim
        g.Catalog3 = tbCatalog3.Text
        m_Good.Good = g

        If ValidateCatalogs() Then
            ' Only Catalog3 is passed to the dialog and copied back; catalogs 1 and 2 keep what
            ' was typed.
            Dim catalogsform As New CatalogsForm(False, m_Good) With {.Catalog3 = tbCatalog3.Text}

            If catalogsform.ShowDialog() = Windows.Forms.DialogResult.OK Then
                tbCatalog3.Text = catalogsform.Catalog3
            End If

            catalogsform.Dispose()

        End If

    End Sub


#End Region ' Event Procedures

End Class

End Namespace
