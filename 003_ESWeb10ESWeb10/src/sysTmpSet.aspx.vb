' Shows the template classes as a tree and, when a node is selected, points the frame frmGrd at a
' list page for that node's key. BuildTree fetches all classes, and BuildData collects them into a
' hashtable of nodeValue entries keyed "T" plus the id, linked by parent key and arrays of child
' keys. showTree then walks that table recursively from the children of "T0", placing them under a
' fixed root node "T-1". The tree is built only on first load, while InitData runs on every
' request, so a postback after a selection updates the frame.
Partial Public Class sysTmpSet
    Inherits ESBasePage


    ''' <summary>
    ''' Hashtable entries of this structure are value copies, so changes made to a local copy must
    ''' be written back into the table.
    ''' </summary>
    Public Structure nodeValue
        Public parent As String                 '父节点
        Public children() As String             '子节点
        Public text As String                   '节点名称
    End Structure

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not IsPostBack Then

            If Not mRm Is Nothing Then
                '绑定语言资源
                Page.DataBind()
            End If

            If Session("conn") Is Nothing Then
                errDebug(Me, 3859, mRm.GetString("S00272"), True)
                Exit Sub
            End If

            BuildTree()
        End If
        InitData()
    End Sub

    Private Sub InitData()
        Dim sRtName As String

        ' With no selected node the frame's source is left unchanged; otherwise the node ID, such
        ' as "T5" or the root's "T-1", is passed URL-encoded.
        If tvTreeView.SelectedNodeIndex <> "" Then
            If Val(tvTreeView.SelectedNodeIndex) >= 0 Then
                '选中单位节点
                sRtName = tvTreeView.GetNodeFromIndex(tvTreeView.SelectedNodeIndex).ID
            End If

            '填充数据
            frmGrd.Attributes.Add("src", "../sys/sysShowTmpList.aspx?n=" & Server.UrlEncode(sRtName))
        End If
    End Sub

    Private Sub BuildTree()
        Dim i As Integer
        Dim objTmp As New ESCore11.ESTmpClass
        Dim trValue As nodeValue
        Dim oHTable As New Hashtable
        Dim trNode As Microsoft.Web.UI.WebControls.TreeNode
        Try
            Dim sKey As String
            Dim arrC() As String

            objTmp.conn(thisConn.m_state)
            If objTmp.GetAll(0, False) = False Then
                errDebug(Me, objTmp.errNumber, objTmp.errDescription, True)
                Exit Sub
            End If

            For i = 1 To objTmp.Count
                With objTmp.Item(i)
                    ' Prefixes both ids with "T"; e.g. Id 5 with SuperId 0 becomes key "T5" listed
                    ' as a child of "T0".
                    BuildData(oHTable, "T" & .Id, "T" & .SuperId, .Name)
                End With
            Next


            '构建树
            '加入根节点
            trNode = New Microsoft.Web.UI.WebControls.TreeNode
            trNode.Text = mRm.GetString("S00107")
            trNode.ID = "T-1"
            trNode.ImageUrl = "../images/i03.gif"
            tvTreeView.Nodes.AddAt(0, trNode)

            ' Only children of "T0" are placed under the root; if no class has SuperId 0, the tree
            ' shows just the root.
            trValue = oHTable.Item("T0")

            arrC = trValue.children
            If Not arrC Is Nothing Then
                '继续添加节点
                For Each sKey In arrC
                    showTree(tvTreeView.Nodes(0).Nodes, oHTable, sKey)
                Next
            End If
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            objTmp = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds sKey and sFKey as empty entries when absent, so a child can be recorded before its
    ''' parent's own call fills in the parent's text and parent key while keeping its children.
    ''' </summary>
    Private Sub BuildData(ByRef oHash As Hashtable, ByVal sKey As String, ByVal sFKey As String, ByVal sText As String)
        Dim bIsCreate As Boolean = True
        Dim bIsFCreate As Boolean = True
        Dim trParent As nodeValue
        Dim trNode As nodeValue

        Dim trNull As nodeValue
        '*************************************************
        '功能：建立树实体关系
        '***************************************************
        '参数说明：
        '   [ByVal sKey As String]  唯一ID标识


        '验证是否已存在
        If Not oHash.ContainsKey(sKey) Then
            oHash.Add(sKey, trNull)
            bIsCreate = False
        End If

        If Not oHash.ContainsKey(sFKey) Then
            oHash.Add(sFKey, trNull)
            bIsFCreate = False
        End If

        ' Skipped only when both keys already existed and the child already has a parent, so a
        ' repeated child is not appended twice.
        If bIsCreate And bIsFCreate AndAlso Not CType(oHash.Item(sKey), nodeValue).parent Is Nothing Then '节点已存在
        Else
            '父子关系创建后，对应节点已经存在，只需添加相应的数据
            trNode = oHash.Item(sKey)

            '赋值
            With trNode
                .parent = sFKey
                .text = sText
            End With

            trParent = oHash.Item(sFKey)
            With trParent
                If .children Is Nothing Then
                    '创建数组
                    ReDim .children(0)
                Else
                    ' Grows the child array by one for each new child, keeping arrival order.
                    ReDim Preserve .children(UBound(.children) + 1)
                End If
                .children(UBound(.children)) = sKey
            End With

            '重新赋值
            oHash.Item(sKey) = trNode
            oHash.Item(sFKey) = trParent
        End If
    End Sub

    Public Sub showTree(ByVal nodes As Microsoft.Web.UI.WebControls.TreeNodeCollection, ByRef oNodes As Hashtable, ByVal oRootKey As String)
        Dim sKey As String
        Dim trValue As nodeValue

        Dim trNode As Microsoft.Web.UI.WebControls.TreeNode
        ' Keys not in the table are ignored, ending that branch.
        If Not oNodes.ContainsKey(oRootKey) Then Exit Sub

        trNode = New Microsoft.Web.UI.WebControls.TreeNode
        trValue = oNodes.Item(oRootKey)

        trNode.Expanded = True
        trNode.Text = trValue.text
        trNode.ID = oRootKey
        trNode.ImageUrl = "../images/i03.gif"


        If Me.ViewState("dept") <> "" Then
            ' Wrapping both sides in commas limits the match to a whole list item, e.g. "Sales"
            ' does not match "Sales2".
            If InStr("," & Me.ViewState("dept") & ",", "," & trValue.text & ",") > 0 Then
                trNode.Checked = True
            End If
        End If

        '追加到子集合
        nodes.Add(trNode)

        If trValue.children Is Nothing Then
            '叶子节点
            trNode.Type = "leaf"
        Else
            '非叶节点
            trNode.Type = "nonLeaf"
            ' Depth-first recursion adds children in the order BuildData appended them.
            For Each sKey In trValue.children
                showTree(trNode.Nodes, oNodes, sKey)
            Next
        End If

    End Sub

End Class
