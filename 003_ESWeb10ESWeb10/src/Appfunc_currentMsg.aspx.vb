' Polls for new messages for a page that has a connection in session; if "conn" is missing, the
' response ends at once. On the first load it sets the poll interval from the searchMsgTime
' setting, defaulting to 60 and kept within 60 to 900 seconds. On every load after the interval
' has passed, getMsgNum asks ESM for the messages since Session("lastTime"). If there are any, it
' injects a popmsg script, and then lastTime is moved to now.
Imports System.Web
Imports ESCommon
Imports ESCore11
Imports ESWeb10.Resources


Partial Class Appfunc_currentMsg
    Inherits ESBasePage
    Protected Sub Page_Load1(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        If Session("conn") Is Nothing Then
            Response.End()
            Exit Sub
        End If
        If Not IsPostBack Then
            If Session("lastTime") Is Nothing Then Session("lastTime") = Now
            ViewState("SearchMsgTime") = publicCls.GetSettings("searchMsgTime", 60)
            If ViewState("SearchMsgTime") < 60 Then ViewState("SearchMsgTime") = 60
            If ViewState("SearchMsgTime") > 900 Then ViewState("SearchMsgTime") = 900 '限制在900秒以内，太慢了前台也难接受
        End If
        ' lastTime is reset only after getMsgNum runs, so the query covers everything since the
        ' previous check. With a 60-second interval and lastTime 10:00:00, a load at 10:01:05
        ' gives 65 > 60 and queries, while a load at 10:00:50 does nothing.
        If DateDiff(DateInterval.Second, Session("lastTime"), Now) > ViewState("SearchMsgTime") Then
            getMsgNum()
            Session("lastTime") = Now
        End If
    End Sub
    Private Sub getMsgNum()
        Dim iNum As Integer, sMsg As String, oMsg As New ESCore11.ESM, sOnclick As String
        iNum = 0
        sMsg = ""


        oMsg.connect(thisConn.m_state, Nothing, 1)

        ' The count is the return value, and the message text comes back through sMsg by
        ' reference.
        iNum = oMsg.GetCurrentMsgNum(thisConn.m_state.userId, Session("lastTime"), sMsg)

        If oMsg.errNumber <> 0 Then
            errWindow.errDebug(Me, oMsg.errNumber, oMsg.errDescription, True)
            PubWeb.ReleaseComObject(oMsg)
        Else
            PubWeb.ReleaseComObject(oMsg)
            ' The text is encoded first, so the added <br> and &nbsp; are not escaped themselves.
            sMsg = HttpUtility.HtmlEncode(sMsg).Replace(Chr(13) & Chr(10), "<br>").Replace(Chr(32), "&nbsp;")
            If iNum > 0 Then '统一窗口无法直接打开4.0模板任务，所以也不再在弹出窗口中包含待办，避免客户直接点击导致异常
                ' HtmlEncode has already turned double quotes into &quot;, so sMsg adds no raw
                ' double quote to this string literal.
                sOnclick = "popmsg(""" & publicCls.rmFunc(res.S00311, iNum.ToString) & """,""" & sMsg & """)"
                errWindow.innerScript(Me, sOnclick, "JavaScript", "showMsgClientScript", False, 0)
            End If
        End If
    End Sub

End Class
