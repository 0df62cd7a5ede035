Imports System.Data
Imports System.Drawing
Imports System.Web.UI.WebControls
Public Class sysDeptAdmin
    Inherits ESBasePage


    ''' <summary>
    ''' Everything runs only on the first request, including the session check; on postback the grid
    ''' comes back from ViewState for btnOk_Click. If deptId or deptName is missing, showData is
    ''' skipped and the grid stays empty.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then
            If Session("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Return
            End If
            If Not mRm Is Nothing Then Me.Page.DataBind()
            InitData()
            If ViewState("deptId") = "" Or ViewState("deptName") = "" Then Return
            showData()
        End If
    End Sub


    ''' <summary>
    ''' Missing keys become empty strings, which Page_Load checks. txtName takes the query-string
    ''' value directly rather than the decoded ViewState copy.
    ''' </summary>
    Private Sub InitData()
        If Not Request.QueryString("deptId") Is Nothing Then
            ViewState("deptId") = Request.QueryString("deptId")
        Else
            ViewState("deptId") = ""
        End If
        If Not Request.QueryString("deptName") Is Nothing Then
            ViewState("deptName") = Server.UrlDecode(Request.QueryString("deptName"))
        Else
            ViewState("deptName") = ""
        End If
        txtName.Value = Request.QueryString("deptName")
        txtName.Disabled = True
    End Sub


    ''' <summary>
    ''' Loads users filtered by the role name "Dept Admin" and keeps those whose isDeptAdmin is set.
    ''' It builds an id/name/dept table and binds the grid to it. It then ticks the checkbox of
    ''' every user whose name appears in the department's current admin list.
    ''' </summary>
    Private Sub showData()
        Dim users As New ESSa11.ESUsers
        Dim dept As New ESSa11.ESDept
        Dim i, id As Integer
        Dim admin As String
        Dim u As ESSa11.ESUser
        Dim uName As String
        Dim dtUser As New DataTable
        Try
            users.conn(thisConn.m_state)
            Dim filter As ESSa11.CESType_FilterUser
            filter.roleName = "Dept Admin"
            users.setFilter(filter)
            If Not users.GetAll Then
                errWindow.errDebug(Me, users.errNumber, users.errDescription, True)
                Exit Sub
            End If

            With dtUser '定义表结构
                .Columns.Add(New System.Data.DataColumn("id", GetType(String)))
                .Columns.Add(New System.Data.DataColumn("name", GetType(String)))
                .Columns.Add(New System.Data.DataColumn("dept", GetType(String)))
            End With

            ' The users collection is indexed from 1 to Count.
            For i = 1 To users.Count
                u = users.item(i)
                If u.isDeptAdmin Then
                    Dim drUser As DataRow
                    drUser = dtUser.NewRow()
                    drUser.Item(0) = u.Id
                    drUser.Item(1) = u.Name
                    drUser.Item(2) = u.deptName
                    dtUser.Rows.Add(drUser)
                End If
                u = Nothing
            Next i
            Dim objDataView As DataView
            objDataView = New DataView(dtUser)

            With grd
                .CellPadding = 0
                .CellSpacing = 0
                .Width = Unit.Parse("98%")
                .HeaderStyle.BackColor = Color.FromName("#c9d7e4")
                .HeaderStyle.Height = Unit.Parse("24px")
                .DataSource = objDataView
                ' The handler is added just before DataBind so that every bound item passes
                ' through grid_itemDataBound.
                AddHandler .ItemDataBound, New DataGridItemEventHandler(AddressOf grid_itemDataBound)
                .DataBind()
            End With


            dept.conn(thisConn.m_state)
            ' GetAdmin gives the admins as a comma-separated string of names, which the loop below
            ' matches against the grid labels. An empty string leaves all boxes unticked.
            admin = dept.GetAdmin(CInt(ViewState("deptId")))
            If admin <> "" Then
                For i = 0 To grd.Items.Count - 1
                    ' Each row holds the name label at control index 1 of cell 1 and the checkbox
                    ' at control index 1 of cell 0. btnOk_Click relies on the same layout.
                    uName = CType(grd.Items(i).Cells(1).Controls(1), Label).Text
                    ' Wrapping both sides in commas forces whole-name matches. With admin
                    ' "ann,bob", the name "bo" gives ",bo," and is not found in ",ann,bob,", while
                    ' "bob" is found.
                    If InStr("," & admin & ",", "," & uName & ",") > 0 Then
                        CType(grd.Items(i).Cells(0).Controls(1), CheckBox).Checked = True
                    End If
                Next
            End If
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
            Exit Sub
        Finally
            users = Nothing
            dept = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Hides cell 1 on every item, header included, and narrows cell 0 to 40.
    ''' </summary>
    Private Sub grid_itemDataBound(ByVal sender As Object, ByVal e As DataGridItemEventArgs)
        e.Item.Cells(1).Style.Add("display", "none")
        e.Item.Cells(0).Width = Unit.Parse("40")
    End Sub


    ''' <summary>
    ''' Joins the checked users' names with a leading comma, then drops it with Mid. For example,
    ''' ",ann,bob" becomes "ann,bob". Failure is detected by a non-empty errDescription, not by a
    ''' return value.
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim dept As New ESSa11.ESDept
        Dim admin As String
        Dim i As Integer
        Dim uName As String
        Try
            dept.conn(thisConn.m_state)
            For i = 0 To grd.Items.Count - 1
                uName = CType(grd.Items(i).Cells(1).Controls(1), Label).Text
                Dim chkUser As New CheckBox
                chkUser = CType(grd.Items(i).Cells(0).Controls(1), CheckBox)
                If chkUser.Checked Then
                    admin = admin & "," & uName
                End If
            Next
            admin = Mid(admin, 2)
            dept.SetAdmin(admin, CInt(ViewState("deptId")))
            If dept.errDescription <> "" Then
                errWindow.errDebug(Me, dept.errNumber, dept.errDescription, True)
                Exit Sub
            End If

            Response.Write("<script type='text/javascript' language='javascript'>window.parent.AfterDeptAdmin();</script>")
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
            Exit Sub
        Finally
            dept = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Cancel sends the same AfterDeptAdmin call as a successful save, so the parent cannot tell
    ''' the two apart.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Response.Write("<script type='text/javascript' language='javascript'>window.parent.AfterDeptAdmin();</script>")
    End Sub
End Class
