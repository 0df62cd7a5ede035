''' <summary>
''' A column of text cells with a "..." button. The button asks the host, through the grid's popup
''' event, to pick a value; Delete or Backspace clears the value and raises popClear.
''' </summary>
Public Class DataGridViewPopButtonColumn
    Inherits DataGridViewColumn
    Public Sub New()
        MyBase.New(New DataGridViewPopButtonCell())
    End Sub
End Class

Public Class DataGridViewPopButtonCell
    Inherits DataGridViewTextBoxCell

    Private Shared Function ButtonBounds(ByVal cell As Rectangle) As Rectangle
        Return New Rectangle(cell.Right - 22, cell.Top + 1, 20, cell.Height - 3)
    End Function

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(DataGridViewPopButtonEditingControl)
        End Get
    End Property

    ''' <summary>
    ''' Mono's text-box cell would put its own text box in place of this editor, and Mono's grid sets
    ''' the editor up without it, so the base runs only elsewhere.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        DataGridView.EditingControl.Text = CStr(initialFormattedValue)
    End Sub

    Protected Overrides Sub Paint(ByVal g As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal state As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
        MyBase.Paint(g, clipBounds, cellBounds, rowIndex, state, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts)
        Dim r As Rectangle = ButtonBounds(cellBounds)
        ControlPaint.DrawButton(g, r, ButtonState.Normal)
        TextRenderer.DrawText(g, "...", cellStyle.Font, r, SystemColors.ControlText)
    End Sub

    ''' <summary>A click on the painted button starts editing and presses the editor's button.</summary>
    Protected Overrides Sub OnMouseClick(ByVal e As DataGridViewCellMouseEventArgs)
        MyBase.OnMouseClick(e)
        Dim cell As Rectangle = DataGridView.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
        If Not ButtonBounds(New Rectangle(Point.Empty, cell.Size)).Contains(e.Location) Then Return
        DataGridView.CurrentCell = DataGridView.Rows(e.RowIndex).Cells(e.ColumnIndex)
        If DataGridView.BeginEdit(False) Then CType(DataGridView.EditingControl, DataGridViewPopButtonEditingControl).PerformPopup()
    End Sub
End Class

Public Class DataGridViewPopButtonEditingControl
    Inherits TextBox
    Implements IDataGridViewEditingControl
    Public Event Popup(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
    Public Event popClear(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
    Private WithEvents btn As New Button With {.Dock = DockStyle.Right, .Width = 22, .Cursor = Cursors.Default}
    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged

    Public Sub New()
        [ReadOnly] = True
        Controls.Add(btn)
    End Sub

    ''' <summary>The host's handler sets the cell value; the editor then shows it.</summary>
    Friend Sub PerformPopup() Handles btn.Click
        RaiseEvent Popup(EditingControlRowIndex, EditingControlDataGridView.CurrentCell.ColumnIndex)
        EditingControlDataGridView.RefreshEdit()
    End Sub

    Private Sub btn_Paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles btn.Paint
        TextRenderer.DrawText(e.Graphics, "...", btn.Font, btn.ClientRectangle, SystemColors.ControlText)
    End Sub

    Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
        MyBase.OnKeyDown(e)
        If e.KeyCode <> Keys.Delete AndAlso e.KeyCode <> Keys.Back Then Return
        Text = ""
        EditingControlValueChanged = True
        EditingControlDataGridView.NotifyCurrentCellDirty(True)
        RaiseEvent popClear(EditingControlRowIndex, EditingControlDataGridView.CurrentCell.ColumnIndex)
    End Sub

    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Text
        End Get
        Set(ByVal value As Object)
            Text = CStr(value)
        End Set
    End Property
    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Cursors.Default
        End Get
    End Property
    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property
    Public Sub ApplyCellStyleToEditingControl(ByVal style As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        Font = style.Font
    End Sub
    Public Function EditingControlWantsInputKey(ByVal key As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Return (key And Keys.KeyCode) = Keys.Delete OrElse (key And Keys.KeyCode) = Keys.Back OrElse Not dataGridViewWantsInputKey
    End Function
    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Text
    End Function
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub
End Class
