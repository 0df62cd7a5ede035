Imports System
Imports System.Data
Imports System.Web
Imports System.Web.SessionState
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls
Public Class sysDept
    Inherits ESBasePage


    ''' <summary>
    ''' Without a session connection the page only reports the error. Otherwise it data-binds the
    ''' page on every request, but loads values into the form only on the first request so that a
    ''' postback keeps what the user typed.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
        Else
            If Not mRm Is Nothing Then Me.Page.DataBind()
            If Not IsPostBack Then
                InitData()
                showData()
            End If
        End If
    End Sub


    '根部节点设置
    Private Sub InitData()
        ' Query-string values are copied into ViewState so that btnOk_Click still sees them on
        ' postback. A missing key becomes an empty string, and an empty dept makes both showData
        ' and btnOk_Click treat the form as a new department. The dept and superDeptName values
        ' are URL-decoded; superDeptId and isOuter are not.
        If Not Request.QueryString("dept") Is Nothing Then
            ViewState("dept") = Server.UrlDecode(Request.QueryString("dept"))
        Else
            ViewState("dept") = ""
        End If
        If Not Request.QueryString("isOuter") Is Nothing Then
            ViewState("isOuter") = Request.QueryString("isOuter")
        Else
            ViewState("isOuter") = ""
        End If
        If Not Request.QueryString("superDeptId") Is Nothing Then
            ViewState("superDeptId") = Request.QueryString("superDeptId")
        Else
            ViewState("superDeptId") = ""
        End If
        If Not Request.QueryString("superDeptName") Is Nothing Then
            ViewState("superDeptName") = Server.UrlDecode(Request.QueryString("superDeptName"))
        Else
            ViewState("superDeptName") = ""
        End If
        ' The superior-department text box is only a read-only display. The posted-back hidSuperId
        ' is what btnOk_Click actually saves as the superior.
        txtSuperDept.Value = CStr(ViewState("superDeptName"))
        hidSuperId.Value = CStr(ViewState("superDeptId"))
        txtSuperDept.Disabled = True
        If Not Request.QueryString("isOuter") Is Nothing Then
            hidIsOuter.Value = Request.QueryString("isOuter")
        Else
            hidIsOuter.Value = ""
        End If
    End Sub


    ''' <summary>
    ''' When editing, this looks up the department twice. GetOne with 2 and the department text
    ''' fills the number, the org flag and superId. GetOne with 1 and that numeric superId then
    ''' gives the superior's name. Any failure reports the error and leaves the rest of the form
    ''' unfilled.
    ''' </summary>
    Private Sub showData()
        Dim dept As ESSa11.ESDept = New ESSa11.ESDept
        Dim superId As Integer
        Dim mHome As ESSa11.ESHome = New ESSa11.ESHome
        Try
            mHome.conn(thisConn.m_state)

            ' Outer departments keep their org checkbox locked; only the exact string "1" counts
            ' as outer.
            If ViewState("isOuter") = "1" Then chkOrg.Enabled = False
            If ViewState("dept") <> "" Then
                txtName.Value = CStr(ViewState("dept"))

                dept.conn(thisConn.m_state)
                If Not dept.GetOne(2, ViewState("dept")) Then
                    errWindow.errDebug(Me, dept.errNumber, dept.errDescription, True)
                    Exit Sub
                End If

                superId = dept.superId '上级部门ID
                txtNo.Value = dept.no
                chkOrg.Checked = dept.isOrg
                hidSuperId.Value = CStr(superId)

                ' A fresh ESDept is used for the superior lookup so that nothing from the first
                ' record carries over.
                dept = Nothing
                dept = New ESSa11.ESDept
                dept.conn(thisConn.m_state)
                If Not dept.GetOne(1, superId) Then
                    errWindow.errDebug(Me, dept.errNumber, dept.errDescription, True)
                    Exit Sub
                End If
                txtSuperDept.Value = dept.Name
            End If
            ' Users who are neither admin nor dept admin can view the data but cannot save or pick
            ' a superior.
            If Not (thisConn.m_login.isAdmin Or thisConn.m_login.isDeptAdmin) Then
                btnOk.Enabled = False
                btnSelectDept.Disabled = True
            End If
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
        Finally
            dept = Nothing
            mHome = Nothing
        End Try
    End Sub


    ''' <summary>
    ''' Validates the form first. When editing, it reloads the existing record so that Save acts on
    ''' it; otherwise it saves a fresh object. Form values are copied in, and checkUnique must pass
    ''' before Save. On success the parent window is told ReturnDeptsSet(true).
    ''' </summary>
    Private Sub btnOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOk.Click

        Dim dept As New ESSa11.ESDept
        Dim strErr As String
        Try
            If Not Valid() Then Exit Sub

            With dept
                .conn(thisConn.m_state)
                If ViewState("dept") <> "" Then
                    If Not .GetOne(2, ViewState("dept")) Then
                        errWindow.errDebug(Me, .errNumber, .errDescription, True)
                        Exit Sub
                    End If
                End If
                .Name = txtName.Value
                .no = txtNo.Value
                ' An empty hidden id means no superior: "" gives 0 and "12" gives 12. A
                ' non-numeric value makes CInt throw, which the Catch reports.
                If hidSuperId.Value = "" Then .superId = 0 Else .superId = CInt(hidSuperId.Value)
                .IsOuter = ViewState("isOuter") = "1"
                .isOrg = chkOrg.Checked
                If Not .checkUnique(strErr) Then
                    errWindow.errDebug(Me, -3001, strErr, True)
                    Exit Sub
                End If
                If Not .Save() Then
                    '保存失败则报错
                    errWindow.errDebug(Me, .errNumber, .errDescription, True)
                    Exit Sub
                End If
            End With
            Response.Write("<script type='text/javascript' language='javascript'>window.parent.ReturnDeptsSet(true);</script>")
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
        Finally
            dept = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Both number and name are required after trimming, so a whitespace-only entry fails. The
    ''' failure is reported here, and callers only exit.
    ''' </summary>
    Private Function Valid() As Boolean
        If txtNo.Value.Trim = "" Or txtName.Value.Trim = "" Then
            errWindow.errDebug(Me, 690, mRm.GetString("S00690"), True)
            Valid = False
        Else
            Valid = True
        End If
    End Function


    ''' <summary>
    ''' Tells the parent ReturnDeptsSet(false) and saves nothing.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Response.Write("<script type='text/javascript' language='javascript'>window.parent.ReturnDeptsSet(false);</script>")
    End Sub
End Class
