Namespace WarehousePro.Entities

    ''' <summary>
    ''' A catalogue read from its XML resource: the groups and the goods of the catalogue, each good
    ''' with the path of its group and whether it was chosen for saving.
    ''' </summary>
    Public Class ItemsDataSet
        Inherits DataSet

        ''' <summary>
        ''' Both tables are created once in the constructor, and the ReadOnly fields keep the
        ''' properties returning those same instances.
        ''' </summary>
        Private ReadOnly m_Group As GroupDataTable
        Private ReadOnly m_Item As ItemDataTable

        Public Sub New()
            DataSetName = "ItemsDataSet"
            m_Group = New GroupDataTable()
            m_Item = New ItemDataTable()
            ' The tables are named "Group" and "Item", and ReadXml into this set matches those
            ' names against the XML elements.
            Tables.Add(m_Group)
            Tables.Add(m_Item)
        End Sub

        Public ReadOnly Property Group() As GroupDataTable
            Get
                Return m_Group
            End Get
        End Property

        Public ReadOnly Property Item() As ItemDataTable
            Get
                Return m_Item
            End Get
        End Property

        Public Class GroupDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("Group")
                Columns.Add("Name", GetType(String))
                Columns.Add("GroupPath", GetType(String))
            End Sub
        End Class

        Public Class ItemDataTable
            Inherits DataTable

            Public Sub New()
                MyBase.New("Item")
                ' DefaultValue False makes a new row unchecked and non-null until a user chooses
                ' it.
                Columns.Add("Checked", GetType(Boolean)).DefaultValue = False
                ' GroupPath here holds the same kind of text as GroupDataTable.GroupPath. No
                ' DataRelation joins the two tables, so a good finds its group by comparing equal
                ' strings.
                Columns.Add("GroupPath", GetType(String))
                Columns.Add("Code", GetType(String))
                Columns.Add("Name", GetType(String))
                Columns.Add("Measure", GetType(String))
                Columns.Add("Barcode", GetType(String))
                Columns.Add("Barcode2", GetType(String))
                Columns.Add("Barcode3", GetType(String))
            End Sub

            ''' <summary>
            ''' With GetRowType, this override makes every row the table creates an ItemRow, so rows
            ''' from it can be cast to ItemRow. The two overrides must name the same type.
            ''' </summary>
            Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
                Return New ItemRow(builder)
            End Function

            Protected Overrides Function GetRowType() As Type
                Return GetType(ItemRow)
            End Function
        End Class

        Public Class ItemRow
            Inherits DataRow

            Friend Sub New(ByVal builder As DataRowBuilder)
                MyBase.New(builder)
            End Sub

            ''' <summary>
            ''' A DBNull column gives String.Empty, so an absent Barcode3 reads as "" and the
            ''' properties never return Nothing.
            ''' </summary>
            Private Function Text(ByVal column As String) As String
                Return If(IsNull(column), String.Empty, CStr(Me(column)))
            End Function

            ''' <summary>
            ''' These properties are read-only; a value is written through the row's indexer, such
            ''' as row("Code").
            ''' </summary>
            Public ReadOnly Property Code() As String
                Get
                    Return Text("Code")
                End Get
            End Property

            Public ReadOnly Property Name() As String
                Get
                    Return Text("Name")
                End Get
            End Property

            Public ReadOnly Property Measure() As String
                Get
                    Return Text("Measure")
                End Get
            End Property

            Public ReadOnly Property Barcode() As String
                Get
                    Return Text("Barcode")
                End Get
            End Property

            Public ReadOnly Property Barcode2() As String
                Get
                    Return Text("Barcode2")
                End Get
            End Property

            Public ReadOnly Property Barcode3() As String
                Get
                    Return Text("Barcode3")
                End Get
            End Property
        End Class

    End Class

End Namespace
