' Mono's DataGrid (System.Web 4.5) reads the table style it saved (width, padding, spacing set
' by code) back as the columns it made from the data source, and every postback of such a grid
' fails with an invalid cast. Web.config maps asp:DataGrid to this class, which keeps that
' style apart. Its HyperLinkColumn makes no link in the selected row, whose later controls
' then take other ids on a postback than they had: that row gets an item's link cells (new
' cells, so the links take their ids in order with the rest). Its ButtonColumn makes a plain
' LinkButton where the pages look for a DataGridLinkButton by its type name (Delete's confirm,
' Update's link): the item rows get links of that name.
Public Class MonoDataGrid
    Inherits DataGrid

    Protected Overrides Sub OnItemCreated(ByVal e As DataGridItemEventArgs)
        If e.Item.ItemType = ListItemType.SelectedItem Then
            For i = 0 To Columns.Count - 1
                If TypeOf Columns(i) Is HyperLinkColumn Then
                    Dim c As New TableCell
                    Columns(i).InitializeCell(c, i, ListItemType.Item)
                    e.Item.Cells.RemoveAt(i)
                    e.Item.Cells.AddAt(i, c)
                End If
            Next
        End If
        If e.Item.ItemType <> ListItemType.Header AndAlso e.Item.ItemType <> ListItemType.Footer AndAlso e.Item.ItemType <> ListItemType.Pager Then
            For i = 0 To Math.Min(Columns.Count, e.Item.Cells.Count) - 1
                Dim b = TryCast(Columns(i), ButtonColumn), c = e.Item.Cells(i)
                If b IsNot Nothing AndAlso c.Controls.Count > 0 AndAlso TypeOf c.Controls(0) Is LinkButton AndAlso Not TypeOf c.Controls(0) Is DataGridLinkButton Then
                    c.Controls.Clear()
                    c.Controls.Add(New DataGridLinkButton With {.Text = b.Text, .CommandName = b.CommandName, .CausesValidation = b.CausesValidation, .ValidationGroup = b.ValidationGroup})
                End If
            Next
        End If
        MyBase.OnItemCreated(e)
    End Sub

    Protected Overrides Function SaveViewState() As Object
        Dim s = CType(MyBase.SaveViewState(), Object())
        Dim t = s(9)
        s(9) = Nothing
        Return New Pair(s, t)
    End Function

    Protected Overrides Sub LoadViewState(ByVal savedState As Object)
        Dim p = TryCast(savedState, Pair)
        If p Is Nothing Then Return
        MyBase.LoadViewState(p.First)
        If p.Second IsNot Nothing Then CType(ControlStyle, IStateManager).LoadViewState(p.Second)
    End Sub
End Class

Public Class DataGridLinkButton
    Inherits LinkButton
End Class
