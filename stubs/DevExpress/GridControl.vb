' Stand-in for DevExpress.XtraGrid (DevExpress, a UI component library no registry serves):
' GridControl shows its DataSource's rows in a DataGridView, one column for each shown GridColumn
' of its MainView whose FieldName is a field of the bound list, in VisibleIndex order.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace DevExpress.XtraGrid

    Public Enum ColumnFilterMode
        Value = 0
        DisplayText = 1
    End Enum

    Public Class GridLevelNode
        Public Property RelationName As String = ""
    End Class

    Public Class GridLevelTree
        Public ReadOnly Property Nodes As New List(Of GridLevelNode)()
    End Class

    Public Class GridControlNavigator
        Public Property Margin As Padding
    End Class

    Public Class GridGroupSummaryItem
        Public Sub New(summaryType As SummaryItemType, fieldName As String, showInGroupColumnFooter As GridColumn)
            Me.SummaryType = summaryType
            Me.FieldName = fieldName
            Me.ShowInGroupColumnFooter = showInGroupColumnFooter
        End Sub

        Public ReadOnly Property SummaryType As SummaryItemType
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property ShowInGroupColumnFooter As GridColumn
    End Class

    Public Class GridGroupSummaryItemCollection
        Inherits Collection(Of GridGroupSummaryItem)

        Public Overloads Function Add(summaryType As SummaryItemType, fieldName As String, showInGroupColumnFooter As GridColumn) As GridGroupSummaryItem
            Dim item As New GridGroupSummaryItem(summaryType, fieldName, showInGroupColumnFooter)
            Add(item)
            Return item
        End Function
    End Class

    Public Class GridControl
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly mGrid As New DataGridView()
        Private mDataSource As Object
        Private mMainView As BaseView
        Private mInitializing As Boolean

        Public Sub New()
            mGrid.Dock = DockStyle.Fill
            mGrid.AutoGenerateColumns = False
            ' Cells can never be edited here, whatever OptionsBehavior.Editable or ReadOnly says,
            ' whereas a DevExpress grid view is editable unless those settings turn editing off.
            mGrid.ReadOnly = True
            mGrid.AllowUserToAddRows = False
            mGrid.AllowUserToDeleteRows = False
            mGrid.RowHeadersVisible = False
            mGrid.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            mGrid.MultiSelect = False
            mGrid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
            AddHandler mGrid.CellMouseClick, AddressOf GridCellMouseClick
            Controls.Add(mGrid)
        End Sub

        ''' <summary>The list shown (a DataTable, DataView or any IList); the row handles index it.</summary>
        Public Property DataSource As Object
            Get
                Return mDataSource
            End Get
            Set(value As Object)
                If value Is mDataSource Then Return
                mDataSource = value
                ShowData()
            End Set
        End Property

        ''' <summary>Kept only: the stand-in shows the DataSource's own rows.</summary>
        Public Property DataMember As String = ""

        Public ReadOnly Property EmbeddedNavigator As New GridControlNavigator()
        Public ReadOnly Property LevelTree As New GridLevelTree()
        Public ReadOnly Property ViewCollection As New List(Of BaseView)()

        Public Property MainView As BaseView
            Get
                Return mMainView
            End Get
            Set(value As BaseView)
                If value Is mMainView Then Return
                mMainView = value
                If value IsNot Nothing Then value.GridControl = Me
                ShowData()
            End Set
        End Property

        ''' <summary>Shows the DataSource again, with the view's columns as they are now.</summary>
        Public Sub RefreshDataSource()
            ShowData()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            mInitializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            mInitializing = False
            ShowData()
        End Sub

        Friend Sub ClearSelection()
            mGrid.ClearSelection()
        End Sub

        Private Sub ShowData()
            If mInitializing Then Return
            Dim view As GridView = TryCast(mMainView, GridView)
            Dim firstShown As Integer = mGrid.FirstDisplayedScrollingRowIndex
            mGrid.DataSource = Nothing
            mGrid.Columns.Clear()
            If view Is Nothing OrElse mDataSource Is Nothing Then Return

            Dim fields As PropertyDescriptorCollection = ListBindingHelper.GetListItemProperties(mDataSource)
            ' Every field that no column names gets a new shown column on each refresh, even when
            ' the view already has columns; DevExpress creates columns by itself only for a view
            ' that has none.
            view.AddDataFields(fields)
            Dim shown = view.Columns.Where(Function(c) c.Visible AndAlso fields.Find(c.FieldName, True) IsNot Nothing).OrderBy(Function(c) c.VisibleIndex)
            For Each col As GridColumn In shown
                ' Width becomes a relative fill weight shared across the grid's width, and
                ' MaxWidth is ignored; a DevExpress column's Width is in pixels.
                Dim gridCol As New DataGridViewTextBoxColumn With {
                    .Name = col.Name,
                    .DataPropertyName = col.FieldName,
                    .HeaderText = If(String.IsNullOrEmpty(col.Caption), col.FieldName, col.Caption),
                    .MinimumWidth = Math.Max(col.MinWidth, 2),
                    .FillWeight = Math.Max(col.Width, 1)}
                If col.AppearanceCell.Options.UseFont Then gridCol.DefaultCellStyle.Font = col.AppearanceCell.Font
                Select Case col.AppearanceCell.TextOptions.HAlignment
                    Case HorzAlignment.Center : gridCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    Case HorzAlignment.Far : gridCol.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
                End Select
                mGrid.Columns.Add(gridCol)
            Next
            mGrid.DataSource = mDataSource
            ApplyLook()
            ' Showing the same rows again keeps them scrolled where they were.
            If firstShown > 0 AndAlso firstShown < mGrid.RowCount Then mGrid.FirstDisplayedScrollingRowIndex = firstShown
        End Sub

        ''' <summary>Takes the view's row font, row height and scroll bar setting.</summary>
        Friend Sub ApplyLook()
            Dim view As GridView = TryCast(mMainView, GridView)
            If view Is Nothing Then Return
            If view.Appearance.Row.Options.UseFont Then mGrid.DefaultCellStyle.Font = view.Appearance.Row.Font
            mGrid.ScrollBars = If(view.VertScrollVisibility = ScrollVisibility.Never, ScrollBars.Horizontal, ScrollBars.Both)
            If view.RowHeight > 0 Then
                mGrid.RowTemplate.Height = view.RowHeight
                For Each row As DataGridViewRow In mGrid.Rows
                    row.Height = view.RowHeight
                Next
            End If
        End Sub

        Private Sub GridCellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs)
            Dim view As GridView = TryCast(mMainView, GridView)
            If view IsNot Nothing AndAlso e.RowIndex >= 0 Then view.OnRowClick(New RowClickEventArgs(e, e.RowIndex))
        End Sub
    End Class

End Namespace
