Imports System.Data

' The users of department rootDeptId in a grid: name, login and department. sysUsersSet frames
' it (t=user) for the department chosen in its tree.
Public Class sysShowGrd
    Inherits ESBasePage

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents grd As System.Web.UI.WebControls.DataGrid

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Exit Sub
        End If
        Dim users As New ESSa11.ESUsersClass
        Dim dt As New DataTable
        users.conn(thisConn.m_state)
        If Not users.GetAll() Then
            errWindow.errDebug(Me, users.errNumber, users.errDescription, True)
            Exit Sub
        End If
        dt.Columns.Add(mRm.GetString("S00321"))
        dt.Columns.Add("Login")
        dt.Columns.Add(mRm.GetString("S00328"))
        For i As Integer = 1 To users.Count
            With users.item(i)
                If CStr(.deptId) = Request.QueryString("rootDeptId") Then dt.Rows.Add(.Name, .login, .deptName)
            End With
        Next
        grd.DataSource = dt
        grd.DataBind()
    End Sub
End Class
