Imports System.Web.UI
Imports System.Web.UI.WebControls

Public Class openLink
Inherits ESBasePage

#Region " Web 窗体设计器生成的代码 "

    Protected WithEvents Form1 As System.Web.UI.HtmlControls.HtmlForm

    ''' <summary>
    ''' Page_Load looks up the book named by k in this session table.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Init
        mhBookDatas = CType(Session("bookDatas"), Hashtable)
    End Sub
#End Region

    Private thisBookData As BookData
    Private thisBook As BookProp
    Private thisBookKey As String
    Private mhBookDatas As Hashtable
    ''' <summary>
    ''' Holds the template XML decrypted from the book's TpXml in Page_Load; GetVal reads field
    ''' positions from it, so it must be set before any GetVal call.
    ''' </summary>
    Private moTpRoot As System.Xml.XmlElement

    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' fld is the id of the clicked link field; a value of zero or less only merges the v
        ' values and then closes the window.
        Dim fldId As Long = Request.QueryString("fld")

        If Not Session("conn") Is Nothing Then
            Dim tmpRow, tmpCol, rtId As String
            Dim tmpStr As String = ""
            Dim repId As String
            ' There are two modes. Without id, a link field of the open book k is followed. With
            ' id, a work item or a case is opened directly.
            If Request.QueryString("id") Is Nothing Then
                thisBookKey = Request.QueryString("k")
                thisBookData = CType(mhBookDatas(thisBookKey), BookData)
                thisBook = thisBookData.thisBook

                ' v carries URL-encoded column values that are merged into the session data for
                ' book k; any failure there is ignored.
                If Not (Request.QueryString("v") Is Nothing) Then
                    Dim clnStr As String = Request.QueryString("v")
                    If clnStr.Length > 0 Then
                        Try
                            clnStr = Server.UrlDecode(clnStr)
                            inc.mainfunc.joinClnArrvToSession(clnStr, Me.Page, thisBookKey, False)
                        Catch ex As Exception

                        End Try
                    End If
                End If

                If fldId <= 0 Then
                    GoTo EndGo
                End If

                tmpRow = Request.QueryString("r")
                tmpCol = Request.QueryString("c")
                ' Row and column locate the clicked cell, and the link's parameter values are read
                ' relative to it.
                If (tmpRow Is Nothing) OrElse Not IsNumeric(tmpRow) OrElse (tmpCol Is Nothing) OrElse Not IsNumeric(tmpCol) Then
                    errWindow.errDebug(Me, 3859, "未指定链接位置。", True)
                    GoTo EndGo

                End If
                '新的实质链接
                repId = ""
                Dim edit As String, bTmpAclRight As Boolean
                Dim ohSs As New ESCore11.ESM
                Dim ts As New System.Xml.XmlDocument
                Dim blKey As String
                ohSs.Connect(thisConn.m_state, thisConn.conn, 1)
                ts.LoadXml(PubWeb.Decrypt(thisBookData.TpXml, PubWeb.esSec_op.Tpxml))
                moTpRoot = CType(ts.DocumentElement, System.Xml.XmlElement)
                Dim oTab As ESCore11.ESxlTable
                Dim oFld As ESCore11.ESxlField
                '检查链接字段是否存在
                If Not Me.getFldObj(oTab, oFld, fldId) Then
                    GoTo EndGo
                End If
                Dim arr_field As Object, arr_fieldAttr As Object, arr_paraVal As Object

                ' linkPara is a comma-separated list of name=fieldId entries, each optionally
                ' followed by two colon-separated flags. For example, "Code=12:1:0,Name=15" gives
                ' two entries, and only the first carries its own flags.
                arr_field = Split(oFld.linkPara, ",")
                If Not IsArray(arr_field) Then
                    errWindow.errDebug(Me, 112, "链接参数无效。", True)
                    GoTo EndGo
                End If

                rtId = oFld.linkRtId
                Dim ce As Integer
                Dim idx As Integer, fldObj As ESCore11.ESxlField

                ' Splitting an empty linkPara yields one empty element, so ce becomes -1 and the
                ' loop below runs zero times.
                ce = UBound(arr_field)
                If ce = 0 Then
                    If arr_field(0).length = 0 Then
                        ce = -1
                    End If
                End If
                idx = 0
                Dim arrPara(,) As Object
                ' Rows 0 to 4 of each column are filled below: name, base type, cell value, and
                ' the two flags. Columns are sized for ce+1 entries, but idx counts only the
                ' entries filled.
                ReDim arrPara(5, ce)
                idx = -1
                For i As Integer = 0 To ce
                    arr_fieldAttr = Split(CStr(arr_field(i)), ":")
                    arr_paraVal = Split(arr_fieldAttr(0), "=")
                    Dim tmp_fldId As Long = CType(arr_paraVal(1), Long)
                    fldObj = oTab.Fields.Item("F" & tmp_fldId)
                    If fldObj Is Nothing Then
                        ' Entries naming a field missing from the link field's table are skipped,
                        ' so idx can end below ce.
                        Continue For
                    End If
                    idx += 1
                    arrPara(0, idx) = arr_paraVal(0)  'InfoName
                    arrPara(1, idx) = fldObj.BaseType
                    arrPara(2, idx) = Me.GetVal(fldObj, oTab.Style, CType(tmpRow, Long), CType(tmpCol, Long))
                    If UBound(arr_fieldAttr) > 0 Then '链接参数设有编辑模式
                        arrPara(3, idx) = arr_fieldAttr(1)
                        arrPara(4, idx) = arr_fieldAttr(2)
                    Else
                        ' With no explicit flags, a linkEditMode below 2 gives rows 3 and 4 the
                        ' values 1 and 0, while 2 or more gives 0 and 1.
                        If oFld.linkEditMode < 2 Then
                            arrPara(3, idx) = 1
                            arrPara(4, idx) = 0
                        Else
                            arrPara(3, idx) = 0
                            arrPara(4, idx) = 1
                        End If
                    End If
                Next

                ' For an Href link, linkUrl a.aspx with Code=7 and Name=x becomes
                ' a.aspx?Code=7|Name=x. Pairs are joined with "|" and the whole URL is encoded for
                ' openLinkBlank.
                If oFld.linkType = ESCore11.Enum_LinkType.Enum_Link_Href Then
                    tmpStr = oFld.linkUrl
                    If idx >= 0 Then
                        tmpStr = tmpStr & "?"
                    End If

                    For n As Integer = 0 To idx
                        If n = 0 Then
                            tmpStr = tmpStr & arrPara(0, n) & "=" & arrPara(2, n)
                        Else
                            tmpStr = tmpStr & "|" & arrPara(0, n) & "=" & arrPara(2, n)
                        End If
                    Next
                    Server.Transfer("openLinkBlank.aspx?newUrl=" & Server.UrlEncode(tmpStr))
                    Exit Sub
                End If

                blKey = ""
                ' GetLinkCaseRcId resolves the linked case from the parameters. It fills blKey
                ' with the case id and bTmpAclRight with a flag that forces read-only.
                If Not ohSs.GetLinkCaseRcId(repId, arrPara, idx, oFld.linkRtId, blKey, bTmpAclRight, oFld.linkEditMode) Then
                    errWindow.errDebug(Me, 112, ohSs.errDescription, True)
                    GoTo EndGo
                End If
                ' When no case is found and the edit mode is below 2, there is nothing to open.
                ' With mode 2 or more, an empty key goes on to open a new case.
                If Len(blKey) = 0 And oFld.linkEditMode < 2 Then
                    GoTo EndGo
                End If
                Dim bReadOnly As Boolean = False
                ' tmpRow is reused from here to carry isReadOnly, with 0 for edit mode B and 1 for
                ' read mode R.
                If bTmpAclRight OrElse oFld.linkEditMode = 0 Then
                    bReadOnly = True
                Else
                    If Not ohSs.GetTmpAcl_withUser(rtId, thisConn.m_state.userId, ESCore11.Enum_TmpAcl.Enum_Acl_UseNode) Then
                        bReadOnly = True
                    End If
                End If
                If Not bReadOnly Then
                    edit = "B"
                    tmpRow = "0"
                Else
                    edit = "R"
                    tmpRow = "1"
                End If

                '更新原文件
                Session("isLink") = True '对于引用是否只读需要特殊的判断

                If blKey <> "" Then
                    tmpStr = String.Format("../Appfunc/main.aspx?repref={0}&rcId={1}&flag={2}&aepUrl=rcFrame.aspx&isReadOnly={3}&isLink=1", rtId, blKey, edit, CType(tmpRow, Integer))
                Else
                    ' For a new case, parameters flagged for transfer are put into the session,
                    ' and hasTransData tells main.aspx whether any exist.
                    Dim hasTransData As Boolean = Me.GetTransPara(arrPara)
                    tmpStr = String.Format("../Appfunc/main.aspx?repref={0}&rcId={1}&flag={2}&aepUrl=rcFrame.aspx&isReadOnly={3}&isLink=1&hasTransData={4}", rtId, "", "B", 0, IIf(hasTransData, 1, 0))
                End If
            Else
                '通过工作ID打开
                Dim workItemId As String = Request.QueryString("id")
                If String.IsNullOrEmpty(workItemId) Then
                    GoTo EndGo
                End If
                ' id has the form repId:wiId. A non-empty second part opens that work item;
                ' otherwise the first part is opened as a case id.
                Dim ar_tmpId() As String = workItemId.Split(":")
                If ar_tmpId.Length = 0 Then
                    GoTo EndGo
                End If
                Dim wiId As String = ""
                If ar_tmpId(1).Length > 0 Then
                    wiId = ar_tmpId(1)
                    Dim oWorkItem As New ESCore11.ESWorkItem
                    Dim lst As String
                    oWorkItem.connect(thisConn.m_state)
                    oWorkItem.GetOne(wiId, Nothing)
                    rtId = oWorkItem.rtId
                    lst = oWorkItem.RcId
                    Session("dowi") = True
                    tmpStr = String.Format("../Appfunc/main.aspx?repref={0}&wiId={1}&flag={2}&aepUrl=rcFrame.aspx&isReadOnly={3}&rcid={4}", rtId, wiId, "B", 0, lst)

                Else
                    Dim repCase As New ESCore11.ESRepCase
                    repCase.connect(thisConn.m_state)
                    repId = ar_tmpId(0)
                    If repCase.GetOne(repId) Then
                        If String.IsNullOrEmpty(repCase.rtId) Then
                            GoTo EndGo
                        End If
                        rtId = repCase.rtId
                        tmpStr = String.Format("../Appfunc/main.aspx?repref={0}&rcId={1}&flag={2}&aepUrl=rcFrame.aspx&isReadOnly={3}&isLink=1&showErr={4}", rtId, repId, "B", 0, True)
                    End If
                    repCase = Nothing
                End If
            End If
            ' tmpStr stays empty when the case lookup fails, so the request falls through to
            ' closing the window.
            If String.IsNullOrEmpty(tmpStr) Then
                GoTo EndGo
            End If
            Server.Transfer(tmpStr)
            Exit Sub
        Else
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
        End If
' Every exit that opens nothing ends here, and the written script closes the browser window.
EndGo:
        Response.Write("<script type='text/javascript' language='javascript'>window.opener=null;window.close()</script>")
    End Sub

    ''' <summary>
    ''' Collects the cell values (row 2) of parameters whose row 4 equals 1 into lists keyed by row
    ''' 5. The table is stored in Session("TransPara") only when it is non-empty, and the function
    ''' returns whether any were found.
    ''' </summary>
    Private Function GetTransPara(ByRef arrPara As System.Array) As Boolean
        Dim oHash As New Hashtable
        Dim oClns As ArrayList
        Dim i As Integer
        For i = 0 To arrPara.GetLength(1) - 1
            If arrPara(4, i) = 1 Then
                If oHash.ContainsKey(arrPara(5, i)) Then
                    oClns = CType(oHash(arrPara(5, i)), ArrayList)
                Else
                    oClns = New ArrayList
                    oHash.Add(arrPara(5, i), oClns)
                End If
                oClns.Add(arrPara(2, i))
            End If
        Next
        If oHash.Count > 0 Then
            Session("TransPara") = oHash
        End If
        Return oHash.Count > 0
    End Function


    ''' <summary>
    ''' Loads every table of the book's template and scans the 1-based collections for the field
    ''' whose Id equals fldId. On success t and f hold the matching table and field; on failure an
    ''' error window is shown.
    ''' </summary>
    Private Function getFldObj(ByRef t As ESCore11.ESxlTable, ByRef f As ESCore11.ESxlField, ByVal fldId As Long) As Boolean
        Dim i, j As Integer
        Dim ohTabs As New ESCore11.ESxlTables

        ohTabs.Connect(thisConn.m_state, thisConn.conn)
        If Not ohTabs.GetAll(thisBook.RtId, thisConn.conn, True) Then
            errWindow.errDebug(Me, 108, ohTabs.errDescription, True)
            Return False
        End If

        getFldObj = False
        For i = 1 To ohTabs.Count
            t = ohTabs.Item(i)
            For j = 1 To t.Fields.Count
                f = t.Fields.Item(j)
                If f.Id = fldId Then
                    getFldObj = True
                    Exit For
                End If
            Next
            ' The inner Exit For leaves only the field loop, so this check is needed to leave the
            ' table loop as well.
            If getFldObj Then Exit For
        Next
        If Not getFldObj Then
            errWindow.errDebug(Me, 112, "链接字段无效。", True)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The style decides which coordinates come from the template and which from the clicked cell:
    ''' style 1 fixes both, 2 fixes the column, 3 fixes the row, and 4 uses the field's hm attribute
    ''' (1 column, 2 row). For example, style 2 with r=5, c=3 and c1=8 reads ArrV(SheetId-1)(5)(8).
    ''' </summary>
    Public Function GetVal(ByRef f As ESCore11.ESxlField, ByVal style As ESCore11.CESEnum_TabStyle, ByVal r As Long, ByVal c As Long) As Object
        Dim tmpC As String
        Dim r1 As Long, c1 As Long
        Dim i As Integer
        Dim fldElm As System.Xml.XmlElement
        i = f.SheetId - 1

        r1 = r
        c1 = c
        fldElm = CType(moTpRoot.SelectSingleNode("ts/t/f[@i=" & (f.Id) & "]"), System.Xml.XmlElement)
        ' A field absent from the template's ts/t/f nodes yields vbEmpty instead of a cell value.
        If fldElm Is Nothing Then Return vbEmpty
        If style = 1 Then
            r1 = CType(fldElm.GetAttribute("r1"), Long)
            c1 = CType(fldElm.GetAttribute("c1"), Long)
        ElseIf style = 2 Then
            c1 = CType(fldElm.GetAttribute("c1"), Long)
        ElseIf style = 3 Then
            r1 = CType(fldElm.GetAttribute("r1"), Long)
        ElseIf style = 4 Then
            tmpC = CType(fldElm.GetAttribute("hm"), String)
            If tmpC = 1 Then
                c1 = CType(fldElm.GetAttribute("c1"), Long)
            ElseIf tmpC = 2 Then
                r1 = CType(fldElm.GetAttribute("r1"), Long)
            End If
        End If
        Return thisBookData.ArrV(i)(r1)(c1).Item("v")
    End Function

End Class
