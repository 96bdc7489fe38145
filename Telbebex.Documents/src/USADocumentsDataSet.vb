''' <summary>
''' Typed tables of the US document layout: Tax holds the document's total, subtotal and currency
''' symbol.
''' </summary>
Public Class USADocumentsDataSet
    Inherits DataSet

    ''' <summary>
    ''' Typed table named Tax. NewRowFromBuilder and GetRowType are overridden, so every row it
    ''' creates is a TaxRow.
    ''' </summary>
    Public Class TaxDataTable
        Inherits DataTable

        Public Sub New()
            MyBase.New("Tax")
            ' No column gets a default value, so each cell of a new row is DBNull until its
            ' property is set.
            Columns.Add("Total", GetType(Decimal))
            Columns.Add("SubTotal", GetType(Decimal))
            Columns.Add("CurrencySymbol", GetType(String))
        End Sub

        Public Function NewTaxRow() As TaxRow
            ' NewRow goes through NewRowFromBuilder, so the cast holds; the row stays detached
            ' until AddTaxRow adds it.
            Return CType(NewRow(), TaxRow)
        End Function

        Public Sub AddTaxRow(ByVal row As TaxRow)
            Rows.Add(row)
        End Sub

        Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
            Return New TaxRow(builder)
        End Function

        ''' <summary>
        ''' DataTable uses this when it needs the row class, and it matches the rows
        ''' NewRowFromBuilder makes.
        ''' </summary>
        Protected Overrides Function GetRowType() As Type
            Return GetType(TaxRow)
        End Function
    End Class

    Public Class TaxRow
        Inherits DataRow

        Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property Total() As Decimal
            Get
                ' CDec throws on a DBNull cell, so Total must be set before it is read; SubTotal
                ' behaves the same.
                Return CDec(Me("Total"))
            End Get
            Set(ByVal value As Decimal)
                Me("Total") = value
            End Set
        End Property

        Public Property SubTotal() As Decimal
            Get
                Return CDec(Me("SubTotal"))
            End Get
            Set(ByVal value As Decimal)
                Me("SubTotal") = value
            End Set
        End Property

        Public Property CurrencySymbol() As String
            Get
                Return CStr(Me("CurrencySymbol"))
            End Get
            Set(ByVal value As String)
                Me("CurrencySymbol") = value
            End Set
        End Property
    End Class

End Class
