' Builds the left-hand navigation tree on the first request: Page_Load gathers entries into a
' detached "menus" XML element, then showTree turns that XML into TreeView nodes. Work items come
' from ShowTree_Wi, templates and queries from showTree_tmp, and role-filtered web links from
' ShowTree_OuterLink. addMenu and NewNode write every entry, and showTree reads the text, url,
' img, id and expand attributes they set. Entries with an "expand" attribute become
' populate-on-demand nodes whose Value encodes the group kind, ids and base URL.
' tvTreeView_TreeNodePopulate parses that Value, fetches a grouping recordset through GetTabRs or
' GetViewRs, and setGrpMenu adds nested group nodes under the expanded node. Call order matters:
' oMenuRoot must exist before any NewNode or addMenu call, and showTree_tmp must run before
' scriptNewForm because it sets the fields that script emits.
Imports System
Imports System.Data
Imports System.Collections
Imports System.Web
Imports System.Web.UI
Imports System.Data.SqlClient
Imports System.Web.UI.WebControls
Imports System.Xml
Partial Class left_begin1
    Inherits ESBasePage
    ''' <summary>
    ''' Current user's id, assigned only in Page_Load on the first request.
    ''' </summary>
    Private Uid As String
#Region "declare"
    ''' <summary>
    ''' Creates every menu element; the "menus" root is never appended to it, so all XPath lookups
    ''' run relative to oMenuRoot.
    ''' </summary>
    Dim m_oXml As New System.Xml.XmlDocument
    ''' <summary>
    ''' Root of the in-memory menu; each direct child becomes a top-level tree node in showTree.
    ''' </summary>
    Dim oMenuRoot As System.Xml.XmlElement
    Dim oTodoRoot As System.Xml.XmlElement
    Dim oDoneRoot As System.Xml.XmlElement
    Dim oDoingRoot As System.Xml.XmlElement
    ''' <summary>
    ''' Template id read by isNewForm from the user's options; compared against each loaded menu id
    ''' in showTree_tmp.
    ''' </summary>
    Dim m_sNewRtId As String
    ''' <summary>
    ''' True once that template id matched a loaded item; it suppresses the default selection of the
    ''' first node and triggers scriptNewForm.
    ''' </summary>
    Dim m_bExistNewForm As Boolean
    ''' <summary>
    ''' Item type (V, Q, TRW, ...) of the matched template, emitted to the page script together with
    ''' the id.
    ''' </summary>
    Dim m_sNewFormFlag As String
    ''' <summary>
    ''' Query object kept from GetViewRs so setGrpMenu can map view column names to field ids.
    ''' </summary>
    Dim moQry As ESCore11.ESQry
    ''' <summary>
    ''' Created in addGrpMenu and passed to setGrpMenu, which adds TreeNodes to m_oGrpRootNodes
    ''' rather than to this element.
    ''' </summary>
    Dim moRoot As System.Xml.XmlElement
    ''' <summary>
    ''' Child collection of the node currently being populated on demand; setGrpMenu attaches
    ''' first-level group nodes here.
    ''' </summary>
    Dim m_oGrpRootNodes As TreeNodeCollection
    ''' <summary>
    ''' Initialized to True and not reassigned in this class; it gates the application-center folder
    ''' and every "expand" attribute.
    ''' </summary>
    Dim bIE As Boolean = True
#End Region

    Protected Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A session flag equal to 1 ends the response before any tree is built.
        If Session("BeyondLicense") = 1 Then
            Response.End()
        End If
        '如果会话过期,此页面为第一页时
        If (Session("conn") Is Nothing) Then
            Exit Sub
        End If

        ' The tree is built only on the initial request; later expansions arrive through the
        ' TreeNodePopulate handler.
        If Not Page.IsPostBack Then '没有回发,装载一次

            Uid = thisConn.m_state.userId
            Page.DataBind()
            Session("target") = "main"
            '定位对象树
            InitTree()
            '加入文件目录
            oMenuRoot = m_oXml.CreateElement("menus")

            '标准模式  HasWorkFlow
            If thisConn.HasWorkFlow Then
                ' The three workflow folders are created before ShowTree_Wi so that it has parents
                ' to append items to.
                oTodoRoot = NewNode(oMenuRoot, mRm.GetString("S00009"), "../main/todolist.aspx")
                oDoneRoot = NewNode(oMenuRoot, mRm.GetString("S00002"), "../Appfunc/havedone.aspx")
                oDoingRoot = NewNode(oMenuRoot, mRm.GetString("S00185"), "../Appfunc/doing.aspx")
                ' On failure the error has already been shown by errWindow.errDebug, and showTree
                ' is never reached, so no tree is rendered.
                If Not ShowTree_Wi() Then
                    Exit Sub
                End If
            End If

            '应用中心
            If bIE Then
                ' The application-center folder with two spreadsheet entries is added only when
                ' the user is not working as a replacer.
                If Not thisConn.workByReplacer Then
                    Dim oRptIE As XmlElement
                    oRptIE = NewNode(oMenuRoot, mRm.GetString("S00001"))
                    NewNode(oRptIE, mRm.GetString("S00278"), "../Appfunc/downloadXl.aspx", imgType.report)
                    NewNode(oRptIE, mRm.GetString("S00184"), "../Appfunc/saveByXl.aspx", imgType.report)
                End If
            End If

            ' Adds template and query menus and detects the auto-new form, so it must run before
            ' m_bExistNewForm is checked.
            If Not showTree_tmp() Then
                Exit Sub
            End If
            If m_bExistNewForm Then
                scriptNewForm()
            End If

            If Not thisConn.workByReplacer Then
                If Not ShowTree_OuterLink() Then
                    Exit Sub
                End If
            End If
            ' Conversion runs last so that every source written into oMenuRoot appears in the
            ' tree.
            showTree(tvTreeView.Nodes, oMenuRoot)
            ' One client-side click handler on the whole tree receives clicks for all nodes.
            tvTreeView.Attributes.Add("onclick", "javascript:nodeClicked(event);")
        End If

    End Sub

    Private Sub InitTree()
        '定位对象树
        With tvTreeView
            ' Default frame for every node's NavigateUrl; node-level Target (such as "_blank")
            ' overrides it.
            .Target = "main"
            .Nodes.Clear()
        End With
    End Sub

    Private Function ClearSpaceChar(ByVal sChar As String) As Object
        Dim i As Integer
        Dim sTmp As String
        For i = 1 To Len(sChar)
            sTmp = Mid(sChar, i, 1)
            If sTmp.Trim <> "" Then
                ClearSpaceChar = ClearSpaceChar & sTmp
            End If
        Next
    End Function

    Private Function GetParas(ByVal sPath As String, ByVal sPara As String) As String
        Dim sParas() As String
        Dim sParasTmp() As String
        Dim i As Integer
        Dim sPara_tmp As String
        If sPara = "" Then
            GetParas = ""
        Else
            sParas = Split(sPara, "||")
            For i = 0 To sParas.Length - 1 Step 1
                sParasTmp = Split(sParas(i), "|")
                If sParasTmp(1) = mRm.GetString("S00630") Then
                    sParasTmp(1) = thisConn.UserLoginName
                ElseIf IsNumeric(sParasTmp(1)) AndAlso sParasTmp(1) = 1.0 Then
                    sParasTmp(1) = thisConn.UserLoginName
                End If
                sPara_tmp = sParasTmp(0) & "=" & sParasTmp(1)
                ' GetParas starts as Nothing, which compares equal to "", so the first pair is
                ' taken without a leading "&".
                GetParas = IIf(GetParas = "", sPara_tmp, GetParas & "&" & sPara_tmp)

            Next i
            If InStr(1, sPath, "?") > 0 Then
                If sPath.IndexOf("?") = Len(sPath) - 1 Then
                    GetParas = IIf(GetParas = "", "", GetParas)
                Else
                    GetParas = IIf(GetParas = "", "", "&" & GetParas)
                End If
            Else
                GetParas = IIf(GetParas = "", "", "?" & GetParas)
            End If
        End If
    End Function

    ''' <summary>
    ''' Values are stored as text in the img attribute and mapped to icon files in showTree; none
    ''' and folder share the folder icon.
    ''' </summary>
    Enum imgType
        none = -1
        folder = 0
        report = 1
        rptReadonly = 2
        rptQueryonly = 3
        view = 4
        wiTodo = 5
        wiHavedone = 6
        waitLoading = 7
    End Enum

#Region "原始方法"
    ''' <summary>
    ''' sFullDirectory is a comma-separated folder chain. Each folder element stores the cumulative
    ''' prefix as its path attribute, which lets later calls find existing folders. For example,
    ''' "A,B" finds or creates path "A" under the root, then path "A,B" under it, and the leaf goes
    ''' under "A,B". An empty chain falls back to a resource folder name.
    ''' </summary>
    Public Sub addMenu(ByVal sFullDirectory As String, ByVal menuName As String, _
                    ByVal img As imgType, ByVal url As String, Optional ByVal rtId As String = "", Optional ByVal isView As Boolean = False)
        If sFullDirectory = "" Then
            sFullDirectory = mRm.GetString("S00003")
        End If
        Dim sFullDirectoryArr() As String
        Dim sNode2 As String
        Dim i As Integer
        Dim iLen As Integer
        Dim oPNode As System.Xml.XmlElement
        Dim oNode As System.Xml.XmlElement
        '查找路径
        oPNode = oMenuRoot.SelectSingleNode("descendant::menu[@path=" & XPathLiteral(sFullDirectory) & "]")
        '没有此路径
        If oPNode Is Nothing Then
            '第一层
            If (sFullDirectory.IndexOf(",") < 0) Then
                ' A single-level path becomes a folder under the root whose path equals its name.
                oNode = NewNode(oMenuRoot, sFullDirectory, , , sFullDirectory)
                oPNode = oNode
            Else
                '循环
                sFullDirectoryArr = sFullDirectory.Split(CChar(","))
                iLen = UBound(sFullDirectoryArr)
                For i = 0 To iLen
                    sNode2 = sFullDirectoryArr(i)
                    If i = 0 Then oPNode = oMenuRoot
                    ' VB bounds make newArr length i+1, holding the first i+1 segments that form
                    ' the prefix for this level.
                    Dim newArr(i) As String
                    Array.Copy(sFullDirectoryArr, 0, newArr, 0, i + 1)
                    sFullDirectory = Join(newArr, ",")
                    ' Only direct children are searched, because each prefix is unique at its own
                    ' level.
                    oNode = CType(oPNode.SelectSingleNode("menu[@path=" & XPathLiteral(sFullDirectory) & "]"), XmlElement)
                    If oNode Is Nothing Then
                        oNode = NewNode(oPNode, sNode2, , , sFullDirectory)
                    End If
                    oPNode = oNode
                Next i
            End If
        End If
        '加入末节点
        oNode = NewNode(oPNode, menuName, url, img)
        If bIE Then
            If rtId <> "" Then
                ' An item with a group id becomes expandable: "grpNode0_<rtId>" for templates and
                ' "grpNode3_<rtId>" for views. tvTreeView_TreeNodePopulate parses that prefix.
                oNode.SetAttribute("expand", IIf(isView = False, "grpNode0", "grpNode3") & "_" & rtId)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Recursively mirrors each menu element as a TreeNode, descending into an element whenever it
    ''' has children.
    ''' </summary>
    Public Sub showTree(ByVal nodes As TreeNodeCollection, ByVal oMenuRoot As XmlElement)
        If oMenuRoot.ChildNodes.Count = 0 Then
            Exit Sub
        End If
        Dim sImgUrl As String
        Dim oNode As TreeNode
        Dim oMenu As System.Xml.XmlElement
        Dim i As Integer = -1
        Dim img As imgType = imgType.folder
        Dim sPath As String = ""
        Dim url As String = ""
        For Each oMenu In oMenuRoot.ChildNodes
            '定义节点
            oNode = New TreeNode
            '初始化
            oNode.Text = oMenu.GetAttribute("text")
            ' Only the first node added to the top-level collection can be selected, and only when
            ' no auto-new form was found.
            If Not m_bExistNewForm AndAlso tvTreeView.Nodes.Count = 0 Then
                oNode.Selected = True
            End If
            ' Value defaults to the id attribute (-1 when NewNode got no id); expandable nodes
            ' replace it below.
            oNode.Value = oMenu.GetAttribute("id")
            oNode.Expanded = False
            If oMenu.Attributes.GetNamedItem("url") IsNot Nothing Then
                url = oMenu.GetAttribute("url")
            Else
                url = ""
            End If

            If Not url = "" Then
                ' With a url, a node with children or "expand" uses SelectExpand, otherwise
                ' Select. Without a url it uses Expand or None.
                oNode.SelectAction = IIf(oMenu.ChildNodes.Count > 0 OrElse oMenu.HasAttribute("expand"), TreeNodeSelectAction.SelectExpand, TreeNodeSelectAction.Select)
            Else
                oNode.SelectAction = IIf(oMenu.ChildNodes.Count > 0 OrElse oMenu.HasAttribute("expand"), TreeNodeSelectAction.Expand, TreeNodeSelectAction.None)
            End If

            If oMenu.HasAttribute("expand") Then
                ' The Value becomes "<expand>|<url>", for example
                ' "grpNode0_42|../Appfunc/rcFrame.aspx?...". The populate handler splits it on
                ' "|".
                oNode.PopulateOnDemand = True
                oNode.Value = oMenu.GetAttribute("expand") & "|" & url
            End If

            If url <> "" Then
                If url.IndexOf(",") >= 0 Then
                    Dim bIsOuterLink As Boolean
                    ' Links written as "EsOuterLink,<flag>,<url>" by ShowTree_OuterLink; at least
                    ' three comma parts are required.
                    bIsOuterLink = url.Split(","c)(0) = "EsOuterLink" And url.Split(","c).Length >= 3
                    If bIsOuterLink Then
                        Dim bIsNewWindow As Boolean
                        bIsNewWindow = url.Split(","c)(1) = "1"
                        If bIsNewWindow Then
                            oNode.Target = "_blank"
                            ' A split limited to 3 parts keeps any commas inside the real URL in
                            ' the third part.
                            url = url.Split(New Char() {","c}, 3)(2)
                        End If
                    End If
                End If

                oNode.NavigateUrl = url
            End If

            If Not oMenu.Attributes.GetNamedItem("img") Is Nothing Then
                ' NewNode always writes img, so the none fallback applies only to elements without
                ' the attribute; "-1" converts to none.
                img = CInt(oMenu.GetAttribute("img"))
            Else
                img = imgType.none  '默认图片
            End If
            Select Case img
                Case imgType.none
                    sImgUrl = "../images/i03.gif"
                Case imgType.folder
                    sImgUrl = "../images/i03.gif"
                Case imgType.report
                    sImgUrl = "../images/template.ico"
                Case imgType.rptReadonly
                    sImgUrl = "../images/readonly_template.ico"
                Case imgType.rptQueryonly
                    sImgUrl = "../images/query_template.ico"
                Case imgType.view
                    sImgUrl = "../images/workbench_query.ico"
                Case imgType.wiTodo
                    sImgUrl = "../images/to-do.ico"
                Case imgType.wiHavedone
                    sImgUrl = "../images/done.ico"
                Case imgType.waitLoading
                    sImgUrl = "../images/nodes-loader.gif"

            End Select
            If sImgUrl <> "" Then
                oNode.ImageUrl = sImgUrl
            End If
            '加入节点
            nodes.Add(oNode)
            If oMenu.ChildNodes.Count > 0 Then
                showTree(oNode.ChildNodes, oMenu)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Appends a new menu element to PNode and always writes text, path, url, img and id. Omitted
    ''' arguments therefore appear as "", "-1" or "-1", and later GetAttribute calls read defined
    ''' values.
    ''' </summary>
    Private Function NewNode(ByRef PNode As XmlElement, ByVal text As String, _
                                Optional ByVal url As String = "", Optional ByVal img As imgType = -1 _
                                , Optional ByVal path As String = "", Optional ByVal tId As Long = -1) As XmlElement
        Dim oNode As XmlElement
        oNode = m_oXml.CreateElement("menu")
        PNode.AppendChild(oNode)
        oNode.SetAttribute("text", text)
        oNode.SetAttribute("path", path)
        If url Is Nothing OrElse url.Length = 0 Then url = ""
        oNode.SetAttribute("url", url)
        oNode.SetAttribute("img", CStr(img))
        oNode.SetAttribute("id", CStr(tId))
        Return oNode
    End Function
#End Region

    ''' <summary>
    ''' 添加user的wi.wiitem
    ''' </summary>
    ''' <remarks></remarks>
    Private Function ShowTree_Wi() As Boolean
        Dim wiRoot As XmlElement
        Dim wiRootLast As XmlElement
        Dim wiNode As XmlElement
        Dim lastGrp As String
        Dim lastMenu As String
        Dim grpUrl As String
        With thisConn
            Dim sFilter As String = publicCls.getComFilter(thisConn, Me)
            ' A filter of "all" means no restriction and is passed as an empty string.
            If sFilter = "all" Then sFilter = ""
            Dim esMenu As ESCore11.ESMenu = New ESCore11.ESMenu
            esMenu.conn(thisConn.m_state)
            ' Both a False return and a nonzero errNumber count as failure; the error is shown and
            ' the COM object released before returning False.
            If Not esMenu.GetWiTree(thisConn.m_state.userId, ESCore11.CESEnum_wiState.ESP_WS_ALL, Nothing, thisConn.m_login.agentId, 0, sFilter, "", 0) Then
                errWindow.errDebug(Me, esMenu.errNumber, esMenu.errDescription, True)
                PubWeb.ReleaseComObject(esMenu)
                Return False
            ElseIf esMenu.errNumber <> 0 Then
                errWindow.errDebug(Me, esMenu.errNumber, esMenu.errDescription, True)
                PubWeb.ReleaseComObject(esMenu)
                Return False
            Else
                Dim i As Integer
                For i = 1 To esMenu.Count
                    Dim m As ESCore11.CESType_ESMenuItem = esMenu.Item(i)
                    Dim wsState As ESCore11.CESEnum_wiState = CType(m.menu, ESCore11.CESEnum_wiState)
                    ' The item id is cut at the first "-", then split on "/". For example,
                    ' "R12/7-x" gives repref "R12" and tid1 7.
                    Dim strId As String = Split(m.Id, "-")(0)
                    Dim repref As String = Split(strId, "/")(0)
                    Dim tid1 As Integer = Split(strId, "/")(1)
                    Dim strName As String = m.Name
                    Dim sGrpName As String = m.path
                    Dim menuName As String = m.menu
                    Dim hasGrp As Boolean = m.hasGrp <> 0
                    Dim menuText As String = strName & " (" & m.menuPath & ")"
                    Dim urlTmp As String
                    Dim imgtmp As imgType
                    If wsState = ESCore11.CESEnum_wiState.ESP_WI_State_Todo Then
                        wiRoot = oTodoRoot
                        urlTmp = "../main/todolist.aspx?tid1=" & tid1 & "&repref=" & repref
                        grpUrl = "../main/todolist.aspx?tid1=0&repref=" & repref
                        imgtmp = imgType.wiTodo
                    Else
                        wiRoot = oDoneRoot
                        urlTmp = "../Appfunc/havedone.aspx?tid=" & tid1 & "&repref=" & repref
                        imgtmp = imgType.wiHavedone
                    End If

                    If wsState = ESCore11.CESEnum_wiState.ESP_WI_State_Todo Then
                        ' A new group node starts whenever the menu or group name differs from the
                        ' previous item. A group that reappears after other items gets a second
                        ' node, and a done item in between also resets the comparison.
                        If menuName = lastMenu Then
                            If sGrpName <> lastGrp Then
                                wiNode = NewNode(wiRoot, sGrpName, grpUrl, imgtmp, , 0)
                                wiRootLast = wiNode
                            Else
                                wiNode = wiRootLast
                            End If
                        Else
                            wiNode = NewNode(wiRoot, sGrpName, grpUrl, imgtmp, , 0)
                            wiRootLast = wiNode
                        End If
                        wiNode = NewNode(wiNode, menuText, urlTmp, imgtmp, sGrpName, tid1)
                    Else
                        ' Done items stay flat under their folder, labelled "<group>_<menu text>".
                        wiNode = NewNode(wiRoot, sGrpName & "_" & menuText, urlTmp, imgtmp, , tid1)
                    End If

                    If bIE AndAlso hasGrp Then
                        wiNode.SetAttribute("expand", IIf(wsState = ESCore11.CESEnum_wiState.ESP_WI_State_Todo, "grpNode1", "grpNode2") & "_" & repref & "_" & tid1)
                    End If
                    lastGrp = sGrpName
                    lastMenu = menuName
                Next
                PubWeb.ReleaseComObject(esMenu)
                Return True
            End If
        End With
    End Function

    Private Function showTree_tmp() As Boolean

        Dim esMenu As ESCore11.ESMenu = New ESCore11.ESMenu
        esMenu.conn(thisConn.m_state)
        ' Loads every menu item for the user, passing the replacer id.
        If Not esMenu.GetAll(thisConn.m_state.userId, CInt(thisConn.replacerId), False, Nothing, 0) Then
            errWindow.errDebug(Me, esMenu.errNumber, esMenu.errDescription, True)
            PubWeb.ReleaseComObject(esMenu)
            Return False
        End If

        Dim menutype As imgType
        Dim menuCount As Integer
        Dim i As Integer
        Dim sMenuNo As String
        Dim sMenuType As String
        Dim sText As String
        Dim sTId As String
        Dim sUrl As String
        Dim sGrpId As String
        Dim isGrp As Boolean
        Dim bIsNewForm As Boolean
        Dim sParagraph As String
        bIsNewForm = False
        ' The auto-new option is checked only when the referrer URL contains "frameset.aspx"
        ' beyond position 0.
        If Request.UrlReferrer IsNot Nothing AndAlso Request.UrlReferrer.ToString.IndexOf("frameset.aspx") > 0 Then
            bIsNewForm = Me.isNewForm()
        End If
        menuCount = esMenu.Count
        sGrpId = ""
        For i = 1 To menuCount
            ' Reset per item so items without groups do not inherit the previous item's group id.
            sGrpId = ""
            Dim m As ESCore11.CESType_ESMenuItem = esMenu.Item(i)
            ' Items with objType 5 get no menu entry.
            If m.objType = 5 Then
                Continue For
            End If

            sMenuNo = m.menuPath
            sMenuType = m.itmType
            sText = m.Name
            sTId = m.Id
            isGrp = m.hasGrp <> 0
            If isGrp Then  '注意：report类型不指定组名，不生成分组树
                sGrpId = sTId
            End If

            sParagraph = sMenuType
            Select Case sParagraph
                Case "V"
                    menutype = imgType.rptQueryonly
                    ' The display name is URL-encoded because it travels as a query value.
                    sUrl = "../Appfunc/view.aspx?repref=" & sTId & "&name=" & Server.UrlEncode(sText)
                Case "Q"
                    menutype = imgType.rptQueryonly
                    sUrl = "../Appfunc/main.aspx?repref=" & sTId & "&aepUrl=rcFrame.aspx&flag=" & sMenuType & "&isReadOnly=0"
                Case "TRW", "TW", "TRWC"
                    menutype = imgType.report
                    sUrl = "../Appfunc/rcFrame.aspx?repref=" & sTId & "&flag=" & sMenuType
                Case "TR"
                    menutype = imgType.rptReadonly
                    sUrl = "../Appfunc/rcFrame.aspx?repref=" & sTId & "&flag=" & sMenuType
            End Select

            ' The last argument is True only for type "V", which selects the view-style expand
            ' prefix in addMenu.
            addMenu(sMenuNo, sText, menutype, sUrl, sGrpId, sMenuType = "V")
            ' A match with the user's default template records it for scriptNewForm and disables
            ' the default selection in showTree.
            If bIsNewForm AndAlso sTId = m_sNewRtId Then
                m_bExistNewForm = True
                m_sNewFormFlag = sMenuType
            End If
        Next

        PubWeb.ReleaseComObject(esMenu)
        Return True
    End Function

#Region "Web链接菜单"
    ''' <summary>
    ''' Adds web links the user may see, grouped by each link's class path, after checking link ACLs
    ''' against the user's defined roles.
    ''' </summary>
    Private Function ShowTree_OuterLink() As Boolean
        Dim outerLks As ESWCom10.ESOuterLinks = New ESWCom10.ESOuterLinks
        Dim userRoles As ESSa11.ESUserRoles
        Dim outerLk As ESWCom10.ESOuterLink
        Dim outerLkACl As ESWCom10.CESType_OuterLinkAci
        Dim i As Integer
        Dim sAbsoluteURL As String
        Dim sAbsoluteURLSpe As String = "http://"
        Dim sUrlOpt As String
        Dim bHasPermission As Boolean
        userRoles = New ESSa11.ESUserRoles

        Dim sRoleIds As String = ""
        Dim j As Integer, iCount As Integer, k As Integer, iCountAcl As Integer

        Try
            outerLks.conn(thisConn.m_state)
            If Not outerLks.GetAll() Then
                errWindow.errDebug(Me, outerLks.errNumber, outerLks.errDescription, True)
                PubWeb.ReleaseComObject(outerLks)
                Return False
            End If

            ' No links means success with nothing added and no role lookup.
            If outerLks.Count = 0 Then
                Return True
            End If
            userRoles.Connect(thisConn.m_state)
            If Not userRoles.getUserRoles(ESSa11.CESEnum_RoleType.ESP_ROLE_DEFINE, thisConn.m_state.userId, 1, Nothing) Then
                errWindow.errDebug(Me, userRoles.errNumber, userRoles.errDescription, True)
                PubWeb.ReleaseComObject(userRoles)
                Return False
            End If

            For j = 1 To userRoles.Count
                ' Role ids are joined as ",1,5,9," with commas at both ends. Then Contains(",5,")
                ' matches whole ids only, so a search for 5 never matches 15.
                sRoleIds = IIf(sRoleIds = "", "," & userRoles.item(j).roleId & ",", sRoleIds & userRoles.item(j).roleId & ",")
            Next
            PubWeb.ReleaseComObject(userRoles)

            iCount = outerLks.Count

            For i = 1 To iCount
                outerLk = outerLks.Item(i)

                ' A link is added only when it is flagged to show and one of its ACL roles is
                ' among the user's roles; a link with no ACL entries stays hidden.
                If outerLk.ifShow Then
                    bHasPermission = False
                    iCountAcl = outerLks.Item(i).Acl.Count
                    For k = 1 To iCountAcl
                        outerLkACl = outerLks.Item(i).Acl.Item(k)
                        If sRoleIds.Contains("," & outerLkACl.roleId & ",") Then
                            bHasPermission = True
                            Exit For
                        End If
                    Next

                    If bHasPermission Then
                        sAbsoluteURL = ClearSpaceChar(outerLk.url)
                        If InStr(sAbsoluteURL.ToLower(), sAbsoluteURLSpe) = 0 AndAlso InStr(sAbsoluteURL.ToLower(), "https://") = 0 Then
                            sAbsoluteURL = sAbsoluteURLSpe & sAbsoluteURL
                        End If

                        sUrlOpt = sAbsoluteURL & GetParas(sAbsoluteURL, outerLk.Paras)
                        If outerLk.ifOpen Then
                            '目前打开方式只提供以新窗口的方式打开
                            sUrlOpt = "EsOuterLink,1," & sUrlOpt
                        End If

                        ' Uses the report icon and the link's class path as the folder chain.
                        addMenu(outerLk.ClassFullName, outerLk.name, imgType.report, sUrlOpt)
                    End If
                End If

                outerLk = Nothing
            Next
            ShowTree_OuterLink = True

        Catch ex As Exception
            ' Wraps the full text of any failure in a new exception; Finally still runs on every
            ' path, including the early returns.
            Throw New Exception(ex.ToString)
        Finally
            PubWeb.ReleaseComObject(outerLks)   'outerLk之后会释放掉
        End Try

    End Function
#End Region

#Region "自动新建"
    ' 此处是解决第一次登录后自动进入新建处理,直接写到onload会出现闪烁,需特殊处理一下;　在不影响大对象(iepane)　加载的情况下进入新建状态
    '查询当前用户是否有自动新建
    Private Function isNewForm() As Boolean
        ' Loads the current user and reads the first option; when DftWin equals 4 the default
        ' template id is stored in m_sNewRtId and True is returned.
        Dim esu As ESSa11.ESUser = New ESSa11.ESUser
        esu.conn(thisConn.m_state)
        esu.GetOne(1, thisConn.m_state.userId, Nothing, False, False, False, False)
        Dim odr As ESSa11.CESType_UserOption = esu.GetOption(0)
        isNewForm = False
        If odr.DftWin = 4 Then
            m_sNewRtId = odr.DftRtId
            isNewForm = True
        End If
        PubWeb.ReleaseComObject(esu)
    End Function
    '添加脚本
    Private Sub scriptNewForm()
        ' Emits script globals ret, rtId and newFormFlag, registered through errWindow.innerScript
        ' under the key "showMsgClientScript".
        Dim s As String = "var ret=true;var rtId='" & m_sNewRtId & "';var newFormFlag='" & m_sNewFormFlag & "'"
        errWindow.innerScript(Me, s, "JavaScript", "showMsgClientScript", False, 1)
    End Sub
#End Region

#Region "TreeView Internet&Report Grp"
    Private Sub tvTreeView_TreeNodePopulate(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.TreeNodeEventArgs) Handles tvTreeView.TreeNodePopulate
        ' The Value has the form "grpNodeN_<rtId>[_<taskId>]|<url>". For example,
        ' "grpNode1_R12_7|u" gives flow 1, rtId "R12", task 7 and base url "u". N=3 marks a view
        ' and is treated as flow 0.
        Dim sPath As String = e.Node.Value
        Dim strGrpTmp() As String
        Dim strView As String = sPath.Split("|"c)(1)
        Dim sRtId As String
        Dim sTaskId As Integer
        Dim isView As Boolean
        Dim i_withflow As Integer
        strGrpTmp = sPath.Split("|"c)(0).Split("_"c)
        ' Stored in a field because setGrpMenu attaches first-level group nodes to this
        ' collection.
        m_oGrpRootNodes = e.Node.ChildNodes
        i_withflow = CInt(strGrpTmp(0).Substring("grpNode".Length))
        isView = i_withflow = 3
        If isView Then i_withflow = 0
        sRtId = ""
        sTaskId = 0
        If i_withflow = 0 Then
            Debug.Assert(strGrpTmp.Length >= 2)
            sRtId = strGrpTmp(1)
        Else
            Debug.Assert(strGrpTmp.Length >= 3)
            sRtId = strGrpTmp(1)
            sTaskId = CInt(strGrpTmp(2))
        End If
        addGrpMenu(i_withflow, isView, sRtId, sTaskId, strView)
    End Sub

    Public Sub addGrpMenu(ByVal withflow As Integer, _
                            ByVal isView As Boolean, _
                            ByVal rtId As String, _
                            ByVal taskId As Integer, _
                            ByVal url As String)

        ' When no recordset or no rows come back, the expanded node simply gets no children.
        moRoot = m_oXml.CreateElement("TREENODES")
        Dim rs As ESCommon.IRecordset
        If isView = False Then
            rs = GetTabRs(withflow, rtId, taskId)
        Else
            rs = GetViewRs(rtId)
        End If
        If rs Is Nothing Then
            Exit Sub
        End If

        If rs.TotalCount = 0 Then
            Exit Sub
        End If

        setGrpMenu(moRoot, rs, isView, url)
        PubWeb.ReleaseComObject(rs)
    End Sub

    ''' <summary>
    ''' Uses the first table returned for the template and task, and asks it for the user's group
    ''' tree. It returns Nothing when there are no tables or no rows, and raises the table's error
    ''' number if one is set.
    ''' </summary>
    Public Function GetTabRs(ByVal withFlow As Integer, ByVal rtId As String, ByVal taskId As Integer) As ESCommon.IRecordset
        Dim tabs As ESCore11.ESxlTables
        Dim tab As ESCore11.ESxlTable
        tabs = New ESCore11.ESxlTables
        If Not ESVbPub.getTabs_(Me, tabs, thisConn, rtId, taskId) Then Exit Function
        If tabs.Count = 0 Then Exit Function
        tab = tabs.Item(1)
        Dim rs As ESCommon.IRecordset
        Dim sRtId As String
        sRtId = ""
        Dim sDesc As String = ""
        rs = tab.GetGrpTree(thisConn.m_state.userId _
                        , CShort(withFlow), taskId, sDesc, Nothing)
        If tab.errNumber <> 0 Then
            Err.Raise(tab.errNumber, , tab.errDescription)
        End If
        If rs Is Nothing OrElse rs.TotalCount = 0 Then Exit Function

        PubWeb.ReleaseComObject(tabs)

        If Not rs Is Nothing Then
            Return rs
        End If
    End Function

    Public Function GetViewRs(ByVal rtId As String) As ESCommon.IRecordset
        Dim ok As Boolean
        moQry = New ESCore11.ESQry
        moQry.conn(thisConn.m_state)
        ' Loads the query definition into moQry, which setGrpMenu later uses to translate column
        ' names; rtId must be numeric for GetData.
        ok = moQry.GetOne(1, CStr(rtId), thisConn.m_state.userId, True)
        If ok = False Then
            Err.Raise(moQry.errNumber, , moQry.errDescription)
        End If
        Dim rs As ESCommon.IRecordset
        Dim sDesc As String = ""
        rs = moQry.GetData(CInt(rtId), 0, 1, "", "", True, "", sDesc, 0, 0, "", 0)
        If moQry.errNumber <> 0 Then
            Err.Raise(moQry.errNumber, , moQry.errDescription)
        End If
        If rs Is Nothing OrElse rs.RowCount = 0 Then Exit Function

        If Not rs Is Nothing Then GetViewRs = rs
    End Function

    ''' <summary>
    ''' Each row's leading non-empty columns form a group path keyed as "|v1|v2...". hash maps each
    ''' key to its node's child collection, so rows sharing a prefix reuse nodes. For example, rows
    ''' (A,X) and (A,Y) create "|A" once with children "|A|X" and "|A|Y".
    ''' </summary>
    Public Sub setGrpMenu(ByRef root As XmlElement, ByVal rs As ESCommon.IRecordset, ByVal isView As Boolean, ByVal url As String)
        Dim i As Integer
        Dim value As String
        Dim name As String
        Dim grpName As String
        Dim lastGrpName As String
        Dim fldIds As String = ""
        Dim fldValues As String = ""
        Dim count As Integer
        Dim currFldIds() As String
        Dim hash As Hashtable
        Dim pNode As TreeNodeCollection
        count = rs.FieldCount
        ReDim currFldIds(count)
        hash = New Hashtable

        While Not rs.EOF
            grpName = ""
            fldIds = ""
            fldValues = ""
            For i = 0 To count - 1
                value = CStr(rs.Fields(i))
                ' The first empty column ends the row's path; later columns of that row are
                ' ignored.
                If Len(value) = 0 Then
                    Exit For
                End If
                lastGrpName = grpName
                grpName = grpName & "|" & value

                name = rs.FieldName(CShort(i))
                If isView = True Then
                    '视图的分组字段的id需要,如"DEPTNO"==>"F197"
                    name = "F" & moQry.fld(name).FldId.ToString
                End If
                ' Each level's URL carries the cumulative names and values, each followed by "_$".
                ' For example, "&fldId=DEPT_$&fldV=A_$" for the first level.
                fldIds = fldIds & Server.UrlEncode(name) & "_$"
                fldValues = fldValues & Server.UrlEncode(value) & "_$"

                If Not hash.ContainsKey(grpName) Then
                    ' First-level groups attach to the expanded node; deeper ones attach under
                    ' their parent group's collection.
                    If lastGrpName.Length = 0 OrElse Not hash.ContainsKey(lastGrpName) Then
                        pNode = m_oGrpRootNodes
                    Else
                        pNode = hash(lastGrpName)
                    End If
                    hash.Add(grpName, Me.NewGrpNode(pNode, value, url _
                                & "&fldId=" & fldIds _
                                & "&fldV=" & fldValues))
                End If
            Next i
            rs.moveNext()
        End While
    End Sub

    ''' <summary>
    ''' Returns the new node's child collection so setGrpMenu can store it and nest later levels
    ''' under it.
    ''' </summary>
    Public Function NewGrpNode(ByRef PNode As TreeNodeCollection, ByVal text As String, ByVal url As String) As TreeNodeCollection
        Dim oNode As TreeNode
        oNode = New TreeNode
        PNode.Add(oNode)
        oNode.Text = text
        oNode.NavigateUrl = url
        oNode.ImageUrl = "../images/i03.gif"
        oNode.SelectAction = TreeNodeSelectAction.SelectExpand
        NewGrpNode = oNode.ChildNodes
    End Function

    Public Sub PopulateCategories(ByVal node As TreeNode)
        ' Run query and populate dataset with categories table.
        Dim dsData As DataSet = RunQuery("select deptNo,deptName from es_dept")
        Dim rowData As DataRow
        Dim nodeNew As TreeNode

        If dsData.Tables.Count > 0 Then

            For Each rowData In dsData.Tables(0).Rows

                nodeNew = New TreeNode()

                nodeNew.Text = rowData("deptName").ToString()

                nodeNew.Value = rowData("deptNo").ToString()

                nodeNew.PopulateOnDemand = False

                nodeNew.SelectAction = TreeNodeSelectAction.SelectExpand

                ' Add node to the TreeView control.

                node.ChildNodes.Add(nodeNew)

            Next rowData
        End If
    End Sub

    Public Sub PopulateProducts(ByVal node As TreeNode)
        Dim categoryId As Integer
        ' Values that are not integers leave the node unchanged.
        If Not Integer.TryParse(node.Value, categoryId) Then Exit Sub
        ' Run query and populate dataset with products table.
        Dim dsData As DataSet = RunQuery("Select ProductName From Products Where CategoryID=" & categoryId)

        Dim rowData As DataRow
        Dim nodeNew As TreeNode

        If dsData.Tables.Count > 0 Then

            For Each rowData In dsData.Tables(0).Rows

                nodeNew = New TreeNode(rowData("ProductName").ToString())

                ' Set PopulateOnDemand property to false because the Products table

                ' does not have related child records.

                nodeNew.PopulateOnDemand = False

                nodeNew.SelectAction = TreeNodeSelectAction.None

                ' Add node to the TreeView control.

                node.ChildNodes.Add(nodeNew)

            Next rowData
        End If
    End Sub

    ''' <summary>
    ''' On any failure it closes the connection if open, writes a message to the response, and
    ''' returns the DataSet with no tables, which callers test through Tables.Count.
    ''' </summary>
    Public Function RunQuery(ByVal QueryString As String) As DataSet
        ' Connect to database.

        Dim conString As String = "server=localhost;database=sample;Integrated Security=SSPI"
        Dim SQLConnection As New SqlConnection(conString)

        ' Run query and populate dataset with new records.

        Dim SQLCommand As SqlDataAdapter

        Dim dsData As DataSet = New DataSet()

        Try

            SQLCommand = New SqlDataAdapter(QueryString, SQLConnection)

            '   Fill the DataSet.

            SQLCommand.Fill(dsData)

            SQLConnection.Close()

        Catch SQLexc As Exception

            If SQLConnection.State = ConnectionState.Open Then
                SQLConnection.Close()
            End If

            Response.Write("Unable to connect to the database.")

        End Try

        Return dsData
    End Function
#End Region

End Class
