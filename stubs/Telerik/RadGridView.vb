' Replacement of the used surface of Telerik's RadGridView (grid, rows, cells, formatting events),
' written from the AFIP forms that call it and built on a Windows Forms DataGridView. Not Telerik's code.
Imports System.Collections.ObjectModel
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    ''' <summary>A row of the grid: a data row, a summary row, or (in CellDoubleClick) the header row.</summary>
    Public Class GridViewRowInfo
        Friend ReadOnly Owner As RadGridView

        Friend Sub New(owner As RadGridView)
            Me.Owner = owner
        End Sub

        ''' <summary>The row's cells by column Name (or FieldName) or index.</summary>
        Public ReadOnly Property Cells As New GridViewCellInfoCollection(Me)

        ''' <summary>GridDataRowElement for data rows; the row's own type for the others.</summary>
        Public Overridable ReadOnly Property RowElementType As Type
            Get
                ' Rows other than data rows report their own row-info type here, not a visual
                ' element type such as Telerik's summary row element.
                Return Me.GetType()
            End Get
        End Property

        Friend Overridable Function GetValue(column As GridViewDataColumn) As Object
            Return Nothing
        End Function

        ''' <summary>The cell's text before the formatting events.</summary>
        Friend Overridable Function GetText(column As GridViewDataColumn) As String
            Return column.FormatValue(GetValue(column), column.FormatString)
        End Function
    End Class

    ''' <summary>A row bound to one item of the DataSource (a DataRowView or a list element).</summary>
    Public Class GridViewDataRowInfo
        Inherits GridViewRowInfo
        Public ReadOnly Property DataBoundItem As Object

        Friend Sub New(owner As RadGridView, item As Object)
            MyBase.New(owner)
            DataBoundItem = item
        End Sub

        Public Overrides ReadOnly Property RowElementType As Type
            Get
                Return GetType(GridDataRowElement)
            End Get
        End Property

        Friend Overrides Function GetValue(column As GridViewDataColumn) As Object
            Dim pd As PropertyDescriptor = Owner.FindProperty(column.FieldName)
            Return If(pd Is Nothing, Nothing, pd.GetValue(DataBoundItem))
        End Function

        Friend Overrides Function GetText(column As GridViewDataColumn) As String
            Dim command = TryCast(column, GridViewCommandColumn)
            If command IsNot Nothing Then Return If(command.Image Is Nothing, command.DefaultText, "")
            Return MyBase.GetText(column)
        End Function
    End Class

    ''' <summary>A bottom summary row: each column with a Sum item holds the sum of its data rows.</summary>
    Public Class GridViewSummaryRowInfo
        Inherits GridViewRowInfo
        Private ReadOnly items As New Dictionary(Of GridViewDataColumn, GridViewSummaryItem)
        Private ReadOnly sums As New Dictionary(Of GridViewDataColumn, Decimal)

        Friend Sub New(owner As RadGridView, rowItem As GridViewSummaryRowItem, rows As IEnumerable(Of GridViewRowInfo))
            MyBase.New(owner)
            For Each item As GridViewSummaryItem In rowItem
                Dim column As GridViewDataColumn = owner.FindColumn(item.Name)
                ' Only Sum items get a value. Count, Avg, Min, Max and other aggregates leave the
                ' cell empty, where Telerik computes them.
                If column Is Nothing OrElse item.Aggregate <> GridAggregateFunction.Sum Then Continue For
                items(column) = item
                Dim sum As Decimal = 0
                For Each row As GridViewRowInfo In rows
                    Dim value As Object = row.GetValue(column)
                    If value IsNot Nothing AndAlso value IsNot DBNull.Value Then sum += Convert.ToDecimal(value)
                Next
                sums(column) = sum
            Next
        End Sub

        Friend Overrides Function GetValue(column As GridViewDataColumn) As Object
            Dim sum As Decimal
            Return If(sums.TryGetValue(column, sum), CObj(sum), Nothing)
        End Function

        Friend Overrides Function GetText(column As GridViewDataColumn) As String
            Dim item As GridViewSummaryItem = Nothing
            If Not items.TryGetValue(column, item) Then Return ""
            Return column.FormatValue(sums(column), item.FormatString)
        End Function
    End Class

    Public Class GridViewCellInfo
        Public ReadOnly Property ColumnInfo As GridViewDataColumn
        Public ReadOnly Property RowInfo As GridViewRowInfo

        Friend Sub New(row As GridViewRowInfo, column As GridViewDataColumn)
            RowInfo = row
            ColumnInfo = column
        End Sub

        ''' <summary>The bound (unformatted) value.</summary>
        Public ReadOnly Property Value As Object
            Get
                Return RowInfo.GetValue(ColumnInfo)
            End Get
        End Property
    End Class

    Public Class GridViewCellInfoCollection
        Private ReadOnly row As GridViewRowInfo

        Friend Sub New(row As GridViewRowInfo)
            Me.row = row
        End Sub

        Default Public ReadOnly Property Item(name As String) As GridViewCellInfo
            Get
                Dim column As GridViewDataColumn = row.Owner.FindColumn(name)
                If column Is Nothing Then Throw New ArgumentException("No column named " & name, NameOf(name))
                Return New GridViewCellInfo(row, column)
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As GridViewCellInfo
            Get
                Return New GridViewCellInfo(row, row.Owner.MasterTemplate.Columns(index))
            End Get
        End Property
    End Class

    ''' <summary>The data rows; Clear empties the grid.</summary>
    Public Class GridViewRowCollection
        Inherits Collection(Of GridViewRowInfo)
        Private ReadOnly owner As RadGridView

        Friend Sub New(owner As RadGridView)
            Me.owner = owner
        End Sub

        ''' <summary>
        ''' Only Clear refreshes the inner grid. Add, Insert and Remove change the collection but
        ''' the view keeps its old rows until the next Bind or Clear, whereas Telerik shows row
        ''' changes at once.
        ''' </summary>
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            owner.ShowRows()
        End Sub
    End Class

    ''' <summary>A cell as a formatting handler sees it; what the handler sets is what the cell shows.</summary>
    Public Class GridCellElement
        Public ReadOnly Property ColumnInfo As GridViewDataColumn
        Public ReadOnly Property RowInfo As GridViewRowInfo
        Public Property Text As String
        Public Property ToolTipText As String = ""
        Public Property TextAlignment As ContentAlignment
        Public Property Font As Font

        Friend Sub New(row As GridViewRowInfo, column As GridViewDataColumn, font As Font)
            RowInfo = row
            ColumnInfo = column
            Text = row.GetText(column)
            TextAlignment = column.TextAlignment
            Me.Font = font
        End Sub
    End Class

    Public Class CellFormattingEventArgs
        Inherits EventArgs
        Public ReadOnly Property CellElement As GridCellElement

        Friend Sub New(cell As GridCellElement)
            CellElement = cell
        End Sub

        Public ReadOnly Property Row As GridViewRowInfo
            Get
                Return CellElement.RowInfo
            End Get
        End Property
    End Class

    Public Class GridViewCellEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As GridViewRowInfo
        Public ReadOnly Property Column As GridViewDataColumn

        Friend Sub New(row As GridViewRowInfo, column As GridViewDataColumn)
            Me.Row = row
            Me.Column = column
        End Sub
    End Class

    ''' <summary>
    ''' The grid: shows DataSource (a DataTable or a list) in MasterTemplate.Columns by FieldName,
    ''' sorted by SortDescriptors, with the summary rows last. Rows are drawn by an inner,
    ''' read-only DataGridView; every cell's text passes ViewCellFormatting and, for data rows,
    ''' CellFormatting.
    ''' </summary>
    Public Class RadGridView
        Inherits Control
        Implements ISupportInitialize

        Private ReadOnly grid As New DataGridView()
        Private ReadOnly tips As New ToolTip With {.ShowAlways = True}
        Private ReadOnly properties As New Dictionary(Of String, PropertyDescriptor)(StringComparer.OrdinalIgnoreCase)
        Private summaryRows As New List(Of GridViewSummaryRowInfo)
        Private initializing As Boolean
        Private _dataSource As Object
        Private _autoSizeRows As Boolean

        Public Event CellFormatting(sender As Object, e As CellFormattingEventArgs)
        Public Event ViewCellFormatting(sender As Object, e As CellFormattingEventArgs)
        Public Event CellDoubleClick(sender As Object, e As GridViewCellEventArgs)
        ''' <summary>A button of a GridViewCommandColumn was clicked; e is a GridViewCellEventArgs.</summary>
        Public Event CommandCellClick As EventHandler

        Public ReadOnly Property MasterTemplate As New MasterGridViewTemplate
        Public ReadOnly Property Rows As GridViewRowCollection
        ''' <summary>
        ''' ReadOnly defaults to True and is never read. The inner grid is always read-only, unlike
        ''' Telerik, where ReadOnly defaults to False and cells can then be edited.
        ''' </summary>
        Public Property [ReadOnly] As Boolean = True
        ''' <summary>
        ''' ShowGroupPanel is stored but never read, so no group panel is ever drawn, whereas
        ''' Telerik shows one when it is True.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean = True

        Public Sub New()
            Rows = New GridViewRowCollection(Me)
            grid.Dock = DockStyle.Fill
            grid.ReadOnly = True
            grid.AllowUserToAddRows = False
            grid.AllowUserToDeleteRows = False
            grid.BackgroundColor = SystemColors.Window
            grid.RowHeadersWidth = 24
            grid.ShowCellToolTips = False
            Controls.Add(grid)
            AddHandler grid.CellFormatting, AddressOf Grid_CellFormatting
            AddHandler grid.CellPainting, AddressOf Grid_CellPainting
            AddHandler grid.CellClick, AddressOf Grid_CellClick
            AddHandler grid.CellMouseEnter, AddressOf Grid_CellMouseEnter
            AddHandler grid.MouseDoubleClick, AddressOf Grid_MouseDoubleClick
            AddHandler grid.ColumnWidthChanged, Sub() FitRowHeights()
            AddHandler grid.Resize, Sub() FillColumns()
            ApplyOptions()
        End Sub

        Public Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                _dataSource = value
                Bind()
            End Set
        End Property

        Public Property AutoGenerateColumns As Boolean
            Get
                Return MasterTemplate.AutoGenerateColumns
            End Get
            Set(value As Boolean)
                MasterTemplate.AutoGenerateColumns = value
            End Set
        End Property

        Public Property AutoSizeColumnsMode As GridViewAutoSizeColumnsMode
            Get
                Return MasterTemplate.AutoSizeColumnsMode
            End Get
            Set(value As GridViewAutoSizeColumnsMode)
                MasterTemplate.AutoSizeColumnsMode = value
                ApplyOptions()
            End Set
        End Property

        Public Property EnableAlternatingRowColor As Boolean
            Get
                Return MasterTemplate.EnableAlternatingRowColor
            End Get
            Set(value As Boolean)
                MasterTemplate.EnableAlternatingRowColor = value
                ApplyOptions()
            End Set
        End Property

        ''' <summary>Rows grow to fit wrapped text.</summary>
        Public Property AutoSizeRows As Boolean
            Get
                Return _autoSizeRows
            End Get
            Set(value As Boolean)
                _autoSizeRows = value
                ApplyOptions()
            End Set
        End Property

        ''' <summary>The selected data rows, top first.</summary>
        Public ReadOnly Property SelectedRows As IList(Of GridViewRowInfo)
            Get
                Dim indexes As New SortedSet(Of Integer)
                For Each r As DataGridViewRow In grid.SelectedRows
                    indexes.Add(r.Index)
                Next
                For Each c As DataGridViewCell In grid.SelectedCells
                    indexes.Add(c.RowIndex)
                Next
                Return indexes.Select(Function(i) TryCast(grid.Rows(i).Tag, GridViewDataRowInfo)).
                    Where(Function(r) r IsNot Nothing).Cast(Of GridViewRowInfo)().ToList()
            End Get
        End Property

        ''' <summary>Sizes each column to its content (as fill weights in Fill mode).</summary>
        Public Sub BestFitColumns()
            For Each column As DataGridViewColumn In grid.Columns
                If column.Resizable = DataGridViewTriState.False Then Continue For
                Dim width As Integer = column.GetPreferredWidth(DataGridViewAutoSizeColumnMode.AllCells, True)
                column.FillWeight = Math.Max(1, width)
                If AutoSizeColumnsMode <> GridViewAutoSizeColumnsMode.Fill Then column.Width = Math.Max(column.MinimumWidth, width)
            Next
            FillColumns()
        End Sub

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then tips.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            initializing = True
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            initializing = False
            ApplyOptions()
            Bind()
        End Sub

        Friend Function FindColumn(name As String) As GridViewDataColumn
            Dim columns As List(Of GridViewDataColumn) = MasterTemplate.Columns
            Return If(columns.FirstOrDefault(Function(c) String.Equals(c.Name, name, StringComparison.OrdinalIgnoreCase)),
                      columns.FirstOrDefault(Function(c) String.Equals(c.FieldName, name, StringComparison.OrdinalIgnoreCase)))
        End Function

        Friend Function FindProperty(fieldName As String) As PropertyDescriptor
            Dim pd As PropertyDescriptor = Nothing
            properties.TryGetValue(If(fieldName, ""), pd)
            Return pd
        End Function

        ''' <summary>The summary rows as last shown (for the export).</summary>
        Friend ReadOnly Property SummaryRowInfos As IList(Of GridViewSummaryRowInfo)
            Get
                Return summaryRows
            End Get
        End Property

        ''' <summary>Reads DataSource into Rows (generating columns if asked), sorts them and shows them.</summary>
        Private Sub Bind()
            If initializing Then Return
            Dim template As MasterGridViewTemplate = MasterTemplate
            properties.Clear()
            template.Columns.RemoveAll(Function(c) c.AutoGenerated)
            If _dataSource IsNot Nothing Then
                For Each pd As PropertyDescriptor In ListBindingHelper.GetListItemProperties(_dataSource)
                    properties(pd.Name) = pd
                    If template.AutoGenerateColumns AndAlso FindColumn(pd.Name) Is Nothing Then
                        template.Columns.Add(New GridViewTextBoxColumn With {.Name = pd.Name, .FieldName = pd.Name,
                            .HeaderText = pd.Name, .DataType = pd.PropertyType, .AutoGenerated = True})
                    End If
                Next
            End If
            BuildColumns()
            Rows.Clear()
            Dim list = TryCast(If(_dataSource Is Nothing, Nothing, ListBindingHelper.GetList(_dataSource)), IEnumerable)
            If list IsNot Nothing Then
                Dim items As IEnumerable(Of GridViewRowInfo) = list.Cast(Of Object)().Select(Function(o) New GridViewDataRowInfo(Me, o))
                For Each row As GridViewRowInfo In items.OrderBy(Function(r) r, Comparer(Of GridViewRowInfo).Create(AddressOf CompareRows)).ToList()
                    Rows.Add(row)
                Next
                ShowRows()
            End If
        End Sub

        Private Function CompareRows(a As GridViewRowInfo, b As GridViewRowInfo) As Integer
            ' Rows are sorted only in Bind, so changing SortDescriptors later has no effect until
            ' DataSource is set again or EndInit runs, while Telerik re-sorts when the descriptors
            ' change.
            For Each sort As Data.SortDescriptor In MasterTemplate.SortDescriptors
                Dim column As GridViewDataColumn = FindColumn(sort.PropertyName)
                If column Is Nothing Then Continue For
                Dim x As Object = a.GetValue(column), y As Object = b.GetValue(column)
                If x Is DBNull.Value Then x = Nothing
                If y Is DBNull.Value Then y = Nothing
                Dim result As Integer = Comparer.Default.Compare(x, y)
                If column.SortOrder = RadSortOrder.Descending Then result = -result
                If result <> 0 Then Return result
            Next
            Return 0
        End Function

        Private Sub BuildColumns()
            grid.Rows.Clear()
            grid.Columns.Clear()
            For Each column As GridViewDataColumn In MasterTemplate.Columns
                Dim view As DataGridViewColumn
                If TypeOf column Is GridViewCommandColumn Then view = New DataGridViewButtonColumn() Else view = New DataGridViewTextBoxColumn()
                view.Name = column.Name
                view.HeaderText = column.HeaderText
                view.Width = Math.Max(view.MinimumWidth, column.Width)
                view.FillWeight = Math.Max(1, column.Width)
                ' Every column is NotSortable, so clicking a header never sorts, unlike Telerik,
                ' where header-click sorting is on by default.
                view.SortMode = DataGridViewColumnSortMode.NotSortable
                view.DefaultCellStyle.Alignment = CType(column.TextAlignment, DataGridViewContentAlignment)
                If column.WrapText Then view.DefaultCellStyle.WrapMode = DataGridViewTriState.True
                If Not column.AllowResize Then view.Resizable = DataGridViewTriState.False
                view.Tag = column
                grid.Columns.Add(view)
                If column.IsPinned AndAlso column.PinPosition = PinnedColumnPosition.Left Then view.Frozen = True
            Next
            FillColumns()
        End Sub

        ''' <summary>Recomputes the summary rows and fills the inner grid with Rows and them.</summary>
        Friend Sub ShowRows()
            summaryRows = MasterTemplate.SummaryRowsBottom.Select(Function(s) New GridViewSummaryRowInfo(Me, s, Rows)).ToList()
            grid.Rows.Clear()
            If grid.Columns.Count = 0 Then Return
            For Each row As GridViewRowInfo In Rows.Concat(summaryRows)
                Dim view As New DataGridViewRow()
                view.CreateCells(grid)
                view.Tag = row
                For i As Integer = 0 To grid.Columns.Count - 1
                    view.Cells(i).Value = row.GetText(CType(grid.Columns(i).Tag, GridViewDataColumn))
                Next
                grid.Rows.Add(view)
            Next
            FitRowHeights()
            FillColumns()
        End Sub

        ''' <summary>With AutoSizeRows, each row grows to the height of its wrapped (WrapText) cells.</summary>
        Private Sub FitRowHeights()
            If Not _autoSizeRows Then Return
            For Each view As DataGridViewRow In grid.Rows
                Dim height As Integer = grid.RowTemplate.Height
                For Each column As DataGridViewColumn In grid.Columns
                    If Not CType(column.Tag, GridViewDataColumn).WrapText Then Continue For
                    Dim size As Size = TextRenderer.MeasureText(CStr(view.Cells(column.Index).Value), If(column.InheritedStyle.Font, Font),
                        New Size(Math.Max(1, column.Width - 6), 0), TextFormatFlags.WordBreak)
                    height = Math.Max(height, size.Height + 6)
                Next
                If view.Height <> height Then view.Height = height
            Next
        End Sub

        ''' <summary>
        ''' Fill mode: the resizable columns share the width left beside the fixed ones in
        ''' proportion to their FillWeight (their designer or best-fit width). Done here rather
        ''' than by the DataGridView's own Fill mode, which Mono does not lay out.
        ''' </summary>
        Private Sub FillColumns()
            If AutoSizeColumnsMode <> GridViewAutoSizeColumnsMode.Fill Then Return
            Dim resizable As List(Of DataGridViewColumn) = grid.Columns.Cast(Of DataGridViewColumn)().Where(Function(c) c.Resizable <> DataGridViewTriState.False).ToList()
            Dim scrolls As Boolean = grid.Rows.GetRowsHeight(DataGridViewElementStates.Visible) + grid.ColumnHeadersHeight > grid.ClientSize.Height - 2
            Dim available As Integer = grid.ClientSize.Width - If(scrolls, SystemInformation.VerticalScrollBarWidth, 0) - 3 - If(grid.RowHeadersVisible, grid.RowHeadersWidth, 0) -
                grid.Columns.Cast(Of DataGridViewColumn)().Except(resizable).Sum(Function(c) c.Width)
            Dim total As Single = resizable.Sum(Function(c) c.FillWeight)
            For Each column As DataGridViewColumn In resizable
                column.Width = Math.Max(column.MinimumWidth, CInt(Math.Floor(available * column.FillWeight / total)))
            Next
        End Sub

        Private Sub ApplyOptions()
            Dim template As MasterGridViewTemplate = MasterTemplate
            FillColumns()
            grid.AlternatingRowsDefaultCellStyle.BackColor = If(template.EnableAlternatingRowColor, Color.FromArgb(234, 240, 248), Color.Empty)
            grid.MultiSelect = template.MultiSelect
            grid.SelectionMode = If(template.SelectionMode = GridViewSelectionMode.CellSelect,
                DataGridViewSelectionMode.CellSelect, DataGridViewSelectionMode.FullRowSelect)
            grid.RowHeadersVisible = template.ShowRowHeaderColumn
            grid.AllowUserToOrderColumns = template.AllowColumnReorder
            grid.AllowUserToResizeRows = template.AllowRowResize
            FitRowHeights()
        End Sub

        Private Function RowAt(index As Integer) As GridViewRowInfo
            Return If(index < 0, New GridViewRowInfo(Me), CType(grid.Rows(index).Tag, GridViewRowInfo))
        End Function

        ''' <summary>Runs the formatting events on one cell and shows what the handlers left.</summary>
        Private Function FormatCell(rowIndex As Integer, columnIndex As Integer, font As Font) As GridCellElement
            Dim row As GridViewRowInfo = RowAt(rowIndex)
            Dim cell As New GridCellElement(row, CType(grid.Columns(columnIndex).Tag, GridViewDataColumn), font)
            Dim args As New CellFormattingEventArgs(cell)
            RaiseEvent ViewCellFormatting(Me, args)
            If TypeOf row Is GridViewDataRowInfo Then RaiseEvent CellFormatting(Me, args)
            Return cell
        End Function

        Private Sub Grid_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            ' Header cells (row index below zero) get no formatting events here, whereas Telerik
            ' raises ViewCellFormatting for header cells too.
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim cell As GridCellElement = FormatCell(e.RowIndex, e.ColumnIndex, If(e.CellStyle.Font, Font))
            e.Value = cell.Text
            e.FormattingApplied = True
            e.CellStyle.Alignment = CType(cell.TextAlignment, DataGridViewContentAlignment)
            If cell.Font IsNot Nothing Then e.CellStyle.Font = cell.Font
            If TypeOf cell.RowInfo Is GridViewSummaryRowInfo Then e.CellStyle.BackColor = SystemColors.Control
        End Sub

        ''' <summary>The tooltip is the ToolTipText the formatting handlers give the cell under the mouse.</summary>
        Private Sub Grid_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs)
            Dim text As String = ""
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 Then text = FormatCell(e.RowIndex, e.ColumnIndex, Font).ToolTipText
            tips.SetToolTip(grid, text)
        End Sub

        ''' <summary>
        ''' WrapText cells: text drawn word-wrapped. Command cells: a button (with the column's
        ''' Image) on data rows, empty on summary rows.
        ''' </summary>
        Private Sub Grid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim command = TryCast(grid.Columns(e.ColumnIndex).Tag, GridViewCommandColumn)
            If command Is Nothing Then
                If Not CType(grid.Columns(e.ColumnIndex).Tag, GridViewDataColumn).WrapText Then Return
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
                Dim selected As Boolean = (e.State And DataGridViewElementStates.Selected) <> 0
                TextRenderer.DrawText(e.Graphics, CStr(e.FormattedValue), e.CellStyle.Font, Rectangle.Inflate(e.CellBounds, -3, -3),
                    If(selected, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor), TextFormatFlags.WordBreak Or TextFormatFlags.VerticalCenter)
                e.Handled = True
                Return
            End If
            If Not TypeOf RowAt(e.RowIndex) Is GridViewDataRowInfo Then
                e.PaintBackground(e.ClipBounds, False)
            Else
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
                If command.Image IsNot Nothing Then
                    Dim size As Size = command.Image.Size
                    Dim bounds As Rectangle = e.CellBounds
                    e.Graphics.DrawImage(command.Image, bounds.X + (bounds.Width - size.Width) \ 2, bounds.Y + (bounds.Height - size.Height) \ 2, size.Width, size.Height)
                End If
            End If
            e.Handled = True
        End Sub

        Private Sub Grid_CellClick(sender As Object, e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim command = TryCast(grid.Columns(e.ColumnIndex).Tag, GridViewCommandColumn)
            Dim row As GridViewRowInfo = RowAt(e.RowIndex)
            If command IsNot Nothing AndAlso TypeOf row Is GridViewDataRowInfo Then
                ' The clicked row becomes the selected one (Mono does not select on a button cell).
                If Not grid.Rows(e.RowIndex).Selected Then
                    grid.ClearSelection()
                    grid.Rows(e.RowIndex).Selected = True
                End If
                RaiseEvent CommandCellClick(Me, New GridViewCellEventArgs(row, command))
            End If
        End Sub

        ''' <summary>MouseDoubleClick first, then CellDoubleClick for the cell or header under the mouse.</summary>
        Private Sub Grid_MouseDoubleClick(sender As Object, e As MouseEventArgs)
            OnMouseDoubleClick(e)
            Dim hit As DataGridView.HitTestInfo = grid.HitTest(e.X, e.Y)
            If hit.ColumnIndex < 0 Then Return
            If hit.Type = DataGridViewHitTestType.Cell OrElse hit.Type = DataGridViewHitTestType.ColumnHeader Then
                ' For a header double-click the row is a fresh plain GridViewRowInfo whose values
                ' are all Nothing, not Telerik's table header row info, so a type check for the
                ' header row will not match.
                RaiseEvent CellDoubleClick(Me, New GridViewCellEventArgs(RowAt(hit.RowIndex), CType(grid.Columns(hit.ColumnIndex).Tag, GridViewDataColumn)))
            End If
        End Sub
    End Class

End Namespace
