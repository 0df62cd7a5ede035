' Mono's DataGrid (System.Web 4.5) reads the table style it saved (width, padding, spacing set
' by code) back as the columns it made from the data source, and every postback of such a grid
' fails with an invalid cast. Web.config maps asp:DataGrid to this class, which keeps that
' style apart.
Public Class MonoDataGrid
    Inherits DataGrid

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
