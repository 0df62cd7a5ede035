Imports System.Web
Imports System.Web.UI

Partial Class popupList
    Inherits ESBasePage
    ''' <summary>
    ''' mhBookDatas is read from Session("bookDatas") in Page_Init1, before Load runs. Page_Load
    ''' then takes thisBookData from it by the key kept in ViewState("thisBookKey"), and thisBook is
    ''' that entry's thisBook.
    ''' </summary>
    Private thisBookData As BookData, thisBook As BookProp, mhBookDatas As Hashtable
    Dim moArrv As ArrayList
    ''' <summary>
    ''' msFillFlds collects the comma-separated target ids of every ListFill mapping and is sent to
    ''' the client as fillFlds. mlNum takes the defSubmitVal returned by GetHiddenCols in showGrid
    ''' and is formatted into msdesc.
    ''' </summary>
    Private msFillFlds As String = "", mlNum As Long = 0

    ''' <summary>
    ''' msdesc is formatted from resource S00419 with mlNum, and msdesc1 from S00424 with
    ''' ViewState("TabNum"). Both are rebuilt on first load, and msdesc is rebuilt again after each
    ''' successful showGrid.
    ''' </summary>
    Public msdesc As String = ""
    Public msdesc1 As String = ""

    Dim msRtfId As String = "", msParas As String = "", msTaskName As String = ""
    Dim moTpXml As New Xml.XmlDocument
    Dim moTpRoot As Xml.XmlElement
    ''' <summary>
    ''' Used only as the element factory for the record XML that getParasD builds; it is never
    ''' loaded or saved itself.
    ''' </summary>
    Dim moRcXml As New Xml.XmlDocument
    ''' <summary>
    ''' Created lazily by GetListObj. Page fields do not survive a postback, so the list definition
    ''' is reloaded by name on the first GetListObj call of each request.
    ''' </summary>
    Dim a_oList As ESCore11.ESStdList
    Dim m_sExpSpec As String
    ''' <summary>
    ''' Set from query "t", "r" and "c" only when those values are present and non-empty; otherwise
    ''' they stay 0.
    ''' </summary>
    Dim sh As Integer, r As Integer, c As Integer
    Dim moSName As New ArrayList, moSOp As New ArrayList, moSValue As New ArrayList
    ''' <summary>
    ''' Both are assigned by initPara's For Each loop, which uses these class fields as loop
    ''' variables. MakeArrFill reads them later in the same first-load request; postbacks never set
    ''' them.
    ''' </summary>
    Dim t As ESCore11.ESxlTable, f As ESCore11.ESxlField
    ''' <summary>
    ''' getOrderInfo parses the stored sort string (for example "name desc") into the field and the
    ''' direction flag passed to Execute.
    ''' </summary>
    Dim sOrdByFld As String = "", iOrdBy As Long = 0
    ''' <summary>
    ''' Set to True when no book key was supplied. In that case the template XML, moArrv and ArrV
    ''' are never touched, and RtId comes from query "rtId" instead.
    ''' </summary>
    Dim m_bCallByTodoBatch As Boolean = False
    ''' <summary>
    ''' Taken from the first list field with a non-zero TreeId in BuildTree, then used by
    ''' BuildStdTreeGrp to load that tree.
    ''' </summary>
    Private mlTreeId As Integer
    ''' <summary>
    ''' Reloaded from ViewState("stdFilter") in getDataFilter and rebuilt in tv_SelectedNodeChanged
    ''' when the non-group tree is in use.
    ''' </summary>
    Private msStdFilter As String '节点过来的

    ''' <summary>
    ''' Compared with a_oList.GrpType in BuildTree; only GrpOther selects a branch there.
    ''' </summary>
    Public Enum CESEnum_ListGrpType
        GrpNone = 0
        GrpSelf = 1
        GrpOther = 2
    End Enum
    ''' <summary>
    ''' Syncs the pager with the paging state in ViewState. On the first page the First and Pre
    ''' labels replace their buttons, and on the last page the Next and Last labels do. With a
    ''' single page, all four labels show and no navigation button is visible.
    ''' </summary>
    Private Sub ShowButton()
        Me.btnGo.Visible = True
        ' CurrentPageIndex is zero-based and the label is one-based, so index 0 shows as page 1.
        Me.lblCurPage.Text = Me.ViewState("CurrentPageIndex") + 1
        Me.lblPageNum.Text = Me.ViewState("PageCount")
        If Me.lblCurPage.Text = 1 Then
            Me.lblFirst.Visible = True
            Me.lblPre.Visible = True
            Me.btnFirst.Visible = False
            Me.btnPre.Visible = False
        Else
            Me.lblFirst.Visible = False
            Me.lblPre.Visible = False
            Me.btnFirst.Visible = True
            Me.btnPre.Visible = True
        End If
        If Me.lblCurPage.Text = Me.lblPageNum.Text Then

            Me.btnNext.Visible = False
            Me.btnLast.Visible = False
            Me.lblNext.Visible = True
            Me.lblLast.Visible = True
        Else
            Me.btnNext.Visible = True
            Me.btnLast.Visible = True
            Me.lblNext.Visible = False
            Me.lblLast.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Toggles the direction when the same column is clicked again and resets to ascending for a
    ''' new column. For example, stored "a asc" plus a click on a gives "a desc"; a further click
    ''' gives "a asc"; a click on b gives "b asc". It relies on Page_Load having stored "" under
    ''' "sort" &amp; grid id on first load.
    ''' </summary>
    Public Sub dataGridSort(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridSortCommandEventArgs)
        '譬如请求排序a，返回a asc，再请求a，返回后两种可能:a asc和a desc，想把a asc变成a desc，而把a desc变成a asc 
        Dim viewPropertyStr As String = Me.ViewState("sort" & sender.id), sortStrArr As String, asecOrDesc As String
        If viewPropertyStr.ToLower.IndexOf(" desc") = -1 And viewPropertyStr.ToLower.IndexOf(" asc") = -1 Then
            asecOrDesc = " asc"
        Else
            ' Removes the direction suffix by cutting at the last space, so "a desc" gives "a" to
            ' compare with the clicked column.
            sortStrArr = viewPropertyStr.Substring(0, viewPropertyStr.LastIndexOf(" "))
            If sortStrArr = e.SortExpression Then
                ' When " asc" is absent the stored direction is desc, so it flips back to asc.
                If viewPropertyStr.ToLower.IndexOf(" asc") = -1 Then
                    asecOrDesc = " asc"
                Else
                    asecOrDesc = " desc"
                End If
            Else
                asecOrDesc = " asc"
            End If
        End If
        Me.ViewState("sort" & sender.id) = e.SortExpression & asecOrDesc
        ' setdbgrid re-runs the query, and getOrderInfo picks up the new sort string.
        setdbgrid()
    End Sub
    ''' <summary>
    ''' Clamps the typed page before using it. With PageCount 5, "9" becomes 5 (index 4), "abc" and
    ''' "0" become 1 (index 0), and "3" becomes index 2.
    ''' </summary>
    Private Sub btnGo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnGo.Click
        '对文本输入做合法性 判断：(1)是否为数字类型 (2)是否＞页数 或者 <=0
        If Not IsNumeric(Me.txtCurPage.Text) Then
            Me.txtCurPage.Text = 1
        End If
        If Me.txtCurPage.Text > Me.ViewState("PageCount") Then
            Me.txtCurPage.Text = Me.ViewState("PageCount")
        ElseIf CDbl(Me.txtCurPage.Text) < 1 Then
            Me.txtCurPage.Text = 1
        End If
        Me.ViewState("CurrentPageIndex") = CDbl(Me.txtCurPage.Text) - 1
        setdbgrid()
    End Sub
    ''' <summary>
    ''' Adjusts the one-based page label and derives the zero-based index from it. For example,
    ''' label 3 with "next" becomes 4, giving index 3. There is no clamping here; ShowButton hides
    ''' First and Pre on page 1 and Next and Last on the last page, and showGrid pulls an oversized
    ''' index back to PageCount - 1.
    ''' </summary>
    Public Sub PageChange(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.CommandEventArgs)
        Select Case e.CommandArgument
            Case "first"
                Me.lblCurPage.Text = 1

            Case "pre"
                Me.lblCurPage.Text -= 1

            Case "next"
                Me.lblCurPage.Text += 1

            Case "last"
                Me.lblCurPage.Text = Me.ViewState("PageCount")
        End Select
        Me.ViewState("CurrentPageIndex") = Me.lblCurPage.Text - 1
        setdbgrid()
    End Sub
    ''' <summary>
    ''' Loads the session book table during Init, so it is ready before Page_Load looks up the
    ''' current book.
    ''' </summary>
    Protected Sub Page_Init1(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Init
        mhBookDatas = Session("bookDatas")

    End Sub
    ''' <summary>
    ''' On first load the order matters: initPara must find t and f and build ExpSpec before
    ''' BuildTree, MakeArrFill and setdbgrid use them. MakeArrFill must store arrFill before the
    ''' startup script is registered at the end. That script is registered on every request,
    ''' including postbacks, from the same ViewState value.
    ''' </summary>
    Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Without a connection in session, the error is reported and nothing else is initialised.
        If Session.Item("conn") Is Nothing Then
            errWindow.errDebug(Me, 3859, mRm.GetString("S00272"), True)
            If Not mRm Is Nothing Then Me.Page.DataBind() '页面“S00045”、“S00046”、和“S00047”多语空这里会得到内容...
            Exit Sub
        End If
        If Not Page.IsPostBack Then
            ' The book key is read from the query string only once and kept in ViewState, so
            ' postbacks keep pointing at the same book.
            Me.ViewState.Item("thisBookKey") = Request.QueryString("k")
        End If
        Me.thisBookData = mhBookDatas(Me.ViewState.Item("thisBookKey"))
        Me.thisBook = Me.thisBookData.thisBook
        If Me.ViewState.Item("thisBookKey") = "" Then
            Me.m_bCallByTodoBatch = True
            Me.thisBook.RtId = Request.QueryString("rtId").ToString
        End If
        If Not Me.m_bCallByTodoBatch Then
            Try
                ' If joining the client array into the session fails, the error is shown and
                ' loading stops before any grid work.
                moArrv = inc.mainfunc.joinClnArrvToSession(Request.QueryString("data"), Me.Page, Me.ViewState.Item("thisBookKey"), True)
            Catch ex As Exception
                errWindow.errDebug(Me, -3001, ex.Message, True)
                Exit Sub
            End Try
        End If
        If Not IsPostBack Then
            If Not mRm Is Nothing Then Me.Page.DataBind() '页面“S00045”、“S00046”、和“S00047”多语空这里会得到内容...
            ' Starting from "" makes dataGridSort's first request on any column choose " asc".
            Me.ViewState("sort" + dtGrid.ID) = ""
            ' Default page size is 50 rows on first load.
            txtPageSize.Text = 50

            ' A False result has already been reported by GetListObj or GetSpecOfList, so loading
            ' just stops here.
            If Not Me.initPara() Then Exit Sub
            ' Cleared so that a search click cannot reuse a filter left in session by an earlier
            ' list.
            Session.Item("filter") = ""
            BuildTree()
            MakeArrFill()

            ' bFirst lets setdbgrid skip the query on first load for lists marked showByFilter.
            Me.setdbgrid(True)
            setSearchDll()
            Me.msdesc = publicCls.rmFunc(mRm.GetString("S00419"), New String() {mlNum.ToString})
            Me.msdesc1 = publicCls.rmFunc(mRm.GetString("S00424"), New String() {Me.ViewState("TabNum").ToString})
        Else
            ' Controls added during data binding are not recreated when the grid is rebuilt from
            ' ViewState on postback, so the row checkboxes are added again here in multi-select
            ' mode.
            If CBool(ViewState("isMultiSel")) Then
                For Each dgi As WebControls.DataGridItem In dtGrid.Items
                    If dgi.ItemIndex >= 0 Then
                        ' Uses the same markup as dtGrid_ItemDataBound so restored rows match
                        ' freshly bound ones.
                        dgi.Cells.Item(0).Controls.Add(New LiteralControl("<input type='checkbox' onclick='this.checked=!this.checked'/>"))
                    End If
                Next
            End If
        End If
        ' Re-emits the client initialisation (maFillFld, tab style, grid setup) through the
        ' UpdatePanel after every full or partial request.
        ScriptManager.RegisterStartupScript(Me.UpdatePanel1, Me.GetType(), "initArrV", Me.ViewState("arrFill"), True)
    End Sub
    ''' <summary>
    ''' Reads the query parameters, locates the template cell and the list field, computes
    ''' ViewState("TabNum") and stores the list spec. It returns False only when GetSpecOfList
    ''' fails.
    ''' </summary>
    Private Function initPara() As Boolean
        Dim ts As ESCore11.ESxlTables
        Dim r1 As Integer, c1 As Integer, spec As String
        Dim mElmt As Xml.XmlElement
        Dim mti As String

        Me.ViewState("name") = Request.QueryString("name") '表名
        If Not Request.QueryString("t") Is Nothing And Not (Request.QueryString("t") = "") Then sh = Request.QueryString("t")
        If Not Request.QueryString("r") Is Nothing And Not Request.QueryString("r") = "" Then r = Request.QueryString("r")
        If Not Request.QueryString("c") Is Nothing And Not Request.QueryString("c") = "" Then c = Request.QueryString("c")
        msRtfId = Request.QueryString("id")
        msParas = Request.QueryString("paras") '{$aa},{$bb}要求前带$，如果当前行，则带@，会在这里处理
        If Not Me.m_bCallByTodoBatch Then
            mti = PubWeb.Decrypt(Me.thisBookData.TpXml, PubWeb.esSec_op.Tpxml)
            moTpXml.LoadXml(mti)
            moTpRoot = moTpXml.DocumentElement
            ' Selects the template field element whose rectangle contains the clicked cell. The
            ' template's sh is one higher than query t. For example, t=0, r=5, c=2 matches an
            ' element with sh=1, r1<=5<=r2 and c1<=2<=c2.
            mElmt = moTpRoot.SelectSingleNode("ts/t/f[@sh=" & sh + 1 & " and @r1<=" & r & " and @r2>=" & r & " and @c1<=" & c & " and @c2>=" & c & "]")
        End If
        ts = New ESCore11.ESxlTables
        ts.connect(thisConn.m_state, thisConn.conn)
        If Not Me.m_bCallByTodoBatch Then
            ts.GetAll(Me.thisBook.RtId, thisConn.conn, True)
        Else
            ts.GetAll(Me.thisBook.RtId, Nothing, True)
        End If
        ' Stops at the first table whose Fields has an entry for "F" & msRtfId; t and f keep that
        ' table and field after the loop.
        For Each t In ts
            f = t.Fields.Item("F" & Me.msRtfId)
            If Not f Is Nothing Then Exit For
        Next

        ' A field of type cESAutoUpdateFld gets list-field standard info set from the list name
        ' before its list settings are read.
        If f.stdType = ESCore11.CESEnum_StdType.cESAutoUpdateFld Then ESVbPub.SetFldStdInfoOnDynamic(f, Me.ViewState("name"), ESCore11.CESEnum_StdType.cESListFld)
        Me.ViewState("isMultiSel") = f.multiSelList
        ' And binds tighter than Or, so this tests vertical OR (combined AND fixed column). TabNum
        ' counts the cells from the clicked position to the end of the template block. For
        ' example, r2=10 and r=4 give 7 rows; the horizontal branch does the same with c2 and c.
        If t.style = ESCore11.CESEnum_TabStyle.cESVert Or t.style = ESCore11.CESEnum_TabStyle.cESComb And f.HeadMark = ESCore11.CESEnum_HeadMark.cESFixCol Then
            Me.ViewState("TabNum") = CDbl(mElmt.GetAttribute("r2")) - r + 1
        ElseIf t.style = ESCore11.CESEnum_TabStyle.cESHori Or t.style = ESCore11.CESEnum_TabStyle.cESComb And f.HeadMark = ESCore11.CESEnum_HeadMark.cESFixRow Then
            Me.ViewState("TabNum") = CDbl(mElmt.GetAttribute("c2")) - c + 1
        Else
            Me.ViewState("TabNum") = 0
        End If
        spec = ""
        If Not Me.GetSpecOfList(ts, spec) Then Return False

        Me.ViewState("ExpSpec") = spec
        Me.ViewState("DtId") = r1
        Me.ViewState("FldId") = c1
        ' SearchNum starts at 2; textBox_Changed may increase it.
        Me.ViewState("SearchNum") = 2
        Me.ViewState("filter") = ""
        Return True
    End Function
    ''' <summary>
    ''' With no stdFilter on the field, the spec is the list's own expSpec. Otherwise it is the
    ''' field's cached stdFilterSpec or, if that is empty, one built by UpdFilterSpec. In the
    ''' stdFilter case a rule agent is then initialised for the current record, and any supplied
    ''' paras are written to the local DB by getParasD.
    ''' </summary>
    Private Function GetSpecOfList(ByRef oTabs As ESCore11.ESxlTables, ByRef spec As String) As Boolean
        Dim oRltAgt As ESCore11.ESRuleAgent, s As String, dVal As Object, oNewExp As ESCore11.ESExpression
        Dim fList As ESCore11.ESxlField, oRule As ESCore11.ESRules
        If Not Me.GetListObj() Then Return False
        If Len(Me.f.stdFilter) = 0 Then
            spec = Me.a_oList.expSpec
        Else
            spec = f.stdFilterSpec
            If Len(spec) = 0 Then
                fList = New ESCore11.ESxlField
                fList.connect(thisConn.m_state)
                ' The list object travels through the Object variable dVal and is copied back
                ' afterwards, so any list object the call leaves in dVal replaces a_oList.
                dVal = a_oList
                spec = fList.UpdFilterSpec(f.Id, f.stdFilter, thisBook.RtId, dVal, False, Nothing, oNewExp)
                a_oList = dVal
                If Not (fList.errNumber = 0) Then
                    ' Subtracting vbObjectError turns the COM-style error number into the offset
                    ' shown by errDebug.
                    errWindow.errDebug(Me, fList.errNumber - vbObjectError, fList.errDescription, True)
                    Return False
                End If
            End If
            oRltAgt = New ESCore11.ESRuleAgent
            oRltAgt.connect(thisConn.m_state, thisConn.conn)
            oRltAgt.initForApply(Me.thisBook.RtId, thisConn.m_state.userId, Me.thisBook.RcId, Me.thisBook.kk, Me.thisBook.wftName, oTabs.TabsProp, oRule)
            If Not String.IsNullOrEmpty(Me.msParas) Then getParasD()
        End If
        Return True
    End Function
    ''' <summary>
    ''' Builds a "d" record XML with one t element per template table and r rows holding f values,
    ''' then writes it to the local DB with RcXml2LocalDB. The nth name in the field's tpara
    ''' attribute receives the value resolved from the nth entry of msParas. For example, tpara
    ''' "12,15" with paras "{$aa},{$bb}" sends {$aa} to field 12. Inside this method the local f (a
    ''' Long loop counter) shadows the class field f.
    ''' </summary>
    Private Sub getParasD()
        Dim bRow As Boolean
        Dim rI As Integer
        Dim mVal As String, mvals() As String
        Dim f As Long
        Dim mTE As Xml.XmlElement = moRcXml.CreateElement("d")
        Dim rE As Xml.XmlElement '当前行
        Dim fE As Xml.XmlElement
        Dim fElCols As Xml.XmlElement
        Dim fEl As Xml.XmlElement
        Dim rid, sParas As String, mfnames() As String, mvs() As String
        Dim fE1 As Xml.XmlElement

        ' Finds the template element of the list field itself, whose tpara attribute lists the
        ' target field ids.
        fElCols = moTpRoot.SelectSingleNode("ts/t/f[@i='" & Me.msRtfId & "']")
        '处理来自初始化串的固定值
        If Not fElCols.Attributes.GetNamedItem("tpara") Is Nothing Then
            sParas = fElCols.GetAttribute("tpara")

            ' A blank tpara adds no tables, but the empty "d" element is still written below.
            If Not sParas.Trim = "" Then
                mfnames = Split(sParas, ",")
                mvs = Split(Me.msParas, ",")
                For rI = 0 To UBound(mfnames)


                    ' Finds the target field in the template; its parent element is the table that
                    ' owns it.
                    Dim e2 As Xml.XmlElement = moTpRoot.SelectSingleNode("ts/t/f[@i='" & mfnames(rI) & "']")
                    fE = e2.ParentNode
                    ' Only combined-style tables get the x and y attributes on their first row.
                    bRow = fE.GetAttribute("s") = ESCore11.CESEnum_TabStyle.cESComb
                    rid = fE.GetAttribute("i")
                    ' Each table gets one t element, which is reused when later parameters name
                    ' fields of the same table, so their values share the same r rows.
                    rE = mTE.SelectSingleNode("t[@i='" & rid & "']")
                    If rE Is Nothing Then
                        rE = moRcXml.CreateElement("t")
                        mTE.AppendChild(rE)
                        rE.SetAttribute("i", rid)
                        rE.SetAttribute("rn", 1) '掌握其个数，不然可能错
                        rE.SetAttribute("rn1", 1)
                        rE.SetAttribute("rn2", 1)
                        fEl = moRcXml.CreateElement("r")
                        rE.AppendChild(fEl)
                        fEl.SetAttribute("n", 1)
                        fEl.SetAttribute("nu", 0)
                        If bRow Then
                            fEl.SetAttribute("x", 1)
                            fEl.SetAttribute("y", 1)
                        End If
                    Else
                        fEl = rE.ChildNodes.Item(0)
                    End If

                    If IsArray(mvs) Then
                        ' getTreeParams resolves the parameter using moArrv and the clicked r and
                        ' c.
                        mVal = Rules.getTreeParams(mvs(rI), moArrv, r, c)
                    Else
                        mVal = ""
                    End If
                    ' A value containing a colon after its first character is spread over several
                    ' rows. For example, "a:b:c" puts a in row 1, b in a new row with n=2 and c in
                    ' row 3, and sets rn to 3. A value starting with ":" has IndexOf 0, so it
                    ' stays a single value.
                    If mVal.IndexOf(":") > 0 Then
                        mvals = mVal.Split(":")
                        For f = 0 To mvals.Length - 1
                            If f > 0 Then
                                ' Rows are created only when missing, so a second multi-valued
                                ' parameter fills the rows created by the first.
                                If f + 1 > rE.ChildNodes.Count Then
                                    fEl = moRcXml.CreateElement("r")
                                    rE.AppendChild(fEl)
                                    fEl.SetAttribute("n", f + 1)
                                Else
                                    fEl = rE.ChildNodes.Item(f)
                                End If

                            End If
                            fE1 = moRcXml.CreateElement("f")
                            fEl.AppendChild(fE1)
                            With fE1
                                .SetAttribute("i", e2.GetAttribute("i"))
                                ' An s attribute of -1 is written as 0.
                                .SetAttribute("s", IIf(e2.GetAttribute("s") = -1, 0, e2.GetAttribute("s")))
                                .SetAttribute("bt", e2.GetAttribute("bt"))
                                .SetAttribute("v", mvals(f))
                            End With
                        Next
                        rE.SetAttribute("rn", mvals.Length)
                    Else
                        fE1 = moRcXml.CreateElement("f")
                        fEl.AppendChild(fE1)
                        With fE1
                            .SetAttribute("i", e2.GetAttribute("i"))
                            .SetAttribute("s", IIf(e2.GetAttribute("s") = -1, 0, e2.GetAttribute("s")))
                            .SetAttribute("bt", e2.GetAttribute("bt"))
                            .SetAttribute("v", mVal)
                        End With

                    End If


                Next
            End If
        End If

        ' The record is written for the current book's RtId and kk on the page connection.
        localDB.RcXml2LocalDB(mTE, thisBook.RtId, thisBook.kk, thisConn.conn, False)
    End Sub


    '设置Grid的翻页情况
    Private Function setdbgrid(Optional bFirst As Boolean = False) As Boolean
        Dim iNum As Integer, iStart As Integer = 0
        ' The list object must exist before sorting and paging settings can be applied to it.
        If Not GetListObj() Then Return False
        Call publicCls.getOrderInfo(Me.ViewState.Item("sort" + Me.dtGrid.ID), Me.sOrdByFld, iOrdBy)
        ' Runs the query except on the first load of a list marked showByFilter; such a list
        ' starts with an empty grid until a search or tree selection triggers setdbgrid again.
        If Not bFirst Or (bFirst And Not Me.a_oList.showByFilter) Then
            iNum = CInt(Me.txtPageSize.Text)
            Dim rs As ESCommon.IRecordset
            iStart = 0
            Dim sFilter As String = getDataFilter()
            ' The page number is CurrentPageIndex + 1, so an unset index gives page 1. The group
            ' filter comes from tree selection in group mode and the data filter from
            ' getDataFilter.
            rs = Me.a_oList.Execute(Me.ViewState.Item("ExpSpec"), iNum, (Me.ViewState.Item("CurrentPageIndex") + 1), Me.ViewState.Item("sGrpFilter"), sFilter, thisBook.RtId, thisBook.kk, thisConn.conn, Me.sOrdByFld, iOrdBy, iStart, "")
            If Not (a_oList.errNumber = 0) Then
                errWindow.errDebug(Me, a_oList.errNumber, a_oList.errDescription, True)
                Return False
            End If
            ' iStart is passed to Execute and then checked here; if it is still 0, the recordset's
            ' TotalCount is used as the record total.
            If iStart = 0 Then

                iStart = rs.TotalCount
            End If
            ' Must be set before showGrid, which computes PageCount from this label.
            Me.lblRecordNum.Text = iStart
            showGrid(Me.dtGrid, rs)

            Me.ViewState("canSearch") = True
        End If
        Return True
    End Function
    ''' <summary>
    ''' Merges the search filter with the tree filter. If only one is set, that one is returned. If
    ''' both are set, the last child of the stdFilter root is appended to the search filter's root,
    ''' so the result is the search conditions plus the tree condition.
    ''' </summary>
    Private Function getDataFilter() As String
        Dim sFilter As String
        Me.msStdFilter = CStr(Me.ViewState("stdFilter"))
        If Me.msStdFilter = "" Then
            sFilter = Me.ViewState("filter")
        Else
            Dim doc As Xml.XmlDocument
            If Me.ViewState("filter") = "" Then
                sFilter = Me.msStdFilter
            Else
                doc = New Xml.XmlDocument
                doc.LoadXml(CStr(Me.ViewState("filter")))
                Dim eFilter As Xml.XmlElement = doc.DocumentElement
                ' Both strings are parsed by the same XmlDocument, so the node taken from the
                ' second parse shares eFilter's owner document and can be appended directly.
                doc.LoadXml(Me.msStdFilter)
                Dim eFilter1 As Xml.XmlElement = doc.DocumentElement
                Dim eCond As Xml.XmlNode = eFilter1.LastChild
                eFilter.AppendChild(eCond)
                sFilter = eFilter.OuterXml
                doc = Nothing
                eFilter = Nothing
                eFilter1 = Nothing
                eCond = Nothing
            End If
        End If
        Return sFilter
    End Function
    ''' <summary>
    ''' Copies the recordset into a DataTable without its hidden columns, adds a leading select
    ''' column, computes PageCount, clamps the page index and binds the grid. On any exception it
    ''' reports the error and resets the pager to one empty page.
    ''' </summary>
    Private Sub showGrid(ByVal g As WebControls.DataGrid, ByRef rs As ESCommon.IRecordset)
        Dim iFldCount As Integer, hiddenCols As String = "", j As Integer
        Dim ci As colIndex, oRow As DataRow, x As Object
        Dim dt As System.Data.DataTable
        Dim k As Integer, m As Integer, defSubmitVal As Long
        Try

            ' Returns a comma list of recordset column indexes to leave out and also sets
            ' defSubmitVal, which later becomes mlNum.
            hiddenCols = ESVbPub.GetHiddenCols(rs, ci, hiddenCols, False, defSubmitVal)
            dt = New DataTable
            ' Column 0 holds the select checkbox, so data values start at column 1; this is why m
            ' is incremented before each assignment below.
            dt.Columns.Add("全选")
            For j = 0 To rs.FieldCount - 1
                If Not PubWeb.f_itemExists(j, hiddenCols, ",") Then
                    Dim dtName As String = rs.FieldName(j)
                    dt.Columns.Add(dtName)
                    dt.Columns(dt.Columns.Count - 1).AllowDBNull = True
                    If rs.FieldType(j) = 4 Then
                        dt.Columns(dt.Columns.Count - 1).DataType = Type.GetType("System.DateTime")
                    End If
                End If
            Next
            iFldCount = dt.Columns.Count()
            Dim pgSize As Integer = CInt(Me.txtPageSize.Text)
            ' Rounds up and never goes below 1. For example, 120 records at 50 per page give 3
            ' pages, and 0 records give 1 page.
            Me.ViewState("PageCount") = Math.Max(1, Math.Ceiling(CDbl(Me.lblRecordNum.Text) / pgSize))

            ' Keeps the index inside the new page count. For example, index 2 with PageCount 2
            ' becomes 1 when a larger page size reduces the number of pages.
            If Me.ViewState("CurrentPageIndex") + 1 > Me.ViewState("PageCount") Then '与ViewState("PageCount")保持稳定

                Me.ViewState("CurrentPageIndex") = Me.ViewState("PageCount") - 1

            End If
            Dim y As Integer = 0
            k = 0
            While Not (rs.EOF Or rs.BOF)
                oRow = dt.NewRow()
                m = 0
                For j = 0 To rs.FieldCount - 1
                    If Not PubWeb.f_itemExists(j, hiddenCols, ",") Then
                        m = m + 1
                        x = rs.Fields(j)
                        oRow.Item(m) = x
                    End If
                Next
                dt.Rows.Add(oRow)
                rs.moveNext()
                y = y + 1
            End While

            With g
                '设置 表头 颜色
                .HeaderStyle.BackColor = System.Drawing.Color.FromName(Application("thBgColor"))
                .DataSource = dt
                .PageSize = pgSize
                .DataBind()
                If .AllowSorting Then
                    ' Updates the header texts from the current sort string when sorting is
                    ' enabled.
                    publicCls.setGridHeaderText(g, Me.ViewState("sort" + g.ID))
                End If
                .Attributes.Add("style", "border:1px;margin-top: 20px;margin-bottom: 10px;border-top:1px #666 solid;border-right:1px #666 solid;border-left:1px #666 solid;")
            End With
        Catch exp As Xml.XmlException
            errWindow.errDebug(Me, exp.LineNumber, exp.Message, True)
            Me.lblRecordNum.Text = 0
            Me.ViewState("PageCount") = 1
            Me.ViewState("CurrentPageIndex") = 0
            ShowButton()
            Return
        Catch ex As Exception
            errWindow.errDebug(Me, -3001, ex.Message, True)
            Me.lblRecordNum.Text = 0
            Me.ViewState("PageCount") = 1
            Me.ViewState("CurrentPageIndex") = 0
            ShowButton()
            Return
        End Try

        ShowButton()
        ' The description is recomputed here because defSubmitVal is known only after
        ' GetHiddenCols.
        mlNum = defSubmitVal
        Me.msdesc = publicCls.rmFunc(mRm.GetString("S00419"), New String() {mlNum.ToString})
        '处理隐藏列
        Dim vs As String = ""
        ' List fields are numbered from 1. Every field marked Hidden has its position collected
        ' and passed to setGridHiddenCols.
        For i As Integer = 1 To Me.a_oList.CountListFld
            Dim iFld As ESCore11.CESType_ListFld = a_oList.ListFld(i)
            If iFld.Hidden Then PubWeb.f_appItemToList(i, vs, ",")
            iFld = Nothing
        Next
        If Not String.IsNullOrEmpty(vs) Then
            ESVbPub.setGridHiddenCols(g, vs, 0, True)
        End If
    End Sub
    ''' <summary>
    ''' Builds the client script stored in ViewState("arrFill"). The script has one descriptor per
    ''' "source-&gt;target" pair in the field's ListFill (target sheet, row, column, the source's
    ''' grid column and the current value), plus the tab style, TabNum, fill field list, grid
    ''' initialisation, a resource text, the list name and the book key. Page_Load registers it.
    ''' </summary>
    Private Sub MakeArrFill()
        Dim ms() As String, r1, c1, r1f, c1f, i, tName As Integer
        Dim de As Xml.XmlElement
        Dim maFillFld As New ArrayList
        Dim h As Hashtable
        r1f = Request.QueryString("r")
        c1f = Request.QueryString("c")
        Dim sListFill As String = f.ListFill
        Dim ubstr As String, stot As String
        Dim pic_cols As String
        ' With no ListFill configured, the first list field marked isReturnText is mapped onto
        ' this field, or the first list field if none is marked. For example, "7->123" is stored
        ' back into f.ListFill.
        If Len(sListFill) = 0 Then
            ' select default
            For i = 1 To Me.a_oList.CountListFld
                If Me.a_oList.ListFld(i).isReturnText = True Then
                    sListFill = Me.a_oList.ListFld(i).FldId & "->" & f.Id
                    Exit For
                End If
            Next
            If Len(sListFill) = 0 Then
                sListFill = Me.a_oList.ListFld(1).FldId & "->" & f.Id
            End If
            f.ListFill = sListFill
        End If
        Dim hListFld As New Hashtable

        pic_cols = "" '显示图片的列
        For i = 1 To Me.a_oList.CountListFld
            Dim fld As ESCore11.CESType_ListFld = Me.a_oList.ListFld(i)
            ' hListFld maps each list FldId (as text) to its 1-based list position; a duplicated
            ' FldId would make Add throw.
            hListFld.Add(fld.FldId.ToString, i)
            If fld.BaseType = ESCore11.CESEnum_StdType.cESPictureFld Then
                Call PubWeb.f_appItemToList(i, pic_cols, ",")
            End If
            fld = Nothing
        Next

        ' Collects the list positions of picture fields; dtGrid_ItemDataBound tests cell indexes
        ' against this list.
        Me.ViewState("PicCols") = pic_cols '对话框中的图片列

        ' Each entry splits at "->" into source list field and target field. For example,
        ' "3->45,4->46" gives 3 to 45 and 4 to 46.
        ms = sListFill.Split(",")
        tName = UBound(ms)
        For i = 0 To tName
            ubstr = Split(ms(i), "->")(0)
            stot = Split(ms(i), "->")(1)
            Call PubWeb.f_appItemToList(stot, Me.msFillFlds, ",")
            ' The target cell starts at the template's r1 and c1, then takes the clicked row,
            ' column or both from the query, depending on table style and head mark. For example,
            ' in a vertical table a target at r1=2, c1=6 with clicked r=9 becomes row 9, column 6.
            If Not Me.m_bCallByTodoBatch Then
                de = moTpRoot.SelectSingleNode("ts/t/f[@i=" & stot & "]")
                ' Targets missing from the template get no descriptor, but they are still listed
                ' in msFillFlds.
                If de Is Nothing Then Continue For
                r1 = de.GetAttribute("r1")
                c1 = de.GetAttribute("c1")
                Select Case t.style
                    Case ESCore11.CESEnum_TabStyle.cESVert
                        r1 = r1f
                    Case ESCore11.CESEnum_TabStyle.cESHori
                        c1 = c1f
                    Case ESCore11.CESEnum_TabStyle.cESComb
                        If f.HeadMark = ESCore11.CESEnum_HeadMark.cESFixCol Then
                            r1 = r1f
                        ElseIf f.HeadMark = ESCore11.CESEnum_HeadMark.cESFixRow Then
                            c1 = c1f
                        Else
                            r1 = r1f
                            c1 = c1f
                        End If
                End Select
            End If
            h = New Hashtable
            h.Add("t", CInt(f.SheetId - 1))
            h.Add("r", CInt(r1))
            h.Add("c", CInt(c1))
            h.Add("fmColInGrid", hListFld.Item(ubstr.ToString))
            h.Add("v", "")
            h.Add("txt", "")
            h.Add("bt", If(de Is Nothing, "", de.GetAttribute("bt")))
            h.Add("src", "")
            h.Add("picNo", "")
            h.Add("fld", stot)
            If Not Me.m_bCallByTodoBatch Then h.Add("val", Me.thisBookData.ArrV(f.SheetId - 1)(r1)(c1).item("v"))
            h.Add("rtfid", stot.ToString)
            maFillFld.Add(h)
        Next i
        Dim miTabStyle As Integer
        ' Non-combined tables send their style minus 1. Combined tables send 1 when they have no
        ' head, otherwise the head-mark value.
        If t.style <> ESCore11.CESEnum_TabStyle.cESComb Then
            miTabStyle = t.style - 1
        Else
            If f.HeadMark = ESCore11.CESEnum_HeadMark.cESNoHead Then
                miTabStyle = 1
            Else
                miTabStyle = f.HeadMark
            End If
        End If
        ' The descriptor list is serialised by toJson and evaluated on the client; the list name
        ' and book key are JavaScript-string encoded before being embedded.
        ubstr = "var maFillFld=eval(""" & publicCls.toJson(maFillFld, True) & """);"

        ubstr = ubstr & "var miTabStyle=" & miTabStyle & ";var miTabNum=" & Me.ViewState("TabNum") & ";"
        ubstr = ubstr + "var fillFlds=""" & msFillFlds & """;"
        ' The multi-select flag is lower-cased so the script receives the literal true or false.
        ubstr = ubstr & "initDtGrid('dtGrid'," & miTabStyle & "," & Me.ViewState("isMultiSel").ToString().ToLower() & ");"
        ubstr = ubstr + "ESWeb.res[""00425""] = '" & mRm.GetString("S00425") & "';"
        ubstr = ubstr & "m_sTName='" & HttpUtility.JavaScriptStringEncode(CStr(Me.ViewState("name"))) & "';"
        ubstr = ubstr & "m_sKK='" & HttpUtility.JavaScriptStringEncode(CStr(Me.ViewState("thisBookKey"))) & "';"
        Me.ViewState("arrFill") = ubstr
        h = Nothing
        maFillFld = Nothing
        de = Nothing
    End Sub
    Private Sub addSearch(ByVal iNum As Integer, Optional ByVal iStart As Integer = 0)


    End Sub

    Private Function setSearchDll() As Boolean
        Dim fld As ESCore11.CESType_ListFld, sValues As Hashtable, i As Integer, num As Integer, j As Integer
        If Not GetListObj() Then Return False
        sValues = New Hashtable
        For i = 1 To Me.a_oList.CountListFld
            fld = Me.a_oList.ListFld(i)
            ' Date-time fields get keys starting with "s" and other fields keys starting with "i",
            ' followed by FldId and BaseType; setOpDll chooses operators by this first letter.
            If fld.BaseType = ESCore11.CESEnum_StdType.cESDateTimeFld Then
                sValues.Add("s" & fld.FldId & "_" & fld.BaseType, fld.FldName)
            Else
                sValues.Add("i" & fld.FldId & "_" & fld.BaseType, fld.FldName)
            End If
            fld = Nothing
        Next
        num = Me.moSName.Count
        j = Me.ViewState.Item("SearchNum")
        sValues = Nothing

    End Function
    ''' <summary>
    ''' A value starting with "s" offers only the contains text and "="; any other value offers "=",
    ''' "&gt;", "&gt;=", "&lt;" and "&lt;=".
    ''' </summary>
    Private Sub setOpDll(ByVal iIndex As Integer)
        Dim op As New ArrayList
        If Me.moSName(iIndex).SelectedItem.Value.StartsWith("s") Then
            op.Add(mRm.GetString("S00073")) : op.Add("=") ' contains = 
        Else
            op.Add("=") : op.Add(">") : op.Add(">=") : op.Add("<") : op.Add("<=")
        End If
        moSOp(iIndex).DataSource = op
        moSOp(iIndex).DataBind()
        op = Nothing
    End Sub
    Private Sub dropDownList_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The characters from the 11th onward of the sender's ID are used as the index into the
        ' search lists.
        Dim iIndex As Object = Mid(CType(sender, WebControls.DropDownList).ID, 11)
        Call setOpDll(iIndex)
    End Sub
    ''' <summary>
    ''' Counts the empty value boxes and raises SearchNum when at most two are empty. For example,
    ''' four boxes with three filled give one empty box, so SearchNum goes up by 1.
    ''' </summary>
    Private Sub textBox_Changed(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Integer, iNum As Integer = 0, iMax As Integer = moSName.Count

        For i = 0 To iMax - 1
            If moSValue(i).Text = "" Then
                iNum += 1
            End If
        Next
        If iNum <= 2 Then
            Me.ViewState.Item("SearchNum") += 1
        End If
    End Sub
    Private Sub Page_PreRender(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.PreRender

    End Sub

    ''' <summary>
    ''' Cell 0 is hidden in single-select mode. In multi-select mode it gets the select-all box in
    ''' items with ItemIndex -1 (header and footer) and a row checkbox in data rows. Then every data
    ''' cell is processed: a leading space keeps its spacing, empty values are flagged with v="",
    ''' text is HTML-encoded, and picture columns become links.
    ''' </summary>
    Private Sub dtGrid_ItemDataBound(ByVal sender As Object, ByVal e As System.Web.UI.WebControls.DataGridItemEventArgs) Handles dtGrid.ItemDataBound
        If Not Me.ViewState("isMultiSel") Then
            '隐藏 第一列 的 选择列
            e.Item.Cells(0).Attributes("style") = "display:none;"
        ElseIf e.Item.ItemIndex = -1 Then
            e.Item.Cells.Item(0).Controls.Clear()
            e.Item.Cells.Item(0).Controls.Add(New LiteralControl("<input type='checkbox' id='chkAll'/>&nbsp;全选"))
        ElseIf e.Item.ItemIndex >= 0 Then
            e.Item.Cells.Item(0).Controls.Add(New LiteralControl("<input type='checkbox' onclick='this.checked=!this.checked'/>"))
            e.Item.Cells.Item(0).Attributes("style") = " text-align:center; width:50px;"
        End If


        If e.Item.ItemType = WebControls.ListItemType.Item Or e.Item.ItemType = WebControls.ListItemType.AlternatingItem Or e.Item.ItemType = WebControls.ListItemType.SelectedItem Then
            Dim i As Integer, ub As String
            Dim pic_cols As String
            pic_cols = Me.ViewState("PicCols")
            For i = 0 To e.Item.Cells.Count - 1
                Dim c As Web.UI.WebControls.TableCell = e.Item.Cells.Item(i)
                ub = c.Text
                If Len(ub) > 0 AndAlso Left(ub, 1) = " " Then
                    c.Attributes("style") = "white-space:pre;"
                End If
                ' Cell i is checked against DataItem(i), following the column order of the
                ' DataTable built in showGrid, where column 0 is the select column.
                If IsDBNull(e.Item.DataItem(i)) OrElse e.Item.DataItem(i).ToString = "" Then
                    c.Attributes.Add("v", "")
                ElseIf Not c.HasControls() Then
                    ' Only cells without child controls are encoded, because setting Text would
                    ' replace a checkbox already added to the cell.
                    c.Text = HttpUtility.HtmlEncode(ub)
                End If
                If Not String.IsNullOrEmpty(pic_cols) AndAlso PubWeb.f_itemExists(i, pic_cols, ",") AndAlso Not IsDBNull(e.Item.DataItem(i)) AndAlso Not e.Item.DataItem(i).ToString = "" Then
                    ub = e.Item.DataItem(i)
                    ' A cell marked as loaded links to its src attribute. Otherwise it becomes a
                    ' text link that calls GetImageAndShow, with the raw value kept in picNo and
                    ' picLoaded set to "0".
                    If c.Attributes("picLoaded") = "1" Then
                        Debug.Assert(Not c.Attributes("src") = "")
                        c.Controls.Add(New LiteralControl("<a href='" & HttpUtility.HtmlAttributeEncode(c.Attributes("src")) & "'>" & HttpUtility.HtmlEncode(ub) & "</a>"))

                    Else
                        c.Attributes.Add("v", "")
                        c.Attributes.Add("picNo", ub) '显示为文本
                        c.Attributes.Add("picLoaded", "0")
                        c.Controls.Add(New LiteralControl("<a href='#' onclick='javascript:GetImageAndShow(event)'>" & HttpUtility.HtmlEncode(ub) & "</a>"))
                    End If
                End If
                c = Nothing
            Next
        End If

    End Sub
    '在涉及到对象中GetOne多次，封装一个函数
    Private Function GetListObj() As Boolean
        ' Loads the list definition by name only once per request. On failure the error is
        ' reported and False makes every caller stop.
        If Me.a_oList Is Nothing Then
            Me.a_oList = New ESCore11.ESStdList
            a_oList.conn(thisConn.m_state)
            If Not Me.a_oList.GetOne(ESCore11.CESEnum_StdListField.cESEN, Me.ViewState("name")) Then
                errWindow.errDebug(Me, a_oList.errNumber - vbObjectError, a_oList.errDescription, True)
                Return False
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Non-numeric input becomes 2000 and values below 16 become 16. For example, "5" turns into 16
    ''' and "x" into 2000.
    ''' </summary>
    Private Sub txtPageSize_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPageSize.TextChanged
        '对文本输入做合法性 判断 是否为数字，<16 按16算，
        If Not IsNumeric(Me.txtPageSize.Text) Then
            Me.txtPageSize.Text = 2000
        ElseIf CDbl(Me.txtPageSize.Text) < 16 Then
            Me.txtPageSize.Text = 16
        End If

        setdbgrid()
    End Sub
    ''' <summary>
    ''' Builds the left tree in one of three ways. Lists with grouping get a tree of group values
    ''' from ExecuteGrp; lists of type GrpOther get the standard tree of their first tree-bound
    ''' field; for all other lists the search and image cells are hidden.
    ''' </summary>
    Private Sub BuildTree()
        Dim mForm As New Web.UI.WebControls.TreeNode
        Dim oDic As New Hashtable, sField As String, oRs As ESCommon.IRecordset = New ESCommon.IRecordset
        If Me.a_oList.hasGrp Then
            ' An ExecuteGrp error is reported but does not stop the build.
            oRs = Me.a_oList.ExecuteGrp(Me.ViewState.Item("ExpSpec"), 0, 0, Nothing, Me.thisBook.RtId, Me.thisBook.kk, thisConn.conn, "")
            If Not (Me.a_oList.errNumber = 0) Then
                errWindow.errDebug(Me, Me.a_oList.errNumber - vbObjectError, Me.a_oList.errDescription, True)
            End If
            ' With no list fields or no group rows, the tree holds only a single root node.
            If Me.a_oList.CountListFld = 0 Or oRs.RowCount = 0 Then
                Me.tv.Nodes.Add(New Web.UI.WebControls.TreeNode(mRm.GetString("S00107"), mRm.GetString("S00107")))
                Exit Sub

            End If
            For i As Integer = 1 To Me.a_oList.CountListFld
                If (Me.a_oList.ListFld(i).isGrp) Then
                    ' m_sFld keeps the 1-based positions of the group fields, and sField keeps
                    ' their display names, matched against the recordset's column names.
                    Me.ViewState("m_sFld") = IIf(Me.ViewState("m_sFld") = "", i.ToString, Me.ViewState("m_sFld") & "," & i.ToString)
                    sField = IIf(sField = "", Me.a_oList.ListFld(i).dispName, sField & "," & Me.a_oList.ListFld(i).dispName)
                End If
            Next
            If sField = "" Then Exit Sub
            Dim sKey As String, iConcat As String
            ' Each group row becomes a key path below the root key. For example, values A and B
            ' give R\A (parent R, text A) and R\A\B (parent R\A, text B). An empty value puts the
            ' column index into the key instead, so the node gets an empty text under a distinct
            ' key.
            For j As Integer = 0 To oRs.RowCount - 1
                sKey = mRm.GetString("S00107")
                iConcat = mRm.GetString("S00107")
                For i As Integer = 0 To oRs.FieldCount - 1
                    If InStr("," & sField & ",", "," & oRs.FieldName(i) & ",") > 0 Then
                        If oRs.RowFields(j, i).ToString = "" Then
                            sKey &= "\" & CStr(i)
                        Else
                            sKey &= "\" & oRs.RowFields(j, i).ToString
                        End If
                        BuildData(oDic, sKey, iConcat, oRs.RowFields(j, i).ToString)
                        iConcat = sKey
                    End If
                Next
            Next
            showTree(tv.Nodes, oDic, mRm.GetString("S00107"))
        ElseIf Me.a_oList.GrpType = CESEnum_ListGrpType.GrpOther Then
            Me.ViewState("GrpOther") = True
            tv.Visible = True
            For i As Long = 1 To Me.a_oList.CountListFld
                Dim oFld As ESCore11.CESType_ListFld = Me.a_oList.ListFld(i)
                With oFld
                    If Not .TreeId = 0 Then
                        ' Only the first field with a TreeId is used. Display is True when
                        ' TreeFldId is 0, which makes getValue use node texts rather than keys.
                        mlTreeId = .TreeId      '第一个
                        ViewState("Display") = IIf(.TreeFldId = 0, True, False)
                        ViewState("ListFldId") = .FldId
                        Exit For
                    End If
                End With
            Next
            Me.BuildStdTreeGrp()
        Else
            tdSearch.Visible = False
            tdImg.Visible = False
        End If
    End Sub
    ''' <summary>
    ''' Loads the tree by mlTreeId, fills its local table and reads k, v and fk from
    ''' Tree_&lt;Id&gt;. Every key is prefixed with "N", and a row with an empty fk hangs under the
    ''' root key. For example, k=5, fk=2, v="X" gives node N5 with text X under N2. Failures are
    ''' raised with Err.Raise and are not caught here.
    ''' </summary>
    Private Sub BuildStdTreeGrp()
        Dim ors As ESCommon.IRecordset, oDataRs As ESCommon.IRecordset, oFldNames(0) As ESCommon.CESType_dbCol, oDic As New Hashtable
        Dim oDBPub As New ESCommon.DBPub
        Dim oTree As New ESCore11.ESStdTree
        oTree.conn(thisConn.m_state)
        If Not oTree.GetOne(ESCore11.CESEnum_STDTree.cESId, mlTreeId) Then
            Err.Raise(oTree.errNumber, , oTree.errDescription)
        End If
        Dim oDba As ESCommon.IDBAccessor = oDBPub.CreateDBA_Local(thisConn.conn)
        If Not oTree.CreateLocalData(thisConn.conn, oDba, 0, oDataRs) Then
            Err.Raise(oTree.errNumber, , oTree.errDescription)
        End If
        ors = oDba.SelectTable("Tree_" & oTree.Id, "k,v,fk", oFldNames, Nothing, "", "", 0, 0, False)
        If ors.EOF Or ors.BOF Then Return
        If ors.RowCount = 0 Then Exit Sub
        Dim i As Integer, iFKey As String, sKey As String, sText As String
        For i = 0 To ors.RowCount - 1
            sKey = "N" & ors.Fields("k")
            iFKey = "N" & ors.Fields("fk")
            ' "N" alone means fk was empty, so the node is attached to the root.
            If iFKey = "N" Then iFKey = mRm.GetString("S00107")
            sText = ors.Fields("v")
            BuildData(oDic, sKey, iFKey, sText)
            ors.moveNext()
        Next
        showTree(tv.Nodes, oDic, mRm.GetString("S00107"))
        oDic = Nothing
        oDataRs = Nothing
    End Sub
    ''' <summary>
    ''' Registers sKey as a child of sFKey and creates either entry when it is missing. When both
    ''' keys already exist and sKey already has a parent, nothing changes. For example, rows A,B and
    ''' A,C add A only once, and C becomes A's second child.
    ''' </summary>
    Private Sub BuildData(ByRef oHash As Hashtable, ByVal sKey As String, ByVal sFKey As String, ByVal sText As String)
        Dim b1 As Boolean = True, b2 As Boolean = True
        Dim oTF As nodeValue
        If Not oHash.ContainsKey(sKey) Then
            oHash.Add(sKey, oTF) : b1 = False
        End If
        If Not oHash.ContainsKey(sFKey) Then
            oHash.Add(sFKey, oTF) : b2 = False
        End If
        If b1 And b2 AndAlso Not CType(oHash.Item(sKey), nodeValue).parent Is Nothing Then Exit Sub
        Dim mNode As nodeValue = oHash.Item(sKey)
        mNode.parent = sFKey
        mNode.text = sText
        Dim oFKey As nodeValue = oHash.Item(sFKey)

        If oFKey.children Is Nothing Then
            ReDim oFKey.children(0)
        Else
            ReDim Preserve oFKey.children(UBound(oFKey.children) + 1)
        End If
        oFKey.children(UBound(oFKey.children)) = sKey
        oHash.Item(sKey) = mNode : oHash.Item(sFKey) = oFKey
    End Sub

    ''' <summary>
    ''' Adds the node for oRootKey and then recurses depth-first through its children in insertion
    ''' order. A key missing from the table adds nothing, and every node except the root starts
    ''' collapsed; node values are the keys.
    ''' </summary>
    Sub showTree(ByVal nodes As WebControls.TreeNodeCollection, ByRef oNodes As Hashtable, ByVal oRootKey As String)
        Dim oTF As nodeValue
        Dim mKey As String
        If Not oNodes.ContainsKey(oRootKey) Then Exit Sub
        Dim oItem As New Web.UI.WebControls.TreeNode
        Dim oCur As nodeValue = oNodes.Item(oRootKey)
        If Not oRootKey = mRm.GetString("S00107") Then
            oItem.Expanded = False
        End If
        oItem.Text = oCur.text
        oItem.Value = oRootKey
        nodes.Add(oItem)
        If Not (oCur.children Is Nothing) Then
            For Each mKey In oCur.children
                showTree(oItem.ChildNodes, oNodes, mKey)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Copies the filter held in Session("filter") into ViewState, so later paging and sorting keep
    ''' using it.
    ''' </summary>
    Protected Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ViewState("filter") = Session("filter")
        setdbgrid()
    End Sub

    Protected Sub tv_SelectedNodeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tv.SelectedNodeChanged
        Dim doc As New System.Xml.XmlDocument
        Dim Node As New Web.UI.WebControls.TreeNode, eFilter As Xml.XmlElement, eCond As Xml.XmlElement, sValue As String
        Node = Me.tv.SelectedNode
        ' In group mode the filter is built by walking from the selected node up through its
        ' parents. Each level adds an "=" condition on the matching group field's RealName. For
        ' example, key R\A\B gives conditions v=B on the second group field and v=A on the first.
        ' Selecting the root adds no conditions, so sGrpFilter becomes "".
        If Not Me.ViewState("GrpOther") Then
            If Not GetListObj() Then Exit Sub
            Dim strs() As String, strs1() As String, j As Integer

            eFilter = doc.CreateElement("conds")
            strs = Split(CStr(Me.ViewState("m_sFld")), ",")
            strs1 = Split(Node.Value, "\")
            j = UBound(strs1) - 1
            If Me.ViewState("m_sFld") <> "" And j > -1 Then
                ' The walk stops at a node whose text equals resource S00470 or when no group
                ' field is left.
                While Not Node.Text = mRm.GetString("S00470")
                    If j = -1 Then Exit While
                    eCond = doc.CreateElement("cond")
                    With eCond
                        .SetAttribute("f", Me.a_oList.ListFld(CLng(strs(j))).RealName)
                        .SetAttribute("op", "=")
                        .SetAttribute("v", Node.Text)
                    End With
                    eFilter.AppendChild(eCond)
                    Node = Node.Parent
                    j -= 1
                End While
            End If
            If eFilter.ChildNodes.Count > 0 Then
                Me.ViewState("sGrpFilter") = eFilter.OuterXml
            Else
                Me.ViewState("sGrpFilter") = ""
            End If
        Else
            Me.msStdFilter = ""
            If Not Node.Value = mRm.GetString("S00107") Then
                getValue(sValue, Node)
                eFilter = doc.CreateElement("filter")
                eFilter.SetAttribute("op", "and")
                eCond = doc.CreateElement("cond")
                eFilter.AppendChild(eCond)
                With eCond
                    .SetAttribute("op", 1)
                    .SetAttribute("op1", "=")
                    .SetAttribute("v1", sValue)
                    .SetAttribute("rtfId", Me.ViewState("ListFldId"))
                    .SetAttribute("v2", "")
                    .SetAttribute("itemData", "")
                End With
                If eFilter.HasChildNodes Then
                    msStdFilter = eFilter.OuterXml
                End If
            End If
        End If
        ' In group mode msStdFilter is not assigned during this event, so the stored tree filter
        ' is cleared and getDataFilter falls back to the search filter alone.
        Me.ViewState("stdFilter") = Me.msStdFilter
        setdbgrid()
    End Sub

    ''' <summary>
    ''' Appends this node's item to v with a space separator and then recurses depth-first into its
    ''' children. The item is the node text when Display is set; otherwise it is the key without its
    ''' leading "N", so N5 with children N7 and N8 contributes 5, 7 and 8 in that order.
    ''' </summary>
    Private Sub getValue(ByRef v As String, ByVal Node As Web.UI.WebControls.TreeNode)
        Dim sItem As String
        If CBool(Me.ViewState("Display")) Then
            sItem = Node.Text
        Else
            sItem = Mid(Node.Value, 2)
        End If
        PubWeb.f_appItemToList(sItem, v, " ")
        If Node.ChildNodes.Count = 0 Then Exit Sub
        For i As Integer = 0 To Node.ChildNodes.Count - 1
            Dim tmp As Web.UI.WebControls.TreeNode
            tmp = Node.ChildNodes(i)
            If Not tmp Is Nothing Then Call getValue(v, tmp)
        Next
    End Sub
End Class
