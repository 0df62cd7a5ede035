Imports ESWeb10.ESWeb10
Namespace Global.ESWeb10
Partial Class matchFp
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Handles Load but runs no statements, so loading does no server-side work.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

    End Sub
End Class
End Namespace
