' Extends the tree view with keyed node adding and lookup and with two check box modes: LeafOnly,
' where only nodes without children can be checked and their ancestors get state 0 through Win32
' messages, and single or multiple checking. In single mode, OnAfterCheck hands each change to
' setCheckedNode. setCheckedNode keeps checkedNode_ as the last checked node and unticks the
' previous one, and NodeCheckChanged reports every change. LeafOnly and MultiSelect only change
' while CheckBoxes is on, so CheckBoxes must be set first. checkedNodes reads the result, and the
' removal methods drop checkedNode_ once its node leaves the tree.
Option Strict
<System.Drawing.ToolboxBitmap(GetType(TreeView))> _
Partial Public Class MyTree
    Inherits TreeView
    Private mbLeafOnly As Boolean
    Private mbMultiSelect As Boolean
    Protected checkedNode_ As TreeNode
    Event NodeCheckChanged(ByVal node As TreeNode)
    Sub New()

        ' 为支持设计器所必需
        InitializeComponent()
        ' 在 InitializeComponent() 调用之后添加任何初始化。
        Me.ItemHeight = 16
    End Sub

    ''' <summary>
    ''' Ignored while CheckBoxes is off. Changing the value re-applies the state of every node that
    ''' already has children.
    ''' </summary>
    Public Property LeafOnly() As Boolean
        Set(ByVal Value As Boolean)
            If Me.CheckBoxes = False Then Return
            If mbLeafOnly = Value Then Return
            mbLeafOnly = Value
            showOrHideCheckBoxes()
        End Set
        Get
            Return mbLeafOnly
        End Get
    End Property
    ''' <summary>
    ''' Also ignored while CheckBoxes is off. Switching to multi mode drops checkedNode_, and
    ''' checkedNodes then walks the whole tree instead.
    ''' </summary>
    Public Property MultiSelect() As Boolean
        Set(ByVal Value As Boolean)
            If Me.CheckBoxes = False Then Return
            If mbMultiSelect = Value Then Return
            mbMultiSelect = Value
            If Value = True Then
                checkedNode_ = Nothing
            End If
        End Set
        Get
            Return mbMultiSelect
        End Get
    End Property
    Private Sub showOrHideCheckBoxes()
        If CheckBoxes = False Then Return
        If Me.Nodes.Count = 0 Then Return

        showOrHideCheckBoxes(Me.Nodes(0))
    End Sub
    ''' <summary>
    ''' Walks siblings in a loop and recurses into children. Every node with children gets 0 in
    ''' LeafOnly mode and 1 otherwise; leaves are left untouched.
    ''' </summary>
    Private Sub showOrHideCheckBoxes(ByVal node As TreeNode)
        Do While Not (node Is Nothing)
            If Not (node.FirstNode Is Nothing) Then
                SetNodeStateImageIndex(node, CInt(IIf(mbLeafOnly, 0, 1)))
                showOrHideCheckBoxes(node.FirstNode)
            End If
            node = node.NextNode
        Loop

    End Sub
    Public ReadOnly Property checkedNode() As TreeNode
        Get
            Return checkedNode_
        End Get
    End Property
    ''' <summary>
    ''' Returns Nothing, not an empty array, when CheckBoxes is off or nothing is checked, so
    ''' callers must test for Nothing. In single mode the array holds only checkedNode_.
    ''' </summary>
    Public Function checkedNodes() As TreeNode()
        '返回所有的已经选择的节点.使用multiselect,由于使用try,catch负担太重了,所以使用 isArrary来判断.
        '返回数组就是 on error _next,Isarray(列表名) 的作用机制

        Dim NodeList() As TreeNode = Nothing
        If Me.CheckBoxes = False Then Exit Function
        If Me.mbMultiSelect = True Then
            Call checkedNodes(Me.Nodes, NodeList)
        Else
            If checkedNode_ Is Nothing = False Then
                ReDim NodeList(0)
                NodeList(0) = checkedNode_
            End If
        End If

        '考虑垃圾变量是否必要,如果该函数处于线程中,全局将存储全部值,因此堵太大,所以删除.
        checkedNodes = NodeList
        NodeList = Nothing

    End Function
    ''' <summary>
    ''' Adds checked nodes depth-first, each parent before its children, growing the ByRef array by
    ''' one slot per node while ReDim Preserve keeps earlier entries.
    ''' </summary>
    Private Sub checkedNodes(ByVal Nodes As TreeNodeCollection, ByRef NodeList() As TreeNode)
        Dim TheNode As TreeNode
        For Each TheNode In Nodes
            If TheNode.Checked Then
                If NodeList Is Nothing Then
                    ReDim NodeList(0)
                Else
                    ReDim Preserve NodeList(UBound(NodeList) + 1)
                End If
                NodeList(UBound(NodeList)) = TheNode
            End If
            If TheNode.Nodes.Count > 0 Then
                Call checkedNodes(TheNode.Nodes, NodeList)
            End If
        Next

    End Sub

    'mark 设置节点状态并强制刷新.
    Private Sub SetNodeStateImageIndex(ByVal node As TreeNode, ByVal index As Integer)
        ' Fills a TVITEMEX for the node and sends it to the tree control's window. Any positive
        ' index gets the same fixed state, so only zero versus non-zero matters; within this class
        ' only 0 and 1 are passed.
        Dim tvi As Win32.TVITEMEX
        tvi = New Win32.TVITEMEX()
        tvi.hItem = node.Handle
        tvi.mask = &H18
        tvi.stateMask = &HF000
        If index > 0 Then
            '强制刷新节点
            Win32.SendMessage(node.TreeView.Handle, &H110C, 0, tvi)
            tvi.state = &H1020
        Else
            tvi.state = Win32.IndexToStateIndexMask(index)
        End If
        Win32.SendMessage(node.TreeView.Handle, &H110D, 0, tvi)
    End Sub
    ''' <summary>
    ''' Lets a click on the node's label toggle the check, limited to leaves in LeafOnly mode.
    ''' Bounds covers the label only, so a click on the box itself is left to the control.
    ''' </summary>
    Protected Overrides Sub OnNodeMouseClick(ByVal e As System.Windows.Forms.TreeNodeMouseClickEventArgs)
        MyBase.OnNodeMouseClick(e)
        If CheckBoxes = False Then Exit Sub

        If ((Me.mbLeafOnly = True And e.Node.FirstNode Is Nothing = True) Or _
           Me.mbLeafOnly = False) Then
            If e.Node.Bounds.Contains(e.X, e.Y) Then
                e.Node.Checked = Not e.Node.Checked
            End If
        End If
    End Sub
    ''' <summary>
    ''' Puts the node under the first node at any depth whose Name equals fkey. If fkey is empty or
    ''' not found, the node goes to the root. Returns the node's index among its siblings.
    ''' </summary>
    Overloads Function AddNode(ByVal node As TreeNode, Optional ByVal fkey As String = "", _
                Optional ByVal NoCheckBoxes As Boolean = False, Optional ByVal checked As Boolean = False) As Integer


        Dim Treecollect As TreeNodeCollection
        If Len(fkey) = 0 Then
            Treecollect = Me.Nodes
        Else
            Dim iNodes() As TreeNode
            iNodes = Nodes.Find(fkey, True)
            If Not IsArray(iNodes) OrElse iNodes.Length = 0 Then
                Treecollect = Me.Nodes
            Else
                Treecollect = iNodes(0).Nodes

            End If
        End If

        AddNode = Treecollect.Add(node)
        If CheckBoxes = False Then Exit Function
        showCheckBox(node, NoCheckBoxes, checked)
    End Function


    ''' <param name="key">key为键值</param>
    ''' <param name="fkey">fkey为父节点的键值</param>
    Overloads Function AddNode(ByVal key As String, ByVal text As String, Optional ByVal fkey As String = "", Optional ByVal icon As String = "", Optional ByVal selectedIcon As String = "", Optional ByVal NoCheckBoxes As Boolean = False, Optional ByVal Expand As Boolean = False, Optional ByVal checked As Boolean = False) As TreeNode

        Dim Treecollect As TreeNodeCollection
        If Len(fkey) = 0 Then
            Treecollect = Me.Nodes
        Else
            Dim iNodes() As TreeNode
            iNodes = Nodes.Find(fkey, True)
            If Not IsArray(iNodes) OrElse iNodes.Length = 0 Then
                Treecollect = Me.Nodes
            Else
                Treecollect = iNodes(0).Nodes
            End If
        End If
        ' A numeric icon is used as an image index and any other text as an image key. An empty
        ' selectedIcon reuses icon, so icon "3" alone gives 3 for both.
        If Len(icon) = 0 Then
            AddNode = Treecollect.Add(key, text)

        ElseIf IsNumeric(icon) Then
            AddNode = Treecollect.Add(key, text, CInt(icon), CInt(IIf(selectedIcon = "", icon, selectedIcon)))
        Else
            AddNode = Treecollect.Add(key, text, icon, CStr(IIf(selectedIcon = "", icon, selectedIcon)))
        End If

        AddNode.ToolTipText = text

        If Expand = True Then AddNode.Expand()
        If CheckBoxes = False Then Exit Function

        showCheckBox(AddNode, NoCheckBoxes, checked)
    End Function
    ''' <summary>
    ''' When checked, ancestors are expanded and the node is selected before the Checked assignment.
    ''' That assignment passes through OnBeforeCheck and OnAfterCheck, so in single mode it replaces
    ''' checkedNode_ and raises NodeCheckChanged. In LeafOnly mode a NoCheckBoxes node stays
    ''' unchecked and gets state 0 itself; otherwise its ancestors get state 0.
    ''' </summary>
    Private Sub showCheckBox(ByRef oNode As TreeNode, Optional ByVal NoCheckBoxes As Boolean = False, Optional ByVal checked As Boolean = False)
        '默认的 nocheckboxes = false
        If checked = True Then
            ExpandAllParent(oNode)
            Me.SelectedNode = oNode

            If ((mbLeafOnly = True And NoCheckBoxes = False) Or _
            mbLeafOnly = False) Then
                oNode.Checked = checked
            End If
        End If

        If mbLeafOnly Then

            If NoCheckBoxes Then
                SetNodeStateImageIndex(oNode, 0)
            Else
                HideParentCheckBoxes(oNode)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Climbs through every ancestor, not just the direct parent, because each of them has children
    ''' once the node is added.
    ''' </summary>
    Private Sub HideParentCheckBoxes(ByVal Node As TreeNode)
        If Node Is Nothing Then Exit Sub
        If mbLeafOnly = False Then Exit Sub

        Dim parent As TreeNode
        parent = Node.Parent
        Do While Not (parent Is Nothing)
            SetNodeStateImageIndex(parent, 0)
            parent = parent.Parent
        Loop
    End Sub
    Public Sub ExpandAllParent(ByVal Node As TreeNode)
        Dim parent As TreeNode
        parent = Node.Parent
        Do While Not (parent Is Nothing)
            If parent.IsExpanded = False Then parent.Expand()
            parent = parent.Parent
        Loop

    End Sub
    ''' <summary>
    ''' Cancelling here blocks both clicks and code assignments of Checked on nodes with children in
    ''' LeafOnly mode.
    ''' </summary>
    Protected Overrides Sub OnBeforeCheck(ByVal e As System.Windows.Forms.TreeViewCancelEventArgs)
        MyBase.OnBeforeCheck(e)
        If CheckBoxes = False Then Exit Sub
        If mbLeafOnly And Not e.Node.FirstNode Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' NodeCheckChanged is raised for unchecks as well as checks, and only after checkedNode_ has
    ''' been updated in single mode.
    ''' </summary>
    Protected Overrides Sub OnAfterCheck(ByVal e As System.Windows.Forms.TreeViewEventArgs)
        MyBase.OnAfterCheck(e)

        If CheckBoxes = False Then Exit Sub
        If mbMultiSelect = False Then
            setCheckedNode(e.Node)
        End If
        RaiseEvent NodeCheckChanged(e.Node)

    End Sub
    Private Sub setCheckedNode(ByVal node As TreeNode)

        If node.Checked Then

            ' Unticking the previous node re-enters OnAfterCheck for it, so NodeCheckChanged fires
            ' for the old node before the new one. Nodes are matched by reference, not by Name.
            If Not checkedNode_ Is Nothing AndAlso Not checkedNode_ Is node Then

                checkedNode_.Checked = False
            End If

            ' Assigned only after the old node is unticked. That unticking re-enters
            ' setCheckedNode and clears checkedNode_, so an earlier assignment would be lost.
            checkedNode_ = node
        Else

            checkedNode_ = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Returns the first node at any depth whose Name equals key, or Nothing when none matches.
    ''' </summary>
    Function getNode(ByVal key As String) As TreeNode
        Dim tree As TreeNode = Nothing
        Dim iNodes() As TreeNode
        iNodes = Nodes.Find(key, True)

        If IsArray(iNodes) Then
            If UBound(iNodes) >= 0 Then
                tree = iNodes(0)
            End If
        End If
        '删除对象时将检索每个数组,因此考虑删除.
        getNode = tree
        If IsArray(iNodes) Then iNodes = Nothing
        tree = Nothing
    End Function
    ''' <summary>
    ''' Removing a node takes its subtree with it. An unknown key removes nothing, but the
    ''' checkedNode_ check still runs.
    ''' </summary>
    Sub remove(ByVal key As String)

        Dim tNode As TreeNode
        tNode = getNode(key)
        If tNode Is Nothing = False Then
            If tNode.Parent Is Nothing Then
                Me.Nodes.Remove(tNode)
            Else
                tNode.Parent.Nodes.Remove(tNode)
            End If

        End If
        If checkedNode_ Is Nothing Then Return
        ' A checked node whose Name equals this key, or that is no longer in the tree, is forgotten.
        If checkedNode_.Name = key OrElse checkedNode_.TreeView Is Nothing Then
            checkedNode_ = Nothing
        End If

    End Sub
    ''' <summary>
    ''' Keeps the node itself and drops only its children. A checked child then has no TreeView,
    ''' which the check below catches.
    ''' </summary>
    Sub removeChild(ByVal key As String)
        Dim tNode As TreeNode
        tNode = getNode(key)
        If Not tNode Is Nothing Then

            If tNode.Nodes.Count > 0 Then tNode.Nodes.Clear()
        End If
        If Not checkedNode_ Is Nothing AndAlso checkedNode_.TreeView Is Nothing Then checkedNode_ = Nothing
        tNode = Nothing
    End Sub
    ''' <summary>
    ''' checkedNode_ is cleared as well, since no node remains for it to point to.
    ''' </summary>
    Sub Clear()
        Me.Nodes.Clear()
        Me.checkedNode_ = Nothing

    End Sub
    Function currentNode() As TreeNode
        Return SelectedNode
    End Function
End Class
