' Builds a TREENODES XML tree of grouping values for a report table or a view and writes it to the
' response. Page_Load reads flag, rtId and url from the query string, and flag 3 selects view
' mode. addGrpMenu fetches a recordset through GetTabRs or GetViewRs. setGrpMenu then turns each
' row into a path of nested nodes through NewNode, all in the shared moXml document. In view mode
' moQry must stay alive until setGrpMenu has mapped the field names, so it is released only in
' Page_Unload.
Imports System.Xml
Imports System.Web
Imports System.Web.UI
Imports System.Web.SessionState

Public Class getTreeGrp
	Inherits ESBasePage

	Private moXml As New XmlDocument
	Private moRoot As XmlElement
    ''' <summary>
    ''' mlTaskId stays -1 unless rtId carries a task part after an underscore.
    ''' </summary>
    Private miWithflow As Integer = 0, mlTaskId As Long = -1
    Private msRtId As String = "", mbIsView As Boolean
    Private msUrl As String
    Private moQry As ESCore11.ESQry

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Put user code to initialize the page here
        If Session("conn") Is Nothing Then
            Response.Write("<TREENODES/>")
            Response.Flush()
            Response.End()
            Response.Close()
        Else
            If Request.QueryString("flag") Is Nothing OrElse Request.QueryString("flag") Is Nothing OrElse Request.QueryString("url") Is Nothing Then
                Response.Write("<TREENODES/>")
            End If
            miWithflow = Request.QueryString("flag")
            ' Flag 3 means view mode. It is then reset to 0, so rtId is read whole with no task
            ' part.
            mbIsView = (miWithflow = 3)
            If miWithflow = 3 Then miWithflow = 0

            If miWithflow = 0 Then
                msRtId = Request.QueryString("rtId")
            Else
                Dim cols As Object
                ' For a nonzero flag, rtId carries "id_taskId". For example, "12_7" gives msRtId
                ' "12" and mlTaskId 7; a bare "12" keeps mlTaskId -1, every task.
                cols = Split(Request.QueryString("rtId"), "_")
                msRtId = cols(0)
                If UBound(cols) > 0 Then mlTaskId = cols(1)
            End If

            msUrl = Request.QueryString("url")
            ' Both the id and the base URL are needed; otherwise an empty tree is returned.
            If Not msRtId = String.Empty And Not msUrl = String.Empty Then
                addGrpMenu()
                If Not moRoot Is Nothing Then
                    Response.Write(moRoot.OuterXml)
                End If
            Else
                Response.Write("<TREENODES/>")
            End If
        End If

    End Sub
    Public Sub addGrpMenu()
        moRoot = moXml.CreateElement("TREENODES")

        Dim oRs As ESCommon.IRecordset
        If Not mbIsView Then
            oRs = GetTabRs()
        Else
            oRs = GetViewRs()
        End If
        ' A missing recordset and an empty one both leave moRoot as an empty TREENODES element,
        ' which Page_Load still writes.
        If oRs Is Nothing Then
        ElseIf oRs.TotalCount = 0 Then
            Exit Sub
        Else
            setGrpMenu(moRoot, oRs, msUrl)
            ReleaseComObject(oRs)
        End If
    End Sub
    Public Function GetTabRs() As ESCommon.IRecordset
        Dim oTabs As New ESCore11.ESxlTables
        Dim oTab As ESCore11.ESxlTable
        Dim oRs As ESCommon.IRecordset
        Dim sSelcols As String
        Dim sOrderBy As String
        ' getTabs_ fills oTabs for the report id and task, and only the first table (Item is
        ' 1-based) supplies the grouping tree.
        If getTabs_(Me, oTabs, thisConn, msRtId, mlTaskId) = False Then
            Exit Function
        ElseIf oTabs.Count() = 0 Then
            Exit Function
        End If

        oTab = oTabs.Item(1)
        sSelcols = ""
        oRs = oTab.GetGrpTree(thisConn.m_state.userId, miWithflow, mlTaskId, sOrderBy, Nothing)
        If Not oTab.errNumber = 0 Then
            Err.Raise(oTab.errNumber, , oTab.errDescription)
        ElseIf oRs Is Nothing OrElse oRs.TotalCount = 0 Then
            Exit Function
        End If
        ReleaseComObject(oTabs)
        If Not oRs Is Nothing Then
            getTabRs = oRs
        End If

    End Function
    Public Function GetViewRs() As ESCommon.IRecordset
        Dim sSelcols As String, sOrderBy As String = "", orsTmp As ESCommon.IRecordset
        Dim iFldid As Integer

        Me.moQry = New ESCore11.ESQry
        moQry.conn(thisConn.m_state)
        ' The view definition must load before GetData. moQry is kept in a field because
        ' setGrpMenu later asks it for field ids.
        If Not moQry.GetOne(ESCore11.CESEnum_ObjType.escot_View, msRtId, thisConn.m_state.userId, True) Then
            Err.Raise(moQry.errNumber, , moQry.errDescription)
        End If

        orsTmp = moQry.GetData(CInt(msRtId), 0, 1, "", "", True, sSelcols, sOrderBy, 0, iFldid, "", 0)
        If Not moQry.errNumber = 0 Then Err.Raise(moQry.errNumber, , moQry.errDescription)
        If orsTmp Is Nothing OrElse orsTmp.RowCount = 0 Then Exit Function

        If Not orsTmp Is Nothing Then
            GetViewRs = orsTmp
        End If
    End Function
    Public Sub setGrpMenu(ByRef root As XmlElement, ByVal rs As ESCommon.IRecordset, ByVal url As String)
        Dim sVal As String, sKey1 As String
        Dim GrpFields As String()
        Dim dict As Hashtable, sPKey As String, sFldId As String = "", sFldV As String = "", sFld As String
        Dim oNode As XmlElement
        Dim i As Integer
        Dim j As Integer

        ' Each row is read left to right as a grouping path that stops at the first empty value.
        ' Each level's key is the values joined with |, such as |A|X, so rows that share a prefix
        ' share nodes.
        j = rs.FieldCount
        ReDim GrpFields(j)
        dict = New Hashtable
        Do While Not rs.EOF
            sKey1 = ""
            sFldId = ""
            sFldV = ""
            For i = 0 To j - 1
                sVal = rs.Fields(i)
                If sVal.Length = 0 Then
                    Exit For
                End If
                sPKey = sKey1
                sKey1 = sKey1 & "|" & sVal
                sFld = rs.FieldName(i)
                If mbIsView Then
                    ' In view mode the URL names a field as F plus its field id instead of its
                    ' column name.
                    sFld = "F" & moQry.fld(sFld).FldId.ToString
                End If
                ' Field names and values build up level by level, each URL-encoded and ended with
                ' _$. A second-level node under A for X therefore gets fldV=A_$X_$.
                sFldId = sFldId & Server.UrlEncode(sFld) & "_$"
                sFldV = sFldV & Server.UrlEncode(sVal) & "_$"
                If Not dict.ContainsKey(sKey1) Then
                    ' The parent is the node stored under the previous level's key. First-level
                    ' nodes, and any whose parent key is missing, hang under root.
                    If sPKey.Length = 0 OrElse Not dict.ContainsKey(sPKey) Then
                        oNode = root
                    Else
                        oNode = dict.Item(sPKey)
                    End If
                    dict.Add(sKey1, NewNode(oNode, sVal, url & "&fldId=" & sFldId & "&fldV=" & sFldV))
                End If
            Next
            rs.moveNext()
        Loop
    End Sub
    ''' <summary>
    ''' Appends a TREENODE carrying Text and NavigateUrl to PNode and returns it, so setGrpMenu can
    ''' store it as the parent of deeper levels.
    ''' </summary>
    Public Function NewNode(ByRef PNode As XmlElement, ByVal text As String, ByVal url As String) As XmlElement
        Dim oNode As XmlElement = moXml.CreateElement("TREENODE")
        PNode.AppendChild(oNode)
        oNode.SetAttribute("Text", text)
        oNode.SetAttribute("NavigateUrl", url)
        Return oNode
    End Function

    Protected Sub Page_Unload(sender As Object, e As EventArgs) Handles MyBase.Unload
        ReleaseComObject(moQry)
    End Sub
End Class
