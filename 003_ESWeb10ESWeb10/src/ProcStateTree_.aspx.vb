' On first load, binds the page's data expressions, and only when the base page's mRm is set;
' postbacks do nothing.
Partial Public Class ProcStateTree_
    Inherits ESBasePage

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.IsPostBack Then

            If Not mRm Is Nothing Then
                Me.Page.DataBind()
            End If
        End If
    End Sub

End Class
