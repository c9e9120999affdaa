' Stand-in for DevExpress.XtraGrid.Columns (DevExpress, a UI component library no registry serves):
' a grid column names the data field it shows, its caption, width and place.
Imports System.Collections.ObjectModel
Imports DevExpress.Utils

Namespace DevExpress.XtraGrid.Columns

    Public Class GridColumn
        Public Property Name As String = ""
        ''' <summary>The bound list's field (a DataTable column name) this column shows.</summary>
        Public Property FieldName As String = ""
        ''' <summary>Header text; the field name is shown when it is empty.</summary>
        Public Property Caption As String = ""
        Public Property Visible As Boolean
        Public Property VisibleIndex As Integer = -1
        Public Property Width As Integer = 75
        Public Property MinWidth As Integer = 20
        Public Property MaxWidth As Integer
        ''' <summary>Kept only: the stand-in grid does not group rows.</summary>
        Public Property GroupIndex As Integer = -1
        Public Property FilterMode As ColumnFilterMode = ColumnFilterMode.Value
        Public ReadOnly Property AppearanceCell As New AppearanceObject()
        Public ReadOnly Property AppearanceHeader As New AppearanceObject()
    End Class

    ''' <summary>A view's columns; the String indexer finds a column by its FieldName (Nothing if none).</summary>
    Public Class GridColumnCollection
        Inherits Collection(Of GridColumn)

        Public Sub AddRange(columns As GridColumn())
            For Each col As GridColumn In columns
                Add(col)
            Next
        End Sub

        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                For Each col As GridColumn In Me
                    If String.Equals(col.FieldName, fieldName, StringComparison.OrdinalIgnoreCase) Then Return col
                Next
                Return Nothing
            End Get
        End Property
    End Class

    ''' <summary>Kept only: the stand-in grid shows rows in the bound list's order.</summary>
    Public Class GridColumnSortInfo
        Public Sub New(column As GridColumn, sortOrder As DevExpress.Data.ColumnSortOrder)
            Me.Column = column
            Me.SortOrder = sortOrder
        End Sub

        Public ReadOnly Property Column As GridColumn
        Public ReadOnly Property SortOrder As DevExpress.Data.ColumnSortOrder
    End Class

End Namespace
