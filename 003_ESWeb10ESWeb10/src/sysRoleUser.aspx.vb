
' Shows the users that belong to one role, or to an explicit id list posted back in hidAclUsers,
' in a check-box grid and returns the checked ids to the parent window. InitData copies the role
' id, decoded role name and built-in flag from the query string into ViewState. GetAllUsers reads
' those values on every request, including each postback, to load the users, fill a DataTable and
' bind the grid. grid_itemDataBound then hides the id and built-in cells and locks built-in users
' as checked. The OK and Cancel handlers write a script that calls AfterRoleUser in the parent
' window, with a comma-joined id list or with no argument.
Partial Public Class sysRoleUser
    Inherits ESBasePage
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents txtName As System.Web.UI.HtmlControls.HtmlInputText
    Protected WithEvents lblCount As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents chkAll As System.Web.UI.WebControls.CheckBox
    Protected WithEvents divUsers As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents grd As System.Web.UI.WebControls.DataGrid
    Protected WithEvents btnOk As System.Web.UI.WebControls.Button
    Protected WithEvents btnCancel As System.Web.UI.WebControls.Button
    Protected WithEvents refreshSelf As System.Web.UI.WebControls.LinkButton
    Protected WithEvents hidBuiltIn As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidAclUsers As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidIsOuter As System.Web.UI.HtmlControls.HtmlInputHidden

#Region "========== 页面加载处理 =========="
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Exit Sub
        End If
        If Not mRm Is Nothing Then Page.DataBind()

        If Not IsPostBack Then
            InitData()
            ' ViewState was just filled by InitData, so a missing roleId or roleName leaves the
            ' grid unbound on the first load.
            If ViewState("roleId") = "" Or ViewState("roleName") = "" Then Exit Sub

            GetAllUsers()
        Else
            ' Page_Load runs before any button's click handler, so the grid is rebuilt from the
            ' current hidAclUsers value before btnOk_Click reads its rows.
            GetAllUsers()
        End If
    End Sub
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Response.Write("<script type='text/javascript' language='javascript'>window.parent.AfterRoleUser();</script>")
    End Sub
    Private Sub btnOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOk.Click
        ' The checked users' ids (hidden cell 1) go back to AfterRoleUser in the parent window.
        Dim sIds As String = ""
        Dim i As Integer
        For i = 0 To grd.Items.Count - 1
            ' The check box is the control at index 1 in cell 0, the same index grid_itemDataBound
            ' uses.
            If CType(grd.Items(i).Cells(0).Controls(1), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked Then
                sIds = sIds & "," & grd.Items(i).Cells(1).Text
            End If
        Next
        ' Mid drops the leading comma, so ",5,9" becomes "5,9"; when nothing is checked the script
        ' passes an empty string.
        Response.Write("<script type='text/javascript' language='javascript'>window.parent.AfterRoleUser('" & Mid(sIds, 2) & "');</script>")
    End Sub
    ''' <summary>
    ''' 初始化数据
    ''' </summary>
    Private Sub InitData()
        If Not Request.QueryString("roleId") Is Nothing Then
            ViewState("roleId") = Request.QueryString("roleId")
        Else
            ViewState("roleId") = ""
        End If
        If Not Request.QueryString("roleName") Is Nothing Then
            ViewState("roleName") = Server.UrlDecode(Request.QueryString("roleName"))
        Else
            ViewState("roleName") = ""
        End If
        If Not Request.QueryString("builtIn") Is Nothing Then
            ' Stores the Boolean result of the comparison, so only the value "1" makes the role
            ' built-in.
            ViewState("builtIn") = Request.QueryString("builtIn") = "1"
        Else
            ViewState("builtIn") = False
        End If
        txtName.Value = ViewState("roleName")
        txtName.Disabled = True
    End Sub
    Private Sub GetAllUsers()
        Dim objUsers As New ESSa11.ESUsersClass
        Dim filter As ESSa11.CESType_FilterUser
        Dim objHomes As New ESSa11.ESHomeClass
        Dim drTemp As DataRow
        Dim i As Integer
        Dim dtTemp As New DataTable
        Dim strTmpRoleUser As String = ""
        Dim dvTemp As DataView
        Dim ocControl As ESSa11.ESUser
        ' Wrapping in commas makes a posted value of "null" compare equal to ",null,".
        Dim sHidValue As String = IIf(hidAclUsers.Value <> "", "," & hidAclUsers.Value & ",", "")

        Try
            objUsers.conn(thisConn.m_state)
            objHomes.conn(thisConn.m_state)
            ' Sent to the page as "1" or "0" so that client code can read the outer-users setting.
            hidIsOuter.Value = IIf(objHomes.AllowOuter, 1, 0)
            If sHidValue <> "" Then
                ' A posted "null" makes no load call, so the grid is bound from an objUsers that
                ' has not been loaded.
                If sHidValue = ",null," Then
                Else
                    If Not objUsers.GetAllInUsers(hidAclUsers.Value) Then
                        errWindow.errDebug(Me, objUsers.errNumber, objUsers.errDescription, True)
                        Exit Sub
                    End If
                End If
            Else
                ' With no posted list, users are filtered by the role id held in ViewState.
                filter.roleId = ViewState("roleId")
                objUsers.setFilter(filter)
                If Not objUsers.GetAll() Then
                    errWindow.errDebug(Me, objUsers.errNumber, objUsers.errDescription, True)
                    Exit Sub
                End If
            End If
            lblCount.InnerText = mRm.GetString("S00667") & objUsers.Count() & mRm.GetString("S00668")
            With dtTemp
                .Columns.Add(New DataColumn("id", GetType(String)))
                .Columns.Add(New DataColumn("builtIn", GetType(String)))
                .Columns.Add(New DataColumn(mRm.GetString("S00321"), GetType(String)))
                .Columns.Add(New DataColumn(mRm.GetString("S00328"), GetType(String)))
                .Columns.Add(New DataColumn("depId", GetType(String)))
            End With
            ' The user collection is indexed from 1 to Count.
            For i = 1 To objUsers.Count()
                ocControl = objUsers.item(i)
                drTemp = dtTemp.NewRow()
                drTemp(0) = ocControl.Id
                drTemp(1) = IIf(ocControl.BuiltIn, 1, 0)
                drTemp(2) = ocControl.Name
                drTemp(3) = ocControl.deptName
                drTemp(4) = ocControl.deptId
                dtTemp.Rows.Add(drTemp)
                ' Built-in ids are collected only when the role itself is built-in; built-in users
                ' 3 and 7 give ",3,7", and after Mid this becomes "3,7" in hidBuiltIn.
                If ocControl.BuiltIn And ViewState("builtIn") Then
                    strTmpRoleUser = strTmpRoleUser & "," & ocControl.Id
                End If
                ocControl = Nothing
            Next i
            dvTemp = New DataView(dtTemp)
            hidBuiltIn.Value = Mid(strTmpRoleUser, 2)
            With grd
                .Width = System.Web.UI.WebControls.Unit.Parse("98%")
                .CellPadding = 0
                .CellSpacing = 0
                .HeaderStyle.BackColor = System.Drawing.Color.FromName("#c9d7e4")
                .HeaderStyle.Height = System.Web.UI.WebControls.Unit.Parse("24px")
                .DataSource = dvTemp
                ' A new page object serves each request, so one handler is attached per bind.
                AddHandler .ItemDataBound, AddressOf grid_itemDataBound
                .DataBind()
            End With
        Catch ex As Exception
            ' Any failure while loading or binding is reported under the fixed number -3001.
            errWindow.errDebug(Me, -3001, ex.Message, True)
        Finally
            objUsers = Nothing
            objHomes = Nothing
        End Try
    End Sub
    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs)
        e.Item.Cells(0).Width = System.Web.UI.WebControls.Unit.Parse("40px")
        ' Cells 1 and 2 hold the id and built-in columns; they stay in the markup so btnOk_Click
        ' and the check below can read their text.
        e.Item.Cells(1).Style.Add("display", "none")
        e.Item.Cells(2).Style.Add("display", "none")
        ' A "1" in the built-in cell, on a built-in role, checks and disables that row's box so it
        ' cannot be unchecked.
        If ViewState("builtIn") And e.Item.Cells(2).Text = "1" Then
            CType(e.Item.Cells(0).Controls(1), System.Web.UI.HtmlControls.HtmlInputCheckBox).Checked = True
            CType(e.Item.Cells(0).Controls(1), System.Web.UI.HtmlControls.HtmlInputCheckBox).Disabled = True
        End If
    End Sub
#End Region

End Class
