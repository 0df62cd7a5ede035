' Extends the Windows Forms DataGridView into a grid whose callers address columns by 1-based
' numbers, with an optional check-box selection column at grid position 0 and a read-only filler
' column kept last. Columns come either from addCol, which creates those default columns on its
' first call, or from a DataTable through setDataSource, which binds it and then re-adds the
' selection column. columnIndex and realColumnIndex convert between caller numbers and grid
' positions, and most accessors, setters and raised events pass through them, so the
' _chkMultiSelect and _bDataSource flags they read must match the real column layout. Drop-down
' and pop-button editing controls are hooked when shown and unhooked when editing ends, and their
' events are re-raised with caller column numbers. Rows are striped and numbered while painting
' unless SetRowColor gave them another colour.
Imports System.Windows.Forms
Imports System.Drawing
Imports System.Data
Imports System.Collections
Imports System.ComponentModel

<ToolboxBitmap(GetType(System.Windows.Forms.DataGridView))> _
Partial Public Class MyGrid
    Inherits DataGridView
    ''dgv事件
    Public Event headerClicked(ByVal sortName As String, ByVal sortMode As SortOrder)
    ''' <summary>
    ''' popup and popClear are re-raised from the pop-button editing control by onPopup and
    ''' onPopClear, with the column already converted to the caller's 1-based number.
    ''' </summary>
    Public Event popup(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
    Public Event popClear(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
    ''' <summary>
    ''' Raised from the combo box editing control; itemData is its SelectedValue, which comes from
    ''' the item member bound in setDropDown, and text is the shown text.
    ''' </summary>
    Public Event SelectedIndexChanged(ByVal rowIndex As Integer, ByVal columnIndex As Integer, ByVal itemData As Object, ByVal text As String)
    ''' <summary>
    ''' Raised by OnCheckBoxHeaderClicked after every editable cell of that column has been set,
    ''' with the event args' column index already converted to the caller's numbering.
    ''' </summary>
    Public Event CheckBoxHeaderClicked As DataGridViewCheckBoxHeaderEventHander
    ''' <summary>
    ''' Raised only for widths that change while user resizing is allowed, and not for the filler
    ''' column, the selection column or hidden columns; see MyGrid_ColumnWidthChanged.
    ''' </summary>
    Public Event ColumnWidthChanged(ByVal columnIndex As Integer, ByVal Name As String, ByVal headerText As String, ByVal width As Integer)
    ''dgv属性
    Private _chkMultiSelect As Boolean
    ''' <summary>
    ''' When False, header clicks are not sorted by the grid but reported through headerClicked.
    ''' </summary>
    Private _autoSort As Boolean
    ''' <summary>
    ''' True only while setDataSource binds a table; it removes the selection-column offset from
    ''' columnIndex and makes OnRowEnter skip the base handler.
    ''' </summary>
    Private _bDataSource As Boolean = False
    ''' <summary>
    ''' Name and direction of the last recorded sort; sortColumn and header clicks update them, but
    ''' neither reorders rows.
    ''' </summary>
    Private _sortName As String
    Private _sortMode As SortOrder
    ''' <summary>
    ''' Editing controls hooked in OnEditingControlShowing; they are Nothing outside an edit once
    ''' OnCellEndEdit has unhooked them.
    ''' </summary>
    Private _PopButton As DataGridViewPopButtonEditingControl
    Private _comboBox As DataGridViewComboBoxEditingControl
    ''' <summary>
    ''' CellPainting gives this grey to every second row, and treats a row already carrying it as
    ''' still using the default stripe.
    ''' </summary>
    Private oddColor As Color = Color.FromArgb(224, 224, 224)  ' The background color for even-numbered rows.
    Private _MultiSelectChecked As Boolean = False   '加入时，多选未勾选
    ''' <summary>
    ''' Re-entry guard: addCol's default-column block calls addChkSelect, which calls addCol again.
    ''' </summary>
    Private _AddDefaultColumn As Boolean = False
    ''' <summary>
    ''' Read only in MyGrid_DataSourceChanged, so it must be set before a data source is bound.
    ''' </summary>
    Private filteringEnabledValue As Boolean = False
#Region "dgv事件 & GridView属性 "
    ''' <summary>
    ''' addCol turns each value into a DataGridView column type; values outside the list become
    ''' read-only text columns.
    ''' </summary>
    Public Enum CESEnum_GridColEditStyle
        eStyleGeneral      ' General (not editable)
        eStyleText         ' PlainText, editable
        eStyleCheckBox     ' Checkbox
        eStyleDropDown     ' Dropdown
        eStylePopup        ' PopButtonControlColumn
        eStylePopDate      ' DatePicker
        eStyleImage
        eStyleLink
    End Enum

    ''' <summary>
    ''' Picks the colour source in SetRowColor: a caller ARGB value, the grid background, or the
    ''' selection colours.
    ''' </summary>
    Public Enum CESEnum_GrdColor
        eCustomColor
        eNoColor
        eSelectedColor
    End Enum

    ''' <summary>
    ''' Turned into the column's ValueType by adoType, and decides the cell alignment in addCol.
    ''' </summary>
    Public Enum CESEnum_GridColDataType
        eColIsString
        eColIsInt
        eColIsDecimal
        eColIsDate
    End Enum

    Public Sub New()
        MyBase.New()
        Me.InitializeComponent()
        ' Rows are only added or removed by code, so the new-row placeholder never takes part in
        ' the row indexes used below.
        MyBase.AllowUserToAddRows = False
        MyBase.AllowUserToDeleteRows = False
        Me.BackgroundColor = SystemColors.Window
        Me.BorderStyle = BorderStyle.Fixed3D
        Me.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        Me.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        MyBase.RowTemplate.Resizable = DataGridViewTriState.False
        Me.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.EnableResizing
        Me._chkMultiSelect = False
        Me._autoSort = True
        ' Starts with no columns, so the first addCol builds the selection and filler columns.
        clearCols(False)
    End Sub

    <DefaultValue(False)> _
    Public Property FilteringEnabled() As Boolean
        Get
            Return Me.filteringEnabledValue
        End Get
        Set(ByVal value As Boolean)
            Me.filteringEnabledValue = value
        End Set
    End Property

    ''' <summary>
    ''' Switching changes existing sortable columns only; columns added later take the sortMode
    ''' given to addCol.
    ''' </summary>
    Public Property autoSort() As Boolean
        Get
            Return Me._autoSort
        End Get
        Set(ByVal Value As Boolean)
            If Me._autoSort = Value Then Exit Property
            Me._autoSort = Value
            Dim i As Integer
            For i = 0 To Me.ColumnCount - 1
                With MyBase.Columns(i)
                    If .SortMode <> DataGridViewColumnSortMode.NotSortable Then
                        ' NotSortable columns, such as hidden, check-box, image and filler
                        ' columns, keep their mode; the others become Automatic or Programmatic.
                        .SortMode = IIf(Value, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.Programmatic)
                    End If
                End With
            Next

        End Set
    End Property
    ''' <summary>
    ''' Adds or removes the selection column on a grid that already has columns; the setter does
    ''' nothing in the designer.
    ''' </summary>
    Public Property chkMultiSelect() As Boolean
        Get
            Return Me._chkMultiSelect
        End Get
        Set(ByVal Value As Boolean)
            If Me._chkMultiSelect = Value Then Exit Property
            Me._chkMultiSelect = Value
            If MyBase.DesignMode Then Exit Property
            ' A grid with no columns yet gets the select column from addCol's default block.
            If Value AndAlso MyBase.ColumnCount > 0 Then
                addChkSelect()
            ElseIf MyBase.ColumnCount > 0 Then
                ' Removes whatever sits at grid position 0, which is the selection column only
                ' when it was added by addChkSelect.
                MyBase.Columns.RemoveAt(0)
            End If
        End Set
    End Property
    ''' <summary>
    ''' Initial state of the header check box given to addChkSelect; changing it later does not
    ''' update a header that already exists.
    ''' </summary>
    Public Property MultiSelectChecked() As Boolean
        Get
            Return Me._MultiSelectChecked
        End Get
        Set(ByVal value As Boolean)
            Me._MultiSelectChecked = value
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes the selection column's cell of a row; without a selection column, or for a
    ''' row out of range, the getter returns False and the setter does nothing.
    ''' </summary>
    Default Public Property checked(ByVal rowIndex As Integer) As Boolean
        Get
            If Not Me._chkMultiSelect Then
            ElseIf rowIndex >= 0 AndAlso rowIndex < MyBase.RowCount Then
                ' EditedFormattedValue includes a tick that is still being edited and not yet
                ' committed to Value.
                Return MyBase.Rows(rowIndex).Cells(0).EditedFormattedValue
            End If
        End Get
        Set(ByVal Value As Boolean)
            If Not Me._chkMultiSelect Then Exit Property
            If rowIndex < 0 OrElse rowIndex >= MyBase.RowCount Then Exit Property
            MyBase.Rows(rowIndex).Cells(0).Value = Value
        End Set
    End Property
    ''' <summary>
    ''' Works on the current cell only when it is an image cell; otherwise the getter returns
    ''' Nothing and the setter does nothing.
    ''' </summary>
    Public Property ImageValue() As Object
        Get
            If MyBase.CurrentCell Is Nothing Then Return Nothing
            If TypeOf MyBase.CurrentCell Is DataGridViewImageCell = False Then Return Nothing
            Return MyBase.CurrentCell.Value
        End Get
        Set(ByVal Value As Object)
            If MyBase.CurrentCell Is Nothing Then Exit Property
            If TypeOf MyBase.CurrentCell Is DataGridViewImageCell = False Then Exit Property
            MyBase.CurrentCell.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Uses the current row; with no current row it returns Nothing or does nothing.
    ''' </summary>
    Public Property ImageValue(ByVal columnIndex_ As Integer) As Object
        Get
            If MyBase.CurrentRow Is Nothing Then Return Nothing
            Return ImageValue(MyBase.CurrentRow.Index, columnIndex_)
        End Get
        Set(ByVal value As Object)
            If MyBase.CurrentRow Is Nothing Then Exit Property
            ImageValue(MyBase.CurrentRow.Index, columnIndex_) = value
        End Set
    End Property
    ''' <summary>
    ''' The column is a caller number: with the selection column, number 2 maps to grid column 2;
    ''' without it, to grid column 1. Number 0 and negative rows are rejected before mapping.
    ''' </summary>
    Public Property ImageValue(ByVal rowIndex As Integer, ByVal columnIndex_ As Integer) As Object
        Get
            If columnIndex_ <= 0 Or rowIndex < 0 Then Return Nothing
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Return Nothing
            If rowIndex >= MyBase.RowCount Then Return Nothing
            If TypeOf MyBase.Rows(rowIndex).Cells(columnIndex_) Is DataGridViewImageCell = False Then Return Nothing
            Return MyBase.Rows(rowIndex).Cells(columnIndex_).Value
        End Get
        Set(ByVal value As Object)
            If columnIndex_ <= 0 Or rowIndex < 0 Then Exit Property
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Exit Property
            If rowIndex >= MyBase.RowCount Then Exit Property
            If TypeOf MyBase.Rows(rowIndex).Cells(columnIndex_) Is DataGridViewImageCell = False Then Exit Property
            MyBase.Rows(rowIndex).Cells(columnIndex_).Value = value
        End Set
    End Property
    Public Property ImageValue(ByVal columnName As String) As Object
        Get
            If MyBase.CurrentRow Is Nothing Then Return Nothing
            Return ImageValue(MyBase.CurrentRow.Index, columnName)
        End Get
        Set(ByVal value As Object)
            If MyBase.CurrentRow Is Nothing Then Exit Property
            ImageValue(MyBase.CurrentRow.Index, columnName) = value
        End Set
    End Property

    ''' <summary>
    ''' Looks the cell up by column name, so no number mapping takes place.
    ''' </summary>
    Public Property ImageValue(ByVal rowIndex As Integer, ByVal columnName As String) As Object
        Get
            If rowIndex < 0 Or Trim(columnName) = "" Then Return Nothing
            If rowIndex >= MyBase.RowCount Then Return Nothing
            If TypeOf MyBase.Rows(rowIndex).Cells(columnName) Is DataGridViewImageCell = False Then Return Nothing
            Return MyBase.Rows(rowIndex).Cells(columnName).Value
        End Get
        Set(ByVal value As Object)
            If rowIndex < 0 Or Trim(columnName) = "" Then Exit Property
            If rowIndex >= MyBase.RowCount Then Exit Property
            If TypeOf MyBase.Rows(rowIndex).Cells(columnName) Is DataGridViewImageCell = False Then Exit Property
            MyBase.Rows(rowIndex).Cells(columnName).Value = value
        End Set
    End Property
    ''' <summary>
    ''' ValueIsIcon tells an image cell whether its value is an Icon or an Image; getImage uses it
    ''' to choose how to load a file.
    ''' </summary>
    Public Property ValueIsIcon() As Boolean
        Get
            If MyBase.CurrentCell Is Nothing Then Return False
            If TypeOf MyBase.CurrentCell Is DataGridViewImageCell = False Then Return False
            Return CType(MyBase.CurrentCell, DataGridViewImageCell).ValueIsIcon
        End Get
        Set(ByVal Value As Boolean)
            If MyBase.CurrentCell Is Nothing Then Exit Property
            If TypeOf MyBase.CurrentCell Is DataGridViewImageCell = False Then Exit Property
            CType(MyBase.CurrentCell, DataGridViewImageCell).ValueIsIcon = Value
        End Set
    End Property

    ''' <summary>
    ''' Returning Nothing from a Boolean property gives False, as do the checks in the row and
    ''' column overload.
    ''' </summary>
    Public Property ValueIsIcon(ByVal columnIndex_ As Integer) As Boolean
        Get
            If MyBase.CurrentRow Is Nothing Then Return Nothing
            Return ValueIsIcon(MyBase.CurrentRow.Index, columnIndex_)
        End Get
        Set(ByVal value As Boolean)
            If MyBase.CurrentRow Is Nothing Then Exit Property
            ValueIsIcon(MyBase.CurrentRow.Index, columnIndex_) = value
        End Set
    End Property

    Public Property ValueIsIcon(ByVal rowIndex As Integer, ByVal columnIndex_ As Integer) As Boolean
        Get
            If columnIndex_ <= 0 Or rowIndex < 0 Then Return Nothing
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Return Nothing
            If rowIndex >= MyBase.RowCount Then Return Nothing
            If TypeOf MyBase.Rows(rowIndex).Cells(columnIndex_) Is DataGridViewImageCell = False Then Return Nothing
            Return (CType(MyBase.Rows(rowIndex).Cells(columnIndex_), DataGridViewImageCell)).ValueIsIcon
        End Get
        Set(ByVal value As Boolean)
            If columnIndex_ <= 0 Or rowIndex < 0 Then Exit Property
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Exit Property
            If rowIndex >= MyBase.RowCount Then Exit Property
            If TypeOf MyBase.Rows(rowIndex).Cells(columnIndex_) Is DataGridViewImageCell = False Then Exit Property
            CType(MyBase.Rows(rowIndex).Cells(columnIndex_), DataGridViewImageCell).ValueIsIcon = value
        End Set
    End Property
    Public Property ValueIsIcon(ByVal columnName As String) As Boolean
        Get
            If MyBase.CurrentRow Is Nothing Then Return Nothing
            Return ValueIsIcon(MyBase.CurrentRow.Index, columnName)
        End Get
        Set(ByVal value As Boolean)
            If MyBase.CurrentRow Is Nothing Then Exit Property
            ValueIsIcon(MyBase.CurrentRow.Index, columnName) = value
        End Set
    End Property

    Public Property ValueIsIcon(ByVal rowIndex As Integer, ByVal columnName As String) As Boolean
        Get
            If rowIndex < 0 Or Trim(columnName) = "" Then Return Nothing
            If rowIndex >= MyBase.RowCount Then Exit Property
            If TypeOf MyBase.Rows(rowIndex).Cells(columnName) Is DataGridViewImageCell = False Then Return Nothing
            Return (CType(MyBase.Rows(rowIndex).Cells(columnName), DataGridViewImageCell)).ValueIsIcon
        End Get
        Set(ByVal value As Boolean)
            If rowIndex < 0 Or Trim(columnName) = "" Then Exit Property
            If rowIndex >= MyBase.RowCount Then Exit Property
            If TypeOf MyBase.Rows(rowIndex).Cells(columnName) Is DataGridViewImageCell = False Then Exit Property
            CType(MyBase.Rows(rowIndex).Cells(columnName), DataGridViewImageCell).ValueIsIcon = value
        End Set
    End Property
    ''' <summary>
    ''' Acts on the whole image column rather than one cell; invalid numbers or other column types
    ''' give False or no change.
    ''' </summary>
    Public Property ValuesAreIcons(ByVal columnIndex_ As Integer) As Boolean
        Get
            If columnIndex_ <= 0 Then Return Nothing
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Return Nothing
            If TypeOf MyBase.Columns(columnIndex_) Is DataGridViewImageColumn = False Then Return Nothing
            Return (CType(MyBase.Columns(columnIndex_), DataGridViewImageColumn)).ValuesAreIcons
        End Get
        Set(ByVal value As Boolean)
            If columnIndex_ <= 0 Then Exit Property
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Exit Property
            If TypeOf MyBase.Columns(columnIndex_) Is DataGridViewImageColumn = False Then Exit Property
            CType(MyBase.Columns(columnIndex_), DataGridViewImageColumn).ValuesAreIcons = value
        End Set
    End Property

    Public Property ValuesAreIcons(ByVal columnName As String) As Boolean
        Get
            If Trim(columnName) = "" Then Return Nothing
            If TypeOf MyBase.Columns(columnName) Is DataGridViewImageColumn = False Then Return Nothing
            Return (CType(MyBase.Columns(columnName), DataGridViewImageColumn)).ValuesAreIcons
        End Get
        Set(ByVal value As Boolean)
            If Trim(columnName) = "" Then Exit Property
            If TypeOf MyBase.Columns(columnName) Is DataGridViewImageColumn = False Then Exit Property
            CType(MyBase.Columns(columnName), DataGridViewImageColumn).ValuesAreIcons = value
        End Set
    End Property
    ''' <summary>
    ''' Formatted value of the current cell as text, or an empty string when there is no current
    ''' cell or value.
    ''' </summary>
    Public ReadOnly Property FormattedValue() As String
        Get
            If MyBase.CurrentCell Is Nothing Then Return ""
            If MyBase.CurrentCell.FormattedValue Is Nothing Then Return ""
            Return MyBase.CurrentCell.FormattedValue.ToString
        End Get
    End Property
    Public ReadOnly Property FormattedValue(ByVal columnIndex_ As Integer) As String
        Get
            If MyBase.CurrentRow Is Nothing Then Return ""
            Return FormattedValue(MyBase.CurrentRow.Index, columnIndex_)
        End Get
    End Property
    Public ReadOnly Property FormattedValue(ByVal rowIndex As Integer, ByVal columnIndex_ As Integer) As String
        Get
            ' Invalid row or column numbers fall back to the current cell's formatted value rather
            ' than an empty string.
            If columnIndex_ <= 0 Or rowIndex < 0 Then Return Me.FormattedValue
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Return Me.FormattedValue
            If rowIndex >= MyBase.RowCount Then Return Me.FormattedValue
            If MyBase.Rows(rowIndex).Cells(columnIndex_).FormattedValue Is Nothing Then Return ""
            Return MyBase.Rows(rowIndex).Cells(columnIndex_).FormattedValue.ToString
        End Get
    End Property
    Public ReadOnly Property FormattedValue(ByVal columnName As String) As String
        Get
            If MyBase.CurrentRow Is Nothing Then Return ""
            Return FormattedValue(MyBase.CurrentRow.Index, columnName)
        End Get
    End Property
    Public ReadOnly Property FormattedValue(ByVal rowIndex As Integer, ByVal columnName As String) As String
        Get
            ' Unlike the Trim checks elsewhere, a name made only of spaces passes this check and
            ' goes on to the cell lookup.
            If columnName.Length = 0 Or rowIndex < 0 Then Return Me.FormattedValue
            If rowIndex >= MyBase.RowCount Then Return Me.FormattedValue
            If MyBase.Rows(rowIndex).Cells(columnName).FormattedValue Is Nothing Then Return ""
            Return MyBase.Rows(rowIndex).Cells(columnName).FormattedValue.ToString
        End Get
    End Property

    ''' <summary>
    ''' Text of the grid is the current cell's value, so reading gives an empty string with no rows,
    ''' no current cell or a null value.
    ''' </summary>
    Public Overrides Property Text() As String
        Get
            If MyBase.RowCount = 0 Then Return ""
            If MyBase.CurrentCell Is Nothing Then Return ""
            If MyBase.CurrentCell.Value Is Nothing Then Return ""
            Return MyBase.CurrentCell.Value.ToString
        End Get
        Set(ByVal Value As String)
            If MyBase.CurrentCell Is Nothing Then Exit Property
            MyBase.CurrentCell.Value = Value
        End Set
    End Property

    Public Overloads Property text(ByVal columnIndex_ As Integer) As String
        Get
            If MyBase.CurrentRow Is Nothing Then Return ""
            Return text(MyBase.CurrentRow.Index, columnIndex_)
        End Get
        Set(ByVal value As String)
            If MyBase.CurrentRow Is Nothing Then Exit Property
            text(MyBase.CurrentRow.Index, columnIndex_) = value
        End Set
    End Property

    Public Overloads Property text(ByVal rowIndex As Integer, ByVal columnIndex_ As Integer) As String
        Get
            ' Invalid numbers return MyBase.Text, the base control's text, not the current cell
            ' value that the Text override above gives.
            If columnIndex_ <= 0 Or rowIndex < 0 Then Return MyBase.Text
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Return MyBase.Text
            If rowIndex >= MyBase.RowCount Then Return MyBase.Text
            If MyBase.Rows(rowIndex).Cells(columnIndex_).Value Is Nothing Then Return ""
            Return MyBase.Rows(rowIndex).Cells(columnIndex_).Value.ToString
        End Get

        Set(ByVal value As String)
            If columnIndex_ <= 0 Or rowIndex < 0 Then Exit Property
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Exit Property
            If rowIndex >= MyBase.RowCount Then Exit Property
            MyBase.Rows(rowIndex).Cells(columnIndex_).Value = value
        End Set
    End Property

    Public Overloads Property text(ByVal columnName As String) As String
        Get
            If MyBase.CurrentRow Is Nothing Then Return ""
            Return text(MyBase.CurrentRow.Index, columnName)
        End Get
        Set(ByVal value As String)
            If MyBase.CurrentRow Is Nothing Then Exit Property
            text(MyBase.CurrentRow.Index, columnName) = value
        End Set
    End Property

    Public Overloads Property text(ByVal rowIndex As Integer, ByVal columnName As String) As String
        Get
            ' A blank name or a row out of range returns the base control's text; a valid row
            ' gives the cell's value as text, or "" when it is null.
            If rowIndex < 0 Or Trim(columnName) = "" Then Return MyBase.Text
            If rowIndex >= MyBase.RowCount Then Return MyBase.Text
            If MyBase.Rows(rowIndex).Cells(columnName).Value Is Nothing Then Return ""
            Return MyBase.Rows(rowIndex).Cells(columnName).Value.ToString
        End Get

        Set(ByVal value As String)
            If rowIndex < 0 Or Trim(columnName) = "" Then Exit Property
            If rowIndex >= MyBase.RowCount Then Exit Property
            MyBase.Rows(rowIndex).Cells(columnName).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Raw cell value for a caller column number; Nothing for invalid numbers as well as for empty
    ''' cells.
    ''' </summary>
    Public Property value(ByVal rowIndex As Integer, ByVal columnIndex_ As Integer) As Object
        Get
            If columnIndex_ <= 0 Or rowIndex < 0 Then Return Nothing
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Return Nothing
            If rowIndex >= MyBase.RowCount Then Return Nothing
            If MyBase.Rows(rowIndex).Cells(columnIndex_).Value Is Nothing Then Return Nothing
            Return MyBase.Rows(rowIndex).Cells(columnIndex_).Value
        End Get

        Set(ByVal value As Object)
            If columnIndex_ <= 0 Or rowIndex < 0 Then Exit Property
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Exit Property
            If rowIndex >= MyBase.RowCount Then Exit Property
            MyBase.Rows(rowIndex).Cells(columnIndex_).Value = value
        End Set
    End Property
    ''' <summary>
    ''' Out-of-range cells read as read-only, so callers that test before editing skip them.
    ''' </summary>
    Public Property cellReadonly(ByVal rowIndex As Integer, ByVal columnIndex_ As Integer) As Boolean
        Get
            If columnIndex_ <= 0 Or rowIndex < 0 Then Return True
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Return True
            If rowIndex >= MyBase.RowCount Then Return True
            Return MyBase.Rows(rowIndex).Cells(columnIndex_).ReadOnly
        End Get

        Set(ByVal value As Boolean)
            If columnIndex_ <= 0 Or rowIndex < 0 Then Exit Property
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Exit Property
            If rowIndex >= MyBase.RowCount Then Exit Property
            MyBase.Rows(rowIndex).Cells(columnIndex_).ReadOnly = value
        End Set
    End Property
    ''' <summary>
    ''' Caller column numbers start at 1; number 0 returns "" and setting it does nothing.
    ''' </summary>
    Public Property headerText(ByVal columnIndex_ As Integer) As String
        Get
            If columnIndex_ <= 0 Then Return ""
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Return ""
            Return MyBase.Columns(columnIndex_).HeaderText
        End Get

        Set(ByVal value As String)
            If columnIndex_ <= 0 Then Exit Property
            columnIndex_ = columnIndex(columnIndex_)
            If columnIndex_ > MyBase.ColumnCount Then Exit Property
            MyBase.Columns(columnIndex_).HeaderText = value

        End Set
    End Property
    Public Property headerText(ByVal columnName As String) As String
        Get
            ' The column collection's name indexer gives Nothing for an unknown name, which is why
            ' this overload checks the column instead of the name.
            Dim column As DataGridViewColumn = MyBase.Columns(columnName)
            If column Is Nothing Then Return ""
            Return column.HeaderText
        End Get

        Set(ByVal value As String)
            Dim column As DataGridViewColumn = MyBase.Columns(columnName)
            If column Is Nothing Then Exit Property
            column.HeaderText = value

        End Set
    End Property
    ''' <summary>
    ''' Last sort column name recorded by sortColumn or a header click; it does not say whether rows
    ''' are ordered that way.
    ''' </summary>
    Public Overloads ReadOnly Property sortName() As String
        Get
            Return Me._sortName
        End Get
    End Property
    Public Overloads ReadOnly Property sortMode() As SortOrder
        Get
            Return Me._sortMode
        End Get
    End Property
#End Region

#Region "顺序 使用时同一方法名 只列出一个，如 setDataSource 方法"
    ''selfAction
    '   setImageValue
    '   clearSort
    '   AddColumn
    '   setDataSource
    '   AutoResizeColumns
    '   sortColumn
    '   Sort
    '   setDropDown
    '   clearCols
    '   setRow 
    '   checkedAllCol
    '   FindRow
    Public Sub SetImageValue(ByVal fileName As String)
        ' Loads the file with getImage into the current image cell, as an Icon or a Bitmap after
        ' the cell's ValueIsIcon; an empty file name or a non-image cell changes nothing.
        If fileName.Length = 0 Then Exit Sub
        If MyBase.CurrentCell Is Nothing Then Exit Sub
        If TypeOf MyBase.CurrentCell Is DataGridViewImageCell = False Then Exit Sub
        ' getImage gives Nothing when the file cannot be loaded, so a bad path clears the cell
        ' instead of raising an error.
        MyBase.CurrentCell.Value = getImage(fileName, CType(MyBase.CurrentCell, DataGridViewImageCell).ValueIsIcon)
    End Sub

    Public Sub SetImageValue(ByVal columnIndex_ As Integer, ByVal fileName As String)
        If MyBase.CurrentRow Is Nothing Then Exit Sub
        SetImageValue(MyBase.CurrentRow.Index, columnIndex_, fileName)
    End Sub
    Public Sub SetImageValue(ByVal rowIndex As Integer, ByVal columnIndex_ As Integer, ByVal fileName As String)
        If fileName.Length = 0 Then Exit Sub
        If columnIndex_ <= 0 Or rowIndex < 0 Then Exit Sub
        columnIndex_ = columnIndex(columnIndex_)
        If columnIndex_ > MyBase.ColumnCount Then Exit Sub
        If rowIndex >= MyBase.RowCount Then Exit Sub
        If TypeOf MyBase.Rows(rowIndex).Cells(columnIndex_) Is DataGridViewImageCell = False Then Exit Sub
        ' Same as the current-cell overload, but the caller column number goes through columnIndex
        ' first.
        MyBase.Rows(rowIndex).Cells(columnIndex_).Value = getImage(fileName, CType(MyBase.Rows(rowIndex).Cells(columnIndex_), DataGridViewImageCell).ValueIsIcon)
    End Sub

    Public Sub SetImageValue(ByVal columnName As String, ByVal fileName As String)
        If MyBase.CurrentRow Is Nothing Then Exit Sub
        SetImageValue(MyBase.CurrentRow.Index, columnName, fileName)
    End Sub

    Public Sub SetImageValue(ByVal rowIndex As Integer, ByVal columnName As String, ByVal fileName As String)
        If fileName.Length = 0 Then Exit Sub
        If rowIndex < 0 Or Trim(columnName) = "" Then Exit Sub
        If rowIndex >= MyBase.RowCount Then Exit Sub
        If TypeOf MyBase.Rows(rowIndex).Cells(columnName) Is DataGridViewImageCell = False Then Exit Sub
        MyBase.Rows(rowIndex).Cells(columnName).Value = getImage(fileName, CType(MyBase.Rows(rowIndex).Cells(columnName), DataGridViewImageCell).ValueIsIcon)
    End Sub
    ''' <summary>
    ''' sortColumn with SortOrder.None clears the glyph of the recorded column and sets the mode to
    ''' None; the name is then cleared, since sortColumn keeps it.
    ''' </summary>
    Public Sub clearSort()
        Me.sortColumn(Me._sortName, SortOrder.None)
        Me._sortName = ""
    End Sub

    ''' <summary>
    ''' Creates a column of the given style and inserts it, by default just before the filler
    ''' column, returning the caller's number for it, or -1 after any error.
    ''' </summary>
    Public Function addCol(ByVal header As String, ByVal width As Integer, _
                Optional ByVal style As CESEnum_GridColEditStyle = CESEnum_GridColEditStyle.eStyleGeneral, _
                Optional ByVal dataType As CESEnum_GridColDataType = CESEnum_GridColDataType.eColIsString, _
                Optional ByVal headAlign As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleCenter, _
                Optional ByVal columnIndex_ As Integer = -1, _
                Optional ByVal sortMode As DataGridViewColumnSortMode = DataGridViewColumnSortMode.Automatic, _
                Optional ByVal ValuesAreIcons As Boolean = False, _
                Optional ByVal showCheckBox As Boolean = True, _
                Optional ByVal checked As Boolean = False, _
                Optional ByVal name As String = "") As Integer
        '可用于设置列宽，result 在其中赋值，/返回值为 columnIndex_
        On Error GoTo L1
        ' The first call on an empty grid first adds the selection column, when chkMultiSelect is
        ' set, and then the filler column, so later columns are inserted in front of the filler.
        If MyBase.ColumnCount = 0 AndAlso Not Me._AddDefaultColumn Then
            '1、如果rows=0，耗时 成倍增加
            '2、当设计时添加运行，可能会出现错误
            Me._AddDefaultColumn = True
            ' addChkSelect calls addCol again; _AddDefaultColumn is already True, so that inner
            ' call skips this block and inserts straight at position 0.
            If Me._chkMultiSelect Then Me.addChkSelect()
            Me.addBlankColumn()
            Me._AddDefaultColumn = False
        End If
        Dim column As DataGridViewColumn
        Select Case style
            Case CESEnum_GridColEditStyle.eStyleGeneral, CESEnum_GridColEditStyle.eStyleText
                Dim c As New DataGridViewTextBoxColumn
                ' eStyleGeneral is a read-only text column, eStyleText an editable one.
                c.ReadOnly = style = CESEnum_GridColEditStyle.eStyleGeneral
                column = c
            Case CESEnum_GridColEditStyle.eStyleCheckBox
                Dim c As New DataGridViewCheckBoxColumn
                c.ReadOnly = False
                Dim chkHeader As DataGridViewCheckBoxHeaderCell
                ' With showCheckBox, a header cell with its own check box replaces the normal
                ' header; its clicks go to OnCheckBoxHeaderClicked.
                If showCheckBox Then
                    chkHeader = New DataGridViewCheckBoxHeaderCell()
                    chkHeader.checked = checked
                    AddHandler chkHeader.OnCheckBoxHeaderClicked, AddressOf OnCheckBoxHeaderClicked
                    c.HeaderCell = chkHeader
                    If columnIndex_ <> 0 Then
                        chkHeader.text = header
                        ' Three leading spaces keep the header caption clear of the check box
                        ' drawn in the header cell.
                        c.HeaderText = "   " & header
                    Else
                        ' Position 0 is the selection column: no caption, and its width is fixed.
                        c.HeaderText = String.Empty
                        c.Resizable = DataGridViewTriState.False
                    End If
                ElseIf columnIndex_ <> 0 Then
                    c.HeaderText = header
                End If
                c.MinimumWidth = 30
                column = c
            Case CESEnum_GridColEditStyle.eStyleDropDown
                Dim c As New DataGridViewComboBoxColumn
                c.ReadOnly = False
                c.DisplayStyle = DataGridViewComboBoxDisplayStyle.Nothing
                column = c
            Case CESEnum_GridColEditStyle.eStylePopDate
                Dim c As New DataGridViewCalendarColumn()
                c.ReadOnly = False
                column = c
            Case CESEnum_GridColEditStyle.eStyleImage
                Dim c As New DataGridViewImageColumn
                c.ReadOnly = True
                c.ValuesAreIcons = ValuesAreIcons
                c.DefaultCellStyle.NullValue = Nothing
                c.MinimumWidth = 30
                column = c
            Case CESEnum_GridColEditStyle.eStyleLink
                Dim c As New DataGridViewLinkColumn
                c.ReadOnly = True
                column = c
            Case CESEnum_GridColEditStyle.eStylePopup
                Dim c As New DataGridViewPopButtonColumn
                ' Pop-button columns never get narrower than 120 pixels, whatever width was asked
                ' for.
                If width < 120 Then width = 120
                c.MinimumWidth = 120
                column = c
            Case Else
                Dim c As Object = New DataGridViewTextBoxColumn
                c.ReadOnly = True
                column = c
        End Select
        column.HeaderCell.Style.Alignment = headAlign
        ' The header text doubles as the column name when no name is given, so two columns with
        ' the same header and no name share a name.
        If String.IsNullOrEmpty(name) Then name = header
        ' Check-box columns already set their header text above, with the spacing for the header
        ' box.
        If style <> CESEnum_GridColEditStyle.eStyleCheckBox Then column.HeaderText = header
        column.Name = name
        column.Width = width
        ' Width 0 gives a hidden, fixed-width column that cannot be sorted, as the next lines
        ' show.
        column.Visible = (width <> 0)
        ' Hidden, check-box and image columns are always NotSortable; other columns take the
        ' sortMode argument.
        column.SortMode = IIf(Not column.Visible Or style = CESEnum_GridColEditStyle.eStyleCheckBox Or style = CESEnum_GridColEditStyle.eStyleImage _
           , DataGridViewColumnSortMode.NotSortable, sortMode)
        If width = 0 Then column.Resizable = DataGridViewTriState.False
        ' ValueType comes from adoType, so eColIsDate columns are DateTime columns, which
        ' MyGrid_CellFormatting shows as times when the date is 1899-12-30.
        column.ValueType = adoType(dataType)
        ' Check-box and image cells are centred, Int and Decimal cells right-aligned, all others
        ' left-aligned.
        If style = CESEnum_GridColEditStyle.eStyleCheckBox Or style = CESEnum_GridColEditStyle.eStyleImage Then
            column.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        ElseIf dataType = CESEnum_GridColDataType.eColIsInt Or dataType = CESEnum_GridColDataType.eColIsDecimal Then
            column.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleRight
        Else
            column.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
        End If
        ' -1 means ColumnCount - 1, the filler's position, so the new column lands just before the
        ' filler and the filler stays last.
        If columnIndex_ = -1 Then
            columnIndex_ = MyBase.ColumnCount - 1
        ElseIf columnIndex_ > 0 Then
            ' A positive caller number goes through columnIndex; position 0 is used as it is and
            ' is how the selection column is inserted.
            columnIndex_ = columnIndex(columnIndex_)
        End If
        MyBase.Columns.Insert(columnIndex_, column)
        addCol = columnIndex_
        ' The grid position is turned back into a caller number. Example without selection column:
        ' grid columns are only the filler, the insert goes to 0, and 0 - 0 + 1 returns 1.
        addCol = Me.realColumnIndex(addCol)
L0:
        column = Nothing
        Exit Function
L1: '未知错误，多为默认添加列时调用，可能导致死循环
        ' Errors return -1, and the column built so far is dropped without being inserted.
        addCol = -1
        Resume L0
    End Function

    ''' <summary>
    ''' Maps the column data type to the .NET type given to the column's ValueType; anything not
    ''' listed is String.
    ''' </summary>
    Private Function adoType(ByVal BaseType As CESEnum_GridColDataType) As Type
        If BaseType = CESEnum_GridColDataType.eColIsInt Then
            Return System.Type.GetType("System.Int32")
        ElseIf BaseType = CESEnum_GridColDataType.eColIsDate Then
            Return System.Type.GetType("System.DateTime")
        ElseIf BaseType = CESEnum_GridColDataType.eColIsDecimal Then
            Return System.Type.GetType("System.Decimal")
        Else
            Return System.Type.GetType("System.String")
        End If
    End Function

    '因为validColumnIndex  GVScript 可能是1  列1，而（新）列0是隐藏的  返回实际列号
    Public Function columnIndex(ByVal columnIndex_ As Integer) As Integer
        ' Caller number to grid position. With the selection column and no binding going on, 1
        ' maps to 1 (after the check column); otherwise 1 maps to 0.
        Return columnIndex_ + IIf(Me._chkMultiSelect And Not Me._bDataSource, 1, 0) - 1
    End Function
    Public Function realColumnIndex(ByVal columnIndex_ As Integer) As Integer
        ' Inverse of columnIndex: grid position 2 gives caller number 2 with the selection column
        ' and 3 without it.
        Return columnIndex_ - IIf(Me._chkMultiSelect And Not Me._bDataSource, 1, 0) + 1
    End Function

    '根据dataTable 创建/匹配 grid结构，并自动赋值
    Public Sub setDataSource(ByVal rs As DataTable, _
          Optional ByVal hiddenCols As String = "", _
          Optional ByVal sortName As String = "", _
          Optional ByVal sortMode As SortOrder = SortOrder.None)
        ' Rebuilds the grid from a DataTable: clears columns, binds the table through a
        ' BindingSource, styles the generated columns, records the sort glyph, then adds the
        ' selection column and selects the first visible cell of row 0.
        Dim firstVisibleIndex As Integer
        ' Any error jumps to L0, so the cursor reset, the flag reset and the selection column
        ' still happen after a failed bind.
        On Error GoTo L0     '如果出现自定义 errorHandle 错误
        With MyBase.Cursor
            MyBase.UseWaitCursor = True
            MyBase.Cursor = Cursors.WaitCursor
        End With
        ' clearCols also sets DataSource to Nothing, so the generated columns of an earlier
        ' binding are removed too.
        Me.clearCols()      ''clear cols
        Me.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        Me.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        If rs Is Nothing Then
        Else
            ' Set before binding so OnRowEnter skips the base handler while the new rows appear,
            ' and so columnIndex adds no check-column offset until L0.
            Me._bDataSource = True
            ' The caller's table gets an extra _blank column, which becomes the last grid column
            ' and is styled as the filler below.
            If Not rs.Columns.Contains("_blank") Then rs.Columns.Add(New DataColumn("_blank"))
            Dim bs As New BindingSource(rs, Nothing)
            MyBase.DataSource = bs
            firstVisibleIndex = -1
            Dim i As Integer
            ' Stops one short of the last table column, the _blank filler, assuming it was
            ' appended last by this call.
            For i = 0 To rs.Columns.Count - 2
                Dim cName As String = rs.Columns.Item(i).ColumnName
                Dim column As DataGridViewColumn = MyBase.Columns(cName)
                With column
                    .ReadOnly = True
                    ' Column names with a fixed 12-character prefix show the rest of the name as
                    ' their header.
                    If Strings.Left(cName, 12) = "ExcelServer_" Then .HeaderText = Mid(cName, 13)
                    ' hiddenCols lists 1-based table column numbers split by commas: "1,3" hides
                    ' table columns 0 and 2. Spaces around numbers stop a match.
                    .Visible = Not f_itemExists(i + 1, hiddenCols, ",")
                    .Resizable = DataGridViewTriState.True
                    If Not .Visible Then
                        .Resizable = DataGridViewTriState.False
                    ElseIf firstVisibleIndex = -1 Then
                        firstVisibleIndex = i
                    End If
                    .HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                End With
            Next
            ' The last grid column is the bound _blank column; it gets the same look and behaviour
            ' as the filler built by addBlankColumn.
            Dim c As DataGridViewTextBoxColumn = MyBase.Columns(Me.ColumnCount - 1)
            Me.BlankColumnProp(c)
            '如果第一个可隐藏列都不可见，selectedIndex 返回 -1
            '若其后面的列可见
            If firstVisibleIndex = -1 Then firstVisibleIndex = i
            ' Only sets the header glyph and the recorded sort; the rows stay in table order.
            Me.sortColumn(sortName, sortMode)
        End If
L0:     '''''以上代码未执行后面代码
        ' Uses the overload below, so the width changes it causes do not raise ColumnWidthChanged.
        Me.AutoResizeColumns()      '' exclude foot end column
        Me._bDataSource = False
        With MyBase.Cursor
            MyBase.Cursor = Cursors.Default
            MyBase.UseWaitCursor = False
        End With
        If Me._chkMultiSelect Then
            ' The selection column is inserted after binding at grid position 0, so the first
            ' visible cell becomes that check cell.
            Me.addChkSelect()
            firstVisibleIndex = 0
        End If
        ' firstVisibleIndex is -1 here only when an error jumped to L0 before it was filled in;
        ' the last grid column is then used.
        If firstVisibleIndex = -1 Then firstVisibleIndex = Me.ColumnCount - 1
        If Me.RowCount > 0 Then MyBase.CurrentCell = MyBase.Rows(0).Cells(firstVisibleIndex)
    End Sub
    ''' <summary>
    ''' User resizing is switched off while auto-sizing so MyGrid_ColumnWidthChanged ignores these
    ''' changes; it is always switched back on afterwards.
    ''' </summary>
    Public Overloads Sub AutoResizeColumns()
        MyBase.AllowUserToResizeColumns = False
        MyBase.AutoResizeColumns()
        MyBase.AllowUserToResizeColumns = True
    End Sub
    ''' <summary>
    ''' Looks the column up by name, so its grid position is used without conversion; an unknown
    ''' name does nothing.
    ''' </summary>
    Public Overloads Sub AutoResizeColumn(ByVal columnName As String)
        Dim column As DataGridViewColumn = MyBase.Columns(columnName)
        If column IsNot Nothing Then MyBase.AutoResizeColumn(column.Index)
        column = Nothing
    End Sub
    Public Overloads Sub AutoResizeColumn(ByVal columnIndex As Integer)
        ' The integer overloads take caller column numbers and convert them through columnIndex.
        MyBase.AutoResizeColumn(Me.columnIndex(columnIndex))
    End Sub
    Public Overloads Sub AutoResizeColumn(ByVal columnIndex As Integer, ByVal autoSizeColumnMode As DataGridViewAutoSizeColumnMode)
        MyBase.AutoResizeColumn(Me.columnIndex(columnIndex), autoSizeColumnMode)
    End Sub

    Public Overloads Sub AutoResizeColumn(ByVal columnIndex As Integer, ByVal autoSizeColumnMode As DataGridViewAutoSizeColumnMode, _
            ByVal fixedHeight As Boolean)
        MyBase.AutoResizeColumn(Me.columnIndex(columnIndex), autoSizeColumnMode, fixedHeight)
    End Sub
    Public Overloads Sub AutoResizeColumn(ByVal columnName As String, ByVal autoSizeColumnMode As DataGridViewAutoSizeColumnMode)
        Dim column As DataGridViewColumn = MyBase.Columns(columnName)
        If column IsNot Nothing Then MyBase.AutoResizeColumn(column.Index, autoSizeColumnMode)
        column = Nothing
    End Sub
    Public Overloads Sub AutoResizeColumn(ByVal columnName As String, ByVal autoSizeColumnMode As DataGridViewAutoSizeColumnMode, _
            ByVal fixedHeight As Boolean)
        Dim column As DataGridViewColumn = MyBase.Columns(columnName)
        If column IsNot Nothing Then MyBase.AutoResizeColumn(column.Index, autoSizeColumnMode, fixedHeight)
        column = Nothing
    End Sub
    ''' <summary>
    ''' Records the sort and draws the header glyph without sorting rows. An unknown name leaves
    ''' _sortName unchanged but sets the mode to None; an empty name clears the name.
    ''' </summary>
    Public Sub sortColumn(ByVal columnName As String, ByVal sortMode As SortOrder)
        Dim _sortm As SortOrder = SortOrder.None
        If columnName <> "" Then
            Dim column As DataGridViewColumn = MyBase.Columns(columnName)
            If Not column Is Nothing Then
                column.HeaderCell.SortGlyphDirection = sortMode
                Me._sortName = column.Name
                _sortm = sortMode    'SortOrder 1 Ascending; 2 Descending
            End If
        Else
            Me._sortName = ""
        End If
        Me._sortMode = _sortm
    End Sub
    ''' <summary>
    ''' Sorts the rows by the named column through the base grid; SortOrder.None leaves the
    ''' direction at its default, Ascending.
    ''' </summary>
    Public Overloads Sub Sort(ByVal name As String, ByVal sortMode As SortOrder)
        Dim column As DataGridViewColumn = MyBase.Columns(name)
        Dim _sortm As ListSortDirection
        If sortMode = SortOrder.Ascending Then
            _sortm = ListSortDirection.Ascending
        ElseIf sortMode = SortOrder.Descending Then
            _sortm = ListSortDirection.Descending
        End If
        MyBase.Sort(column, _sortm)
    End Sub
    ''' <summary>
    ''' Converts a 2-D array into combo items through getArrayList and binds them to a drop-down
    ''' column; columns of other types are left alone.
    ''' </summary>
    Public Sub setDropDown(ByVal columnIndex_ As Integer, ByRef arr As Object)
        If MyBase.ColumnCount = 0 Then Exit Sub
        '将当前ColumnIndex 转为ini gridview中真实 Index
        columnIndex_ = columnIndex(columnIndex_)
        If columnIndex_ > MyBase.ColumnCount Then Exit Sub

        If TypeOf MyBase.Columns(columnIndex_) Is DataGridViewComboBoxColumn Then
            Dim column As DataGridViewComboBoxColumn = MyBase.Columns(columnIndex_)
            setDropDown(column, getArrayList(arr))
        End If
    End Sub
    ''' <summary>
    ''' The list items must expose text and item properties: the first is shown, the second becomes
    ''' the cell value and SelectedValue.
    ''' </summary>
    Public Sub setDropDown(ByVal column As DataGridViewComboBoxColumn, ByRef arr As ArrayList)
        If column Is Nothing Then Exit Sub
        column.DataSource = arr
        column.DisplayMember = "text"
        column.ValueMember = "item" 'combobox selectindexChanged 可引用combobox.selectedIndex
    End Sub
    Public Sub setDropDown(ByVal columnIndex_ As Integer, ByRef arr As ArrayList)
        If MyBase.ColumnCount = 0 Then Exit Sub
        '将当前ColumnIndex 转为ini gridview中真实 Index
        columnIndex_ = columnIndex(columnIndex_)
        If columnIndex_ > MyBase.ColumnCount Then Exit Sub
        If TypeOf MyBase.Columns(columnIndex_) Is DataGridViewComboBoxColumn Then
            Dim column As DataGridViewComboBoxColumn = MyBase.Columns(columnIndex_)
            setDropDown(column, arr)
        End If
    End Sub
    ''' <summary>
    ''' Name-based overloads look the column up directly, with no caller-number conversion.
    ''' </summary>
    Public Sub setDropDown(ByVal columnName As String, ByRef arr As Object)
        If MyBase.ColumnCount = 0 Then Exit Sub
        If columnName = "" Then Exit Sub
        If TypeOf MyBase.Columns(columnName) Is DataGridViewComboBoxColumn Then
            Dim column As DataGridViewComboBoxColumn = MyBase.Columns(columnName)
            setDropDown(column, getArrayList(arr))
        End If
    End Sub

    Public Sub setDropDown(ByVal columnName As String, ByRef arr As ArrayList)
        If MyBase.ColumnCount = 0 Then Exit Sub
        If columnName = "" Then Exit Sub
        If TypeOf MyBase.Columns(columnName) Is DataGridViewComboBoxColumn Then
            Dim column As DataGridViewComboBoxColumn = MyBase.Columns(columnName)
            setDropDown(column, arr)
        End If
    End Sub
    ''' <summary>
    ''' Public form always clears, whatever the flag; the private overload ignores it and removes
    ''' the data source and all columns, filler included.
    ''' </summary>
    Public Sub clearCols()      '即使在初始 Cols中加入个隐藏_blank, 
        Me.clearCols(True)
    End Sub
    ''' <summary>
    ''' Fills a row from the left with the given values; with the selection column, its cell is
    ''' first set to False, unticking the row.
    ''' </summary>
    Public Sub setRow(ByVal rowIndex As Integer, ByVal ParamArray values() As Object)
        If rowIndex < 0 Then Exit Sub
        If rowIndex > MyBase.RowCount - 1 Then Exit Sub
        Dim n As Integer = UBound(values, 1)
        ' Refuses rows with more values than the grid has columns, counting the selection column.
        ' Example: 3 values plus the check column need at least 4 columns.
        If n + 1 + IIf(Me._chkMultiSelect, 1, 0) > MyBase.ColumnCount Then Exit Sub
        If Me._chkMultiSelect Then
            ' v has one more slot than values, so slot 0 takes the check value and the values are
            ' copied from slot 1.
            Dim v(n + 1) As Object      '{} 为任意类型，随划分，
            v(0) = False
            values.CopyTo(v, 1)
            MyBase.Rows(rowIndex).SetValues(v)
        Else
            MyBase.Rows(rowIndex).SetValues(values)
        End If
    End Sub

    ''' <summary>
    ''' Like setRow, but puts MultiSelected into grid column 0 when that column is the selection
    ''' column or any other check-box column.
    ''' </summary>
    Public Sub setRow(ByVal rowIndex As Integer, ByVal MultiSelected As Boolean, ByVal ParamArray values() As Object)
        If rowIndex < 0 Then Exit Sub
        If rowIndex > MyBase.RowCount - 1 Then Exit Sub
        Dim n As Integer = UBound(values, 1)
        If n + 1 + IIf(Me._chkMultiSelect, 1, 0) > MyBase.ColumnCount Then Exit Sub
        If Me._chkMultiSelect Then
            Dim v(n + 1) As Object      '{} 为任意类型，随划分
            v(0) = MultiSelected
            values.CopyTo(v, 1)
            MyBase.Rows(rowIndex).SetValues(v)
        ElseIf TypeOf MyBase.Columns(0) Is DataGridViewCheckBoxColumn Then  '普通编辑 0列， 不打勾在此不赋值
            '''MultiSelected= true MultiSelect 设置"1" MultiSelected= false" 2中设置false自动会设"0"
            Dim v(n + 1) As Object      '{} 为任意类型，随划分
            ' In this branch column 0 is an ordinary check-box column, so the values after it
            ' still start at grid column 1.
            v(0) = MultiSelected
            values.CopyTo(v, 1)
            MyBase.Rows(rowIndex).SetValues(v)
        Else
            MyBase.Rows(rowIndex).SetValues(values)
        End If
    End Sub

    ''' <summary>
    ''' Sets one column to the same value in every row. Caller number 0, or colIsChkBoxSel, means
    ''' grid column 0, the selection column; other numbers go through columnIndex.
    ''' </summary>
    Public Sub checkedAllCol(ByVal columnIndex_ As Integer, ByVal [checked] As Boolean, Optional ByVal colIsChkBoxSel As Boolean = False)
        If MyBase.RowCount = 0 Then Exit Sub
        If columnIndex_ = 0 Or colIsChkBoxSel Then
            columnIndex_ = 0
        Else
            columnIndex_ = columnIndex(columnIndex_)
        End If
        Dim row As DataGridViewRow
        For Each row In MyBase.Rows
            row.Cells(columnIndex_).Value = [checked]
        Next
    End Sub

    ''定位行 ref function TransVariant
    Public Function FindRow(ByVal columnIndex_ As Integer, ByVal value As Object, Optional ByVal firstRow As Integer = 0) As Integer
        ' Returns the first row at or after firstRow whose text in the caller column equals
        ' value.ToString, or -1 when none match or firstRow is past the last row.
        Dim rowIndex As Integer = -1
        If firstRow < MyBase.RowCount Then
            ' Comparison is by text, so a Decimal 1.5 matches only if the cell text is exactly
            ' "1.5"; value must not be Nothing, or ToString fails.
            For r As Integer = firstRow To MyBase.RowCount - 1
                '***** 非文本字段 内容 在grid中的值常与查询时 value的值不一致
                If Me.text(r, columnIndex_) = value.ToString Then
                    rowIndex = r
                    Exit For
                End If
            Next
        End If
        Return rowIndex
    End Function

    '' 行
    Public ReadOnly Property currentRowIndex() As Integer
        Get
            ' With no current row this returns 0, the same as when the first row is current.
            If MyBase.CurrentRow Is Nothing Then Return 0
            Return MyBase.CurrentRow.Index
        End Get
    End Property
    ''' <summary>
    ''' Value including an uncommitted edit, for a caller column number; the row index is not
    ''' range-checked.
    ''' </summary>
    Public Function EditedFormattedValue(ByVal rowIndex As Integer, ByVal colIndex As Integer) As Object
        Return MyBase.Rows(rowIndex).Cells(Me.columnIndex(colIndex)).EditedFormattedValue
    End Function

    '   ColumnWidth function
    Public WriteOnly Property autoSizeMode(ByVal columnIndex_ As Integer) As DataGridViewAutoSizeColumnMode
        Set(ByVal value As DataGridViewAutoSizeColumnMode)
            ' The current width becomes the minimum, so a later auto-size can widen the column but
            ' not narrow it below that width.
            With MyBase.Columns(Me.columnIndex(columnIndex_))
                .MinimumWidth = .Width
                .AutoSizeMode = value
            End With
        End Set
    End Property

    '''row 
    Public Sub UpRow()
        ' UpRow and DownRow move the current row, or the given row, by one place through
        ' UpDownRow; the first row cannot move up or the last one down.
        If MyBase.CurrentRow Is Nothing Then Exit Sub
        Me.UpRow(MyBase.CurrentRow.Index)
    End Sub

    Public Sub UpRow(ByVal rowIndex As Integer)
        If rowIndex = 0 Then Exit Sub
        Me.UpDownRow(rowIndex, -1)
    End Sub
    Public Sub DownRow()
        If MyBase.CurrentRow Is Nothing Then Exit Sub
        Me.DownRow(MyBase.CurrentRow.Index)
    End Sub
    Public Sub DownRow(ByVal rowIndex As Integer)
        If rowIndex >= MyBase.RowCount - 1 Then Exit Sub
        Me.UpDownRow(rowIndex, 1)
    End Sub
    ''' <summary>
    ''' Makes the row current and selected, keeping the current column; with no current cell the
    ''' error is only written to the console.
    ''' </summary>
    Public Sub SelectedRow(ByVal rowIndex As Integer)
        If rowIndex < 0 Or rowIndex > MyBase.RowCount - 1 Then Exit Sub
        Try
            Dim colIndex As Integer = MyBase.CurrentCell.ColumnIndex   ''adodc.recordsource 后 MyBase.CurrentCell = Nothing
            MyBase.ClearSelection()
            MyBase.CurrentCell = MyBase.Rows(rowIndex).Cells(colIndex)
            MyBase.Rows(rowIndex).Selected = True
        Catch Ex As Exception
            Console.WriteLine(Ex.Message)
        End Try
    End Sub

    ''color function
    Public Sub SetRowColor(ByVal r1 As Integer)
        ' The short overloads forward with r2 = 0, meaning the single row r1, and colour -1, which
        ' is read only for eCustomColor.
        Me.SetRowColor(r1, 0, CESEnum_GrdColor.eNoColor, -1)
    End Sub
    Public Sub SetRowColor(ByVal r1 As Integer, ByVal r2 As Integer)
        Me.SetRowColor(r1, r2, CESEnum_GrdColor.eNoColor, -1)
    End Sub
    Public Sub SetRowColor(ByVal r1 As Integer, ByVal colorType As CESEnum_GrdColor)
        Me.SetRowColor(r1, 0, colorType, -1)
    End Sub
    Public Sub SetRowColor(ByVal r1 As Integer, ByVal r2 As Integer, ByVal colorType As CESEnum_GrdColor)
        Me.SetRowColor(r1, r2, colorType, -1)
    End Sub
    Public Sub SetRowColor(ByVal r1 As Integer, ByVal colorType As CESEnum_GrdColor, ByVal [color] As Integer)
        Me.SetRowColor(r1, 0, colorType, [color])
    End Sub
    Public Sub SetRowColor(ByVal r1 As Integer, ByVal r2 As Integer, ByVal colorType As CESEnum_GrdColor, ByVal Color As Integer)
        ' r2 = 0 means "just r1", so a range ending at row 0 cannot be given separately; rows r1
        ' to r2 are coloured inclusively.
        If r2 = 0 Then r2 = r1
        ' Both ends must be valid row indexes; a range with r1 greater than r2 passes here but
        ' colours nothing.
        If Not (Me.ValidR_(r1) And Me.ValidR_(r2)) Then Exit Sub
        Dim _BackColor As System.Drawing.Color
        Dim _ForeColor As System.Drawing.Color
        If colorType = CESEnum_GrdColor.eCustomColor Then '自定义颜色
            ' The Integer is a packed ARGB value, so -1 gives opaque white.
            _BackColor = System.Drawing.Color.FromArgb(Color)
            _ForeColor = MyBase.ForeColor
        ElseIf colorType = CESEnum_GrdColor.eNoColor Then
            ' With the grid background left at SystemColors.Window, as the constructor sets it,
            ' CellPainting treats these rows as uncoloured and stripes them again.
            _BackColor = MyBase.BackgroundColor
            _ForeColor = MyBase.ForeColor
        ElseIf colorType = CESEnum_GrdColor.eSelectedColor Then
            _BackColor = MyBase.DefaultCellStyle.SelectionBackColor
            _ForeColor = MyBase.DefaultCellStyle.SelectionForeColor
        End If
        ' Each row in the range gets its own copy of the style, as CellPainting restripes a row's
        ' style in place.
        Dim style As New DataGridViewCellStyle
        style.BackColor = _BackColor
        style.ForeColor = _ForeColor
        Dim i As Integer
        For i = r1 To r2
            MyBase.Rows(i).DefaultCellStyle = style.Clone()
        Next
    End Sub
    ''width function
    Public Sub SetColumnWidth(ByVal columnIndex1 As Integer, ByVal width As Integer)
        ' Number 0 is ignored; the column found must be a text box column, or the cast fails.
        If columnIndex1 = 0 Then Exit Sub
        Dim col As DataGridViewTextBoxColumn = MyBase.Columns(Me.columnIndex(columnIndex1))
        col.Width = width
    End Sub

    Public Sub SetColumnWidth(ByVal columnName As String, ByVal width As Integer)
        If columnName Is Nothing Then Exit Sub
        Dim col As DataGridViewTextBoxColumn = MyBase.Columns(columnName)
        col.Width = width
    End Sub
#End Region
#Region "dgv 事件"
    ''' <summary>
    ''' With autoSort off, a left click on a sortable header only flips the recorded sort and raises
    ''' headerClicked, leaving the sorting to the caller; everything else goes to the base handler.
    ''' </summary>
    Protected Overrides Sub OnColumnHeaderMouseClick(ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs)
        Dim column As DataGridViewColumn = MyBase.Columns(e.ColumnIndex)
        Dim autoFilterColumnHeaderCell As DataGridViewAutoFilterColumnHeaderCell = TryCast(column.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)
        ' A click that opened an auto-filter drop-down list is not treated as a sort click.
        If Not autoFilterColumnHeaderCell Is Nothing AndAlso autoFilterColumnHeaderCell.dropDownListBoxClicked Then Return
        If Not Me._autoSort AndAlso e.Button.Equals(MouseButtons.Left) _
              Then
            '' Switch the sort order when a sortable column header is clicked.
            If Not column Is Nothing AndAlso column.SortMode <> DataGridViewColumnSortMode.NotSortable Then
                ' Clicking the ascending column again makes it descending; any other click,
                ' including one on a new column, makes it ascending. Example: A, A, A gives
                ' ascending, descending, ascending.
                If Me._sortName = column.Name AndAlso Me._sortMode = SortOrder.Ascending Then
                    Me._sortMode = SortOrder.Descending
                Else
                    Me._sortMode = SortOrder.Ascending
                End If
                Me._sortName = column.Name
                RaiseEvent headerClicked(Me._sortName, Me._sortMode)
            End If
        Else
            ' Right clicks, or any click with autoSort on, get the grid's own handling, including
            ' automatic sorting.
            MyBase.OnColumnHeaderMouseClick(e)
        End If
    End Sub

    '   combobox选中一下即list展开
    Protected Overrides Sub OnCellEnter(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If TypeOf MyBase.Rows(e.RowIndex).Cells(e.ColumnIndex) Is DataGridViewComboBoxCell Then
            ' Pressing F4 opens a combo box cell's list as soon as the cell is entered.
            SendKeys.Send("{F4}")
        End If
        MyBase.OnCellEnter(e)
    End Sub

    '   默认小手状态，有content单击才为hand 
    Protected Overrides Sub OnCellContentClick(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        ' Clicks with row index -1 are on a header, so CellContentClick is not raised for them.
        If e.RowIndex < 0 Then Exit Sub     '0 行可有
        MyBase.OnCellContentClick(e)
    End Sub

    ''' <summary>
    ''' DataGridView reuses editing controls, so handlers are added here on each show and removed in
    ''' OnCellEndEdit; without that pairing one change would raise the event several times.
    ''' </summary>
    Protected Overrides Sub OnEditingControlShowing(ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs)
        If TypeOf e.Control Is DataGridViewPopButtonEditingControl Then
            _PopButton = e.Control
            AddHandler _PopButton.popClear, AddressOf onPopClear
            AddHandler _PopButton.Popup, AddressOf onPopup
        ElseIf TypeOf e.Control Is DataGridViewComboBoxEditingControl Then
            _comboBox = e.Control
            ' DropDownList limits the cell to list items, so SelectedValue always comes from the
            ' bound item list.
            _comboBox.DropDownStyle = ComboBoxStyle.DropDownList
            AddHandler _comboBox.SelectedIndexChanged, AddressOf onSelectedIndexChanged
        End If
        MyBase.OnEditingControlShowing(e)
    End Sub

    Protected Overrides Sub OnRowEnter(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)    ''datasource 时 再datagridview.datasource = me.datasource
        ' Skips the base handler, and so RowEnter, while setDataSource is binding.
        If Me._bDataSource Then Exit Sub
        MyBase.OnRowEnter(e)
    End Sub

    ''' <summary>
    ''' Unhooks the editing controls hooked in OnEditingControlShowing and forgets them.
    ''' </summary>
    Protected Overrides Sub OnCellEndEdit(ByVal e As System.Windows.Forms.DataGridViewCellEventArgs)
        If Not _PopButton Is Nothing Then
            RemoveHandler _PopButton.Popup, AddressOf onPopup
            RemoveHandler _PopButton.popClear, AddressOf onPopClear
            _PopButton = Nothing
        End If
        If Not _comboBox Is Nothing Then
            RemoveHandler _comboBox.SelectedIndexChanged, AddressOf onSelectedIndexChanged
            _comboBox = Nothing
        End If
        MyBase.OnCellEndEdit(e)
    End Sub
#End Region
#Region "private function & object"
    ''' <summary>
    ''' The filler column is appended at the end; addCol inserts later columns before it.
    ''' </summary>
    Private Sub addBlankColumn()
        Dim c As New DataGridViewTextBoxColumn
        Me.BlankColumnProp(c)
        MyBase.Columns.Add(c)
    End Sub
    ''' <summary>
    ''' The filler is read-only, unsortable, fixed in width by the user and set to Fill, so it takes
    ''' up the spare width right of the data columns.
    ''' </summary>
    Private Sub BlankColumnProp(ByRef column As DataGridViewTextBoxColumn)
        With column
            .ReadOnly = True
            .Name = "_Blank"
            .HeaderText = ""
            .SortMode = DataGridViewColumnSortMode.NotSortable
            .Resizable = DataGridViewTriState.False
            .Width = 30
            .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
        End With
    End Sub
    '如果不存在则aa=nothing
    Private Function getImage(ByVal fileName As String, ByVal ValueIsIcon As Boolean) As Object
        ' Any load error is ignored and the function returns Nothing, which leaves the image cell
        ' empty.
        On Error Resume Next
        If ValueIsIcon Then
            getImage = New Icon(fileName)
        Else
            getImage = Bitmap.FromFile(fileName)
        End If
    End Function
    ''' <summary>
    ''' Inserts the selection column at grid position 0: a 30-pixel check-box column named
    ''' _chkMultiSelect whose header check box starts as MultiSelectChecked.
    ''' </summary>
    Private Sub addChkSelect()
        addCol("_chkMultiSelect", 30, CESEnum_GridColEditStyle.eStyleCheckBox, CESEnum_GridColDataType.eColIsString, _
            DataGridViewContentAlignment.MiddleCenter, 0, , , True, Me._MultiSelectChecked)
    End Sub

    Private Sub MyGrid_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles MyBase.ColumnWidthChanged
        ' AllowUserToResizeColumns is False only inside AutoResizeColumns, so program-made width
        ' changes are not reported.
        If Not MyBase.AllowUserToResizeColumns Then Return
        ' The filler, the selection column and hidden columns are never reported; others are
        ' reported with their caller number.
        If e.Column.Index = MyBase.ColumnCount - 1 Then Exit Sub
        If Me._chkMultiSelect AndAlso e.Column.Index = 0 Then Exit Sub
        If Not e.Column.Visible Then Exit Sub
        RaiseEvent ColumnWidthChanged(Me.realColumnIndex(e.Column.Index), e.Column.Name, e.Column.HeaderText, e.Column.Width)
    End Sub
    ''   FormattingEventArgs 在此事件中，被格式化 的单元格的 e.Value 是原始数据，而不是给用户看的格式化值。
    Private Sub MyGrid_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles MyBase.CellFormatting
        ' Header cells have row index -1 and are not formatted here.
        If e.RowIndex < 0 Then Exit Sub
        ' Only DateTime columns with a non-null, non-empty value are looked at.
        If Not Me.Columns(e.ColumnIndex).ValueType Is Nothing AndAlso Me.Columns(e.ColumnIndex).ValueType.Equals(System.Type.GetType("System.DateTime")) _
            AndAlso Not IsDBNull(e.Value) AndAlso Not String.IsNullOrEmpty(e.Value) Then
            ' 1899-12-30 is the OLE Automation zero date; a time stored on it, such as 1899-12-30
            ' 14:30, is shown in the short-time format "t" without the date.
            If (CDate(e.Value) - CDate("1899-12-30")).Days = 0 Then
                e.CellStyle.Format = "t"
            End If
        End If
    End Sub

    ''' <summary>
    ''' When filtering is on and the bound BindingSource has rows, each visible column except one
    ''' named exactly _blank gets an auto-filter header wrapping its current header.
    ''' </summary>
    Private Sub MyGrid_DataSourceChanged(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.DataSourceChanged
        ' Check for little or no functional benefit of filtering.
        If Not Me.filteringEnabledValue OrElse Me.DataSource Is Nothing _
           OrElse TryCast(Me.DataSource, BindingSource).Count = 0 Then
            Return
        End If
        Dim column As DataGridViewColumn
        For Each column In Me.Columns
            If column.Visible AndAlso Not column.Name.Equals("_blank") Then
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
            End If
        Next column
    End Sub

    '   after autofilter popup ，down或up keyDown 显示dropDownList
    Private Sub MyGrid_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Alt+Down or Alt+Up opens the filter list of the current cell's column when that column
        ' has an auto-filter header.
        If e.Alt AndAlso (e.KeyCode = Keys.Down OrElse e.KeyCode = Keys.Up) AndAlso Me.CurrentCell IsNot Nothing Then
            Dim filterColumnHeaderCell As DataGridViewAutoFilterColumnHeaderCell = TryCast(Me.CurrentCell.OwningColumn.HeaderCell, DataGridViewAutoFilterColumnHeaderCell)
            If Not filterColumnHeaderCell Is Nothing Then
                filterColumnHeaderCell.ShowDropDownList()
                e.Handled = True
            End If
        End If
    End Sub

    '不包含 特殊情况下 backcolor= 0（室内白）
    '   重新给 强制DataGridView 中 交叉色 的行改回去
    Private Sub MyBase_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles MyBase.CellPainting
        ' Body rows are painted here; column header cells, with row index -1, keep default
        ' painting.
        If e.RowIndex >= 0 Then
            '''' 行调色
            Dim VStyle As DataGridViewCellStyle = MyBase.Rows(e.RowIndex).DefaultCellStyle
            ' A row whose colour is the stripe grey, the window colour or ARGB 0, which an unset
            ' Color gives, is taken as uncoloured; any other colour, such as one set by
            ' SetRowColor, is kept.
            If VStyle.BackColor.Equals(oddColor) _
             Or VStyle.BackColor.Equals(SystemColors.Window) _
             Or VStyle.BackColor.ToArgb.Equals(0) Then
                ' Row index 1 is the second row, so 1, 3, 5 and so on are grey and 0, 2, 4 white.
                If (e.RowIndex + 1) Mod 2 = 0 Then ' Regardless of Alternating state assume we want a modified AlternatingRowsDefaultCellStyle
                    VStyle.BackColor = oddColor
                Else
                    VStyle.BackColor = SystemColors.Window ' Else use a predefined default
                End If
            End If
            ' The style object was changed in place above; this puts it back as the row's default
            ' style.
            MyBase.Rows(e.RowIndex).DefaultCellStyle = VStyle

            '''' 绘制行号
            e.Paint(e.ClipBounds, DataGridViewPaintParts.All)
            ' Column index -1 is the row header, where the 1-based row number is drawn
            ' right-aligned inside a 2-pixel margin.
            If e.ColumnIndex < 0 Then
                Dim RowHeaderBounds As Rectangle = e.CellBounds
                RowHeaderBounds.Inflate(-2, -2)
                TextRenderer.DrawText(e.Graphics, (e.RowIndex + 1).ToString(), e.CellStyle.Font, RowHeaderBounds, e.CellStyle.ForeColor, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
            End If
            ' Marks the cell as painted so the grid does not paint it again over the row number.
            e.Handled = True
        End If

        '   mygrid 绘背景色
    End Sub

    Private Sub onSelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If _comboBox Is Nothing Then Exit Sub
        If TypeOf MyBase.CurrentCell Is DataGridViewComboBoxCell Then
            ' Reports the row, the caller column number, the selected item's value and its text.
            RaiseEvent SelectedIndexChanged(MyBase.CurrentCell.RowIndex, Me.realColumnIndex(MyBase.CurrentCell.ColumnIndex), _comboBox.SelectedValue, _comboBox.Text)
        End If
        '取ItemData
    End Sub

    ''' <summary>
    ''' Converts the pop-button column position to the caller's numbering before raising.
    ''' </summary>
    Private Sub onPopup(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
        RaiseEvent popup(rowIndex, Me.realColumnIndex(columnIndex))
    End Sub

    Private Sub onPopClear(ByVal rowIndex As Integer, ByVal columnIndex As Integer)
        RaiseEvent popClear(rowIndex, Me.realColumnIndex(columnIndex))
    End Sub

    ''' <summary>
    ''' Reads a 2-D array whose first index is 0 for the item value and 1 for the text, and whose
    ''' second index runs over the entries; entries missing either part are skipped.
    ''' </summary>
    Private Function getArrayList(ByVal arr As Object) As ArrayList
        Dim al As New ArrayList
        Dim i, m As Integer
        ' m is the upper bound of the entry index. Example: an array dimensioned (1, 2) has three
        ' entries, 0 to 2.
        m = UBound(arr, 2)
        Dim o As cboItem
        For i = 0 To m
            If Not arr(0, i) Is Nothing Then
                If Not arr(1, i) Is Nothing Then
                    ' cboItem takes the text first and the item value second.
                    o = New cboItem(arr(1, i).ToString, arr(0, i))
                    al.Add(o)
                End If
            End If
        Next
        Return al

    End Function

    ''' <summary>
    ''' upDown is -1 to move a row up and 1 to move it down; the current column is kept for the
    ''' moved row.
    ''' </summary>
    Private Sub UpDownRow(ByVal rowIndex As Integer, ByVal upDown As Integer)
        Try
            Dim colIndex As Integer = MyBase.CurrentCell.ColumnIndex     '''用行spaceInofo=null 调用
            Dim row As DataGridViewRow = MyBase.Rows(rowIndex)
            ' The row is removed first and put back at rowIndex + upDown. Example: moving row 3
            ' down removes it, then inserts at 4, after the row that was at 4. Any exception,
            ' including one from a missing current cell, is only written to the console and the
            ' move is dropped. A bound grid takes no row back, so its rows are not moved.
            If MyBase.DataSource IsNot Nothing Then Exit Sub
            MyBase.Rows.RemoveAt(rowIndex)
            MyBase.Rows.Insert(rowIndex + upDown, row)
            MyBase.ClearSelection()
            MyBase.CurrentCell = row.Cells(colIndex)
            row.Selected = True
        Catch Ex As Exception
            Console.WriteLine(Ex.Message)
        End Try
    End Sub
    Private Sub clearCols(ByVal withChk As Boolean)
        ' Errors while clearing are ignored, so the call always returns.
        On Error Resume Next
        MyBase.DataSource = Nothing
        If MyBase.ColumnCount > 0 Then MyBase.Columns.Clear()
    End Sub
    Private Sub OnCheckBoxHeaderClicked(ByVal sender As Object, ByVal e As DataGridViewCheckBoxHeaderEventArgs)
        ' Ends any edit first, so an open editor does not write its value back over the cells set
        ' below.
        MyBase.EndEdit()
        Dim row As DataGridViewRow
        Dim cell As DataGridViewCell
        For Each row In MyBase.Rows
            cell = row.Cells(e.columnIndex)
            ' Read-only cells keep their value; all other cells of the column get the header's
            ' check state.
            If Not cell.ReadOnly Then cell.Value = e.checkState
            cell = Nothing
        Next
        ' The event args are changed in place to the caller's column number before the event is
        ' raised.
        e.columnIndex = Me.realColumnIndex(e.columnIndex)
        RaiseEvent CheckBoxHeaderClicked(sender, e)
    End Sub
    Private Function f_itemExists(ByVal itemName As String, ByRef itemList As String, Optional ByVal splitChar As String = ",") As Boolean
        f_itemExists = False
        If Len(itemList) = 0 Then Exit Function
        ' Wrapping both the list and the item in the separator matches whole items only: "1" is
        ' found in "1,12" but not in "12,21".
        f_itemExists = InStr(splitChar & itemList & splitChar, splitChar & itemName & splitChar) > 0
    End Function
    ''' <summary>
    ''' True only for an index between 0 and RowCount - 1; otherwise the function ends with its
    ''' default value, False.
    ''' </summary>
    Private Function ValidR_(ByVal r As Integer) As Boolean
        If r < 0 Or r >= MyBase.RowCount Then Exit Function
        Return True
    End Function
#End Region

End Class
