' Builds a two-list role picker. On the first request it reads the chosen role ids, names and a
' list of role ids to withhold from the query string, and keeps the withhold list in view state.
' It then fills the available and selected list boxes from all roles. GetCanSel must run before
' GetRoles: it narrows the withhold list to built-in roles, and GetRoles reads that narrowed list
' to leave those roles out of both boxes.
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports ESSa11
Imports ESCal10


Public Class ShowSelectRoles
    Inherits ESBasePage

    Protected WithEvents Form1 As Global.System.Web.UI.HtmlControls.HtmlForm
    ''' <summary>
    ''' Roles not yet chosen; each item's Value is the role id and its Text is the role name.
    ''' </summary>
    Protected WithEvents lstRoles As Global.System.Web.UI.WebControls.ListBox
    Protected WithEvents btnRight As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnLeft As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnAllRight As Global.System.Web.UI.HtmlControls.HtmlInputButton
    Protected WithEvents btnAllLeft As Global.System.Web.UI.HtmlControls.HtmlInputButton
    ''' <summary>
    ''' Roles whose ids arrived in the Ids query value.
    ''' </summary>
    Protected WithEvents lstSelRoles As Global.System.Web.UI.WebControls.ListBox


    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim sIds As String
        Dim sNms As String


        If Not (mRm Is Nothing) Then Me.Page.DataBind()

        ' Both loaders need thisConn, so without a session connection the page shows only an
        ' error.
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, CStr(3859), mRm.GetString("S00272"), True)
            Me.Page.DataBind()
            Exit Sub
        End If

        ' Lists are filled only on the first request, so postbacks do not add the roles again.
        If Not Page.IsPostBack Then


            If Not (Request.QueryString("Ids") Is Nothing) Then
                sIds = Request.QueryString("Ids").ToString
            Else
                sIds = ""
            End If

            If Not (Request.QueryString("Nms") Is Nothing) Then
                sNms = Server.UrlDecode(Request.QueryString("Nms").ToString)
            Else
                sNms = ""
            End If


            If Not (Request.QueryString("rolesCanSel") Is Nothing) Then
                Me.ViewState("rolesCanSel") = Request.QueryString("rolesCanSel")
            Else
                Me.ViewState("rolesCanSel") = ""
            End If

            GetCanSel()
            GetRoles(sIds, sNms)
        End If
    End Sub

    Private Sub GetCanSel()


        Dim RoleIds() As String
        Dim i As Integer
        Dim bwasin As String
        Dim r As ESSa11.ESRole

        ' An empty list means nothing is withheld and the view state value stays as it is.
        If Me.ViewState("rolesCanSel") = "" Then Exit Sub
        ' An error raised for one id moves on to the next statement rather than ending the loop.
        On Error Resume Next
        RoleIds = Split(Me.ViewState("rolesCanSel"), ",")
        For i = 0 To UBound(RoleIds)
            r = New ESSa11.ESRole
            r.conn(thisConn.m_state)
            r.GetOne(1, RoleIds(i), False)
            If r.BuiltIn Then
                ' Keeps only built-in role ids: for "4,7" with only role 7 built-in, the result is
                ' "7".
                bwasin = IIf(bwasin = "", RoleIds(i), bwasin & "," & RoleIds(i))
            End If
            r = Nothing
        Next i

        Me.ViewState("rolesCanSel") = bwasin


    End Sub

    Private Sub GetRoles(ByVal sRoleIds As String, ByVal sRoleNames As String)
        Dim roles As ESSa11.ESRoles
        Dim i As Integer

        roles = New ESSa11.ESRoles
        Try
            With roles
                .conn(thisConn.m_state)
                ' If loading fails, the error is shown and both boxes stay empty.
                If Not (.GetAll(False)) Then
                    errWindow.errDebug(Me, .errNumber, .errDescription, True)
                    roles = Nothing
                    Me.Page.DataBind()
                    Exit Sub
                End If
                If .Count = 0 Then Exit Sub

                ' Collection items are indexed from 1 to Count.
                For i = 1 To .Count
                    ' Wrapping the list and the id in commas matches whole ids: for Ids "3,12",
                    ' role 1 looks for ",1," in ",3,12,", finds nothing and goes to lstRoles,
                    ' while role 12 goes to lstSelRoles.
                    If sRoleIds = "" Or (Not sRoleIds = "" And InStr("," & sRoleIds & ",", "," & .item(i).Id & ",") = 0) Then
                        ' In both branches, a role listed in the built-in withhold list is added
                        ' to neither box.
                        If Me.ViewState("rolesCanSel") = "" Or (Me.ViewState("rolesCanSel") <> "" And InStr("," & Me.ViewState("rolesCanSel") & ",", "," & .item(i).Id & ",") = 0) Then

                            lstRoles.Items.Add(.item(i).Name)
                            lstRoles.Items(lstRoles.Items.Count - 1).Text = .item(i).Name
                            lstRoles.Items(lstRoles.Items.Count - 1).Value = .item(i).Id
                        End If
                    Else
                        If Me.ViewState("rolesCanSel") = "" Or (Me.ViewState("rolesCanSel") <> "" And InStr("," & Me.ViewState("rolesCanSel") & ",", "," & .item(i).Id & ",") = 0) Then
                            lstSelRoles.Items.Add(.item(i).Name)
                            lstSelRoles.Items(lstSelRoles.Items.Count - 1).Text = .item(i).Name
                            lstSelRoles.Items(lstSelRoles.Items.Count - 1).Value = .item(i).Id
                        End If

                    End If
                Next
                lstRoles.SelectedIndex = 0
            End With
        Catch e As Exception
            ' Any failure is rethrown as a new exception carrying the original's full text.
            Throw (New Exception(e.ToString))
        Finally
            roles = Nothing
        End Try
    End Sub

End Class
