''' <summary>
''' A column header with a drop-down button. The button (or Alt+Down in the grid) opens a list of
''' (All), (Custom...) and the column's distinct values; the choice filters the grid's
''' BindingSource, together with the filters chosen in the other columns.
''' </summary>
Public Class DataGridViewAutoFilterColumnHeaderCell
    Inherits DataGridViewColumnHeaderCell
    ''' <summary>True when the last mouse press on this header hit the drop-down button.</summary>
    Public dropDownListBoxClicked As Boolean
    Private filter As String = ""
    Private conds As String = ""
    Private WithEvents list As ListBox
    ' The grid's own mouse events: Mono does not hand header clicks to the header cell.
    Private WithEvents grid As DataGridView

    Public Sub New(ByVal oldHeader As DataGridViewColumnHeaderCell)
        Value = oldHeader.Value
        Style = oldHeader.Style
        ContextMenuStrip = oldHeader.ContextMenuStrip
        ToolTipText = oldHeader.ToolTipText
    End Sub

    Private Shared Function ButtonBounds(ByVal cell As Rectangle) As Rectangle
        Return New Rectangle(cell.Right - 18, cell.Top + (cell.Height - 16) \ 2, 16, 16)
    End Function

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal state As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        MyBase.Paint(g, clipBounds, cellBounds, rowIndex, state, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        ControlPaint.DrawComboButton(g, ButtonBounds(cellBounds), If(filter = "", ButtonState.Normal, ButtonState.Checked))
        If grid IsNot DataGridView Then grid = DataGridView
    End Sub

    Private Sub grid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grid.MouseDown
        If DataGridView Is Nothing Then Return
        dropDownListBoxClicked = ButtonBounds(DataGridView.GetCellDisplayRectangle(ColumnIndex, -1, False)).Contains(e.Location)
        If dropDownListBoxClicked Then ShowDropDownList()
    End Sub

    Public Sub ShowDropDownList()
        Dim bs As BindingSource = TryCast(DataGridView.DataSource, BindingSource)
        If bs Is Nothing Then Return
        Dim col As String = OwningColumn.DataPropertyName
        list = New ListBox With {.IntegralHeight = False}
        list.Items.Add("(All)")
        list.Items.Add("(Custom...)")
        For Each v As Object In New DataView(CType(bs.List, DataView).Table).ToTable(True, col).Rows.Cast(Of DataRow).Select(Function(dr) dr(0)).OrderBy(Function(o) o.ToString())
            If Not IsDBNull(v) Then list.Items.Add(v.ToString())
        Next
        Dim r As Rectangle = DataGridView.GetCellDisplayRectangle(ColumnIndex, -1, False)
        list.SetBounds(r.Left, r.Bottom, Math.Max(r.Width, 120), Math.Min(200, list.ItemHeight * (list.Items.Count + 1)))
        DataGridView.Controls.Add(list)
        list.BringToFront()
        list.Focus()
    End Sub

    Private Sub list_Click(ByVal sender As Object, ByVal e As EventArgs) Handles list.Click
        If list.SelectedIndex < 0 Then Return
        Dim i As Integer = list.SelectedIndex
        Dim text As String = CStr(list.SelectedItem)
        CloseList()
        If i = 0 Then
            filter = ""
            conds = ""
        ElseIf i = 1 Then
            Dim f As String = ""
            If New frm_CustomFilter().ShowAndReturn(OwningColumn.HeaderText, OwningColumn.DataPropertyName, conds, f) <> DialogResult.OK Then Return
            filter = f
        Else
            filter = String.Format("Convert([{0}], 'System.String') = '{1}'", OwningColumn.DataPropertyName, text.Replace("'", "''"))
        End If
        Dim parts As New List(Of String)
        For Each c As DataGridViewColumn In DataGridView.Columns
            Dim h As DataGridViewAutoFilterColumnHeaderCell = TryCast(c.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)
            If h IsNot Nothing AndAlso h.filter <> "" Then parts.Add(h.filter)
        Next
        CType(DataGridView.DataSource, BindingSource).Filter = String.Join(" AND ", parts)
        DataGridView.InvalidateCell(Me)
    End Sub

    Private Sub list_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles list.KeyDown
        If e.KeyCode = Keys.Enter Then list_Click(sender, e) Else If e.KeyCode = Keys.Escape Then CloseList()
    End Sub

    Private Sub CloseList() Handles list.LostFocus
        If list Is Nothing Then Return
        Dim l As ListBox = list
        list = Nothing
        l.Parent.Controls.Remove(l)
        l.Dispose()
    End Sub
End Class
