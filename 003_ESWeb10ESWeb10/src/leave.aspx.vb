Imports System.Web.UI.WebControls
Imports System.Web.UI

Public Class leave
    Inherits ESBasePage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        '在此处放置用户代码以初始化页面
        If IsPostBack Then
            Exit Sub
        End If

        Dim useBy As String
        useBy = Request.Form("useBy")
        ' Only the listed values of the posted useBy field trigger an action; any other value goes
        ' straight to ending the response.
        Select Case useBy.ToLower
            Case "leavemain" '有关闭时保存提示
                Call publicCls.checkInAtLeave(Me, Request.QueryString("k"), True, False)
            Case "leavesavebyxl"
                Call publicCls.checkInAtLeave(Me, Request.QueryString("k"), True, False)
            Case "checkout", "checkout_notlog"
                If Not (thisConn.m_state.sesId Is Nothing) Then
                    ' connCount counts the books sharing this connection. While more than one
                    ' remains, the lowered count is stored back in the session; only the last one
                    ' logs out and discards the session.
                    If thisConn.connCount > 1 Then '要注意最后一个账套退出的问题
                        thisConn.connCount -= 1
                        Session("conn") = thisConn
                    Else
                        Call logout(Me)
                        Session.Abandon()
                    End If
                End If
                Exit Select
        End Select
        ' Ending the response here stops the page from rendering any markup after the chosen
        ' action.
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub

End Class
