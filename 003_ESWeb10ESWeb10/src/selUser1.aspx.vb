''' <summary>
''' Lets the user choose people by browsing a department tree or a flat role list, while a list box
''' holds the users already picked. On first load the filter values from the query string are kept
''' in ViewState, the department tree is built and a client script fills the picked-user list from
''' the names and ids that were passed in. Departments are first gathered into a Hashtable of
''' nodeValue entries keyed "T_" plus id, linked by parent and child keys, and then rendered
''' recursively into the TreeView. Switching the list type in cboDR posts back: the picked users are
''' restored from hidden fields, cboDept and the tree are emptied, and the tree is rebuilt for
''' departments or for roles. All data loading needs Session("conn"); without it an error is raised
''' and the page stops.
''' </summary>
Public Class selUser1
    Inherits ESBasePage

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents Label1 As System.Web.UI.WebControls.Label
    Protected WithEvents cboDR As System.Web.UI.WebControls.DropDownList
    Protected WithEvents tvTreeView As Microsoft.Web.UI.WebControls.TreeView
    Protected WithEvents cboDept As System.Web.UI.WebControls.DropDownList
    Protected WithEvents igrid As System.Web.UI.HtmlControls.HtmlGenericControl
    Protected WithEvents lstSelUsers As System.Web.UI.WebControls.ListBox
    Protected WithEvents hidselUser As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidselIds As System.Web.UI.HtmlControls.HtmlInputHidden
    ''' <summary>
    ''' hidUsers and hidIds hold comma-separated user names and ids that are read back on postback
    ''' to refill lstSelUsers; the two lists are paired by position.
    ''' </summary>
    Protected WithEvents hidUsers As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidIds As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidDepts As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidRoles As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidExceptCom As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidrtId As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents hidAssignedUsers As System.Web.UI.HtmlControls.HtmlInputHidden
    Protected WithEvents btnOK As System.Web.UI.WebControls.Button

    ''' <summary>
    ''' A tree entry in the Hashtable that buildTree fills: the parent key, the child keys in
    ''' insertion order, and the display text. As a Structure it is copied on every read from the
    ''' table, so any change has to be stored back under its key.
    ''' </summary>
    Structure nodeValue
        Dim parent As String
        Dim children() As String
        Dim text As String
    End Structure

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '在此处放置用户代码以初始化页面

        If Session.Item("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Exit Sub
        End If

        If Not (mRm Is Nothing) Then
            Me.Page.DataBind()
        End If

        ' The query-string filters and the initial tree are loaded only on the first request; on
        ' postbacks they come from ViewState and the TreeView state.
        If Not IsPostBack Then
            InitData()
            SelDept()
            Dim sShowUserToList As String
            ' JavaScriptStringEncode escapes quotes and backslashes, so names and ids can sit
            ' inside the single-quoted literals of the generated call.
            sShowUserToList = "showUsersToList('" & System.Web.HttpUtility.JavaScriptStringEncode(CStr(ViewState.Item("userNames"))) & "','" & System.Web.HttpUtility.JavaScriptStringEncode(CStr(ViewState.Item("userIds"))) & "');"

            errWindow.innerScript(Me, sShowUserToList, "JavaScript", "showMsgClientScript", True, 1)
        Else
            If Session.Item("conn") Is Nothing Then
                errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Exit Sub
            End If
        End If
    End Sub

    Private Sub InitData()
        ' Query values are copied into ViewState so that SelDept, SelRole and BuildCboDept can
        ' still read them after a postback, when the query string may be gone.
        ViewState.Item("ExceptCom") = Request.QueryString.Item("ExceptCom")
        ViewState.Item("Roles") = Request.QueryString.Item("Roles")
        ViewState.Item("Depts") = Request.QueryString.Item("Depts")
        ViewState.Item("rtId") = Request.QueryString.Item("rtId")
        ViewState.Item("userIds") = Request.QueryString.Item("userIds")
        ' The users assigned to the task whose picker opened this page, which SelGrid lists.
        Session("AssignedUsers") = Request.QueryString.Item("AssignedUsers")
        ViewState.Item("userNames") = Server.UrlDecode(Request.QueryString.Item("userNames"))

        hidDepts.Value = ViewState.Item("Depts")
        hidRoles.Value = ViewState.Item("Roles")
        ' The item order matters: cboDR_SelectedIndexChanged treats index 0 as departments and
        ' index 1 as roles.
        With cboDR
            .Items.Add(New System.Web.UI.WebControls.ListItem(mRm.GetString("S00604"), "Dept"))
            .Items.Add(New System.Web.UI.WebControls.ListItem(mRm.GetString("S00605"), "Role"))
        End With
        With cboDept
            .Items.Add(New System.Web.UI.WebControls.ListItem(mRm.GetString("S00606"), "all"))
        End With
    End Sub

    Private Sub SelDept()
        Dim oHash As New Hashtable, o_nodeValue As nodeValue, I As Integer, sRootDeptIds As String
        Dim oDepts As ESSa11.ESDepts
        oDepts = New ESSa11.ESDeptsClass
        Try
            oDepts.conn(thisConn.m_state)
            oDepts.GetAllInDepts(ViewState.Item("Depts"), Nothing)
            If oDepts.Count = 0 Then
                Exit Sub
            End If

            Dim oDept As ESSa11.ESDept
            For I = 1 To oDepts.Count
                oDept = oDepts.item(I)
                If I = 1 Then
                    ' The root key comes from the parent of the first department returned. Only
                    ' the children of that key, and their descendants, are rendered, so a
                    ' department whose chain of parents does not reach it stays out of the tree.
                    sRootDeptIds = "T_" & oDept.superId
                End If
                buildTree(oHash, "T_" & oDept.Id, "T_" & oDept.superId, oDept.Name)
                oDept = Nothing
            Next
            Dim sChildDeptId As String
            ' Example: A (Id 5, superId 1) and B (Id 7, superId 5) give T_1.children = [T_5] and
            ' T_5.children = [T_7], so T_5 is shown at the top with T_7 beneath it.
            o_nodeValue = oHash(sRootDeptIds)
            For Each sChildDeptId In o_nodeValue.children
                showTree(tvTreeView.Nodes, oHash, sChildDeptId)
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            oDepts = Nothing
        End Try
    End Sub

    Private Sub buildTree(ByRef oHash As Hashtable, ByVal sKey As String, ByVal sFKey As String, ByVal sText As String)
        Dim o_nodeValue As nodeValue
        Dim bKeyNotExist As Boolean = True

        Dim bKeyFNotExist As Boolean = True
        ' A key may first be added as someone's parent, with no text, and gain its own text and
        ' parent later, when that department itself is processed.
        If Not oHash.ContainsKey(sKey) Then
            oHash.Add(sKey, New nodeValue)
            bKeyNotExist = False
        End If
        If Not oHash.ContainsKey(sFKey) Then
            oHash.Add(sFKey, New nodeValue)
            bKeyFNotExist = False
        End If
        ' Each flag turns False when its key was just added. Linking is skipped only when both the
        ' department key and its parent key were already in the table and the department is linked.
        If bKeyNotExist And bKeyFNotExist AndAlso Not CType(oHash(sKey), nodeValue).parent Is Nothing Then
            Exit Sub
        End If
        o_nodeValue = oHash(sKey)
        o_nodeValue.parent = sFKey
        o_nodeValue.text = sText
        Dim o_nodeValueF As nodeValue
        o_nodeValueF = oHash(sFKey)
        ' The children array grows by one slot per link, so child keys keep the order in which the
        ' departments were read.
        If o_nodeValueF.children Is Nothing Then
            ReDim o_nodeValueF.children(0)
        Else
            ReDim Preserve o_nodeValueF.children(UBound(o_nodeValueF.children) + 1)
        End If
        o_nodeValueF.children(UBound(o_nodeValueF.children)) = sKey
        ' Both copies are written back because o_nodeValue and o_nodeValueF are separate copies of
        ' the stored structures, and otherwise the table would not change.
        oHash(sKey) = o_nodeValue
        oHash(sFKey) = o_nodeValueF
    End Sub

    Public Sub showTree(ByVal nodes As Microsoft.Web.UI.WebControls.TreeNodeCollection, ByRef oNodes As Hashtable, ByVal oRootKey As String)
        Dim tmpTN As Microsoft.Web.UI.WebControls.TreeNode, o_nodeValue As nodeValue
        Dim s As String
        ' Keys missing from the table are skipped silently instead of making empty nodes.
        If Not oNodes.ContainsKey(oRootKey) Then
            Exit Sub
        End If
        tmpTN = New Microsoft.Web.UI.WebControls.TreeNode
        o_nodeValue = oNodes(oRootKey)
        tmpTN.Text = o_nodeValue.text
        ' The node ID reuses the "T_" key, so a department node can be told apart by the same id
        ' used in the table.
        tmpTN.ID = oRootKey
        tmpTN.CheckBox = True
        tmpTN.Expanded = True
        nodes.Add(tmpTN)
        If o_nodeValue.children Is Nothing Then
            ' A node counts as a leaf only when nothing was ever linked under its key.
            tmpTN.Type = "leaf"
        Else
            tmpTN.Type = "nonLeaf"
            For Each s In o_nodeValue.children
                showTree(tmpTN.Nodes, oNodes, s)
            Next
        End If
    End Sub

    Private Sub SelRole()
        Dim oHash As New Hashtable, o_nodeValue As nodeValue, I As Integer, sRootDeptIds As String
        Dim oRoles As ESSa11.ESRoles
        oRoles = New ESSa11.ESRolesClass
        Try
            ' The department filter list is filled first, so it is available while role view is
            ' active.
            BuildCboDept()
            oRoles.conn(thisConn.m_state)
            oRoles.GetAllInRoles(ViewState.Item("Roles"))
            If oRoles.Count = 0 Then
                Exit Sub
            End If
            Dim Trn As Microsoft.Web.UI.WebControls.TreeNode, oRole As ESSa11.ESRole
            For I = 1 To oRoles.Count
                oRole = oRoles.item(I)
                Trn = New Microsoft.Web.UI.WebControls.TreeNode
                ' Roles are added as flat top-level nodes with no children and no leaf/nonLeaf
                ' type.
                Trn.ID = "T_" & oRole.Id
                Trn.Text = oRole.Name
                Trn.CheckBox = True
                Trn.Expanded = True
                tvTreeView.Nodes.Add(Trn)
                oRole = Nothing
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            oRoles = Nothing
        End Try
    End Sub

    Private Sub BuildCboDept()
        Dim oDepts As ESSa11.ESDepts
        oDepts = New ESSa11.ESDeptsClass
        Dim I As Integer
        Try
            oDepts.conn(thisConn.m_state)
            oDepts.GetAllInDepts(ViewState.Item("Depts"), Nothing)
            If oDepts.Count = 0 Then
                Exit Sub
            End If

            Dim oDept As ESSa11.ESDept
            For I = 1 To oDepts.Count
                oDept = oDepts.item(I)
                ' Departments are matched by name, so two departments with the same name appear
                ' once, under the Id of the first one returned.
                If (cboDept.Items.FindByText(oDept.Name) Is Nothing) Then
                    cboDept.Items.Add(New System.Web.UI.WebControls.ListItem(oDept.Name, oDept.Id))
                End If
                oDept = Nothing
            Next
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            oDepts = Nothing
        End Try
    End Sub

    Private Sub cboDR_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDR.SelectedIndexChanged
        lstSelUsers.Items.Clear()
        ' Example: hidUsers "Ann,Bob" with hidIds "3,8" gives the items Ann=3 and Bob=8. Trim is
        ' applied to each whole string, not to each piece, and hidIds needs at least as many
        ' entries as hidUsers.
        If hidUsers.Value <> "" Then
            Dim ary0() As String, ary1() As String, I As Integer
            ary0 = Trim(hidUsers.Value).Split(",")
            ary1 = Trim(hidIds.Value).Split(",")
            For I = 0 To ary0.Length - 1
                lstSelUsers.Items.Add(New System.Web.UI.WebControls.ListItem(ary0(I), ary1(I)))
            Next
        End If

        ' The list is cut back to the single "all" item before SelRole adds departments again, and
        ' the tree is emptied before it is built for the list chosen, so repeated switches add no
        ' duplicates.
        cboDept.Items.Clear()
        tvTreeView.Nodes.Clear()
        With cboDept
            .Items.Add(New System.Web.UI.WebControls.ListItem(mRm.GetString("S00606"), "all"))
        End With

        ' Index 0 (departments) disables the department filter, index 1 (roles) enables it, and
        ' any other index disables it and leaves the tree empty.
        If cboDR.SelectedIndex = 0 Then
            cboDept.Enabled = False
            SelDept()
        ElseIf cboDR.SelectedIndex = 1 Then
            cboDept.Enabled = True
            SelRole()
        Else
            cboDept.Enabled = False
        End If
    End Sub

    Private Sub cboDept_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboDept.SelectedIndexChanged
        ' The attribute is set on the postback that follows a filter change, so the rendered
        ' dropdown carries the initTree click handler from that response on.
        cboDept.Attributes.Add("onclick", "initTree")
    End Sub
End Class
