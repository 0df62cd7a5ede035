
' Fills the lstUsers list with users picked either by department or by role, as the query string
' asks. Page_Load first requires a session connection. On first load InitData copies the query
' parameters into ViewState, and the p parameter, stored as DRflag, chooses showDeptUsers or
' showRoleUsers. Both fill methods skip the current user when s is "1", and they add a user only
' if no item with the same name is already listed.
Imports ESSa11

Partial Public Class SelGrid
    Inherits ESBasePage

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Exit Sub
        End If

        If Not mRm Is Nothing Then
            Me.Page.DataBind()
        End If

        If Not Me.IsPostBack Then
            Call InitData()
            ' InitData must run first, because DRflag is read from ViewState; any value other than
            ' Dept or Role leaves the list empty.
            If Me.ViewState("DRflag") = "Dept" Then
                Call showDeptUsers()
            ElseIf Me.ViewState("DRflag") = "Role" Then
                Call showRoleUsers()
            End If
        End If
    End Sub

    Private Sub InitData()
        ' Missing parameters become empty strings, so later comparisons work on text. ViewState
        ' keeps these values across postbacks, when this method is not called again.
        Me.ViewState("ids") = IIf(Request.QueryString("u") Is Nothing, "", Request.QueryString("u"))
        Me.ViewState("DRflag") = IIf(Request.QueryString("p") Is Nothing, "", Request.QueryString("p"))
        Me.ViewState("selDept") = IIf(Request.QueryString("m") Is Nothing, "", Request.QueryString("m"))
        Me.ViewState("selAllUsers") = IIf(Request.QueryString("n") Is Nothing, "", Request.QueryString("n"))
        Me.ViewState("sExceptCom") = IIf(Request.QueryString("s") Is Nothing, "", Request.QueryString("s"))
        Me.ViewState("rtId") = IIf(Request.QueryString("r") Is Nothing, "", Request.QueryString("r"))
    End Sub

    Private Sub showDeptUsers()
        Dim lESUsers As ESSa11.ESUsers
        lESUsers = New ESSa11.ESUsers
        Dim i As Integer
        Dim inDeps As String
        inDeps = Me.ViewState("ids")
        Try
            lESUsers.conn(thisConn.m_state)
            ' The candidate users are loaded from the AssignedUsers session value; the ids list is
            ' used only below, as a department filter.
            Call lESUsers.GetAllInUsers(Session("AssignedUsers"))
            Dim lESUser As ESSa11.ESUser
            If lESUsers.Count() = 0 Then Exit Sub
            For i = 1 To lESUsers.Count()
                lESUser = lESUsers.item(i)
                If Not (Me.ViewState("sExceptCom") = "1" And lESUser.Id = thisConn.m_state.userId) Then
                    ' Wrapping both sides in commas makes the match exact: with ids "3,12",
                    ' department 12 finds ",12," in ",3,12,", but department 1 does not match
                    ' inside 12.
                    If InStr("," & inDeps & ",", "," & lESUser.deptId & ",") > 0 Then
                        ' Duplicates are judged by display name, so a second user with the same
                        ' name as a listed one is left out.
                        If lstUsers.Items.FindByText(lESUser.Name) Is Nothing Then
                            lstUsers.Items.Add(New ListItem(lESUser.Name, lESUser.Id))
                        End If
                    End If
                End If
                lESUser = Nothing
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            lESUsers = Nothing
        End Try
    End Sub

    Private Sub showRoleUsers()
        Dim lESUsers As ESSa11.ESUsers

        Dim i, j As Integer
        Dim inDeps As String
        inDeps = Me.ViewState("ids")
        If inDeps = "" Then Exit Sub
        Dim lDeptId As Integer
        ' An empty department or "all" means no department filter, marked by 0.
        If Me.ViewState("selDept") = "" Or Me.ViewState("selDept") = "all" Then
            lDeptId = 0
        Else
            lDeptId = CInt(Me.ViewState("selDept"))
        End If
        Try
            ' Here ids is a comma list of role ids, and each one is queried together with rtId.
            ' The name check below also drops users who appear in more than one role.
            Dim arrIds As Object() = inDeps.Split(",")
            For i = 0 To UBound(arrIds)
                lESUsers = New ESSa11.ESUsers
                lESUsers.conn(thisConn.m_state)
                Call lESUsers.GetAllInRole(arrIds(i), Me.ViewState("rtId"))
                If lESUsers.Count() = 0 Then Continue For
                Dim lESUser As ESSa11.ESUser
                For j = 1 To lESUsers.Count()
                    lESUser = lESUsers.item(j)
                    If Not (Me.ViewState("sExceptCom") = "1" And lESUser.Id = thisConn.m_state.userId) Then
                        If lstUsers.Items.FindByText(lESUser.Name) Is Nothing Then
                            If lDeptId = 0 Then
                                lstUsers.Items.Add(New ListItem(lESUser.Name, lESUser.Id))
                            Else
                                If lDeptId = lESUser.deptId Then
                                    lstUsers.Items.Add(New ListItem(lESUser.Name, lESUser.Id))
                                End If
                            End If
                        End If
                    End If
                    lESUser = Nothing
                Next
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            lESUsers = Nothing
        End Try
    End Sub

End Class
