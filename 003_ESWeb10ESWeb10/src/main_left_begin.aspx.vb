' Builds the page's left-hand navigation tree. On the first load it assembles an in-memory XML
' menu of workflow items, Excel tools, report templates and external links, then converts that XML
' recursively into TreeView nodes. Page_Load fixes the order: InitTree empties the control,
' oMenuRoot is created before any builder runs because addMenu and NewNode append under it, the
' builders fill it, and showTree renders it. The builders share the workflow roots, bIE and the
' new-form fields; isNewForm sets those fields before showTree_tmp reads them and before
' scriptNewForm emits them. A builder that returns False ends the load before anything is
' rendered.
Imports System.Xml
Imports Microsoft.Web.UI.WebControls

Partial Public Class main_left_begin
    Inherits ESBasePage

    Private Uid As String
    ''' <summary>
    ''' Owner document for every menu element that NewNode creates; oMenuRoot is created from it but
    ''' is never appended to it, so menu lookups run against that detached root.
    ''' </summary>
    Private m_oXml As XmlDocument = New XmlDocument

    Private oMenuRoot As XmlElement
    ''' <summary>
    ''' The to-do, done and in-progress roots are set only when the connection has workflow;
    ''' ShowTree_Wi attaches items under the first two.
    ''' </summary>
    Private oTodoRoot As XmlElement
    Private oDoneRoot As XmlElement
    Private oDoingRoot As XmlElement
    ' main Settings:
    Enum imgType
        ''' <summary>
        ''' Values are written into each menu element's img attribute as numeric text and parsed
        ''' back in showTree, e.g. report becomes "1" and maps to template.ico.
        ''' </summary>
        none = -1
        folder = 0
        report = 1
        rptReadonly = 2
        rptQueryonly = 3
        view = 4
        wiTodo = 5
        wiHavedone = 6
    End Enum

    ''' <summary>
    ''' Default template id taken from the user's options by isNewForm; showTree_tmp compares it
    ''' with each template's Id.
    ''' </summary>
    Private sNewRtId As String
    Private bIsNewForm As Boolean
    ''' <summary>
    ''' True only when the default template was actually found among this user's menu items;
    ''' scriptNewForm sends it to the client.
    ''' </summary>
    Private bExistNewForm As Boolean
    Private sNewFormFlag As String
    ''' <summary>
    ''' Recomputed on every request in Page_Load; it gates the Excel entries and the grpNode child
    ''' markers.
    ''' </summary>
    Dim bIE As Boolean = True
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A session flagged as over the licence ends the response with no output.
        If Session("BeyondLicense") = 1 Then
            Response.End()
        End If
        ' Without a connection nothing is built, so the page renders an empty tree.
        If Session("conn") Is Nothing Then
            Exit Sub
        End If
        ' True when the browser name contains "IE" or "ie"; an empty browser name counts as not
        ' IE.
        bIE = IIf(Not Request.Browser.Browser = String.Empty, Request.Browser.Browser.IndexOf("IE") >= 0 Or Request.Browser.Browser.IndexOf("ie") >= 0, False)
        ' The menu is built only on the first request; postbacks skip all of this.
        If Not IsPostBack Then
            Uid = thisConn.m_state.userId
            DataBind()
            ' target set to main
            Session("target") = "main"

            InitTree()

            ' Must exist before any builder runs, because addMenu looks up and creates folders
            ' beneath it.
            oMenuRoot = m_oXml.CreateElement("menus")

            ' wi tree
            If thisConn.HasWorkFlow Then
                ' Created in this order so the to-do, done and in-progress entries appear first in
                ' the tree.
                oTodoRoot = NewNode(oMenuRoot, mRm.GetString("S00009"), url:="../main/todolist.aspx")
                oDoneRoot = NewNode(oMenuRoot, mRm.GetString("S00002"), url:="../Appfunc/havedone.aspx")
                oDoingRoot = NewNode(oMenuRoot, mRm.GetString("S00185"), url:="../Appfunc/doing.aspx")
                ' errDebug has already reported the failure inside ShowTree_Wi; stopping here
                ' leaves the tree unrendered.
                If Not ShowTree_Wi() Then
                    Exit Sub
                End If
            End If
            If bIE Then
                If Not thisConn.workByReplacer Then
                    ' Excel download and upload entries are offered only to IE users who are not
                    ' working as a replacer.
                    Dim oReportroot As XmlElement = NewNode(oMenuRoot, mRm.GetString("S00001"))
                    NewNode(oReportroot, mRm.GetString("S00278"), url:="../Appfunc/downloadXl.aspx", img:=imgType.report)
                    NewNode(oReportroot, mRm.GetString("S00184"), url:="../Appfunc/saveByXl.aspx", img:=imgType.report)
                End If
            End If
            ' The new-form check runs only when the referrer contains frameset.aspx at a position
            ' after the start.
            If Request.UrlReferrer IsNot Nothing AndAlso Request.UrlReferrer.ToString.IndexOf("frameset.aspx") > 0 Then
                bIsNewForm = isNewForm()
            End If
            ' Must follow isNewForm, because it matches items against sNewRtId and sets
            ' bExistNewForm, which the next step reads.
            If Not showTree_tmp() Then
                Exit Sub
            End If
            ' enterNewForm script process
            scriptNewForm(bExistNewForm)

            If Not thisConn.workByReplacer Then
                If Not ShowTree_OuterLink() Then
                    Return
                End If
            End If

            ' Rendering runs only after every builder has finished adding to oMenuRoot.
            showTree(tvTreeView.Nodes, oMenuRoot)
            Dim handlerObjID As String = "tvTreeView"
            ' The client handler queues the old and new node indexes, then triggers this postback
            ' reference from a timeout; its single quotes are escaped because it is embedded in a
            ' single-quoted JavaScript string.
            Dim thisPostBack As String = Page.ClientScript.GetPostBackEventReference(tvTreeView, String.Empty)
            Dim initTreeScript As String = "<script type='text/javascript' language=""javascript""> " + vbNewLine + _
                    "<!-- " + vbNewLine + _
                    " function initTree() { " + vbNewLine + _
                    " " + handlerObjID + ".onSelectedIndexChange = function() { " + vbNewLine + _
            "if (event.oldTreeNodeIndex != event.newTreeNodeIndex) { " + vbNewLine + _
            "this.queueEvent('onselectedindexchange', event.oldTreeNodeIndex + ',' + event.newTreeNodeIndex); " + vbNewLine + _
            "window.setTimeout('" + thisPostBack.Replace("'", "\'") + "', 0, 'JavaScript'); } " + vbNewLine + _
            " } " + vbNewLine + " } " + vbNewLine + _
            "// --> " + vbNewLine + _
            "</script>"
            ' Registered under the key InitTree, so the block is added to the page only once.
            Page.ClientScript.RegisterClientScriptBlock(Me.GetType(), "InitTree", initTreeScript)

        End If
    End Sub
    ''' <summary>
    ''' Resets the tree's look and clears existing nodes so that each build starts from an empty
    ''' tree.
    ''' </summary>
    Private Sub InitTree()
        With tvTreeView
            Dim Color_purple As System.Drawing.Color = System.Drawing.Color.Blue
            .Style.Add("BACKGROUND-IMAGE", "url(../images/left_bg.gif)")
            .Style.Add("BACKGROUND-REPEAT", "repeat-y")
            .SystemImagesPath = "../Tree/treeimages"
            .Target = "main"
            .ImageUrl = "../images/i03.gif"
            .ExpandedImageUrl = "../images/i03.gif"
            .BorderColor = Color_purple

            .Nodes.Clear()
        End With
    End Sub
    ''' <summary>
    ''' Copies the text one character at a time with 1-based Mid and drops every character that
    ''' trims to empty, so whitespace is removed anywhere, e.g. " a b " gives "ab".
    ''' </summary>
    Private Function ClearSpaceChar(ByVal sChar As String)
        Dim s As Object
        Dim i As Integer
        Dim c As String
        For i = 1 To Len(sChar)
            c = Mid(sChar, i, 1)
            If c.Trim <> "" Then
                s = s & c
            End If
        Next
        Return s
    End Function
    Private Function GetParas(ByVal sPath As String, ByVal sPara As String) As String
        If sPara = "" Then
            Return ""
        End If
        Dim s As String
        Dim i As Integer
        Dim sList() As String
        sList = Split(sPara, "||")
        Dim s1 As String
        For i = 0 To sList.Length - 1
            Dim sval() As String
            sval = Split(sList(i), "|")
            If sval(1) = mRm.GetString("S00630") Then
                sval(1) = thisConn.UserLoginName
            ElseIf IsNumeric(sval(1)) AndAlso CType(sval(1), Double) = 1 Then
                sval(1) = thisConn.UserLoginName
            End If
            s1 = sval(0) & "=" & sval(1)
            s = IIf(s = "", s1, s & "&" & s1)
        Next
        ' The separator depends on whether sPath already has "?", and on whether that "?" is its
        ' last character.
        If InStr(1, sPath, "?") > 0 Then
            If sPath.IndexOf("?") = Len(sPath) - 1 Then
                s = IIf(s = "", "", s)
            Else
                s = IIf(s = "", "", "&" & s)
            End If
        Else
            s = IIf(s = "", "", "?" & s)
        End If
        Return s
    End Function
    ''' <summary>
    ''' Builds an XPath string literal for the path lookups in addMenu. Text with an apostrophe is
    ''' split into concat, e.g. O'Brien becomes concat('O', "'", 'Brien'); Nothing becomes ''.
    ''' </summary>
    Private Function XPathLiteral(ByVal value As String) As String
        If value Is Nothing OrElse value.IndexOf("'") < 0 Then
            Return "'" & value & "'"
        End If
        Return "concat('" & value.Replace("'", "', ""'"", '") & "')"
    End Function
    ''' <summary>
    ''' Places one menu item under a folder path in which commas mark nesting, e.g. "A,B" yields
    ''' folder A (path "A") holding folder B (path "A,B"), and the item goes under B. An empty path
    ''' uses the default folder named by resource S00003. Existing folders are reused, so repeated
    ''' paths never duplicate folders.
    ''' </summary>
    Sub addMenu(ByVal sFullDirectory As String, ByVal menuName As String, ByVal img As imgType, ByVal url As String, Optional ByVal rtId As String = "", Optional ByVal isView As Boolean = False)
        Dim sList() As String
        Dim N, i As Integer
        Dim xnodPNode, xnodMenu As XmlElement
        If sFullDirectory = "" Then
            sFullDirectory = mRm.GetString("S00003")
        End If
        ' The first lookup searches every depth for the full path, so a folder made earlier by any
        ' caller is found directly.
        xnodPNode = oMenuRoot.SelectSingleNode("descendant::menu[@path=" & XPathLiteral(sFullDirectory) & "]")
        If xnodPNode Is Nothing Then
            If sFullDirectory.IndexOf(",") < 0 Then ' only one directory
                xnodMenu = NewNode(oMenuRoot, sFullDirectory, path:=sFullDirectory)
                xnodPNode = xnodMenu
            Else ' split it to multiple directories
                sList = sFullDirectory.Split(CType(",", Char))
                Dim dir As String
                N = UBound(sList)

                For i = 0 To N
                    dir = sList(i)
                    If i = 0 Then
                        xnodPNode = oMenuRoot
                    End If
                    Dim sSubList() As String
                    ReDim sSubList(i)
                    Array.Copy(sList, 0, sSubList, 0, i + 1)
                    sFullDirectory = Join(sSubList, ",")
                    ' Nested lookups look only at direct children, matching on the cumulative
                    ' prefix built from the first i+1 parts.
                    xnodMenu = xnodPNode.SelectSingleNode("menu[@path=" & XPathLiteral(sFullDirectory) & "]")
                    If xnodMenu Is Nothing Then
                        xnodMenu = NewNode(xnodPNode, dir, path:=sFullDirectory)
                    End If
                    xnodPNode = xnodMenu
                Next
            End If
        End If

        xnodMenu = NewNode(xnodPNode, menuName, url:=url, img:=img)
        If bIE Then
            If rtId <> "" Then
                ' rtId is passed in NewNode's url position, so the marker node named grpNode, or
                ' grpNode3 for views, carries the template id as its URL.
                NewNode(xnodMenu, IIf(Not isView, "grpNode", "grpNode3"), rtId)
            End If
        End If
    End Sub


    ''' <summary>
    ''' Recursively copies each XML menu element into a TreeNode, carrying over its text, id, URL
    ''' and icon, and descends wherever the element has children. The parameter shadows the field of
    ''' the same name.
    ''' </summary>
    Public Sub showTree(ByVal nodes As TreeNodeCollection, ByVal oMenuRoot As XmlElement)
        If oMenuRoot.ChildNodes.Count = 0 Then
            Return
        End If
        Dim nodeSerialNumber As Integer = -1
        Dim nImg As imgType = imgType.folder
        Dim oFromNode As XmlElement
        Dim oToNode As TreeNode
        Dim sNodeId As String = ""
        Dim sUrl As String = ""
        Dim sImgUrl As String
        Dim bIsGroup As Boolean
        For Each oFromNode In oMenuRoot.ChildNodes
            oToNode = New TreeNode
            oToNode.Text = oFromNode.GetAttribute("text")
            oToNode.ID = oFromNode.GetAttribute("id")

            If Not oFromNode.Attributes.GetNamedItem("url") Is Nothing Then
                sUrl = oFromNode.GetAttribute("url")
            Else
                sUrl = ""
            End If
            If sUrl <> "" Then
                If sUrl.IndexOf(",") >= 0 Then
                    If sUrl.Split(CType(",", Char))(0) = "EsOuterLink" And sUrl.Split(CType(",", Char)).Length >= 3 Then
                        If sUrl.Split(CType(",", Char))(1) = "1" Then
                            oToNode.Target = "_blank"
                            sUrl = sUrl.Split(New Char() {CType(",", Char)}, 3)(2)
                        End If
                    End If
                End If
                oToNode.NavigateUrl = sUrl
            End If
            ' A missing img attribute counts as none; NewNode stores -1 for none.
            If Not oFromNode.Attributes.GetNamedItem("img") Is Nothing Then
                nImg = CType(oFromNode.GetAttribute("img"), imgType)
            Else
                nImg = imgType.none
            End If
            Select Case nImg
                Case imgType.none
                    sImgUrl = ""
                Case imgType.folder
                    sImgUrl = "../images/i03.gif"
                Case imgType.report
                    sImgUrl = "../images/template.ico"
                Case imgType.rptQueryonly
                    sImgUrl = "../images/query_template.ico"
                Case imgType.rptReadonly
                    sImgUrl = "../images/readonly_template.ico"
                Case imgType.view
                    sImgUrl = "../images/workbench_query.ico"
                Case imgType.wiHavedone
                    sImgUrl = "../images/done.ico"
                Case imgType.wiTodo
                    sImgUrl = "../images/to-do.ico"
            End Select
            ' An empty image URL leaves the node with the tree-level folder image set in InitTree.
            If sImgUrl <> "" Then
                With oToNode
                    .ImageUrl = sImgUrl
                    .ExpandedImageUrl = sImgUrl
                End With
            End If

            nodes.Add(oToNode)
            If oFromNode.ChildNodes.Count > 0 Then 'recurrence
                showTree(oToNode.Nodes, oFromNode)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates a menu element, appends it to the given parent and always writes all five
    ''' attributes, so later reads never find url or img missing; an empty or Nothing url is stored
    ''' as "".
    ''' </summary>
    Private Function NewNode(ByRef oPNode As XmlElement, ByVal text As String, Optional ByVal url As String = "", Optional ByVal img As imgType = imgType.none, Optional ByVal path As String = "", Optional ByVal tId As Long = -1) As XmlElement
        Dim oMenu As XmlElement
        oMenu = m_oXml.CreateElement("menu")
        oPNode.AppendChild(oMenu)
        oMenu.SetAttribute("text", text)
        oMenu.SetAttribute("path", path)
        If url Is Nothing OrElse url.Length = 0 Then
            url = ""
        End If
        oMenu.SetAttribute("url", url)
        oMenu.SetAttribute("img", img)
        oMenu.SetAttribute("id", tId)
        Return oMenu
    End Function
    ''' <summary>
    ''' Loads the user's workflow items, across all states and including the agent, through the COM
    ''' menu object and attaches them under the to-do or done root. Returns False after reporting
    ''' and releasing the object when the call fails or sets an error number.
    ''' </summary>
    Private Function ShowTree_Wi() As Boolean
        With thisConn
            Dim sFilter As String
            Dim sNodeId As String
            Dim sPath As String
            Dim sItmType As String
            Dim sFullText As String
            Dim xnodMenu As XmlElement


            Dim sOldDir As String
            Dim sOldGroupPath As String
            Dim bHasGrp As Boolean
            Dim nState As ESCore11.CESEnum_wiState
            Dim sRepRef As String
            Dim sRepName As String
            Dim nTaskId As Integer
            Dim sNavigateUrl As String
            Dim nImgType As imgType
            Dim poParent As XmlElement
            Dim poSubTree As XmlElement
            Dim sMenuLink As String
            Dim nCount As Integer

            sFilter = publicCls.getComFilter(thisConn, Me)
            ' A company filter of "all" is passed on as an empty filter.
            If sFilter = "all" Then
                sFilter = ""
            End If
            Dim oMenu As ESCore11.ESMenu = New ESCore11.ESMenu
            oMenu.conn(thisConn.m_state)

            If Not oMenu.GetWiTree(thisConn.m_state.userId, CType(CESEnum_wiState.All, ESCore11.CESEnum_wiState), Nothing, .m_login.agentId, 0, sFilter, "") Then
                Call errDebug(Me, oMenu.errNumber, oMenu.errDescription, True)
                ReleaseComObject(oMenu)
                Return False
            Else

                If oMenu.errNumber <> 0 Then
                    errDebug(Me, oMenu.errNumber, oMenu.errDescription, True)
                    ReleaseComObject(oMenu)
                    Return False
                End If

                ' The collection is 1-based.
                For nCount = 1 To oMenu.Count

                    With oMenu.Item(nCount)
                        nState = .menu
                        ' An Id such as "R1/7-x" gives sNodeId "R1/7", report ref "R1" and task id
                        ' 7, so each Id must have a "/" followed by an integer.
                        sNodeId = Split(.Id, "-")(0)
                        sRepRef = Split(sNodeId, "/")(0)
                        nTaskId = CType(Split(sNodeId, "/")(1), Integer)
                        sRepName = .Name
                        sPath = .path
                        sItmType = .menu
                        bHasGrp = .hasGrp <> 0
                        sFullText = sRepName & " (" & .menuPath & ")"
                    End With

                    If nState = CESEnum_wiState.todo Then
                        poParent = oTodoRoot
                        sMenuLink = "../main/todolist.aspx?tid1=" & nTaskId & "&repref=" & sRepRef
                        sNavigateUrl = "../main/todolist.aspx?tid1=0&repref=" & sRepRef
                        nImgType = imgType.wiTodo
                    Else
                        poParent = oDoneRoot
                        sMenuLink = "../Appfunc/havedone.aspx?tid=" & nTaskId & "&repref=" & sRepRef
                        nImgType = imgType.wiHavedone
                    End If
                    ' sGrouppath only appear in Todo state.
                    If nState = CESEnum_wiState.todo Then
                        ' Consecutive to-do items with the same menu value and path share one
                        ' group node; a change in either from the previous item starts a new one,
                        ' so grouping depends on the order of the items.
                        If sItmType = sOldDir Then
                            If sPath <> sOldGroupPath Then
                                poSubTree = NewNode(poParent, sPath, url:=sNavigateUrl, img:=nImgType, tId:=0)
                                xnodMenu = poSubTree
                            Else
                                poSubTree = xnodMenu
                            End If
                        Else
                            poSubTree = NewNode(poParent, sPath, url:=sNavigateUrl, img:=nImgType, tId:=0)
                            xnodMenu = poSubTree
                        End If

                        poSubTree = NewNode(poSubTree, sFullText, url:=sMenuLink, img:=nImgType, path:=sPath, tId:=nTaskId)
                    Else
                        ' Items that are not to-do go flat under the done root, with text of the
                        ' form path_name (menuPath).
                        poSubTree = NewNode(poParent, sPath & "_" & sFullText, url:=sMenuLink, img:=nImgType, tId:=nTaskId)
                    End If
                    If bIE Then
                        If bHasGrp Then
                            ' The marker's URL position holds "<ref>_<taskId>"; grpNode1 marks
                            ' to-do items and grpNode2 marks the others.
                            NewNode(poSubTree, IIf(nState = CESEnum_wiState.todo, "grpNode1", "grpNode2"), sRepRef & "_" & nTaskId, img:=imgType.none, tId:=nTaskId)
                        End If
                    End If

                    ' Remembered for the grouping test on the next item.
                    sOldGroupPath = sPath
                    sOldDir = sItmType
                Next nCount


                ReleaseComObject(oMenu)
                Return True

            End If
        End With
    End Function
    ''' <summary>
    ''' Lists every menu template the user, or their replacer, can reach; skips model objects; picks
    ''' an icon and target page from the item type; and files each item under its menu path through
    ''' addMenu.
    ''' </summary>
    Private Function showTree_tmp() As Boolean
        ' 增加列出快捷菜单之官方报表
        Dim oMenu As ESCore11.ESMenu
        Dim sPath As String
        Dim nImg As imgType
        Dim sUrl As String
        Dim node As XmlElement
        Dim sItmType As String
        Dim sFullText As String
        Dim sRepRef As String
        Dim sRepName As String
        Dim bCanDownload, bIsTmp As Boolean
        Dim bHasGrp As Boolean
        Dim nCount As Integer
        oMenu = New ESCore11.ESMenu
        oMenu.conn(thisConn.m_state)
        Dim sGrpId As String
        If Not oMenu.GetAll(thisConn.m_state.userId, thisConn.replacerId, False, Nothing, 0) Then
            Call errDebug(Me, oMenu.errNumber, oMenu.errDescription, True)
            ReleaseComObject(oMenu)
            Return False
        End If

        Dim N As Integer = oMenu.Count
        '说明:用于绑定节点
        sGrpId = ""
        For nCount = 1 To N
            ' Cleared for each item, so the group marker is added only to items that have a group.
            sGrpId = ""
            With oMenu.Item(nCount)
                If .objType = objectType.modelObj Then
                    Continue For
                End If
                sPath = .menuPath
                sItmType = .itmType
                sRepName = .Name
                sRepRef = .Id
                bHasGrp = (.hasGrp <> 0)
                If bHasGrp Then
                    sGrpId = sRepRef
                End If
            End With
            Select Case sItmType
                Case "V"
                    nImg = imgType.rptQueryonly
                    ' Only the view page receives the name, URL-encoded because it can contain any
                    ' characters.
                    sUrl = "../Appfunc/view.aspx?repref=" & sRepRef & "&name=" & Server.UrlEncode(sRepName)

                Case "Q"
                    nImg = imgType.rptQueryonly
                    sUrl = "../Appfunc/main.aspx?repref=" & sRepRef & "&aepUrl=rcFrame.aspx&flag=" & sItmType & "&isReadOnly=0"
                Case "TRW", "TW", "TRWC"
                    nImg = imgType.report
                    sUrl = "../Appfunc/rcFrame.aspx?repref=" & sRepRef & "&flag=" & sItmType
                Case "TR"
                    nImg = imgType.rptReadonly
                    sUrl = "../Appfunc/rcFrame.aspx?repref=" & sRepRef & "&flag=" & sItmType
            End Select
            ' The last argument marks views, which makes addMenu tag the marker as grpNode3.
            addMenu(sPath, sRepName, nImg, sUrl, sGrpId, (sItmType = "V"))
            ' Records the type of the default template when it appears, for scriptNewForm.
            If bIsNewForm Then
                If sRepRef = sNewRtId Then
                    bExistNewForm = True
                    sNewFormFlag = sItmType
                End If
            End If
        Next nCount

        ReleaseComObject(oMenu)
        Return True
    End Function

    ''' <summary>
    ''' Adds the external links that the user's creator roles allow, each under its class path.
    ''' Returns True when there are no links and False when a COM call fails; any exception is
    ''' rethrown as a new one that carries the original text.
    ''' </summary>
    Private Function ShowTree_OuterLink() As Boolean
        Dim url As String
        Dim newUrl As String
        Dim outerLinks As New ESWCom10.ESOuterLinks
        Dim urlHead As String = "http://"

        Dim roles As New ESSa11.ESUserRoles
        Try
            outerLinks.conn(thisConn.m_state)
            If outerLinks.GetAll() = False Then
                Errdebug(Me, outerLinks.errNumber, outerLinks.errDescription, True)
                ReleaseComObject(outerLinks)
                Return False
            Else
                If outerLinks.Count = 0 Then
                    Return True
                End If
            End If
            Dim i As Integer
            Dim j As Integer
            Dim bHavePurview As Boolean
            roles.Connect(thisConn.m_state)
            If roles.getUserRoles(ESSa11.CESEnum_RoleType.creator, thisConn.m_state.userId, 1, Nothing) = False Then
                Errdebug(Me, roles.errNumber, roles.errDescription, True)
                ReleaseComObject(roles)
                Return False
            End If
            '获取外部连接项的所有角色ID
            Dim sAllRoleId As String = ""
            For i = 1 To roles.Count
                ' Builds a comma-wrapped list: roles 3 and 12 give ",3,12,". The test below then
                ' matches ",12," but never ",1,".
                sAllRoleId = sAllRoleId & IIf(sAllRoleId = "", "," & roles.Item(i).roleId & ",", roles.Item(i).roleId & ",")
            Next
            ReleaseComObject(roles)
            For i = 1 To outerLinks.Count
                ' Links flagged as hidden are skipped before the ACL is checked.
                If Not outerLinks.Item(i).ifShow Then
                    Continue For
                End If
                bHavePurview = False
                For j = 1 To CType(outerLinks.Item(i), ESWCom10.ESOuterLink).Acl.Count
                    If sAllRoleId.Contains("," & CType(outerLinks.Item(i), ESWCom10.ESOuterLink).Acl.Item(j).roleId & ",") Then
                        bHavePurview = True
                        Exit For
                    End If
                Next
                If bHavePurview Then
                    url = ClearSpaceChar(CType(outerLinks.Item(i), ESWCom10.ESOuterLink).url)
                    If InStr(url.ToLower, urlHead) = 0 AndAlso InStr(url.ToLower, "https://") = 0 Then
                        url = urlHead & url '判断url中是否有http字符串，如不存在，则加上http://
                    End If

                    newUrl = url & GetParas(url, CType(outerLinks.Item(i), ESWCom10.ESOuterLink).Paras)
                    If CType(outerLinks.Item(i), ESWCom10.ESOuterLink).ifOpen = True Then
                        ' This prefix is what showTree decodes to open the link in a new window.
                        newUrl = "EsOuterLink,1," & newUrl
                    End If
                    addMenu(CType(outerLinks.Item(i), ESWCom10.ESOuterLink).ClassFullName, CType(outerLinks.Item(i), ESWCom10.ESOuterLink).name, imgType.report, newUrl, "", False)
                End If
            Next
            ShowTree_OuterLink = True
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            ' Runs on every exit, including the early returns.
            ReleaseComObject(outerLinks)
        End Try
    End Function
    ''' <summary>
    ''' Reads the user's first option and, when the default window is the new form, stores its
    ''' default template id in sNewRtId and returns True.
    ''' </summary>
    Public Function isNewForm() As Boolean
        Dim bFlag As Boolean
        Dim o As ESSa11.ESUser
        Dim userOption As ESSa11.CESType_UserOption
        Dim nCount As Integer
        Dim bFind As Boolean
        o = New ESSa11.ESUser()
        o.Conn(thisConn.m_state)
        o.GetOne(1, thisConn.m_state.userId, Nothing, False, False, False, False)
        userOption = o.GetOption(0)
        bFind = False
        If userOption.DftWin = DftWin_Type.DftWin_NewForm Then
            sNewRtId = userOption.DftRtId
            bFind = True
        End If
        ReleaseComObject(o)
        Return bFind
    End Function
    ''' <summary>
    ''' Emits client variables ret, rtId and newFormFlag; when no default template was found, they
    ''' are false and empty strings.
    ''' </summary>
    Private Sub scriptNewForm(ByVal b As Boolean)
        Dim s As String
        If b = True Then
            s = "var ret;ret=true;var rtId;rtId='" & sNewRtId & "';var newFormFlag;newFormFlag='" & Me.sNewFormFlag & "'"
        Else
            s = "var ret;ret=false;var rtId;rtId='';var newFormFlag;newFormFlag=''"
        End If
        innerScript(Me, s, "JavaScript", "showMsgClientScript", False, 1)
    End Sub
End Class
