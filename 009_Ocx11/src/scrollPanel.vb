''' <summary>
''' Raises a Scroll event carrying the direction whenever a horizontal or vertical scroll message
''' arrives, and a beforeResize event ahead of the base resize handling.
''' </summary>
<System.Drawing.ToolboxBitmapAttribute(GetType(Panel))> _
Public Class ScrollPanel

    Private Const WM_VSCROLL As Integer = &H115
    Private Const WM_HSCROLL As Integer = &H114


    Protected Overrides Sub WndProc(ByRef m As Message)
        ' The base handles the message first, so Scroll fires after the control has processed the
        ' scroll.
        MyBase.WndProc(m)
        If m.Msg = WM_HSCROLL Then
            ' This is a horizontal scroll.
            RaiseEvent Scroll(Me, ScrollDirection.Horizontal)
        ElseIf m.Msg = WM_VSCROLL Then
            ' This is a vertical scroll.
            RaiseEvent Scroll(Me, ScrollDirection.Vertical)
        End If
    End Sub

    Public Enum ScrollDirection
        Horizontal
        Vertical
    End Enum
    Public Event Scroll(ByVal sender As Object, ByVal scrollDirection As ScrollDirection)

    Public Event beforeResize(ByVal eventargs As EventArgs)
    Protected Overrides Sub OnResize(ByVal eventargs As EventArgs)
        ' Raised before the base call, so handlers run ahead of the standard Resize event and
        ' layout.
        RaiseEvent beforeResize(eventargs)
        MyBase.OnResize(eventargs)
    End Sub


End Class
