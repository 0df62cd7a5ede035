' Shows the departments as a check-box tree, checking those whose ids are passed in the query
' string. On the first load only, InitData copies the query options into ViewState and a hidden
' field, and BuildTree loads the department list. BuildData turns each row into a parent/child
' entry in a Hashtable keyed by "T" plus the id, and it accepts rows in any order. showTree then
' walks that table recursively from the children of "T0" to create the tree nodes. Departments
' whose parent id is 0 become the top-level nodes.
Imports Microsoft.Web.UI.WebControls
Imports System.Text
Imports System.Drawing

Public Class sysSelectDepts
    Inherits ESBasePage
    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm
    Protected WithEvents tvTreeView As Microsoft.Web.UI.WebControls.TreeView
    ''' <summary>
    ''' Carries the noMulti query value to the client unchanged.
    ''' </summary>
    Protected WithEvents hidnoMulti As System.Web.UI.HtmlControls.HtmlInputHidden

#Region "处理页面加载"
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Session("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            Exit Sub
        End If
        If Not mRm Is Nothing Then Page.DataBind()

        If Not IsPostBack Then
            InitData()
            BuildTree()
        End If
    End Sub
    ''' <summary>
    ''' 初始化数据
    ''' </summary>
    Private Sub InitData()
        If Not Request.QueryString("dept") Is Nothing Then
            ViewState("dept") = Server.UrlDecode(Request.QueryString("dept"))
        Else
            ViewState("dept") = ""
        End If
        If Not Request.QueryString("rootDeptId") Is Nothing Then
            ViewState("rootDeptId") = Request.QueryString("rootDeptId")
        Else
            ViewState("rootDeptId") = ""
        End If
        If Not Request.QueryString("noMulti") Is Nothing Then
            hidnoMulti.Value = Request.QueryString("noMulti")
        Else
            hidnoMulti.Value = ""
        End If
        If Not Request.QueryString("isAllowOuter") Is Nothing Then
            ViewState("isAllowOuter") = Request.QueryString("isAllowOuter") = "1"
        Else
            ViewState("isAllowOuter") = False
        End If
        If Not Request.QueryString("onlyOuter") Is Nothing Then
            ViewState("onlyOuter") = Request.QueryString("onlyOuter") = "1"
        Else
            ViewState("onlyOuter") = False
        End If

        ' A department admin who is not a full admin always gets their own charge department as
        ' root, whatever the query string passed.
        If (thisConn.m_login.isDeptAdmin And Not thisConn.m_login.isAdmin) Then ViewState("rootDeptId") = thisConn.m_login.chargeDeptId
    End Sub
    Private Sub BuildTree()
        Dim deptList As New ESSa11.ESDeptsClass
        Dim i As Integer, parentNode As nodeValue
        Dim nodeHaser As New Hashtable
        Dim ocControl As ESSa11.ESDept

        Try
            deptList.conn(thisConn.m_state)
            ' The outer mode passed to GetAll is 1 for onlyOuter, -1 for outer allowed, and 0
            ' otherwise; onlyOuter has no effect unless isAllowOuter is set.
            If ViewState("isAllowOuter") Then
                If ViewState("onlyOuter") Then
                    If Not deptList.GetAll(1, ViewState("rootDeptId")) Then
                        errWindow.errDebug(Me, deptList.errNumber, deptList.errDescription, True)
                        Exit Sub
                    End If
                Else
                    If Not deptList.GetAll(-1, ViewState("rootDeptId")) Then
                        errWindow.errDebug(Me, deptList.errNumber, deptList.errDescription, True)
                        Exit Sub
                    End If
                End If
            Else
                If Not deptList.GetAll(0, ViewState("rootDeptId")) Then
                    errWindow.errDebug(Me, deptList.errNumber, deptList.errDescription, True)
                    Exit Sub
                End If
            End If
            If deptList.Count = 0 Then Exit Sub
            For i = 1 To deptList.Count
                ocControl = deptList.item(i)
                BuildData(nodeHaser, "T" & ocControl.Id, "T" & ocControl.superId, ocControl.Name)
                ocControl = Nothing
            Next i
            '处理根节点
            parentNode = nodeHaser.Item("T0")
            Dim tchildren() As String = parentNode.children
            For Each tchild As String In tchildren
                showTree(tvTreeView.Nodes, nodeHaser, tchild)
            Next
        Catch ex As Exception
            ' The error is rethrown with the full text of the original exception as its message.
            Throw New Exception(ex.ToString)
        Finally
            deptList = Nothing
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' nodeValue is a structure, so each Hashtable lookup returns a copy; the changed copies must
    ''' be stored back, as the last two assignments do.
    ''' </summary>
    Private Sub BuildData(ByRef oHash As Hashtable, ByVal sKey As String, ByVal sFKey As String, ByVal sText As String)
        Dim fParentNode, cChildNode As nodeValue
        Dim bChild, bParent As Boolean
        bChild = True
        bParent = True
        If Not oHash.ContainsKey(sKey) Then
            ' The entry starts as an empty placeholder with a Nothing parent and is filled in
            ' further down.
            oHash.Add(sKey, cChildNode)
            bChild = False
        End If
        If Not oHash.ContainsKey(sFKey) Then
            oHash.Add(sFKey, fParentNode)
            bParent = False
        End If
        ' The child is linked unless both keys already existed and the child is already linked.
        ' A key that exists only as a placeholder is filled in and linked.
        If bChild And bParent AndAlso Not CType(oHash.Item(sKey), nodeValue).parent Is Nothing Then
        Else
            cChildNode = oHash.Item(sKey)
            cChildNode.parent = sFKey
            cChildNode.text = sText
            fParentNode = oHash.Item(sFKey)
            If fParentNode.children Is Nothing Then
                ' Creates a one-element array; later children grow it by one with Preserve.
                ReDim fParentNode.children(0)
            Else
                ReDim Preserve fParentNode.children(UBound(fParentNode.children) + 1)
            End If
            fParentNode.children(UBound(fParentNode.children)) = sKey
            oHash.Item(sKey) = cChildNode
            oHash.Item(sFKey) = fParentNode
        End If
    End Sub

    Public Sub showTree(ByVal nodes As TreeNodeCollection, ByRef oNodes As Hashtable, ByVal oRootKey As String)
        Dim cNode As TreeNode
        Dim cKey As String
        Dim cChildNode As nodeValue
        ' A key with no entry is skipped.
        If Not oNodes.ContainsKey(oRootKey) Then Exit Sub

        cNode = New TreeNode
        cChildNode = oNodes.Item(oRootKey)
        cNode.CheckBox = True
        cNode.Expanded = True
        cNode.Text = cChildNode.text
        ' The node ID keeps the "T" prefix that is used for the Hashtable keys.
        cNode.ID = oRootKey
        If ViewState("dept") <> "" Then
            ' The prefix is removed and both sides are wrapped in commas, so for dept "3,12" the
            ' key T12 matches ",12," but T2 does not.
            If InStr("," & ViewState("dept") & ",", "," & oRootKey.Replace("T", "") & ",") > 0 Then cNode.Checked = True
        End If
        nodes.Add(cNode)
        ' Nodes with no child array are marked as leaves; all others recurse into each child key
        ' in order.
        If cChildNode.children Is Nothing Then
            cNode.Type = "leaf"
        Else
            cNode.Type = "nonLeaf"
            For Each cKey In cChildNode.children
                showTree(cNode.Nodes, oNodes, cKey)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Hashtable entry for one department: the parent key, the child keys in the order they were
    ''' linked, and the display text.
    ''' </summary>
    Public Structure nodeValue
        Dim parent As String
        Dim children() As String
        Dim text As String
    End Structure
End Class
