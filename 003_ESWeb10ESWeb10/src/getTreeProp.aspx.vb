' Returns JSON with the text and URL of a work-item tree entry for the task id in tid, pointing at
' the main to-do list.
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.SessionState

Public Class getTreeProp
    Inherits ESBasePage

    Private moXml As New XmlDocument
    Private moRoot As XmlElement
    Private msUrl As String
    Private miTid As Integer
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        Dim dict As New Hashtable, oMenus As ESCore11.ESMenu
        Dim sJson As String = "{isOk:false,errNum:-2,errMsg:'error'}", oMenu As ESCore11.CESType_ESMenuItem
        Dim sOne As String, sId As String, iMenu As ESCore11.CESEnum_wiState, isOk As Boolean
        Dim sUrl As String, lTId As Long, sText As String, iCnt As Integer
        If Session("conn") Is Nothing Then Call errWindow.ResponseErr(Me, -120, mRm.GetString("S00272"))

        ' A missing or blank tid becomes 0.
        miTid = If(If(Request("tid"), "").Trim() = "", 0, CInt(Request("tid").Trim()))

        oMenus = New ESCore11.ESMenu
        oMenus.conn(thisConn.m_state)
        If Not oMenus.GetWiTree(thisConn.m_state.userId, ESCore11.CESEnum_wiState.escwi_none, Nothing, thisConn.m_login.agentId, miTid, "", "", 0) Then
            Call errWindow.ResponseErr(Me, oMenus.errNumber, oMenus.errDescription)
        End If
        sText = ""
        For i As Integer = 1 To oMenus.Count()
            oMenu = oMenus.Item(i)
            iMenu = oMenu.menu
            ' Item ids are read as id/taskId before any dash. For example, 15/3-x gives repref 15
            ' and tid1 3, and the entry text is the name followed by its menu path in brackets.
            sOne = Split(oMenu.Id, "-")(0)
            sId = Split(sOne, "/")(0)
            lTId = CLng(Split(sOne, "/")(1))
            sText = oMenu.Name
            isOk = oMenu.hasGrp
            sUrl = sText & " (" & oMenu.menuPath & ")"
            ' Only escwi_none items are requested, and in debug builds this checks that each item
            ' has that state.
            Debug.Assert(iMenu = ESCore11.CESEnum_wiState.escwi_none)
            ' Each pass overwrites sText and sUrl, so the JSON carries the last item's values.
            sText = sUrl
            sUrl = "../main/todolist.aspx?tid1=" & lTId & "&repref=" & sId
        Next
        ReleaseComObject(oMenus)

        ' With no items, both fields hold the string empty.
        If sText = "" Then
            sText = "empty"
            sUrl = "empty"
        End If
        dict.Add("isOk", True)
        dict.Add("text", sText)
        dict.Add("url", sUrl)
        sJson = publicCls.toJson(dict, False)
        Response.AppendHeader("xh-id", inc.mainfunc.getXHID(Request.Headers))
        Response.Write(sJson)
        Response.Flush()
        Response.End()
        Response.Close()
    End Sub
End Class
