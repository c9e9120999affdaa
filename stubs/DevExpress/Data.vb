' Stand-in for DevExpress.Data (DevExpress, a UI component library no registry serves):
' summary and sort enums and the custom summary event's arguments.
Namespace DevExpress.Data

    Public Enum SummaryItemType
        Sum = 0
        Min = 1
        Max = 2
        Count = 3
        Average = 4
        Custom = 5
        None = 6
    End Enum

    Public Enum CustomSummaryProcess
        Start = 0
        Calculate = 1
        Finalize = 2
    End Enum

    Public Enum ColumnSortOrder
        None = 0
        Ascending = 1
        Descending = 2
    End Enum

    ''' <summary>
    ''' Unlike DevExpress's arguments, these carry no FieldValue, so a handler cannot read the
    ''' summed row's value from them.
    ''' </summary>
    Public Class CustomSummaryEventArgs
        Inherits EventArgs

        Public Sub New(summaryProcess As CustomSummaryProcess, item As Object, groupLevel As Integer, rowHandle As Integer)
            Me.SummaryProcess = summaryProcess
            Me.Item = item
            Me.GroupLevel = groupLevel
            Me.RowHandle = rowHandle
        End Sub

        Public ReadOnly Property SummaryProcess As CustomSummaryProcess
        Public ReadOnly Property Item As Object
        Public ReadOnly Property GroupLevel As Integer
        Public ReadOnly Property RowHandle As Integer
        Public Property TotalValue As Object
    End Class

End Namespace
