' Shows departments as a checkable tree and points an embedded grid frame at the user list of the
' selected department. On the first request BuildTree loads every department and feeds each one to
' BuildData. BuildData links the departments by keys of the form "T" & Id in a hashtable of
' nodeValue records. showTree then walks that hashtable recursively from the children of "T0". On
' each request InitData reads the selected node and rebuilds the frame URL.
Imports System.Web.UI
Imports zenvoRia
Imports ESSa11
Imports Microsoft.Web.UI.WebControls


Public Class sysUsersSet
    Inherits ESBasePage

    ''' <summary>
    ''' Resources are bound and the tree built on the first request only, and the page stops with an
    ''' error when the session has no connection. InitData runs on every request, so a postback
    ''' after a selection re-points the frame.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Not IsPostBack Then
            If mRm IsNot Nothing Then Page.DataBind()
            If Session("conn") Is Nothing Then
                errWindow.errDebug(CType(Me, Page), 3859, mRm.GetString("S00272"), True) 'S00272 参数信息丢失
                Exit Sub
            End If
            BuildTree()
        End If
        InitData()
    End Sub

    Private Sub InitData()
        Dim nodeId As String
        Dim nodeName As String
        ' An empty index means nothing is selected, which is the case on the first request, so the
        ' frame src is left unset.
        If tvTreeView.SelectedNodeIndex = "" Then Exit Sub
        If Val(tvTreeView.SelectedNodeIndex) >= 0 Then
            ' Node IDs are "T" plus the department id, so Mid from position 2 drops the prefix:
            ' "T12" becomes "12". If the index is negative, both variables stay Nothing and go
            ' into the URL as empty text.
            nodeId = Mid(tvTreeView.GetNodeFromIndex(tvTreeView.SelectedNodeIndex).ID, 2)
            nodeName = tvTreeView.GetNodeFromIndex(tvTreeView.SelectedNodeIndex).Text
        End If
        frmGrd.Attributes.Add("src", "../sys/sysShowGrd.aspx?t=user" & _
        "&rootDeptId=" & nodeId & _
        "&rootDeptName=" & Server.UrlEncode(nodeName))
    End Sub

    ''' <summary>
    ''' Adds the node for oRootKey to nodes and recurses into its children in insertion order,
    ''' building its whole subtree; a key absent from oNodes adds nothing.
    ''' </summary>
    Public Sub showTree(ByVal nodes As TreeNodeCollection, ByRef oNodes As Hashtable, ByVal oRootKey As String)
        Dim tNode2 As TreeNode
        Dim sChildKey As String
        Dim myValue As nodeValue
        If oNodes.ContainsKey(oRootKey) = False Then Exit Sub
        tNode2 = New TreeNode
        myValue = CType(oNodes(oRootKey), nodeValue)
        tNode2.Expanded = True
        tNode2.Text = myValue.text
        tNode2.ID = oRootKey
        tNode2.ImageUrl = "../images/i03.gif"
        ' The commas wrapped around both sides make the match whole-entry: text "Sales" is found
        ' in ",HR,Sales," but not in ",Sales2,".
        If Me.ViewState("dept") <> "" Then
            If InStr("," & Me.ViewState("dept") & ",", "," & myValue.text & ",") > 0 Then
                tNode2.Checked = True
            End If
        End If
        ' The node is attached before its children are built, and each child goes into
        ' tNode2.Nodes.
        nodes.Add(tNode2)
        If myValue.children Is Nothing Then
            tNode2.Type = "leaf"
        Else
            tNode2.Type = "nonLeaf"
            For Each sChildKey In myValue.children
                showTree(tNode2.Nodes, oNodes, sChildKey)
            Next
        End If

    End Sub

    Private Sub BuildTree()
        Dim oDept As ESDept
        Dim i As Integer
        Dim AttVals As String
        Dim sDeptName As String
        Dim sParentUserName As String
        Dim oDepts As New ESDepts
        Dim oHome As New ESHome
        Dim oHash As New Hashtable
        Dim myValue As nodeValue
        Dim oChildren As String
        Dim oChildrens As String()
        Try
            oDepts.conn(thisConn.m_state)
            oHome.conn(thisConn.m_state)
            ' AllowOuter only chooses the first argument to GetAll, -1 or 0; a failure in either
            ' branch shows the error and stops.
            If oHome.AllowOuter Then
                If Not oDepts.GetAll(-1, "") Then
                    errWindow.errDebug(CType(Me, Page), oDepts.errNumber, oDepts.errDescription, True)
                    Exit Sub
                End If
            Else
                If Not oDepts.GetAll(0, "") Then
                    errWindow.errDebug(CType(Me, Page), oDepts.errNumber, oDepts.errDescription, True)
                    Exit Sub
                End If
            End If
            If oDepts.Count = 0 Then Exit Sub
            ' The collection is read from 1 to Count, with Id and superId each given the "T"
            ' prefix so keys match the node IDs.
            For i = 1 To oDepts.Count
                oDept = oDepts.item(i)
                BuildData(oHash, "T" & oDept.Id, "T" & oDept.superId, oDept.Name)
                oDept = Nothing
            Next
            ' If no department has superId 0, "T0" is missing; CType of Nothing to a structure
            ' gives an empty nodeValue whose children is Nothing, so no nodes are drawn.
            myValue = CType(oHash("T0"), nodeValue)
            oChildrens = myValue.children
            If Not oChildrens Is Nothing Then
                For Each oChildren In oChildrens
                    showTree(Me.tvTreeView.Nodes, oHash, oChildren)
                Next
            End If

            Exit Sub
        Catch e As Exception
            ' The caught exception is replaced by a plain Exception carrying its full text, so
            ' callers can no longer catch by the original type.
            Throw New Exception(e.ToString())
        Finally
            oDepts = Nothing
        End Try


    End Sub

    ''' <summary>
    ''' This nested nodeValue hides the module-level one, so showTree, BuildTree and BuildData all
    ''' use this definition.
    ''' </summary>
    Public Structure nodeValue
        Dim parent As String
        Dim children() As String
        Dim text As String
    End Structure

    ''' <summary>
    ''' Records sKey with text sText under parent sFKey, adding an empty placeholder for either key
    ''' not yet present, so departments may arrive in any order.
    ''' </summary>
    Private Sub BuildData(ByRef oHash As Hashtable, ByVal sKey As String, ByVal sFKey As String, ByVal sText As String)
        Dim bHasKey As Boolean = True
        Dim bHasFKey As Boolean = True
        Dim oNode As nodeValue, oTmpNode As nodeValue, ofNode As nodeValue
        If Not oHash.ContainsKey(sKey) Then
            oHash.Add(sKey, oNode)
            bHasKey = False
        End If
        If Not oHash.ContainsKey(sFKey) Then
            oHash.Add(sFKey, oNode)
            bHasFKey = False
        End If
        ' The link is skipped only when both keys are already present and sKey already has its
        ' parent recorded. A placeholder still gets its text and parent link.
        If bHasKey And bHasFKey AndAlso CType(oHash(sKey), nodeValue).parent IsNot Nothing Then
        Else
            ' nodeValue is a structure, so each read from the Hashtable is a copy, and the changes
            ' reach the table only through the two writes below. For example, if dept 5 under 3
            ' comes first, it makes T5 and a placeholder T3 with children {T5}. When dept 3 under
            ' 0 arrives later, T3's parent is still Nothing, so T3 gets its text and parent and is
            ' appended to T0.
            oTmpNode = CType(oHash(sKey), nodeValue)
            oTmpNode.parent = sFKey
            oTmpNode.text = sText
            ofNode = CType(oHash(sFKey), nodeValue)
            If ofNode.children Is Nothing Then
                ' The first child creates a one-slot array, and each later child grows the array
                ' by one while keeping the earlier keys.
                ReDim ofNode.children(0)
            Else
                ReDim Preserve ofNode.children(UBound(ofNode.children) + 1)
            End If
            ofNode.children(UBound(ofNode.children)) = sKey
            oHash(sKey) = oTmpNode
            oHash(sFKey) = ofNode
        End If

    End Sub
End Class
