' Stand-in for the DataGridViewAutoFilter column header cell, outside code that no registry
' serves. Each part that puts it on its grids links this file, so the class sits in the part's
' root namespace. The header draws a drop-down button; a click on it lists "(All)", "(Blanks)",
' "(NonBlanks)" and the column's distinct values, and the choice filters the grid's bound data
' (the DataView or IBindingListView behind the grid); the filters of all columns combine.
' RemoveFilter clears them.
Imports System.ComponentModel

''' <summary>
''' Unlike the library's cell, this one has no settable properties for turning filtering or
''' automatic sorting off or for the drop-down's line count, and no shared method reporting the
''' filter status; every such instance always filters and sorts.
''' </summary>
Public Class DataGridViewAutoFilterColumnHeaderCell
    Inherits System.Windows.Forms.DataGridViewColumnHeaderCell

    Private Const AllItem As String = "(All)"
    Private Const BlanksItem As String = "(Blanks)"
    Private Const NonBlanksItem As String = "(NonBlanks)"

    ' This column's part of the row filter, "" when the column shows every row.
    Private FilterExpression As String = ""
    Private WithEvents DropDown As System.Windows.Forms.ListBox
    Private ReadOnly Choices As New Dictionary(Of String, String)

    Public Sub New()
    End Sub

    ' Takes over what the column's previous header cell showed.
    Public Sub New(oldHeaderCell As System.Windows.Forms.DataGridViewColumnHeaderCell)
        ContextMenuStrip = oldHeaderCell.ContextMenuStrip
        ErrorText = oldHeaderCell.ErrorText
        Tag = oldHeaderCell.Tag
        ToolTipText = oldHeaderCell.ToolTipText
        Value = oldHeaderCell.Value
        ValueType = oldHeaderCell.ValueType
        If oldHeaderCell.HasStyle Then Style = oldHeaderCell.Style
    End Sub

    Public Overrides Function Clone() As Object
        Dim copy = DirectCast(MyBase.Clone(), DataGridViewAutoFilterColumnHeaderCell)
        copy.FilterExpression = FilterExpression
        Return copy
    End Function

    ' The grid whose header clicks this cell answers: a click on the button opens the list, a
    ' click elsewhere on the header sorts the column.
    Private WithEvents Grid As DataGridView

    Private Sub Attach()
        If Grid Is DataGridView Then Return
        Grid = DataGridView
        If OwningColumn IsNot Nothing AndAlso OwningColumn.SortMode = DataGridViewColumnSortMode.Automatic Then
            OwningColumn.SortMode = DataGridViewColumnSortMode.Programmatic
        End If
    End Sub

    Protected Overrides Sub OnDataGridViewChanged()
        MyBase.OnDataGridViewChanged()
        Attach()
    End Sub

    Private Function ButtonBounds(cellSize As Size) As Rectangle
        Dim side = Math.Max(8, Math.Min(cellSize.Height - 6, 16))
        Return New Rectangle(cellSize.Width - side - 3, (cellSize.Height - side) \ 2, side, side)
    End Function

    Protected Overrides Sub Paint(graphics As Graphics, clipBounds As Rectangle, cellBounds As Rectangle, rowIndex As Integer,
                                  dataGridViewElementState As System.Windows.Forms.DataGridViewElementStates, value As Object, formattedValue As Object,
                                  errorText As String, cellStyle As DataGridViewCellStyle,
                                  advancedBorderStyle As System.Windows.Forms.DataGridViewAdvancedBorderStyle, paintParts As System.Windows.Forms.DataGridViewPaintParts)
        MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, dataGridViewElementState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        Attach()
        Dim button = ButtonBounds(cellBounds.Size)
        button.Offset(cellBounds.Location)
        System.Windows.Forms.ControlPaint.DrawComboButton(graphics, button,
            If(FilterExpression = "", System.Windows.Forms.ButtonState.Normal, System.Windows.Forms.ButtonState.Checked))
    End Sub

    Private Sub Grid_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles Grid.ColumnHeaderMouseClick
        If e.ColumnIndex <> ColumnIndex OrElse e.Button <> System.Windows.Forms.MouseButtons.Left OrElse OwningColumn Is Nothing Then Return
        If ButtonBounds(Grid.GetCellDisplayRectangle(ColumnIndex, -1, False).Size).Contains(e.X, e.Y) Then
            ShowDropDown()
        ElseIf OwningColumn.SortMode <> DataGridViewColumnSortMode.NotSortable AndAlso Grid.DataSource IsNot Nothing Then
            Dim descending = Grid.SortedColumn Is OwningColumn AndAlso Grid.SortOrder = System.Windows.Forms.SortOrder.Ascending
            Grid.Sort(OwningColumn, If(descending, ListSortDirection.Descending, ListSortDirection.Ascending))
        End If
    End Sub

    ' The list the grid shows: the DataView or other filterable list behind its data source.
    Private Shared Function BoundList(grid As DataGridView) As IBindingListView
        If grid.DataSource Is Nothing Then Return Nothing
        Dim source = TryCast(grid.DataSource, BindingSource)
        ' Accepts a filterable BindingSource and, through the CurrencyManager, any other
        ' IBindingListView data source; the library's cell supports only a BindingSource as the
        ' grid's data source and throws on any other.
        If source IsNot Nothing Then Return If(source.SupportsFiltering, source, Nothing)
        Dim manager = TryCast(grid.BindingContext(grid.DataSource, grid.DataMember), System.Windows.Forms.CurrencyManager)
        Return TryCast(manager?.List, IBindingListView)
    End Function

    Private Shared Sub ApplyFilters(grid As DataGridView)
        Dim list = BoundList(grid)
        If list Is Nothing Then Return
        Dim parts = grid.Columns.Cast(Of DataGridViewColumn)().
            Select(Function(c) TryCast(c.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)).
            Where(Function(h) h IsNot Nothing AndAlso h.FilterExpression <> "").
            Select(Function(h) "(" & h.FilterExpression & ")")
        Dim filter = String.Join(" AND ", parts)
        If filter = "" Then list.RemoveFilter() Else list.Filter = filter
        grid.Invalidate()
    End Sub

    ''' <summary>
    ''' A null grid returns quietly here, where the library's RemoveFilter throws
    ''' ArgumentNullException.
    ''' </summary>
    Public Shared Sub RemoveFilter(dataGridView As DataGridView)
        If dataGridView Is Nothing Then Return
        For Each column As DataGridViewColumn In dataGridView.Columns
            Dim header = TryCast(column.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)
            If header IsNot Nothing Then header.FilterExpression = ""
        Next
        ApplyFilters(dataGridView)
    End Sub

    Private Function ColumnName() As String
        Return "[" & OwningColumn.DataPropertyName.Replace("\", "\\").Replace("]", "\]") & "]"
    End Function

    ' A value as a row filter literal.
    Private Shared Function Literal(value As Object) As String
        If TypeOf value Is String OrElse TypeOf value Is Char OrElse TypeOf value Is Guid Then Return "'" & value.ToString().Replace("'", "''") & "'"
        If TypeOf value Is Date Then Return "#" & CDate(value).ToString("MM/dd/yyyy HH:mm:ss", Globalization.CultureInfo.InvariantCulture) & "#"
        If TypeOf value Is Boolean Then Return If(CBool(value), "true", "false")
        Return Convert.ToString(value, Globalization.CultureInfo.InvariantCulture)
    End Function

    ' The values of this column in the rows that the other columns' filters let through.
    Private Function DistinctValues() As List(Of Object)
        Dim values As New HashSet(Of Object)
        Dim view = TryCast(TryCast(DataGridView.DataSource, BindingSource)?.List, DataView)
        If view Is Nothing Then view = TryCast(TryCast(DataGridView.BindingContext(DataGridView.DataSource, DataGridView.DataMember), System.Windows.Forms.CurrencyManager)?.List, DataView)
        Dim own = FilterExpression
        FilterExpression = ""
        Dim others = String.Join(" AND ", DataGridView.Columns.Cast(Of DataGridViewColumn)().
            Select(Function(c) TryCast(c.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)).
            Where(Function(h) h IsNot Nothing AndAlso h.FilterExpression <> "").Select(Function(h) "(" & h.FilterExpression & ")"))
        FilterExpression = own
        If view IsNot Nothing AndAlso view.Table.Columns.Contains(OwningColumn.DataPropertyName) Then
            For Each row In view.Table.Select(others)
                values.Add(row(OwningColumn.DataPropertyName))
            Next
        Else
            For Each item In DirectCast(BoundList(DataGridView), IList)
                Dim p = TypeDescriptor.GetProperties(item).Find(OwningColumn.DataPropertyName, True)
                If p IsNot Nothing Then values.Add(If(p.GetValue(item), DBNull.Value))
            Next
        End If
        Return values.Where(Function(v) Not IsDBNull(v) AndAlso v.ToString() <> "").OrderBy(Function(v) v, Comparer(Of Object).Create(
            Function(a, b) If(TypeOf a Is IComparable AndAlso a.GetType() Is b.GetType(), DirectCast(a, IComparable).CompareTo(b), String.Compare(a.ToString(), b.ToString(), StringComparison.CurrentCulture)))).ToList()
    End Function

    ' The drop-down list: a list box under the header, inside the grid.
    Private Sub ShowDropDown()
        If BoundList(DataGridView) Is Nothing OrElse OwningColumn.DataPropertyName = "" Then Return
        Choices.Clear()
        Dim blank = ColumnName() & " IS NULL OR Convert(" & ColumnName() & ", 'System.String') = ''"
        Choices(AllItem) = ""
        Choices(BlanksItem) = blank
        Choices(NonBlanksItem) = "NOT (" & blank & ")"
        For Each v In DistinctValues()
            Dim text = Convert.ToString(v)
            If Not Choices.ContainsKey(text) Then Choices(text) = ColumnName() & " = " & Literal(v)
        Next
        HideDropDown()
        DropDown = New System.Windows.Forms.ListBox With {.IntegralHeight = True}
        DropDown.Items.AddRange(Choices.Keys.ToArray())
        Dim current = Choices.FirstOrDefault(Function(c) c.Value = FilterExpression).Key
        DropDown.SelectedItem = If(current, AllItem)
        Dim header = DataGridView.GetCellDisplayRectangle(ColumnIndex, -1, False)
        ' The list's height is capped at 20 items; in the library this maximum is a property with
        ' 20 as its default.
        DropDown.SetBounds(header.Left, header.Bottom, Math.Max(header.Width, 120),
                           Math.Min(DataGridView.ClientSize.Height - header.Bottom, DropDown.ItemHeight * Math.Min(Choices.Count, 20) + 4))
        DataGridView.Controls.Add(DropDown)
        DropDown.Focus()
    End Sub

    Private Sub HideDropDown()
        If DropDown Is Nothing Then Return
        Dim list = DropDown
        DropDown = Nothing
        list.Parent?.Controls.Remove(list)
        list.Dispose()
    End Sub

    Private Sub Commit()
        Dim chosen = TryCast(DropDown?.SelectedItem, String)
        Dim grid = DataGridView
        HideDropDown()
        If chosen Is Nothing OrElse grid Is Nothing Then Return
        FilterExpression = Choices(chosen)
        ApplyFilters(grid)
    End Sub

    Private Sub DropDown_MouseClick(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DropDown.MouseClick
        Commit()
    End Sub

    Private Sub DropDown_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DropDown.KeyDown
        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            Commit()
        ElseIf e.KeyCode = System.Windows.Forms.Keys.Escape Then
            HideDropDown()
        End If
    End Sub

    Private Sub DropDown_LostFocus(sender As Object, e As EventArgs) Handles DropDown.LostFocus
        HideDropDown()
    End Sub

End Class
