''' <summary>
''' Draws a tab control entirely by hand: the constructor switches on user painting, and OnPaint
''' hands the Graphics to DrawTagControl, which fills the background and draws the page border. It
''' then calls DrawTabs once per tab to fill and outline each tab's shape and draw its image and
''' text. Colours come from the private fields behind the properties. The selection style also
''' decides whether each tab takes its colour from its page or from the unselected colour. Changing
''' the selected tab invalidates the control so the colours are worked out again.
''' </summary>
Public Class FlatTabControl

#Region " New ReDraw Code "
    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        ' With UserPaint and AllPaintingInWmPaint set, OnPaint does all the drawing, and double
        ' buffering keeps the hand-drawn layers from flickering.
        Me.SetStyle(ControlStyles.OptimizedDoubleBuffer, True)
        Me.SetStyle(ControlStyles.StandardDoubleClick, True)
        Me.SetStyle(ControlStyles.ResizeRedraw, True)
        Me.SetStyle(ControlStyles.UserPaint, True)
        ' Painting starts enabled; ReDraw must be set to False explicitly to suppress it.
        m_bReDraw = True
    End Sub

    ' ReDraw Property Variable
    Private m_bReDraw As Boolean

    ' Set/Get whether the complete control should be Repainted FALSE disables the Paint event.
    Public Property ReDraw() As Boolean
        Get
            Return m_bReDraw
        End Get
        Set(ByVal Value As Boolean)
            m_bReDraw = Value
        End Set
    End Property

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        ' When ReDraw is False, neither the base painting nor the custom drawing runs, so the
        ' control keeps whatever was on screen before.
        If m_bReDraw = False Then Exit Sub
        MyBase.OnPaint(e)
        Me.DrawTagControl(e.Graphics)
    End Sub

#End Region

    Private _backColor As Color = SystemColors.Control
    Private _borderWidth As Integer = SystemInformation.Border3DSize.Width
    Private _borderColor As Color = SystemColors.ControlDark

    Private _selectedTabBgColor As Color = SystemColors.ControlLightLight
    Private _unselectedTabBgColor As Color = SystemColors.Control

    Private _selectedTabFontColor As Color = SystemColors.ControlText
    ''' <summary>
    ''' Defaults to 0; the colour getters only test for 0 versus anything else, while _adjustProp
    ''' acts only on exactly 1.
    ''' </summary>
    Private _selectedColorStyle As Integer

#Region " Properties "

    Public Property backColors() As Color
        Get
            Return _backColor
        End Get
        Set(ByVal Value As Color)
            _backColor = Value
        End Set
    End Property

    Public Property borderWidth() As Integer
        Get
            Return _borderWidth
        End Get
        Set(ByVal Value As Integer)
            _borderWidth = Value
        End Set
    End Property

    Public Property borderColor() As Color
        Get
            Return _borderColor
        End Get
        Set(ByVal Value As Color)
            _borderColor = Value
        End Set
    End Property

    Public Property selectedTabBgColor() As Color
        Get
            Return _selectedTabBgColor
        End Get
        Set(ByVal Value As Color)
            _selectedTabBgColor = Value
            ' None of these setters invalidates the control, so a new value shows only on the next
            ' paint.
            _adjustProp()
        End Set
    End Property

    Public Property unselectedTabBgColor() As Color
        Get
            Return _unselectedTabBgColor
        End Get
        Set(ByVal Value As Color)
            _unselectedTabBgColor = Value
        End Set
    End Property

    Public Property selectedTabFontColor() As Color
        Get
            Return _selectedTabFontColor
        End Get
        Set(ByVal Value As Color)
            _selectedTabFontColor = Value
        End Set
    End Property

    Public Property selectedColorStyle() As Integer
        Get
            Return _selectedColorStyle
        End Get
        Set(ByVal Value As Integer)
            _selectedColorStyle = Value
            _adjustProp()
        End Set
    End Property

    Private Sub _adjustProp()
        ' Under style 1, the border takes the background colour and every existing page is given
        ' the selected colour. getTabBgColor then reads that colour back from the selected page.
        ' The step runs only from the two setters that call it, so pages added or a background
        ' changed afterwards are not updated.
        If _selectedColorStyle = 1 Then
            _borderColor = _backColor
            Dim x As Integer
            For x = 0 To TabCount - 1
                TabPages(x).BackColor = _selectedTabBgColor
            Next
        End If
    End Sub
#End Region

    Private Function getTabBgColor(ByVal tIndex As Integer) As Color
        If _selectedColorStyle = 0 Then
            ' Style 0 colours every tab from its own page; otherwise only the selected tab does,
            ' and all others use the unselected colour.
            getTabBgColor = TabPages(tIndex).BackColor
        Else
            If SelectedIndex = tIndex Then
                getTabBgColor = TabPages(tIndex).BackColor
            Else
                getTabBgColor = _unselectedTabBgColor
            End If
        End If
    End Function

    Private Function getTabFontColor(ByVal tIndex As Integer) As Color
        ' The custom selected font colour applies only to the selected tab and only when the style
        ' is not 0; every other case uses the page's ForeColor.
        If SelectedIndex = tIndex Then      'control is selected
            If _selectedColorStyle = 0 Then 'use auto generated color
                getTabFontColor = TabPages(tIndex).ForeColor
            Else
                getTabFontColor = _selectedTabFontColor
            End If
        Else                                'control is not selected
            getTabFontColor = TabPages(tIndex).ForeColor
        End If
    End Function

    Public Sub DrawTagControl(ByVal g As Graphics)

        ' Drawing is skipped entirely while the control is hidden.
        If Not (Me.Visible) Then Exit Sub

        Dim r As Rectangle = Me.ClientRectangle
        Dim sb As SolidBrush = New SolidBrush(backColors)
        g.FillRectangle(sb, r)
        sb.Dispose()

        Dim bp As Pen = New Pen(borderColor, borderWidth)
        Dim borderRect As Rectangle = DisplayRectangle
        ' The border is drawn just outside the page area. With a display rectangle at (10,10) of
        ' size 100x80 and borderWidth 2, it runs from (8,8) and is 104x84.
        borderRect.Inflate(borderWidth, borderWidth)
        g.DrawRectangle(bp, borderRect)
        bp.Dispose()

        Dim i As Integer
        If TabCount > 0 Then
            ' Tabs are drawn in index order, so a later tab paints over any overlap with an
            ' earlier one.
            For i = 0 To TabCount - 1
                DrawTabs(g, TabPages(i), i)
            Next
        End If

        If Not (Me.SelectedTab Is Nothing) Then
            Dim selectedTabPage As TabPage = Me.SelectedTab
            Dim bgcolored As Color = selectedTabPage.BackColor
            Dim backp As Pen = New Pen(bgcolored)
            ' Two one-pixel rectangles in the selected page's colour are drawn just inside the
            ' border. In the example above, the first is at (9,9), 102x82, and the second at
            ' (9,9), 101x81.
            borderRect.Offset(1, 1)
            borderRect.Width -= 2
            borderRect.Height -= 2
            g.DrawRectangle(backp, borderRect)
            borderRect.Width -= 1
            borderRect.Height -= 1
            g.DrawRectangle(backp, borderRect)
            backp.Dispose()
        End If
    End Sub

    Public Sub DrawTabs(ByVal g As Graphics, ByVal tabpage As TabPage, ByVal Tindex As Integer)

        ' The same tab bounds are kept twice: the integer copy shapes the polygon, and the float
        ' copy is narrowed later to hold the text.
        Dim r As Rectangle = GetTabRect(Tindex)
        Dim sf As RectangleF = GetTabRect(Tindex)
        Dim newA As Point
        Dim newB As Point
        Dim newC As Point
        Dim newD As Point
        Dim newE As Point
        Dim newF As Point
        Dim newG As Point

        If Alignment = TabAlignment.Top Then
            ' For a tab at (0,0) of size 80x20 with borderWidth 1, the points are A(1,22), B(1,3),
            ' C(4,0), D(77,0), E(80,3), F(80,22). Corners are cut by 3 pixels, and the sides reach
            ' 2 pixels past the tab's bottom edge.
            newA = New Point(r.Left + borderWidth, r.Bottom + 2)
            newB = New Point(r.Left + borderWidth, r.Top + 3)
            newC = New Point(r.Left + borderWidth + 3, r.Top)
            newD = New Point(r.Right - 3, r.Top)
            newE = New Point(r.Right, r.Top + 3)
            newF = New Point(r.Right, r.Bottom + 2)
            newG = newA
        ElseIf Alignment = TabAlignment.Bottom Then
            ' This is the mirror image of the top case: the cut corners are at the bottom, and the
            ' sides reach 2 pixels above the tab.
            newA = New Point(r.Left, r.Top + 2)
            newB = New Point(r.Left, r.Bottom - 3)
            newC = New Point(r.Left + 3, r.Bottom)
            newD = New Point(r.Right - 3, r.Bottom)
            newE = New Point(r.Right, r.Bottom - 3)
            newF = New Point(r.Right, r.Top + 2)
            newG = newA
        End If

        '' DRAW POLYGON
        Dim Pol(6) As Point
        Pol(0) = newA
        Pol(1) = newB
        Pol(2) = newC
        Pol(3) = newD
        Pol(4) = newE
        Pol(5) = newF
        Pol(6) = newG

        ' FILL THE POLYGON TO LOOK GOOD!!
        Dim bgcolor As Color = getTabBgColor(Tindex)

        Dim sb As SolidBrush = New SolidBrush(bgcolor)
        g.FillPolygon(sb, Pol)
        sb.Dispose()

        '' CREATE PEN FOR DRAW BORDER OF POLYGON
        ReDim Pol(5)
        Pol(0) = newA
        Pol(1) = newB
        Pol(2) = newC
        Pol(3) = newD
        Pol(4) = newE
        Pol(5) = newF


        Dim p As Pen = New Pen(borderColor, borderWidth)

        ' DRAW BORDERS FOR THIS POLYGON
        g.DrawPolygon(p, Pol)
        p.Dispose()

        ' A page with a non-negative ImageIndex needs the control's ImageList to be set.
        If tabpage.ImageIndex >= 0 Then
            Dim x As Integer = 8
            Dim y As Single
            Dim tabpageImage As Image = Me.ImageList.Images(tabpage.ImageIndex)
            ' This centers the image vertically in the tab and adds 1 pixel. For a 20-pixel tab
            ' and a 16-pixel image, y is 3 pixels below the tab's top.
            y = sf.Y + (sf.Height - tabpageImage.Height) / 2.0F + 1
            g.DrawImage(tabpageImage, New PointF(x + sf.X, y))
            ' The text area moves right past the 8-pixel margin and the image, and narrows by the
            ' same amount. A 16-pixel image shifts it by 24.
            sf.Width = sf.Width - (x + tabpageImage.Width)
            sf.X = sf.X + x + tabpageImage.Width
        End If

        '' DRAW TEXT
        Dim tf As New StringFormat
        tf.Alignment = StringAlignment.Center
        tf.LineAlignment = StringAlignment.Center
        Dim sb2 As SolidBrush = New SolidBrush(getTabFontColor(Tindex))
        g.DrawString(TabPages(Tindex).Text, Me.Font, sb2, sf, tf)
        sb2.Dispose()
        tf.Dispose()

    End Sub

    Private Sub FlatControl_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SelectedIndexChanged
        ' Repainting re-evaluates getTabBgColor and getTabFontColor for the newly selected index.
        Me.Invalidate()
    End Sub


End Class
