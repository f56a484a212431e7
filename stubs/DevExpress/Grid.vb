' Stands in for DevExpress.XtraGrid: a DataGridView with a strip of filter boxes above it and a summary strip below it.
Namespace DevExpress.XtraGrid
    Public Class GridColumnSummaryItem
        Public Property FieldName As String
        Public Property SummaryType As SummaryItemType
    End Class

    Public Class GridControl
        Inherits UserControl
        Implements ISupportInitialize
        Friend ReadOnly Grid As New DataGridView With {.Name = "Rows", .Dock = DockStyle.Fill, .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
            .RowHeadersVisible = False, .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .MultiSelect = False, .BackgroundColor = SystemColors.Window}
        Private ReadOnly filter As New Panel With {.Name = "FilterRow", .Dock = DockStyle.Top, .Height = 22}
        Private ReadOnly footer As New Panel With {.Name = "Footer", .Dock = DockStyle.Bottom, .Height = 20}
        Private source As Object
        Private pending As Boolean
        Public Event DataSourceChanged As EventHandler
        Public Property MainView As Views.Base.BaseView
        Public Property MenuManager As Object
        Public ReadOnly Property ViewCollection As New List(Of Views.Base.BaseView)
        Public ReadOnly Property RepositoryItems As New RepositoryItemCollection

        Public Sub New()
            Controls.AddRange({Grid, filter, footer})
            AddHandler Grid.ColumnWidthChanged, Sub() Align()
            AddHandler Grid.Scroll, Sub() Align()
        End Sub

        Public Property DataSource As Object
            Get
                Return source
            End Get
            Set(value As Object)
                If value Is source Then Return
                source = value
                pending = True
                RefreshDataSource()
            End Set
        End Property

        ' Columns come from the public properties of the first item and are kept.
        Public Sub RefreshDataSource()
            Dim cols = CType(MainView, Views.Grid.GridView).Columns
            ' DataSourceChanged is held back while no columns exist, as with an empty list, and
            ' the first later refresh that finds columns raises it; DevExpress raises it as soon
            ' as the DataSource is set.
            If cols.Count = 0 AndAlso source IsNot Nothing Then
                For Each o In CType(source, IEnumerable)
                    For Each p As PropertyDescriptor In TypeDescriptor.GetProperties(o)
                        cols.Add(New GridColumn With {.FieldName = p.Name, .Prop = p})
                    Next
                    Exit For
                Next
            End If
            If pending AndAlso cols.Count > 0 Then
                pending = False
                RaiseEvent DataSourceChanged(Me, EventArgs.Empty)
            End If
            Fill()
        End Sub

        ' Shows the filtered, sorted items: rows already shown in that order are kept.
        Friend Sub Fill()
            Dim v As Views.Grid.GridView = MainView
            If Grid.Columns.Count = 0 Then
                For Each c In v.Columns
                    Dim dc As DataGridViewColumn = New DataGridViewTextBoxColumn
                    If GetType(Image).IsAssignableFrom(c.Prop.PropertyType) Then dc = New DataGridViewImageColumn : dc.DefaultCellStyle.NullValue = Nothing
                    dc.Name = c.FieldName
                    dc.HeaderText = c.FieldName
                    Grid.Columns.Add(dc)
                    Dim t As New TextBox With {.Name = "Filter" & c.FieldName, .Tag = c, .Enabled = TypeOf dc Is DataGridViewTextBoxColumn}
                    AddHandler t.TextChanged, Sub() Fill()
                    filter.Controls.Add(t)
                Next
            End If
            filter.Visible = v.OptionsView.ShowAutoFilterRow
            footer.Visible = v.OptionsView.ShowFooter
            Grid.ReadOnly = v.OptionsBehavior.ReadOnly OrElse Not v.OptionsBehavior.Editable
            For Each c In v.Columns
                Grid.Columns(c.FieldName).DefaultCellStyle.Format = c.Format()
                Dim pe = TryCast(c.ColumnEdit, RepositoryItemPictureEdit)
                ' Squeeze falls back to Zoom, so small pictures are enlarged, where DevExpress
                ' draws them at their own size.
                If pe IsNot Nothing Then CType(Grid.Columns(c.FieldName), DataGridViewImageColumn).ImageLayout =
                    {DataGridViewImageCellLayout.Normal, DataGridViewImageCellLayout.Stretch, DataGridViewImageCellLayout.Zoom, DataGridViewImageCellLayout.Zoom}(pe.SizeMode)
            Next
            Dim items As New List(Of Object)
            If source IsNot Nothing Then
                For Each o In CType(source, IEnumerable)
                    If filter.Controls.Cast(Of Control).All(Function(t) t.Text = "" OrElse CType(t.Tag, GridColumn).Match(o, t.Text)) Then items.Add(o)
                Next
            End If
            ' Only the first column with a sort order counts, where DevExpress sorts by every
            ' sorted column in turn.
            Dim s = v.Columns.Find(Function(c) c.SortOrder <> ColumnSortOrder.None)
            If s IsNot Nothing Then items = If(s.SortOrder = ColumnSortOrder.Ascending, items.OrderBy(Function(o) s.Prop.GetValue(o)), items.OrderByDescending(Function(o) s.Prop.GetValue(o))).ToList()
            Dim k = 0
            While k < items.Count AndAlso k < Grid.Rows.Count AndAlso Grid.Rows(k).Tag Is items(k)
                k += 1
            End While
            While Grid.Rows.Count > k
                Grid.Rows.RemoveAt(Grid.Rows.Count - 1)
            End While
            For Each o In items.Skip(k)
                Grid.Rows(Grid.Rows.Add(v.Columns.Select(Function(c) c.Prop.GetValue(o)).ToArray())).Tag = o
            Next
            While footer.Controls.Count > 0
                footer.Controls(0).Dispose()
            End While
            For Each c In v.Columns
                If c.SummaryItem.SummaryType = SummaryItemType.Count Then footer.Controls.Add(New Label With {.Name = "Summary" & c.FieldName, .Tag = c, .Text = items.Count.ToString()})
            Next
            Align()
        End Sub

        ' Puts each filter box and summary label under its column.
        Private Sub Align()
            Dim x = 1 - Grid.HorizontalScrollingOffset
            For Each dc As DataGridViewColumn In Grid.Columns
                For Each c In filter.Controls.Cast(Of Control).Concat(footer.Controls.Cast(Of Control))
                    If CType(c.Tag, GridColumn).FieldName = dc.Name Then c.SetBounds(x, 0, dc.Width, 20)
                Next
                x += dc.Width
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Fill()
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns
    Public Enum AutoFilterCondition
        [Default]
        Contains
    End Enum

    Public Class OptionsColumnFilter
        Public Property AutoFilterCondition As AutoFilterCondition
    End Class

    Public Class GridColumn
        Friend Prop As PropertyDescriptor
        Public Property FieldName As String
        Public Property ColumnEdit As RepositoryItem
        Public Property SortOrder As ColumnSortOrder
        Public ReadOnly Property OptionsFilter As New OptionsColumnFilter
        Public ReadOnly Property DisplayFormat As New DevExpress.Utils.FormatInfo
        Public ReadOnly Property SummaryItem As New GridColumnSummaryItem

        Friend Function Format() As String
            Return If(DisplayFormat.FormatType = DevExpress.Utils.FormatType.None, "", DisplayFormat.FormatString)
        End Function

        ' Whether the item's displayed value passes the filter text.
        Friend Function Match(item As Object, text As String) As Boolean
            Dim v = Prop.GetValue(item)
            Dim s = If(Format() <> "" AndAlso TypeOf v Is IFormattable, CType(v, IFormattable).ToString(Format(), Nothing), Convert.ToString(v))
            If OptionsFilter.AutoFilterCondition = AutoFilterCondition.Contains Then Return s.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0
            Return s.StartsWith(text, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    Public Class GridColumnCollection
        Inherits List(Of GridColumn)

        Default Public Overloads ReadOnly Property Item(fieldName As String) As GridColumn
            Get
                Return Find(Function(c) c.FieldName = fieldName)
            End Get
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize
        Public Property GridControl As GridControl
        Public Property Name As String

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
        Public Property [ReadOnly] As Boolean
    End Class

    Public Class GridOptionsView
        Public Property ShowAutoFilterRow As Boolean
        ''' <summary>
        ''' This is only stored, and no group panel is ever drawn, though DevExpress shows one by
        ''' default.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean = True
        Public Property ShowFooter As Boolean
    End Class

    Public Class GridView
        Inherits Base.BaseView
        Public ReadOnly Property Columns As New GridColumnCollection
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior
        Public ReadOnly Property OptionsView As New GridOptionsView

        Public Sub BeginSort()
        End Sub

        Public Sub EndSort()
            GridControl.Fill()
        End Sub

        ''' <summary>
        ''' The rows stay in their old order until the next Fill, such as the one that EndSort runs;
        ''' DevExpress re-sorts at once.
        ''' </summary>
        Public Sub ClearSorting()
            For Each c In Columns
                c.SortOrder = ColumnSortOrder.None
            Next
        End Sub

        Public Sub BestFitColumns()
            GridControl.Grid.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.AllCells)
        End Sub

        Public Function GetFocusedRowCellValue(fieldName As String) As Object
            Dim r = GridControl.Grid.CurrentRow
            Return If(r Is Nothing, Nothing, Columns(fieldName)?.Prop.GetValue(r.Tag))
        End Function
    End Class
End Namespace
