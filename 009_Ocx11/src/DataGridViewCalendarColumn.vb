''' <summary>A column of date cells edited with a date picker.</summary>
Public Class DataGridViewCalendarColumn
    Inherits DataGridViewColumn
    Public Sub New()
        MyBase.New(New DataGridViewCalendarCell())
    End Sub
End Class

Public Class DataGridViewCalendarCell
    Inherits DataGridViewTextBoxCell

    Public Sub New()
        Style.Format = "d"
    End Sub

    Public Overrides ReadOnly Property EditType() As Type
        Get
            Return GetType(DataGridViewCalendarEditingControl)
        End Get
    End Property

    Public Overrides ReadOnly Property ValueType() As Type
        Get
            Return If(MyBase.ValueType, GetType(DateTime))
        End Get
    End Property

    Public Overrides ReadOnly Property DefaultNewRowValue() As Object
        Get
            Return DateTime.Today
        End Get
    End Property

    ''' <summary>
    ''' An empty cell opens on today's date. Mono's text-box cell would put its own text box in place
    ''' of the picker, and Mono's grid sets the editor up without it, so the base runs only elsewhere.
    ''' </summary>
    Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
        If Type.GetType("Mono.Runtime") Is Nothing Then MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
        Dim v As Object = GetValue(rowIndex)
        CType(DataGridView.EditingControl, DateTimePicker).Value = If(IsDate(v), CDate(v), DateTime.Today)
    End Sub
End Class

Public Class DataGridViewCalendarEditingControl
    Inherits DateTimePicker
    Implements IDataGridViewEditingControl
    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged

    Public Sub New()
        Format = DateTimePickerFormat.Short
    End Sub

    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        MyBase.OnValueChanged(e)
        EditingControlValueChanged = True
        If EditingControlDataGridView IsNot Nothing Then EditingControlDataGridView.NotifyCurrentCellDirty(True)
    End Sub

    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return Value.ToShortDateString()
        End Get
        Set(ByVal value As Object)
            If IsDate(value) Then Me.Value = CDate(value)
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
        Select Case key And Keys.KeyCode
            Case Keys.Left, Keys.Right, Keys.Up, Keys.Down, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown
                Return True
        End Select
        Return Not dataGridViewWantsInputKey
    End Function
    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return EditingControlFormattedValue
    End Function
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
    End Sub
End Class
