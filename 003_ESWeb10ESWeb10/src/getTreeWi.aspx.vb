Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.SessionState
''' <summary>
''' Builds a TREENODES XML tree of workflow items for the requested tid.
''' </summary>
Public Class getTreeWi
	Inherits ESBasePage

	''' <summary>
	''' Builds the tree only on a first, non-postback load with a session connection, then writes
	''' the root's XML to the response; without a connection it writes an empty TREENODES element
	''' and ends the response. addGrpMenu creates the root in the shared moXml document, and
	''' setGrpMenu fills it from the items returned by ESMenu.GetWiTree. NewNode creates every
	''' TREENODE from moXml, so all nodes share the root's document. Type "notGrp" gives each item a
	''' link node with an optional group child; any other type adds only group nodes under the root.
	''' </summary>
	Private moXml As New XmlDocument
    Private moRoot As XmlElement
    Private msUrl As String
    Private miTid As Integer
    Private msType As String
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("conn") Is Nothing Then
            Response.Write("<TREENODES/>")
            Response.Flush()
            Response.End()
            Response.Close()
        Else
            If Not Me.IsPostBack Then
                ' An empty tid becomes 0.
                miTid = If(Request.QueryString("tid") = "", 0, CInt(Request.QueryString("tid")))
                msType = Request.QueryString("t")
                addGrpMenu()
                ' moRoot is set only by addGrpMenu.
                If Not moRoot Is Nothing Then
                    Response.Write(moRoot.OuterXml)
                End If
            End If
        End If

    End Sub
    Public Sub addGrpMenu()
        moRoot = moXml.CreateElement("TREENODES")
        Call setGrpMenu(moRoot, msUrl)
    End Sub
    Public Sub setGrpMenu(ByRef root As XmlElement, ByVal url As String)

        Dim oMenus As New ESCore11.ESMenu
        Dim oMenu As ESCore11.CESType_ESMenuItem
        Dim sOne As String, sId As String, iMenu As ESCore11.CESEnum_wiState, isOk As Boolean
        Dim sUrl As String, lTId As Long, sText As String, iCnt As Integer
        Dim sLink As String
        Dim oNode As XmlElement, PNode As XmlElement

        oMenus.conn(thisConn.m_state)
        ' Items are requested with escwi_user, but below only items whose state is escwi_none
        ' become nodes.
        If Not oMenus.GetWiTree(thisConn.m_state.userId, ESCore11.CESEnum_wiState.escwi_user, Nothing, thisConn.m_login.agentId, miTid, "", "", 0) Then
            Call errWindow.ResponseErr(Me, oMenus.errNumber, oMenus.errDescription)
        End If
        ' Items are read with a 1-based index.
        For i As Integer = 1 To oMenus.Count()
            oMenu = oMenus.Item(i)
            iMenu = oMenu.menu
            ' Id must hold "ref/tid" before any "-": "12/345-x" gives sOne "12/345", sId "12" and
            ' lTId 345; an Id without "/" makes index 1 out of range.
            sOne = Split(oMenu.Id, "-")(0)
            sId = Split(sOne, "/")(0)
            lTId = CLng(Split(sOne, "/")(1))
            sText = oMenu.Name
            isOk = oMenu.hasGrp
            ' Despite its name, sUrl is the display text, the name plus the menu path in
            ' parentheses.
            sUrl = sText & " (" & oMenu.menuPath & ")"
            If iMenu = ESCore11.CESEnum_wiState.escwi_none Then
                If msType = "notGrp" Then
                    PNode = root
                    ' The link passes this item's tid and ref on to the to-do list.
                    sLink = "../main/todolist.aspx?tid1=" & lTId & "&repref=" & sId
                    oNode = NewNode(PNode, sUrl, sLink, lTId)
                    If isOk Then
                        ' The child's url holds "ref_tid", the same form getTreeGrp splits on "_".
                        Call NewNode(oNode, IIf(iMenu = 0, "grpNode1", "grpNode2"), sId & "_" & lTId, lTId)
                    End If
                Else
                    If isOk Then
                        oNode = root
                        Call NewNode(oNode, IIf(iMenu = 0, "grpNode1", "grpNode2"), sId & "_" & lTId, lTId)
                    End If
                End If
            End If
        Next
        ' All item values are copied into locals before the menu object is released.
        ReleaseComObject(oMenus)

    End Sub
    ''' <summary>
    ''' The tid argument is a String, so the Long lTId is converted when passed.
    ''' </summary>
    Private Function NewNode(ByRef PNode As XmlElement, ByVal text As String, Optional ByVal url As String = "", Optional ByVal tid As String = "") As XmlElement
        Dim oNode As XmlElement = moXml.CreateElement("TREENODE")
        PNode.AppendChild(oNode)
        oNode.SetAttribute("Text", text)
        oNode.SetAttribute("id", tid)
        ' A missing url becomes empty, so NavigateUrl is always written.
        If url Is Nothing OrElse url.Length = 0 Then url = ""
        oNode.SetAttribute("NavigateUrl", url)
        Return oNode
    End Function
End Class
