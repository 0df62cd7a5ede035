Public Class Appfunc_downLoadXL
    Inherits ESBasePage

    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        l1.Text = mRm.GetString("S00190")
    End Sub

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a session, stop after the error so the cleanup below never runs.
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Me.Page.DataBind()
            Exit Sub
        End If
        If Not IsPostBack Then
            ' Only on first load, so postbacks don't repeat the deletion.
            PubWeb.DeleteOldFileInDir(Server.MapPath("../chart"))
            Me.Page.DataBind()
        End If
    End Sub

End Class
