Public Class exportView
    Inherits ESBasePage
    Private mbCanExport As Boolean = False

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Exit Sub
            End If
            ' This page uses its own cookie and key, so its saved path is independent of the
            ' Export page's.
            If Not Request.Cookies.Item("ESWeb2") Is Nothing Then
                If Request.Cookies.Item("ESWeb2").Item("userPathView") <> Nothing AndAlso Request.Cookies.Item("ESWeb2").Item("userPathView") <> "" Then
                    txtPath.Value = Server.UrlDecode(Request.Cookies("ESWeb2")("userPathView"))
                End If
            End If
            Me.DataBind()
        End If
    End Sub


End Class
