' Stand-in for DevExpress.XtraGrid.Views (DevExpress, a UI component library no registry serves):
' GridView holds the columns and options the forms set, reads and writes cells of the bound rows by
' row handle (the row's place in the bound list) and raises RowClick. The stand-in grid draws no
' group rows, so the custom-draw, row style and summary events exist but are never raised.
Imports System.ComponentModel
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.Utils.Drawing
Imports DevExpress.XtraGrid.Columns

Namespace DevExpress.XtraGrid.Views.Base

    Public Enum ScrollVisibility
        Never = 0
        Always = 1
        Auto = 2
    End Enum

    Public MustInherit Class BaseView
        Implements ISupportInitialize

        Private mGridControl As GridControl

        Public Property Name As String = ""

        ''' <summary>The control that shows this view; setting it also makes this view its MainView.</summary>
        Public Property GridControl As GridControl
            Get
                Return mGridControl
            End Get
            Set(value As GridControl)
                mGridControl = value
                If value IsNot Nothing AndAlso value.MainView IsNot Me Then value.MainView = Me
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RowGroupRowCellEventArgs
        Inherits EventArgs

        Public Sub New(cache As GraphicsCache, appearance As AppearanceObject, displayText As String, captionBounds As Rectangle)
            Me.Cache = cache
            Me.Appearance = appearance
            Me.DisplayText = displayText
            Me.CaptionBounds = captionBounds
        End Sub

        Public ReadOnly Property Cache As GraphicsCache
        Public ReadOnly Property Appearance As AppearanceObject
        Public ReadOnly Property DisplayText As String
        Public ReadOnly Property CaptionBounds As Rectangle
        Public Property Handled As Boolean
    End Class

End Namespace

Namespace DevExpress.XtraGrid.Views.Grid

    Public Enum GroupFooterShowMode
        Hidden = 0
        VisibleIfExpanded = 1
        VisibleAlways = 2
    End Enum

    Public Class GridOptionsBehavior
        Public Property AlignGroupSummaryInGroupRow As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowAddRows As DefaultBoolean = DefaultBoolean.Default
        Public Property AllowDeleteRows As DefaultBoolean = DefaultBoolean.Default
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
        Public Property KeepGroupExpandedOnSorting As Boolean = True
    End Class

    Public Class GridOptionsEditForm
        Public Property PopupEditFormWidth As Integer
    End Class

    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceFocusedRow As Boolean = True
    End Class

    Public Class GridOptionsView
        Public Property GroupFooterShowMode As GroupFooterShowMode = GroupFooterShowMode.VisibleIfExpanded
        Public Property ShowIndicator As Boolean = True
        Public Property ShowGroupPanel As Boolean = True
    End Class

    Public Class GridViewAppearances
        Public ReadOnly Property Row As New AppearanceObject()
        Public ReadOnly Property GroupRow As New AppearanceObject()
        Public ReadOnly Property GroupFooter As New AppearanceObject()
    End Class

    Public Class RowStyleEventArgs
        Inherits EventArgs

        Public Sub New(rowHandle As Integer)
            Me.RowHandle = rowHandle
        End Sub

        Public ReadOnly Property RowHandle As Integer
    End Class

    Public Class RowObjectCustomDrawEventArgs
        Inherits EventArgs

        Public Sub New(rowHandle As Integer, appearance As AppearanceObject)
            Me.RowHandle = rowHandle
            Me.Appearance = appearance
        End Sub

        Public ReadOnly Property RowHandle As Integer
        Public ReadOnly Property Appearance As AppearanceObject
    End Class

    ''' <summary>The mouse click on a row, with the row's handle.</summary>
    Public Class RowClickEventArgs
        Inherits MouseEventArgs

        Public Sub New(mouse As MouseEventArgs, rowHandle As Integer)
            MyBase.New(mouse.Button, mouse.Clicks, mouse.X, mouse.Y, mouse.Delta)
            Me.RowHandle = rowHandle
        End Sub

        Public ReadOnly Property RowHandle As Integer
    End Class

    Public Class GridView
        Inherits DevExpress.XtraGrid.Views.Base.BaseView

        Private mRowHeight As Integer = -1
        Private mVertScrollVisibility As DevExpress.XtraGrid.Views.Base.ScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Auto

        Public Event CustomSummaryCalculate(sender As Object, e As CustomSummaryEventArgs)
        Public Event RowStyle(sender As Object, e As RowStyleEventArgs)
        Public Event CustomDrawGroupRow(sender As Object, e As RowObjectCustomDrawEventArgs)
        Public Event CustomDrawGroupRowCell(sender As Object, e As DevExpress.XtraGrid.Views.Base.RowGroupRowCellEventArgs)
        Public Event RowClick(sender As Object, e As RowClickEventArgs)

        Public Sub New()
            AddHandler Appearance.Row.Changed, AddressOf LookChanged
        End Sub

        Public ReadOnly Property Columns As New GridColumnCollection()
        Public ReadOnly Property Appearance As New GridViewAppearances()
        ''' <summary>
        ''' Of the view's settings, only Columns, RowHeight, VertScrollVisibility and
        ''' Appearance.Row's font reach the drawn grid; these option objects, SortInfo,
        ''' GroupSummary, DetailHeight and IndicatorWidth are stored and never read, unlike
        ''' DevExpress, where they change how the grid looks and behaves.
        ''' </summary>
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior()
        Public ReadOnly Property OptionsEditForm As New GridOptionsEditForm()
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection()
        Public ReadOnly Property OptionsView As New GridOptionsView()
        Public ReadOnly Property SortInfo As New List(Of GridColumnSortInfo)()
        Public ReadOnly Property GroupSummary As New GridGroupSummaryItemCollection()
        Public Property DetailHeight As Integer
        Public Property IndicatorWidth As Integer = -1

        ''' <summary>The appearance the rows are painted with (the same settings as Appearance).</summary>
        Public ReadOnly Property PaintAppearance As GridViewAppearances
            Get
                Return Appearance
            End Get
        End Property

        ''' <summary>Height of each data row in pixels; -1 leaves the grid's own height.</summary>
        Public Property RowHeight As Integer
            Get
                Return mRowHeight
            End Get
            Set(value As Integer)
                mRowHeight = value
                LookChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ''' <summary>
        ''' Always acts like Auto here, because the grid's Both setting shows the vertical bar only
        ''' when the rows overflow.
        ''' </summary>
        Public Property VertScrollVisibility As DevExpress.XtraGrid.Views.Base.ScrollVisibility
            Get
                Return mVertScrollVisibility
            End Get
            Set(value As DevExpress.XtraGrid.Views.Base.ScrollVisibility)
                mVertScrollVisibility = value
                LookChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Private Sub LookChanged(sender As Object, e As EventArgs)
            If GridControl IsNot Nothing Then GridControl.ApplyLook()
        End Sub

        ''' <summary>Adds a shown column for each field of the bound list that no column names yet.</summary>
        Friend Sub AddDataFields(fields As PropertyDescriptorCollection)
            Dim nextIndex As Integer = 0
            For Each col As GridColumn In Columns
                If col.Visible Then nextIndex = Math.Max(nextIndex, col.VisibleIndex + 1)
            Next
            For Each field As PropertyDescriptor In fields
                If Columns(field.Name) Is Nothing Then
                    Columns.Add(New GridColumn With {.Name = "col" & field.Name, .FieldName = field.Name, .Visible = True, .VisibleIndex = nextIndex})
                    nextIndex += 1
                End If
            Next
        End Sub

        Friend Sub OnRowClick(e As RowClickEventArgs)
            RaiseEvent RowClick(Me, e)
        End Sub

        ''' <summary>Finds the bound row at rowHandle and its field; Nothing when either is missing.</summary>
        Private Function FindField(rowHandle As Integer, fieldName As String, ByRef row As Object) As PropertyDescriptor
            If GridControl Is Nothing OrElse GridControl.DataSource Is Nothing Then Return Nothing
            Dim list As IList = TryCast(ListBindingHelper.GetList(GridControl.DataSource), IList)
            ' A handle here is a plain position in the bound list and never changes with ordering,
            ' whereas DevExpress row handles follow the view's sorted order and are negative for
            ' group rows.
            If list Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= list.Count Then Return Nothing
            row = list(rowHandle)
            Return ListBindingHelper.GetListItemProperties(list).Find(fieldName, True)
        End Function

        ''' <summary>The value of fieldName in the row at rowHandle; Nothing for no such row or field.</summary>
        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            Dim row As Object = Nothing
            Dim field As PropertyDescriptor = FindField(rowHandle, fieldName, row)
            If field Is Nothing Then Return Nothing
            Return field.GetValue(row)
        End Function

        ''' <summary>Writes value into fieldName of the bound row at rowHandle (the data, not only the cell).</summary>
        Public Sub SetRowCellValue(rowHandle As Integer, fieldName As String, value As Object)
            Dim row As Object = Nothing
            Dim field As PropertyDescriptor = FindField(rowHandle, fieldName, row)
            ' No CellValueChanged event follows the write, unlike DevExpress's SetRowCellValue,
            ' and a missing row or field is skipped without an error.
            If field IsNot Nothing Then field.SetValue(row, value)
        End Sub

        Public Sub ClearSelection()
            If GridControl IsNot Nothing Then GridControl.ClearSelection()
        End Sub

        ' The stand-in grid shows no group rows, so the group members below find none.

        Public Function IsGroupRow(rowHandle As Integer) As Boolean
            Return False
        End Function

        Public Function GetGroupRowDisplayText(rowHandle As Integer) As String
            Return String.Empty
        End Function

        Public Function GetGroupSummaryValue(rowHandle As Integer, item As GridGroupSummaryItem) As Object
            Return Nothing
        End Function

        Public Function GetRowExpanded(rowHandle As Integer) As Boolean
            Return False
        End Function

        Public Sub SetRowExpanded(rowHandle As Integer, expanded As Boolean)
        End Sub

        Public Sub CollapseAllGroups()
        End Sub

        Public Sub CollapseGroupLevel(level As Integer)
        End Sub

        Public Sub UpdateGroupSummary()
        End Sub
    End Class

End Namespace
