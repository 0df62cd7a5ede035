''' <summary>
''' A column header with a check box: a click on the box flips it and raises
''' OnCheckBoxHeaderClicked with the grid column index and the new state.
''' </summary>
Public Class DataGridViewCheckBoxHeaderCell
    Inherits DataGridViewColumnHeaderCell
    Public Event OnCheckBoxHeaderClicked As DataGridViewCheckBoxHeaderEventHander
    Public checked As Boolean
    ''' <summary>The header's own text; without it the box is centred.</summary>
    Public text As String = ""
    ' The grid's own mouse events: Mono does not hand header clicks to the header cell.
    Private WithEvents grid As DataGridView

    Private Function BoxBounds(ByVal cell As Rectangle) As Rectangle
        Return New Rectangle(cell.X + If(text = "", (cell.Width - 13) \ 2, 4), cell.Y + (cell.Height - 13) \ 2, 13, 13)
    End Function

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal state As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        MyBase.Paint(g, clipBounds, cellBounds, rowIndex, state, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        ControlPaint.DrawCheckBox(g, BoxBounds(cellBounds), If(checked, ButtonState.Checked, ButtonState.Normal))
        If grid IsNot DataGridView Then grid = DataGridView
    End Sub

    Private Sub grid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grid.MouseDown
        If DataGridView Is Nothing OrElse e.Button <> MouseButtons.Left OrElse Not BoxBounds(DataGridView.GetCellDisplayRectangle(ColumnIndex, -1, False)).Contains(e.Location) Then Return
        checked = Not checked
        RaiseEvent OnCheckBoxHeaderClicked(Me, New DataGridViewCheckBoxHeaderEventArgs With {.columnIndex = ColumnIndex, .checkState = checked})
        DataGridView.InvalidateCell(Me)
    End Sub
End Class

Public Class DataGridViewCheckBoxHeaderEventArgs
    Inherits EventArgs
    Public columnIndex As Integer
    Public checkState As Boolean
End Class
