' Test-only page, copied into the site by the tests alone: signs the session in as user u with
' password p past the licence check, by running what customLogin runs after its checks, or with
' ?code shows the captcha code the session holds.
Imports ESWeb10.ESWeb10

Public Class TestSignIn
    Inherits ESBasePage

    Private Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        If Request.QueryString("code") IsNot Nothing Then
            Response.Write(Session("ImgCode"))
            Return
        End If
        Dim agent As New ESSa11.ESAgentClass
        Dim cs As ESCommon.CESType_ConnState, ls As ESCommon.CESType_LoginState
        If Not agent.login(publicCls.GetSettings("Server", ""), CInt(publicCls.GetSettings("Port", "7777")), "", Request.QueryString("u"), Request.QueryString("p"), cs, ls, False, ESCommon.CESEnum_AppNo.App_Server, "", 1) Then
            Response.Write(agent.errDescription)
            Return
        End If
        thisConn.m_state = cs
        thisConn.m_login = ls
        ESVbPub.login(thisConn, True, Me, Server.MapPath("chart") & "\")
        Response.Write("signed in")
    End Sub
End Class
