' Imports catalogue items into the goods nomenclature. Catalogue data lives in embedded XML
' resources: a shared schema resource shapes an ItemsDataSet, then a named category resource fills
' its Group and Item tables. Checked rows of an item table become Item objects whose group
' hierarchy is created on demand from a '|'-separated path. The list is then saved through
' ItemsDBL, raising SaveProgressChanged each time the whole percentage changes. Items with a blank
' name are skipped at save time.
Imports Telbebex.Data
Imports Telbebex.Common
Imports Telbebex.Setup
Imports System.Globalization
Imports System.Windows.Forms
Imports Telbebex.Common.CommonModule
Imports System.IO
Imports System.Reflection

Namespace WarehousePro.Entities
    Public Class ItemsService

        Dim itemsDB As ItemsDBL
        Dim groupsInstance As Nomenclatures.Groups

        ''' <summary>
        ''' Raised synchronously on the saving thread, so a handler's work delays the next insert.
        ''' </summary>
        Public Delegate Sub SaveProgressChangedEventHandler(ByVal e As ProgressChangedEventArgs)

        Public Event SaveProgressChanged As SaveProgressChangedEventHandler

        Public Sub New(ByVal dbApp As Database, ByVal dbRepl As Database, ByVal cfg As Configuration)
            itemsDB = New ItemsDBL(dbApp, dbRepl, cfg)
            ' Groups helper bound to the goodsgroups and goods tables; it creates the group paths
            ' used by SaveItemsFromCustomTable.
            groupsInstance = New Nomenclatures.Groups(dbApp, dbRepl, "goodsgroups", "goods")

        End Sub

        ''' <summary>
        ''' Any failure while reading the resources is swallowed, for example a missing resource
        ''' name (which gives a null stream) or malformed XML. Callers then get a Group table that
        ''' may be empty or only partly filled instead of an exception.
        ''' </summary>
        Public Function GetGroupsTableFromCategory(ByVal categoryFile As String) As ItemsDataSet.GroupDataTable
            Dim catalogDataset As ItemsDataSet = New ItemsDataSet
            Try
                Dim resourceAssembly As Assembly = Assembly.GetAssembly(Me.GetType)
                Dim resourceStream As Stream = resourceAssembly.GetManifestResourceStream("ItemsSchema.xml")
                Dim reader As StreamReader = New StreamReader(resourceStream)
                Try
                    ' The schema is loaded first so ReadXml maps the category data onto its
                    ' tables; disposing the reader also closes the stream it wraps.
                    catalogDataset.ReadXmlSchema(resourceStream)
                Finally
                    reader.Dispose()
                End Try
                resourceStream = resourceAssembly.GetManifestResourceStream(categoryFile)
                reader = New StreamReader(resourceStream)
                Try
                    catalogDataset.ReadXml(reader)
                Finally
                    reader.Dispose()
                End Try
            Catch ex As Exception
            End Try
            Return catalogDataset.Group
        End Function

        ''' <summary>
        ''' Same loading sequence as GetGroupsTableFromCategory, but without the catch, so a missing
        ''' resource or bad XML reaches the caller.
        ''' </summary>
        Public Function GetItemsTable(ByVal categoryFile As String) As ItemsDataSet.ItemDataTable
            Dim catalogDataset As ItemsDataSet = New ItemsDataSet
            Dim resourceAssembly As Assembly = Assembly.GetAssembly(Me.GetType)
            Dim resourceStream As Stream = resourceAssembly.GetManifestResourceStream("ItemsSchema.xml")
            Dim reader As StreamReader = New StreamReader(resourceStream)
            Try
                catalogDataset.ReadXmlSchema(resourceStream)
            Finally
                reader.Dispose()
            End Try
            resourceStream = resourceAssembly.GetManifestResourceStream(categoryFile)
            reader = New StreamReader(resourceStream)
            Try
                catalogDataset.ReadXml(reader)
            Finally
                reader.Dispose()
            End Try
            Return catalogDataset.Item

        End Function

        ''' <summary>
        ''' Only rows whose Checked column is True are imported, and every other row is ignored.
        ''' restaurantFlag sends the built list to SaveRestaurantItemsList instead of SaveItemsList.
        ''' </summary>
        Public Sub SaveItemsFromCustomTable(ByVal tableItems As ItemsDataSet.ItemDataTable, Optional ByVal restaurantFlag As Boolean = False)
            Dim objItem As Item
            Dim itemPath As String
            Dim groupID As Integer

            ' Caches each group path's ID for this call only, so AddGroupPath runs once per
            ' distinct path: rows with paths A|B, A|B, A|C make two AddGroupPath calls.
            Dim groupList As Dictionary(Of String, Integer) = New Dictionary(Of String, Integer)
            Dim itemList As List(Of Item) = New List(Of Item)

            For Each groupSupplierRow As ItemsDataSet.ItemRow In tableItems.Rows
                If CType(groupSupplierRow.Item("Checked"), Boolean) Then
                    itemPath = CType(groupSupplierRow.Item("GroupPath"), String)
                    If Not groupList.ContainsKey(itemPath) Then
                        '  a) Add new group
                        groupID = groupsInstance.AddGroupPath(itemPath, "|")
                    Else
                        '  b) Take the ID of the already exists group
                        groupID = groupList.Item(itemPath)
                    End If
                    ' A path is added only the first time it is seen, which keeps Dictionary.Add
                    ' from throwing on a repeated path.
                    If Not groupList.ContainsKey(itemPath) Then
                        '  Update the list
                        groupList.Add(itemPath, groupID)
                    End If

                    'Adding new item to the list
                    objItem = New Item
                    ' Only the group, three barcodes, name, measure and code are copied; other
                    ' Item properties keep their defaults.
                    objItem.GroupID = groupID
                    objItem.Barcode1 = groupSupplierRow.Barcode
                    objItem.Barcode2 = groupSupplierRow.Barcode2
                    objItem.Barcode3 = groupSupplierRow.Barcode3
                    objItem.Name = groupSupplierRow.Name
                    objItem.Measure1 = groupSupplierRow.Measure
                    objItem.Code = groupSupplierRow.Code

                    'Capitalize the first character of the name
                    If Not String.IsNullOrEmpty(objItem.Name) Then
                        ' Upper-cases only the first character with invariant rules, e.g. "apple
                        ' juice" becomes "Apple juice"; the rest of the name is unchanged.
                        objItem.Name = objItem.Name.Substring(0, 1).ToUpper(CultureInfo.InvariantCulture) & objItem.Name.Substring(1)
                    End If
                    itemList.Add(objItem)
                End If
            Next
            If restaurantFlag = True Then
                SaveRestaurantItemsList(itemList)
            Else
                SaveItemsList(itemList)
            End If

        End Sub

        ''' <summary>
        ''' Silently skips a blank-named item. This single save passes True as AddItem's second
        ''' argument, while both batch methods pass False.
        ''' </summary>
        Public Sub SaveItem(ByVal itemObj As Item)
            If IsValid(itemObj) Then
                itemsDB.AddItem(itemObj, True)
            End If
        End Sub

        ''' <summary>
        ''' An empty list never enters the loop, so no division by zero occurs.
        ''' </summary>
        Public Sub SaveItemsList(ByVal listItems As List(Of Item))
            Dim totalCount As Integer = listItems.Count
            Dim currentCount As Integer
            Dim ProgressChangedArgs As ProgressChangedEventArgs = New ProgressChangedEventArgs
            Dim currentPercentage As Integer

            For Each itemObj In listItems
                If IsValid(itemObj) Then
                    itemsDB.AddItem(itemObj, False)
                End If
                ' The percentage is computed before currentCount is incremented and rounded by
                ' CType, e.g. for 3 items it takes 0, 33 and 67.
                currentPercentage = CType(currentCount / totalCount * 100, Integer)
                If currentPercentage <> ProgressChangedArgs.ProgressPercentage Then
                    ProgressChangedArgs.ProgressPercentage = currentPercentage
                    RaiseEvent SaveProgressChanged(ProgressChangedArgs)
                End If
                ' Invalid items are skipped but still counted, so progress follows list position,
                ' not saved rows.
                currentCount += 1
            Next
        End Sub

        ''' <summary>
        ''' Same loop as SaveItemsList, except each valid item gets Priority -1 before being
        ''' written; this changes the caller's Item objects.
        ''' </summary>
        Public Sub SaveRestaurantItemsList(ByVal listItems As List(Of Item))
            Dim totalCount As Integer = listItems.Count
            Dim currentCount As Integer
            Dim ProgressChangedArgs As ProgressChangedEventArgs = New ProgressChangedEventArgs
            Dim currentPercentage As Integer

            For Each itemObj In listItems
                If IsValid(itemObj) Then
                    itemObj.Priority = -1
                    itemsDB.AddItem(itemObj, False)
                End If
                currentPercentage = CType(currentCount / totalCount * 100, Integer)
                If currentPercentage <> ProgressChangedArgs.ProgressPercentage Then
                    ProgressChangedArgs.ProgressPercentage = currentPercentage
                    RaiseEvent SaveProgressChanged(ProgressChangedArgs)
                End If
                currentCount += 1
            Next
        End Sub

        ''' <summary>
        ''' Builds a fixed-width line from twelve values, each right-aligned in a 15-character
        ''' field.
        ''' </summary>
        Public Shared Function GetCatalog3ChainFormattedString(ByVal chainMetro As String, ByVal chainBilla As String, ByVal chainKaufland As String, ByVal chainCarrefour As String,
                                                               ByVal chainBaumax As String, ByVal chainHIT As String, ByVal chainPiccadilly As String, ByVal chainPlus As String,
                                                               ByVal chainMaxima As String, ByVal chainMercator As String, ByVal chainBricolage As String, ByVal chainPraktiker As String) As String
            Dim chainResult As String

            ' PadLeft never truncates, so a value longer than 15 characters shifts every later
            ' field. The final TrimEnd removes the padding of empty trailing fields, e.g. if only
            ' the first value "12" is set, the result is 13 spaces followed by "12".
            chainResult = String.Join(String.Empty, New String() {chainMetro.PadLeft(15), chainBilla.PadLeft(15), chainKaufland.PadLeft(15),
                            chainCarrefour.PadLeft(15), chainBaumax.PadLeft(15), chainHIT.PadLeft(15), chainPiccadilly.PadLeft(15),
                                chainPlus.PadLeft(15), chainMaxima.PadLeft(15), chainMercator.PadLeft(15), chainBricolage.PadLeft(15), chainPraktiker.PadLeft(15)}).TrimEnd(CChar(" "))

            Return chainResult
        End Function

        ''' <summary>
        ''' Rejects names that are empty or only whitespace.
        ''' </summary>
        Private Function IsValid(ByVal itemObj As Item) As Boolean
            If itemObj.Name.Trim = String.Empty Then
                Return False
            Else
                Return True
            End If
        End Function

    End Class
End Namespace
