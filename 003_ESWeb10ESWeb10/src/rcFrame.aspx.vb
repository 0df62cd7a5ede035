
' On first load, stores the repref and flag query parameters in session, defaulting repref to an
' empty string and flag to TR, then calls SaveGrpFilterToSession. Data binding runs on every
' request when mRm is set.
Partial Public Class Appfunc_rcFrame
    Inherits ESBasePage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        If Not mRm Is Nothing Then
            Me.Page.DataBind()
        End If
        If Not Me.IsPostBack Then
            If Not Request.QueryString("repref") Is Nothing Then
                Session("repref") = Request.QueryString("repref")
            Else
                Session("repref") = ""
            End If
            If Not Request.QueryString("flag") Is Nothing Then
                Session("flag") = Request.QueryString("flag")
            Else
                Session("flag") = "TR"
            End If
            inc.mainfunc.SaveGrpFilterToSession(Me, Request)
        End If
    End Sub


End Class
