' The work items that the to-do list's Batch checked out (query swiIds; tid the task, rtid the
' template): a link each, which opens the work item in the form as the list's Handle does.
Public Class Main_todoBatch
    Inherits ESBasePage

    Protected WithEvents panelMain As System.Web.UI.WebControls.Panel

    Private Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        For Each wiId As String In Split(Request.QueryString("swiIds"), ",")
            Dim lnk As New LinkButton With {.Text = mRm.GetString("S00091") & " " & wiId, .CommandArgument = wiId}
            AddHandler lnk.Command, AddressOf dowi
            panelMain.Controls.Add(lnk)
            panelMain.Controls.Add(New LiteralControl("<br />"))
        Next
    End Sub

    Private Sub dowi(ByVal sender As Object, ByVal e As CommandEventArgs)
        Dim wi As New ESCore11.ESWorkItem
        wi.connect(thisConn.m_state)
        If Not wi.GetOne(e.CommandArgument, Nothing) Then
            errWindow.errDebug(Me, wi.errNumber - vbObjectError, wi.errDescription, True)
            Exit Sub
        End If
        Session("dowi") = True
        Response.Redirect("../Appfunc/main.aspx?repref=" & Request.QueryString("rtid") & "&rcId=" & wi.RcId & "&wiId=" & e.CommandArgument & "&aepUrl=../Main/todolist.aspx&tid1=" & Request.QueryString("tid") & "&isReadOnly=0")
    End Sub
End Class
