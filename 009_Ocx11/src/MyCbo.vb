' Extends the combo box so that each entry pairs a value with a display text, wrapped in a
' cboItem, and entries can be found, selected or removed by value instead of by index. When
' autoSize is on, addItem and addRange measure each display text with lenReal and widen the
' dropdown to seven pixels per unit. They never narrow it. addRange adds its rows through addItem
' with sizing off, then sizes once for its longest text.
<System.Drawing.ToolboxBitmap(GetType(ComboBox))> _
Partial Public Class MyCbo
    Inherits ComboBox


    Private mbAutoSize As Boolean
    Private Const cstCboLenPer = 7
    Sub New()
        ' 为支持设计器所必需
        InitializeComponent()

        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.Name = "MyCbo"
        Me.DisplayMember = "text"
        Me.ValueMember = "item"
    End Sub
    Public Property autoSize() As Boolean
        Set(ByVal Value As Boolean)
            mbAutoSize = Value
        End Set
        Get
            Return mbAutoSize
        End Get
    End Property
    ''' <summary>
    ''' Expects a two-dimensional array. For each second index, the first index 0 holds the value
    ''' and 1 holds the display text. An empty text falls back to the value's string.
    ''' </summary>
    Sub addRange(ByVal items As System.Array)
        If Not IsArray(items) Then Return
        Dim iWidth, Width_old As Integer
        Dim a As Integer
        Dim iLenMax As Integer
        Dim vText As String
        '和设计器中的区别，默认情况下显示item,在程序
        '中如果使用additem或 addRange添加时后，如果设定那么相应字段对于初值设定那么显示就按照设定.

        If mbAutoSize Then
            Width_old = Me.DropDownWidth
            iLenMax = 0
        End If
        For a = 0 To UBound(items, 2) Step 1
            vText = items(1, a).ToString
            If vText = "" Then
                vText = items(0, a).ToString
            End If
            ' Sizing is off here so the width is set only once, after the loop, from the largest
            ' measured length.
            addItem(items(0, a), vText, False)
            If mbAutoSize Then
                iWidth = lenReal(vText)
                If iWidth > iLenMax Then iLenMax = iWidth
            End If
        Next

        If mbAutoSize Then
            ' For example, a longest text of 12 units gives 84. If the current width is 100
            ' nothing changes; if it is 60 the dropdown grows to 84.
            iLenMax = iLenMax * cstCboLenPer
            If iLenMax > Width_old Then
                Me.DropDownWidth = iLenMax
            End If
        End If

    End Sub
    ''' <summary>
    ''' Returns the index the entry got in Items. An empty text shows the value's own string, so
    ''' addItem(5) displays "5".
    ''' </summary>
    Function addItem(ByVal item As Object, Optional ByVal text As String = "", Optional ByVal sizing As Boolean = True) As Integer
        Dim iWidth, Width_old As Integer
        Dim Len_ As Integer
        Dim vText As String
        If mbAutoSize And sizing Then
            Width_old = Me.DropDownWidth
        End If
        If text = "" Then
            vText = item.ToString
        Else
            vText = text
        End If

        addItem = Me.Items.Add(New cboItem(vText, item))
        If mbAutoSize And sizing Then
            Len_ = lenReal(vText)
            iWidth = Len_ * cstCboLenPer
            If iWidth > Width_old Then
                Me.DropDownWidth = iWidth
            End If
        End If
    End Function
    Overrides Property Text() As String
        Set(ByVal Value As String)
            MyBase.Text = Value
        End Set
        Get
            Return MyBase.Text()
        End Get
    End Property
    ''' <summary>
    ''' Setting selects the first entry whose value equals the given one, and leaves the selection
    ''' alone if none matches. Getting returns the selected entry's value, or Nothing when nothing
    ''' is selected.
    ''' </summary>
    Public Property ItemData() As Object
        Set(ByVal Value As Object)
            '在程序中增加itme时，如果条条值输入唯一，不重复性，可是可以仿访问data属性.
            Dim iloop As Integer
            For iloop = 0 To Me.Items.Count - 1
                If Me.Items(iloop).item = Value Then
                    MyBase.SelectedIndex = iloop
                    Exit For
                End If
            Next
        End Set
        Get
            If MyBase.SelectedIndex <> -1 Then
                Return Me.SelectedItem.item
            Else
                Return Nothing
            End If
        End Get
    End Property
     
    Overrides Property SelectedIndex() As Integer
        Set(ByVal Value As Integer)
            MyBase.SelectedIndex = Value
        End Set

        Get
            Return MyBase.SelectedIndex
        End Get
    End Property
    Public Sub clear()
        Me.Items.Clear()
    End Sub
    Public Sub RemoveItem(ByVal value As Object)
        Dim iloop As Integer
        For iloop = 0 To Me.Items.Count - 1
            If Me.Items(iloop).item = value Then
                Me.Items.RemoveAt(iloop)
                Exit For
            End If
        Next

    End Sub
    Public Sub RemoveIndex(ByVal index As Integer)
        ' -1, the index meaning no selection, is ignored so that SelectedIndex can be passed
        ' straight in.
        If index = -1 Then Return
        Me.Items.RemoveAt(index)
    End Sub
    ''' <summary>
    ''' Counts display units: a character whose Asc value lies in the range below adds two, and
    ''' every other character adds one. So a three-character string with one such character measures
    ''' 4, and an empty string measures 0.
    ''' </summary>
    Private Function lenReal(ByVal stringName As String) As Integer
        Dim vASC As Integer
        Dim i, iLen As Integer
        If stringName = "" Then
            lenReal = 0
            Exit Function
        End If

        iLen = 0
        For i = 1 To Len(stringName) Step 1
            vASC = Asc(Mid(stringName, i, 1))
            If vASC >= -23640 And vASC <= -1888 Then
                iLen = iLen + 2
            Else
                iLen = iLen + 1
            End If
        Next i
        lenReal = iLen
    End Function
End Class
