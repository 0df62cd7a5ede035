' Shows the current user's downloadable report templates as a folder tree and remembers which
' template is selected. Page_Load stops with an error when the session has no connection;
' otherwise, on the first request, it restores the selected ID and name from the query string and
' calls TvDBind. TvDBind loads the templates through ESCore11 and passes each downloadable one to
' addMenu. addMenu builds a nested XML menu under oMenuRoot in oXml, so TvDBind must create that
' root first. MyshowTree then turns the XML into TreeView nodes, and a startup script calls
' initTree in the browser.
Imports ESCore11
Imports System
Imports System.Collections
Imports Microsoft.Web.UI.WebControls

Public Class ShowRt
    Inherits ESBasePage

    ''' <summary>
    ''' Owns every menu element that addMenu creates; oMenuRoot is created from it.
    ''' </summary>
    Dim oXml As New System.Xml.XmlDocument
    Dim thisBookData As BookData
    Dim mhBookDatas As Hashtable

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a connection the page shows the S00272 message and builds no tree.
        If Session("conn") Is Nothing Then
            errWindow.errDebug(CType(Me, Page), 3859, mRm.GetString("S00272"), True)
            Me.Page.DataBind()
            Exit Sub
        End If

        If Not IsPostBack Then
            ' The ID is stored before TvDBind runs so MyshowTree can find the matching leaf and
            ' overwrite txtTname with that leaf's own text.
            If Request.QueryString("sTid") <> "" Then txtTiD.Text = Request("sTid").ToString()
            If Request.QueryString("sTname") <> "" Then txtTname.Text = Request("sTname").ToString.Trim()
            TvDBind(tvTreeView)
            Dim myScript As String = ""
            myScript = "<script type='text/javascript' language=javascript>"
            myScript &= " initTree();"
            myScript &= "</script>"
            ' The script is registered under the key "initScript" and runs initTree after the page
            ' has loaded in the browser.
            ClientScript.RegisterStartupScript(Me.GetType, "initScript", myScript)
            Me.Page.DataBind()
        End If
    End Sub
    Public Sub TvDBind(ByRef Ctrv As Microsoft.Web.UI.WebControls.TreeView)
        ' These settings and the clearing always act on tvTreeView, whichever control is passed
        ' in.
        With tvTreeView
            .SystemImagesPath = "../Tree/treeimages"
            .Target = "main"
            .ImageUrl = "../images/i03.gif"
            .ExpandedImageUrl = "../images/i03.gif"
            .BorderColor = System.Drawing.Color.Blue
            .Nodes.Clear()
        End With
        Dim oESTmps As ESCore11.ESTmps = Nothing
        Dim oESTmp As ESCore11.ESTmp = Nothing
        Dim oFilter As ESCore11.CESType_FilterTmp
        Dim xx As Integer

        ' The comparison ignores case, and only a control with ID tvTreeView is filled; any other
        ' ID gets the S00108 message with the ID inserted.
        Select Case Ctrv.ID.ToLower
            Case "tvTreeView".ToLower
                Dim sName As String = ""
                Dim sFullName As String = ""
                Dim sID As String = ""
                Ctrv.Nodes.Clear()
                oESTmps = New ESCore11.ESTmpsClass
                oESTmps.conn(thisConn.m_state)
                oFilter.userId = thisConn.m_state.userId
                oFilter.canFill = -1
                ' The filter carries the user's ID and must be set before GetAll is called.
                oESTmps.setFilter(oFilter)
                oESTmps.GetAll()
                Dim sTreeStr As New Text.StringBuilder
                Dim oNodeL0 As TreeNode = New TreeNode
                Dim oNodeL1 As TreeNode = New TreeNode
                ' When nothing is returned, oMenuRoot is not rebuilt and the tree stays empty
                ' after the earlier Clear.
                If oESTmps.Count > 0 Then
                    oMenuRoot = oXml.CreateElement("menus")
                    ' Items are read with indexes from 1 to Count.
                    For xx = 1 To oESTmps.Count
                        oESTmp = oESTmps.Item(xx)
                        With oESTmp.Prop
                            ' Only templates with canDownLoad become leaves, and classFullName
                            ' supplies their comma-separated folder path.
                            If .canDownLoad Then
                                sName = oESTmp.className
                                sFullName = oESTmp.classFullName
                                sID = oESTmp.rtId
                                addMenu(sName, _
                                         sFullName, _
                                        imgType.report, _
                                        oESTmp.rtName, oESTmp.rtId)
                            End If
                        End With
                    Next
                    oESTmps = Nothing
                    oESTmp = Nothing
                    MyshowTree(tvTreeView.Nodes, oMenuRoot, txtTiD.Text.Trim)
                End If

            Case Else
                errWindow.errDebug(CType(Me, Page), "-3000", publicCls.rmFunc(mRm.GetString("S00108"), Ctrv.ID), True)
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Values are stored as numeric strings in the img attribute, and MyshowTree maps them to
    ''' icons; TvDBind passes only report.
    ''' </summary>
    Public Enum imgType
        folder = 0
        report = 1
        rptReadonly = 2
        rptQueryonly = 3
        view = 4
        wiTodo = 5
        wiHavedone = 6
    End Enum
    ''' <summary>
    ''' Shared by TvDBind and addMenu; it must exist before addMenu is called.
    ''' </summary>
    Dim oMenuRoot As Xml.XmlElement
    Public Sub addMenu(ByVal sMenu As String, _
                ByVal sFullDirectory As String, _
                ByVal img As imgType, _
                ByVal menuName As String, _
                ByVal menuID As String)
        Dim oMenu As System.Xml.XmlElement
        Dim oDirMenu As System.Xml.XmlElement
        Dim oUBound As Object
        Dim xUB As Integer
        Dim xx As Integer
        Dim sDir As String
        ' A template with no class name is filed under the folder named by S00003.
        If sMenu = "" Then
            sMenu = mRm.GetString("S00003")
            sFullDirectory = sMenu
        End If
        ' For example, a path of "A,B", menuName "R" and menuID "7" gives
        ' menus/menu[text=A]/menu[text=B]/menu[text=R, Mid=7, img=1].
        oUBound = sFullDirectory.Split(",")
        xUB = UBound(oUBound)
        For xx = 0 To xUB
            sDir = oUBound(xx)
            If xx = 0 Then
                ' An existing folder with the same text is reused, so templates with a common path
                ' prefix share folders; the segment goes through XPathLiteral before it is placed
                ' in the predicate.
                oDirMenu = oMenuRoot.SelectSingleNode("menu[@text=" & XPathLiteral(sDir) & "]")
                If oDirMenu Is Nothing Then
                    oDirMenu = oXml.CreateElement("menu")
                    oMenuRoot.AppendChild(oDirMenu)
                    oDirMenu.SetAttribute("text", sDir)
                End If
                oMenu = oDirMenu
            Else
                oDirMenu = oMenu.SelectSingleNode("menu[@text=" & XPathLiteral(sDir) & "]")
                If oDirMenu Is Nothing Then
                    oDirMenu = oXml.CreateElement("menu")
                    oMenu.AppendChild(oDirMenu)
                    oDirMenu.SetAttribute("text", sDir)
                End If
                oMenu = oDirMenu
            End If
        Next
        ' The leaf is always appended, so a template added twice shows up as two leaves.
        oDirMenu = oXml.CreateElement("menu")
        oMenu.AppendChild(oDirMenu)
        oDirMenu.SetAttribute("text", menuName)
        oDirMenu.SetAttribute("Mid", menuID)
        oDirMenu.SetAttribute("img", CStr(img))


    End Sub


    Public Sub MyshowTree(ByVal nodes As TreeNodeCollection, _
                      ByVal oMenuRoot As Xml.XmlElement, ByVal sTid As String)

        ' An element with no children adds no nodes.
        If oMenuRoot.ChildNodes.Count = 0 Then Exit Sub
        Dim img As imgType = imgType.folder
        Dim sImg As String
        For Each menuxml As Xml.XmlElement In oMenuRoot.ChildNodes
            Dim node As TreeNode = New TreeNode
            node.Text = menuxml.GetAttribute("text")
            ' Folder elements have no img attribute, so they get -1 and no image of their own.
            If Not menuxml.Attributes.GetNamedItem("img") Is Nothing Then
                ' A stored value such as "1" converts to report.
                img = CType(menuxml.GetAttribute("img"), imgType)
            Else
                img = -1
            End If

            Select Case CType(img, imgType)
                Case -1
                    sImg = ""
                Case imgType.folder
                    sImg = "../images/i03.gif"
                Case imgType.report
                    sImg = "../images/template.ico"
                Case imgType.rptQueryonly
                    sImg = "../images/query_template.ico"

                Case imgType.rptReadonly
                    sImg = "../images/readonly_template.ico"
                Case imgType.view
                    sImg = "../images/workbench_query.ico"
                Case imgType.wiHavedone
                    sImg = "../images/done.ico"
                Case imgType.wiTodo
                    sImg = "../images/to-do.ico"
                Case Else
            End Select
            If Not sImg = "" Then
                node.ImageUrl = sImg
                node.ExpandedImageUrl = sImg
            End If
            ' Only leaves carry Mid; the node ID holds the template ID.
            If Not menuxml.Attributes.GetNamedItem("Mid") Is Nothing Then
                node.ID = menuxml.GetAttribute("Mid")
                node.Type = "leaf"
                ' The match uses the trimmed sTid, and the leaf's name replaces the name taken
                ' from the query string.
                If menuxml.GetAttribute("Mid").Equals(sTid.Trim) Then txtTname.Text = menuxml.GetAttribute("text").Trim
            Else
                node.Type = "nonleaf"
            End If

            nodes.Add(node)

            ' The recursion goes as deep as the folder path, and children are added under the node
            ' that was just created.
            If menuxml.ChildNodes.Count > 0 Then
                MyshowTree(node.Nodes, menuxml, sTid)
            End If
        Next
    End Sub
    Public Sub doCancel()
        ' Calls the doCancel function on the client side.
        errWindow.innerScript(CType(Me, Page), "doCancel();", "JavaScript", "doCancel", False, 1)
        Exit Sub
    End Sub

End Class
